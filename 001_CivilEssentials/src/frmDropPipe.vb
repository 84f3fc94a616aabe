''' <summary>
''' Dialog that collects the settings for a pipe drop: a drop size, a drop offset, and one of three
''' modes (match lowest, a given depth, or a given elevation). The constructor copies the private
''' fields into the controls, the option buttons enable only the box their mode uses, and OK checks
''' and parses the boxes before writing the fields back. The form hides rather than closes, so a
''' caller can read the properties once the dialog is gone.
''' </summary>
Public Class frmDropPipe

    Private _dropSize As Double = 1
    Private _dropOffset As Double = 1
    ''' <summary>
    ''' Mode code: 0 is specify depth, 1 is match lowest, 2 is elevation; any other value leaves the
    ''' constructor checking no option.
    ''' </summary>
    Private _opt As Integer = 1
    Private _depth As Double = 11
    Private _elevation As Double = 0

    Public Property dropSize() As Double
        Get
            dropSize = _dropSize
        End Get
        Set(ByVal value As Double)
            _dropSize = value
        End Set
    End Property

    Public Property dropOffset() As Double
        Get
            dropOffset = _dropOffset
        End Get
        Set(ByVal value As Double)
            _dropOffset = value
        End Set
    End Property

    Public Property opt() As Integer
        Get
            opt = _opt
        End Get
        Set(ByVal value As Integer)
            _opt = value
        End Set
    End Property

    Public Property depth() As Double
        Get
            depth = _depth
        End Get
        Set(ByVal value As Double)
            _depth = value
        End Set
    End Property

    Public Property elevation() As Double
        Get
            elevation = _elevation
        End Get
        Set(ByVal value As Double)
            _elevation = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Runs inside New, before any property setter can be called, so the boxes show the field
        ' initializers; each Double is converted to text implicitly.
        txtDropSize.Text = _dropSize
        txtDropOffset.Text = _dropOffset
        txtElevation.Text = _elevation
        If _opt = 1 Then
            optMatchLowest.Checked = True
        ElseIf _opt = 0 Then
            optSpecifyDepth.Checked = True
        ElseIf _opt = 2 Then
            optElevation.Checked = True
        End If
        txtDepth.Text = _depth
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If txtDropSize.Text.Length = 0 Then
            Util.MessageBoxError("Please enter DropSize")
            Exit Sub
        End If
        If txtDropOffset.Text.Length = 0 Then
            Util.MessageBoxError("Please enter DropOffset")
            Exit Sub
        End If
        ' Depth and elevation are required only for the mode that uses them; And evaluates both
        ' sides, which does no harm here.
        If optSpecifyDepth.Checked And txtDepth.Text.Length = 0 Then
            Util.MessageBoxError("Please enter Depth")
            Exit Sub
        End If
        If optElevation.Checked And txtElevation.Text.Length = 0 Then
            Util.MessageBoxError("Please enter Elevation")
            Exit Sub
        End If
        ' Each value is parsed before any field is changed, so a box with text that is not a
        ' number leaves the stored values as they were.
        Dim newDropSize As Double
        Dim newDropOffset As Double
        Dim newDepth As Double
        Dim newElevation As Double
        If Not Double.TryParse(txtDropSize.Text, newDropSize) Then
            Util.MessageBoxError("Please enter a number for DropSize")
            Exit Sub
        End If
        If Not Double.TryParse(txtDropOffset.Text, newDropOffset) Then
            Util.MessageBoxError("Please enter a number for DropOffset")
            Exit Sub
        End If
        ' Both optional boxes are parsed whatever the mode, so their results can be stored below;
        ' a failed parse stops OK only when that box's mode is chosen.
        Dim depthOk As Boolean = Double.TryParse(txtDepth.Text, newDepth)
        Dim elevationOk As Boolean = Double.TryParse(txtElevation.Text, newElevation)
        If optSpecifyDepth.Checked And Not depthOk Then
            Util.MessageBoxError("Please enter a number for Depth")
            Exit Sub
        End If
        If optElevation.Checked And Not elevationOk Then
            Util.MessageBoxError("Please enter a number for Elevation")
            Exit Sub
        End If
        _dropSize = newDropSize
        _dropOffset = newDropOffset
        ' Turns the checked button back into the same mode code that New reads.
        If optSpecifyDepth.Checked = True Then
            _opt = 0
        ElseIf optMatchLowest.Checked = True Then
            _opt = 1
        ElseIf optElevation.Checked = True Then
            _opt = 2
        End If
        ' Depth and elevation are stored whenever their box holds a number, even when another option is
        ' chosen.
        If depthOk Then _depth = newDepth
        If elevationOk Then _elevation = newElevation
        Me.DialogResult = DialogResult.OK
        ' Hide keeps the instance and its fields alive for the caller to read after the dialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' No field is written, so the caller still sees the values from before the dialog opened.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' whichfield numbers differ from the mode code: 0 disables both boxes (match lowest), 1
    ''' enables depth only, 2 enables elevation only; for example checking optSpecifyDepth, mode 0,
    ''' calls EnableFields(1).
    ''' </summary>
    Private Sub EnableFields(ByVal whichfield As Integer)
        If whichfield = 0 Then
            txtDepth.Enabled = False
            txtElevation.Enabled = False
        ElseIf whichfield = 1 Then
            txtDepth.Enabled = True
            txtElevation.Enabled = False
        ElseIf whichfield = 2 Then
            txtDepth.Enabled = False
            txtElevation.Enabled = True
        End If
    End Sub

    Private Sub optSpecifyDepth_CheckedChanged(sender As Object, e As EventArgs) Handles optSpecifyDepth.CheckedChanged
        ' CheckedChanged also fires on the button being cleared, so only the newly checked button
        ' acts.
        If optSpecifyDepth.Checked Then EnableFields(1)
    End Sub

    Private Sub optElevation_CheckedChanged(sender As Object, e As EventArgs) Handles optElevation.CheckedChanged
        If optElevation.Checked Then EnableFields(2)
    End Sub

    Private Sub optMatchLowest_CheckedChanged(sender As Object, e As EventArgs) Handles optMatchLowest.CheckedChanged
        If optMatchLowest.Checked Then EnableFields(0)
    End Sub

    Private Sub frmDropPipe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts with both boxes disabled, which fits the match-lowest option that New checks by
        ' default.
        EnableFields(0)
    End Sub
End Class
