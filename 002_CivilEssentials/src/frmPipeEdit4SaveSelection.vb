''' <summary>
''' Asks for a name for a saved selection. OK trims the name first, so a blank or space-only name is
''' refused with a message. Cancel only sets DialogResult, which ends a modal dialog without an
''' explicit Hide.
''' </summary>
Public Class frmPipeEdit4SaveSelection


    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Trim(txtSavedSelectionName.Text) = "" Then
            MsgBox("The Saved Selection Name cannot be blank")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
