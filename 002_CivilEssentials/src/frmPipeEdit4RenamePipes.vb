''' <summary>
''' Asks for a run name. OK is accepted only when txtRunName is not empty; a space-only name still
''' passes because the text is not trimmed. Both buttons set DialogResult and hide the form rather
''' than closing it.
''' </summary>
Public Class frmPipeEdit4RenamePipes


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If txtRunName.Text = "" Then
            MsgBox("The run name cannot be blank")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
End Class
