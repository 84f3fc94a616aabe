Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Block references chosen by the user in the active drawing through a window or object selection.
''' </summary>
Public Class BlocksBySelection
    Inherits Blocks

    Public Sub New(Optional ByVal OnlyFirstAtt As Boolean = False)
        ' This is set before the selection runs because every BlockRef it creates reads the flag.
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsBySelection()

    End Sub
    Private Sub GetBlockIdsBySelection()

        ' called in New, Gets a Block List of all Block Ids selected by the user in the drawing
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim criteria(0) As TypedValue
        ' The start type INSERT limits the selection to block references.
        criteria.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(criteria)

        ' Performing selection by filter
        Dim selRes As PromptSelectionResult = ed.GetSelection(filter)

        ' If the prompt status is OK, objects were selected
        If selRes.Status = PromptStatus.OK Then

            ' A cancelled or empty selection leaves the list empty.
            For Each selected As ObjectId In selRes.Value.GetObjectIds
                Dim blockR As New BlockRef(selected, m_UseFirstAttOnly)
                m_BlockList.Add(blockR)
            Next

        End If

    End Sub

End Class
