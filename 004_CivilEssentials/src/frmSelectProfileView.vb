''' <summary>
''' Modal picker for a profile view: the constructor fills the embedded user control with the list
''' from ceProfileView.Get_All_ProfileView, and the caller reads SelectItem once the dialog closes.
''' </summary>
Public Class frmSelectProfileView

    Public Property SelectItem() As ceProfileView
        Get
            Return Me.CeProfileUserControl1.SelectedItem
        End Get
        Set(ByVal value As ceProfileView)
            Me.CeProfileUserControl1.SelectedItem = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ar As ArrayList = ceProfileView.Get_All_ProfileView
        Me.CeProfileUserControl1.ProfileViewCollection = ar


    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Setting DialogResult lets a ShowDialog caller tell OK from Cancel before it reads
        ' SelectItem.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
