''' <summary>
''' Asks for a template name: Save rejects an empty name, otherwise sets ReturnCode True and
''' TemplateName; Cancel sets False and an empty name; both hide, leaving these fields readable.
''' </summary>
Public Class frmLotLineDesignerSaveAs
    Public ReturnCode As Boolean
    Public TemplateName As String
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnCode = False
        TemplateName = ""
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        If txtTemplateName.Text = "" Then
            MsgBox("You must enter a template name")
            Exit Sub
        End If
        ReturnCode = True
        TemplateName = txtTemplateName.Text
        Me.Hide()
    End Sub

End Class
