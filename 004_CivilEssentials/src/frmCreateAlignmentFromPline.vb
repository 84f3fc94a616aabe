''' <summary>
''' Dialog that collects a name, layer, style and label style for a new alignment. Each property
''' reads and writes its text box directly, so values set before showing become the starting text
''' and values read afterwards are what the user left. The constructor fills defaults. OK sets
''' DialogResult.OK only when all four fields are non-empty; otherwise it shows an error and leaves
''' DialogResult unset. Cancel sets Cancel.
''' </summary>
Public Class frmCreateAlignmentFromPline
    Public Property AlnName As String
        Get
            Return txtAlnName.Text
        End Get
        Set
            txtAlnName.Text = Value
        End Set
    End Property

    Public Property AlnLayer As String
        Get
            Return txtAlnLayer.Text
        End Get
        Set
            txtAlnLayer.Text = Value
        End Set
    End Property

    Public Property AlnStyle As String
        Get
            Return txtAlnStyle.Text
        End Get
        Set
            txtAlnStyle.Text = Value
        End Set
    End Property

    Public Property AlnLabelStyle As String
        Get
            Return txtAlnLabelStyle.Text
        End Get
        Set
            txtAlnLabelStyle.Text = Value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        txtAlnName.Text = "New Alignment"
        txtAlnLayer.Text = "0"
        txtAlnStyle.Text = "Standard"
        txtAlnLabelStyle.Text = "Standard"
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If txtAlnName.Text.Length = 0 Or txtAlnLayer.Text.Length = 0 _
           Or txtAlnStyle.Text.Length = 0 Or txtAlnLabelStyle.Text.Length = 0 Then
            Util.MessageBoxError("You must fill all the fields")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
