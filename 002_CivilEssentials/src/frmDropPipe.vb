''' <summary>
''' Edits the settings for a dropped pipe: a drop size, a drop offset and one of three ways to set
''' its level. The choice is stored in opt as 0 for a given depth, 1 for matching the lowest, and 2
''' for an elevation. The constructor writes the starting field values into the boxes, and the
''' option buttons enable only the box their choice uses. OK checks and parses the boxes before
''' copying them into the fields. A caller reads the public properties after the form is hidden, and
''' only the OK path sets DialogResult to OK and changes them.
''' </summary>
Public Class frmDropPipe

    Private _dropSize As Double = 1.0
    Private _dropOffset As Double = 1.0
    ''' <summary>
    ''' Selects how the level is set: 0 for a given depth, 1 for matching the lowest, 2 for an
    ''' elevation. Any other value leaves no option checked in the constructor.
    ''' </summary>
    Private _opt As Integer = 1
    Private _depth As Double = 11.0
    Private _elevation As Double = 0.0

    Public Property dropSize As Double
        Get
            Return _dropSize
        End Get
        Set(value As Double)
            _dropSize = value
        End Set
    End Property

    Public Property dropOffset As Double
        Get
            Return _dropOffset
        End Get
        Set(value As Double)
            _dropOffset = value
        End Set
    End Property

    Public Property opt As Integer
        Get
            Return _opt
        End Get
        Set(value As Integer)
            _opt = value
        End Set
    End Property

    Public Property depth As Double
        Get
            Return _depth
        End Get
        Set(value As Double)
            _depth = value
        End Set
    End Property

    Public Property elevation As Double
        Get
            Return _elevation
        End Get
        Set(value As Double)
            _elevation = value
        End Set
    End Property

    ''' <summary>
    ''' Runs after the field initializers, so the boxes show 1, 1, 0 and 11 with match lowest
    ''' checked. Values set later through the properties are not copied into the boxes. Checking the
    ''' option here already raises its CheckedChanged handler.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.txtDropSize.Text = _dropSize
        Me.txtDropOffset.Text = _dropOffset
        Me.txtElevation.Text = _elevation
        If _opt = 1 Then
            Me.optMatchLowest.Checked = True
        ElseIf _opt = 0 Then
            Me.optSpecifyDepth.Checked = True
        ElseIf _opt = 2 Then
            Me.optElevation.Checked = True
        End If
        Me.txtDepth.text = _depth

    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' Empty DropSize and DropOffset boxes are rejected first, and Depth only when its option
        ' is checked. An empty Elevation box instead fails the parse below; for example, choosing
        ' elevation with a blank box shows the number message.
        If Me.txtDropSize.Text.Length = 0 Then
            CivilEssentials.Util.MessageBoxError("Please enter DropSize")
        Else
            If Me.txtDropOffset.Text.Length = 0 Then
                CivilEssentials.Util.MessageBoxError("Please enter DropOffset")
            Else
                If Me.optSpecifyDepth.Checked = True And Me.txtDepth.Text.Length = 0 Then
                    CivilEssentials.Util.MessageBoxError("Please enter Depth")
                Else
                    ' Each value is parsed before any field is changed, so a box with text that
                    ' is not a number leaves the stored values as they were.
                    Dim newDropSize As Double
                    Dim newDropOffset As Double
                    Dim newDepth As Double
                    Dim newElevation As Double
                    If Not Double.TryParse(Me.txtDropSize.Text, newDropSize) Then
                        CivilEssentials.Util.MessageBoxError("Please enter a number for DropSize")
                        Exit Sub
                    End If
                    If Not Double.TryParse(Me.txtDropOffset.Text, newDropOffset) Then
                        CivilEssentials.Util.MessageBoxError("Please enter a number for DropOffset")
                        Exit Sub
                    End If
                    Dim depthOk As Boolean = Double.TryParse(Me.txtDepth.Text, newDepth)
                    Dim elevationOk As Boolean = Double.TryParse(Me.txtElevation.Text, newElevation)
                    If Me.optSpecifyDepth.Checked And Not depthOk Then
                        CivilEssentials.Util.MessageBoxError("Please enter a number for Depth")
                        Exit Sub
                    End If
                    If Me.optElevation.Checked And Not elevationOk Then
                        CivilEssentials.Util.MessageBoxError("Please enter a number for Elevation")
                        Exit Sub
                    End If
                    ' Reached only when every needed box parsed, so a failed OK leaves all fields
                    ' and opt unchanged and keeps the form open.
                    _dropSize = newDropSize
                    _dropOffset = newDropOffset
                    If Me.optSpecifyDepth.Checked = True Then
                        _opt = 0
                    ElseIf Me.optMatchLowest.Checked = True Then
                        _opt = 1
                    ElseIf Me.optElevation.Checked = True Then
                        _opt = 2
                    End If
                    ' Both are stored whichever option is checked, when their box holds a
                    ' number.
                    If depthOk Then _depth = newDepth
                    If elevationOk Then _elevation = newElevation
                    ' DialogResult OK lets the caller tell a confirmed edit from Cancel, which
                    ' only hides the form.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Hide()
                End If
            End If
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Its codes differ from opt. 0 disables both boxes (match lowest, opt 1), 1 enables only Depth
    ''' (opt 0), and 2 enables only Elevation (opt 2). Integer 0 and 1 convert to False and True.
    ''' </summary>
    Private Sub EnableFields(ByVal whichfield As Integer)
        If whichfield = 0 Then
            Me.txtDepth.Enabled = 0
            Me.txtElevation.Enabled = 0
        ElseIf whichfield = 1 Then
            Me.txtDepth.Enabled = 1
            Me.txtElevation.Enabled = 0
        ElseIf whichfield = 2 Then
            Me.txtDepth.Enabled = 0
            Me.txtElevation.Enabled = 1
        End If
    End Sub

    Private Sub optSpecifyDepth_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optSpecifyDepth.CheckedChanged
        If Me.optSpecifyDepth.Checked = True Then
            EnableFields(1)
        End If
    End Sub


    Private Sub optElevation_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optElevation.CheckedChanged
        If optElevation.Checked Then
            EnableFields(2)
        End If
    End Sub

    Private Sub optMatchLowest_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optMatchLowest.CheckedChanged
        If Me.optMatchLowest.Checked = True Then
            EnableFields(0)
        End If
    End Sub

    ''' <summary>
    ''' Disables both boxes on load, which matches the match lowest option that the constructor
    ''' checks from the starting opt of 1.
    ''' </summary>
    Private Sub frmDropPipe_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        EnableFields(0)
    End Sub

End Class
