' Collects drop-pipe settings (drop size, drop offset, a depth mode, depth and elevation) into
' fields that the caller reads through properties once the form hides. The constructor copies the
' field defaults into the text boxes and checks the radio button for _opt. The radio buttons'
' handlers and Load call EnableFields so that only the box the chosen mode needs can be edited. OK
' parses every needed box before storing anything and then sets DialogResult to OK, while Cancel
' leaves the fields untouched. Setting a property changes only its field, not the boxes.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Public Class frmDropPipe
    Private _dropSize As Double = 1
    Private _dropOffset As Double = 1
    ''' <summary>
    ''' _opt codes the depth mode: 0 specify depth, 1 match lowest, 2 elevation; EnableFields
    ''' numbers the same modes differently.
    ''' </summary>
    Private _opt As Integer = 1
    Private _depth As Double = 11
    Private _elevation As Double = 0
    Public Property dropSize() As Double
        Get
            Return _dropSize
        End Get
        Set(ByVal value As Double)
            _dropSize = value
        End Set
    End Property
    Public Property dropOffset() As Double
        Get
            Return _dropOffset
        End Get
        Set(ByVal value As Double)
            _dropOffset = value
        End Set
    End Property
    Public Property opt() As Integer
        Get
            Return _opt
        End Get
        Set(ByVal value As Integer)
            _opt = value
        End Set
    End Property
    Public Property depth() As Double
        Get
            Return _depth
        End Get
        Set(ByVal value As Double)
            _depth = value
        End Set
    End Property
    Public Property elevation() As Double
        Get
            Return _elevation
        End Get
        Set(ByVal value As Double)
            _elevation = value
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        txtDropSize.Text = _dropSize
        txtDropOffset.Text = _dropOffset
        txtElevation.Text = _elevation

        ' Field initializers have already run, so _opt is 1 here and Match Lowest is the button
        ' that gets checked.
        If _opt = 1 Then
            optMatchLowest.Checked = True
        ElseIf _opt = 0 Then
            optSpecifyDepth.Checked = True
        ElseIf _opt = 2 Then
            optElevation.Checked = True
        End If
        txtDepth.Text = _depth
    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If txtDropSize.Text.Length = 0 Then
            Util.MessageBoxError("Please enter DropSize")
            Exit Sub
        End If
        If txtDropOffset.Text.Length = 0 Then
            Util.MessageBoxError("Please enter DropOffset")
            Exit Sub
        End If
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
        ' Depth and elevation are parsed whatever the mode, but a failure only stops OK for the
        ' box the mode needs; e.g. Elevation chosen with depth "abc" and elevation "105.5" passes,
        ' stores 105.5 and keeps the old depth.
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
        ' If no option is checked, _opt keeps its previous value.
        If optSpecifyDepth.Checked = True Then
            _opt = 0
        ElseIf optMatchLowest.Checked = True Then
            _opt = 1
        ElseIf optElevation.Checked = True Then
            _opt = 2
        End If
        ' Both values are stored whichever option is chosen, when their box holds a number.
        If depthOk Then _depth = newDepth
        If elevationOk Then _elevation = newElevation
        ' Cancel sets no DialogResult, so a caller can test for OK to learn whether new values
        ' were stored.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' whichfield 0 disables both boxes (match lowest), 1 enables only depth, 2 only elevation, and
    ''' any other value changes nothing; unlike _opt, 0 here is not specify depth.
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
    Private Sub optSpecifyDepth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSpecifyDepth.CheckedChanged

        ' The Checked test skips the event raised when this button is unchecked, so only the newly
        ' checked button sets which boxes are enabled.
        If optSpecifyDepth.Checked = True Then
            EnableFields(1)
            Return
        End If
    End Sub
    Private Sub optElevation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optElevation.CheckedChanged
        If optElevation.Checked = True Then
            EnableFields(2)
            Return
        End If
    End Sub
    Private Sub optMatchLowest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMatchLowest.CheckedChanged
        If optMatchLowest.Checked = True Then
            EnableFields(0)
            Return
        End If
    End Sub


    ''' <summary>
    ''' Disables both boxes to match the Match Lowest option the constructor checks; Load runs once
    ''' per form instance, so a later showing keeps the boxes the last checked option enabled.
    ''' </summary>
    Private Sub frmDropPipe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableFields(0)
    End Sub
End Class
