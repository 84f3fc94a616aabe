Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Every named block definition in the drawing, with no check that it is ever referenced.
''' </summary>
Public Class BlockTblRecs
    Inherits Blocks

    Public Sub New()

        GetBlocksBlkTblRec()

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
                    Dim BtRtemp As Block = New BlockRef(Btr.Name, Btr.ObjectId)
                    ' m_BlockList and m_BlockNames are filled together, so the same index refers
                    ' to the same block in both.
                    m_BlockList.Add(BtRtemp)
                    m_BlockNames.Add(Btr.Name)
                End If

            Next
        End Using
    End Sub

End Class
