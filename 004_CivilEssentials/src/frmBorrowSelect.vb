' Lets the user tick licenses in a checked list and optionally type one more under "Other".
' Reading SelectedLicenses gathers the ticked entries and the typed one into a list of strings.
Option Compare Text

Imports System.Windows.Forms


Public Class frmBorrowSelect

    Public ReadOnly Property SelectedLicenses() As ArrayList

        Get
            ' A new list is built on every read, so callers get a fresh snapshot in the checked
            ' list's display order.
            Dim LicenseList As New ArrayList
            Dim obj As Object
            For Each obj In chklstLicense.CheckedItems
                LicenseList.Add(obj.ToString())
            Next
            ' The typed license goes last, and only when Other is ticked and the box isn't empty.
            If chkOther.Checked = True And txtOther.Text <> "" Then LicenseList.Add(txtOther.Text)
            Return LicenseList
        End Get

    End Property

    Private Sub chkOther_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOther.CheckedChanged
        If chkOther.Checked = True Then
            txtOther.Enabled = True
        Else
            ' Unticking only disables the box and leaves its text in place; SelectedLicenses skips
            ' it while Other is unticked.
            txtOther.Enabled = False
        End If
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        ' Ticks every item by index; with an empty list the loop doesn't run.
        For i = 0 To chklstLicense.Items.Count - 1
            chklstLicense.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub cmdDeSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeSelectAll.Click
        Dim i As Integer
        For i = 0 To chklstLicense.Items.Count - 1
            chklstLicense.SetItemChecked(i, False)
        Next
    End Sub
End Class
