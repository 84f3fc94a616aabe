Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' All references to one block name in the active drawing, found without prompting the user.
''' </summary>
Public Class BlocksByName
    Inherits Blocks

    Public Sub New(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False, Optional ByVal OnlyFirstAtt As Boolean = False)
        ' This is set before the search because every BlockRef it creates reads the flag.
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsByName(blkName, chkBlkRefInDWG)
    End Sub

    'List with Block Ids
    Private Sub GetBlockIdsByName(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False)

        ' called in New, Gets a Block List of all Block Ids within a certain name in the drawing
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim criteria As TypedValue() = New TypedValue() {
                                         New TypedValue(DxfCode.Start, "INSERT"),
                                         New TypedValue(DxfCode.BlockName, blkName)
                                        }
        Dim filter As SelectionFilter = New SelectionFilter(criteria)

        ' Performing selection by filter
        Dim selRes As PromptSelectionResult = Nothing
        ' SelectAll searches the drawing without a prompt. When nothing matches, the status is not
        ' OK and the list stays empty.
        selRes = ed.SelectAll(filter)

        ' If the prompt status is OK, objects were selected
        If selRes.Status = PromptStatus.OK Then

            For Each selected As ObjectId In selRes.Value.GetObjectIds
                Dim blockR As New BlockRef(selected, m_UseFirstAttOnly)
                BlockList.Add(blockR)
                ' With this flag the list holds at most one reference, which is enough for callers
                ' that only test existence.
                If chkBlkRefInDWG Then Exit For
            Next

        End If

    End Sub

End Class
