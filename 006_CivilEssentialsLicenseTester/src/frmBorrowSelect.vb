''' <summary>
''' A dialog where the user ticks license names in a checked list or types another name, with the
''' selection read back as a fresh list of strings each time the property is read.
''' </summary>
Public Class frmBorrowSelect

    Public ReadOnly Property SelectedLicenses() As ArrayList
        Get
            Dim sReturn As New ArrayList
            Dim s As Object
            ' Checked items are stored via ToString, in list order.
            For Each s In chklstLicense.CheckedItems
                sReturn.Add(s.ToString)
            Next
            ' The typed name counts only while Other is ticked and the text is non-empty.
            If chkOther.Checked = True And txtOther.Text <> "" Then
                sReturn.Add(txtOther.Text)
            End If
            Return sReturn
        End Get
    End Property


    Private Sub chkOther_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOther.CheckedChanged
        If chkOther.Checked = True Then
            txtOther.Enabled = True
        Else
            txtOther.Enabled = False
        End If
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        ' With no items the upper bound is -1, so nothing runs.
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
