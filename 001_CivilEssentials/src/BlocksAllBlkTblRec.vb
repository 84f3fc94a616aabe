Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Block table records that are named blocks with at least one reference found by name in the
''' drawing.
''' </summary>
Public Class BlocksAllBlkTblRec
    Inherits Blocks

    Public Sub New(Optional ByVal chkBlkRefInDWG As Boolean = False)


        ' m_UseFirstAttOnly is not set here, so it keeps the value of the base class.
        GetBlocksBlkTblRec(chkBlkRefInDWG)


    End Sub


    ' List with Block Names

    Protected Sub GetBlocksBlkTblRec(Optional ByVal chkBlkRefInDWG As Boolean = False)

        ' called in different overloaded New methods, Gets a Block List of all Blocks within the Block Table records in the drawing
        Dim dwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim myBlkTbl As BlockTable

        Using trans As Transaction = dwg.TransactionManager.StartTransaction
            myBlkTbl = TryCast(trans.GetObject(dwg.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each item As ObjectId In myBlkTbl
                Dim Btr As BlockTableRecord = TryCast(trans.GetObject(item, OpenMode.ForRead), BlockTableRecord)

                ' Names containing an asterisk are skipped, which covers the model and paper space
                ' records and anonymous blocks.
                If Not Btr.Name.Contains("*") Then
                    'Make sure the block name is not anonym
                    Dim _tempblks As New BlocksByName(Btr.Name, chkBlkRefInDWG, m_UseFirstAttOnly)
                    If _tempblks.BlockList.Count > 0 Then
                        'Make sure the block is actually referenced in the drawing 
                        Dim BtR_TBL As New BlockTblRec(item, Btr.Name, m_UseFirstAttOnly)
                        BlockList.Add(BtR_TBL)
                    End If
                End If

            Next
        End Using
    End Sub

End Class
