''' <summary>
''' Enables the new-profile name box only while the copy-profile checkbox is checked, and disables
''' it whenever the box is cleared.
''' </summary>
Public Class frmProfileEditMoveStation
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click

    End Sub

    Private Sub chkB_CopyProfile_CheckedChanged(sender As Object, e As EventArgs) Handles chkB_CopyProfile.CheckedChanged
        If chkB_CopyProfile.Checked Then
            txtBoxNameNewProfile.Enabled = True
        Else
            txtBoxNameNewProfile.Enabled = False
        End If
    End Sub
End Class
