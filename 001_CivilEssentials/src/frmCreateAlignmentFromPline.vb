''' <summary>
''' Dialog that collects a name, layer, style and label style, exposed as properties that read and
''' write the text boxes directly. The caller can preset or read the fields around the modal
''' session; OK returns only when all four are non-empty.
''' </summary>
Public Class frmCreateAlignmentFromPline

    ''' <summary>
    ''' Reads straight from the text box, so the value reflects whatever the user typed when read.
    ''' </summary>
    Public Property AlnName As String
        Get
            Return Me.txtAlnName.Text
        End Get
        Set(ByVal value As String)
            Me.txtAlnName.Text = value
        End Set
    End Property

    Public Property AlnLayer As String
        Get
            Return Me.txtAlnLayer.Text
        End Get
        Set(ByVal value As String)
            Me.txtAlnLayer.Text = value
        End Set
    End Property

    Public Property AlnStyle As String
        Get
            Return Me.txtAlnStyle.Text
        End Get
        Set(ByVal value As String)
            Me.txtAlnStyle.Text = value
        End Set
    End Property

    Public Property AlnLabelStyle As String
        Get
            Return Me.txtAlnLabelStyle.Text
        End Get
        Set(ByVal value As String)
            Me.txtAlnLabelStyle.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults are applied after InitializeComponent, since the controls exist only then.
    ''' </summary>
    Public Sub New()

        ' Este llamada es exigida por el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        txtAlnName.Text = "New Alignment"
        txtAlnLayer.Text = "0"
        txtAlnStyle.Text = "Standard"
        txtAlnLabelStyle.Text = "Standard"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Only zero length is rejected, so a field holding just spaces passes.
        If Me.txtAlnName.Text.Length = 0 Or Me.txtAlnLayer.Text.Length = 0 Or Me.txtAlnStyle.Text.Length = 0 Or Me.txtAlnLabelStyle.Text.Length = 0 Then
            Util.MessageBoxError("You must fill all the fields")
            Exit Sub
        End If

        ' Setting DialogResult closes a modal dialog and returns OK to ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Returns Cancel to ShowDialog without validating the fields.
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
