' Builds a list of chosen licence names from a checked list plus one optional typed name. The list
' is rebuilt on every read of the property. The buttons tick or clear every item, and the
' other-checkbox controls whether the text box is editable.
Imports CivilEssentials
Namespace Global.JaldeTia
Public Class frmBorrowSelect

    Public ReadOnly Property SelectedLicenses As ArrayList
        Get
            ' Each read returns a new snapshot of the current ticks, stored as each item's
            ' ToString text.
            SelectedLicenses = New ArrayList
            Dim obj As Object
            For Each obj In Me.chklstLicense.CheckedItems
                SelectedLicenses.Add(obj.ToString)
            Next
            ' The typed name is added only when ticked and non-empty; a duplicate of a listed name
            ' is not filtered.
            If chkOther.Checked = True And txtOther.Text <> "" Then
                SelectedLicenses.Add(txtOther.Text)
            End If
            Return SelectedLicenses
        End Get
    End Property

    Private Sub chkOther_CheckedChanged(sender As Object, e As EventArgs) Handles chkOther.CheckedChanged
        If chkOther.Checked Then
            Me.txtOther.Enabled = True
        Else
            Me.txtOther.Enabled = False
        End If
    End Sub

    Private Sub cmdSelectAll_Click(sender As Object, e As EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        Dim LCount As Integer
        ' With no items the bound is -1, so the loop runs zero times.
        LCount = Me.chklstLicense.Items.Count - 1
        For i = 0 To LCount
            chklstLicense.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub cmdDeSelectAll_Click(sender As Object, e As EventArgs) Handles cmdDeSelectAll.Click
        Dim i As Integer
        Dim LCount As Integer
        LCount = Me.chklstLicense.Items.Count - 1
        For i = 0 To LCount
            chklstLicense.SetItemChecked(i, False)
        Next
    End Sub
End Class
End Namespace
