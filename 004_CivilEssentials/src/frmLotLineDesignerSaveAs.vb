' Collects a template name: Save records it with ReturnCode True, Cancel clears it with False, and
' both only hide the form so these values stay readable afterwards.
Option Compare Text

Public Class frmLotLineDesignerSaveAs
    Public ReturnCode As Boolean
    Public TemplateName As String

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnCode = False
        TemplateName = ""
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Only empty text is rejected here, so a whitespace-only name is still accepted.
        If txtTemplateName.Text = "" Then
            MsgBox("You must enter a template name")
            Exit Sub
        End If

        ReturnCode = True
        TemplateName = txtTemplateName.Text
        Me.Hide()
    End Sub
End Class
