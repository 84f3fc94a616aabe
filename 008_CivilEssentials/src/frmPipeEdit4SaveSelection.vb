''' <summary>
''' Dialog that asks for a saved selection name: OK refuses a name that is blank after trimming
''' spaces, otherwise sets DialogResult to OK and hides the form, while Cancel sets DialogResult to
''' Cancel.
''' </summary>
Public Class frmPipeEdit4SaveSelection

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Trim(txtSavedSelectionName.Text) = "" Then
            MsgBox("The Saved Selection Name cannot be blank",  MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
