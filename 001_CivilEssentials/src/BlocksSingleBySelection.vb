Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class BlocksSingleBySelection
    Inherits Blocks

    ''' <summary>
    ''' Fills BlockList with at most one entry, taken from a single pick in the active drawing.
    ''' </summary>
    Public Sub New(ByVal prompt As String)

        'new Block Selection based on one single object selection
        GetBlkIdBySelection(prompt)

    End Sub
    Private Sub GetBlkIdBySelection(ByVal prompt As String)

        ' called in New, Gets a Block List with the single Block selected by the user in the drawing
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim criteria(0) As TypedValue
        criteria.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)

        'select a single object
        Dim _singleselprompt As PromptEntityOptions = New PromptEntityOptions(prompt)
        ' Message is set to the same text as the constructor argument, so the prompt shows the
        ' caller's string as given.
        _singleselprompt.Message = prompt
        _singleselprompt.SetRejectMessage(vbLf & "Select a block reference.")
        _singleselprompt.AddAllowedClass(GetType(BlockReference), True)
        Dim _objprompt As PromptEntityResult = Nothing
        ' A failed GetEntity is reported on the command line instead of being passed up to the
        ' caller.
        Try
            _objprompt = ed.GetEntity(_singleselprompt)
        Catch
            ed.WriteMessage("You did not select a valid entity")
        End Try

        If _objprompt.Status = PromptStatus.OK Then
            Dim blockR As New BlockRef(_objprompt.ObjectId, m_UseFirstAttOnly)
            BlockList.Add(blockR)
        End If

    End Sub

End Class
