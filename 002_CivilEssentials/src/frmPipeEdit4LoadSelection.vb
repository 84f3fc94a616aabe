''' <summary>
''' Delete has no handler here; shown modally, it ends the dialog with Ignore.
''' </summary>
Public Class frmPipeEdit4LoadSelection

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Having no selection and having a blank entry are both refused.
        If lstSavedSelections.SelectedItem Is Nothing OrElse lstSavedSelections.SelectedItem.ToString = "" Then
            MsgBox("You must select a saved list to load")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
