''' <summary>
''' Delete ends the dialog with Ignore once a saved list is highlighted.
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

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' With nothing highlighted there is nothing to delete, so the dialog stays open.
        If lstSavedSelections.SelectedItem Is Nothing Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
