''' <summary>
''' A modal picker that fills its profile control with the list from
''' ceProfileView.Get_All_ProfileView and passes SelectItem through to that control's selection, so
''' a caller reads SelectItem once ShowDialog returns OK.
''' </summary>
Public Class frmSelectProfileView
    Public Property SelectItem As ceProfileView
        Get
            Return CeProfileUserControl1.SelectedItem
        End Get
        Set(value As ceProfileView)
            CeProfileUserControl1.SelectedItem = value
        End Set
    End Property
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim prfVCol As ArrayList = ceProfileView.Get_All_ProfileView
        ' This must follow InitializeComponent, which creates CeProfileUserControl1.
        CeProfileUserControl1.ProfileViewCollection = prfVCol
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
