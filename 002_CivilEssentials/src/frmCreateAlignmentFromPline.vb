''' <summary>
''' A dialog that collects the name, layer, style and label style for a new alignment. Each property
''' reads and writes its text box directly, and the constructor fills in default values. OK closes
''' the dialog with DialogResult.OK only when all four boxes are non-empty; otherwise it shows an
''' error and the dialog stays open.
''' </summary>
Public Class frmCreateAlignmentFromPline

    ''' <summary>
    ''' This property has no storage of its own, so callers read whatever the user last typed.
    ''' </summary>
    Public Property AlnName As String
        Get
            Return txtAlnName.Text
        End Get
        Set(value As String)
            txtAlnName.Text = value
        End Set
    End Property

    Public Property AlnLayer As String
        Get
            Return txtAlnLayer.Text
        End Get
        Set(value As String)
            txtAlnLayer.Text = value
        End Set
    End Property

    Public Property AlnStyle As String
        Get
            Return txtAlnStyle.Text
        End Get
        Set(value As String)
            txtAlnStyle.Text = value
        End Set
    End Property

    Public Property AlnLabelStyle As String
        Get
            Return txtAlnLabelStyle.Text
        End Get
        Set(value As String)
            txtAlnLabelStyle.Text = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtAlnName.Text = "New Alignment"
        ' These are the defaults shown until the caller or the user changes them.
        txtAlnLayer.Text = "0"
        txtAlnStyle.Text = "Standard"
        txtAlnLabelStyle.Text = "Standard"

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Or checks all four lengths every time; a TextBox's Text is an empty string when blank,
        ' never Nothing.
        If txtAlnName.Text.Length = 0 Or txtAlnLayer.Text.Length = 0 Or txtAlnStyle.Text.Length = 0 Or txtAlnLabelStyle.Text.Length = 0 Then
            Util.MessageBoxError("You must fill all the fields")
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' On a modally shown form, setting DialogResult closes it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
