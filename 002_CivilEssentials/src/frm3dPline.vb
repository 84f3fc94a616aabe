' A Windows Forms dialog that collects settings for a centerline and up to four lines on each
' side. Each line has a use flag, an offset, an elevation and a layer, and each side line also has
' a block-at-end flag. Callers set and read these values through properties that go straight to
' the controls, with text trimmed on read. Ticking a use checkbox enables that row's inputs, and
' the mirror button copies the left rows onto the right. Ok closes without asking; Cancel and
' every other close path go through a Yes/No prompt in the Closing handler. Option Strict Off lets
' the handlers late-bind sender.Name and sender.Checked.
Option Strict Off
Public Class frm3dPline
    ''' <summary>
    ''' Only Ok sets this, just before it calls Close. The Closing handler reads it and resets it to
    ''' False, so the next close attempt asks for confirmation again.
    ''' </summary>
    Private CloseIt As Boolean = False
    ''' <summary>
    ''' Set to 0 on Load and by Cancel, and to 1 by Ok. A title-bar close leaves whatever value it
    ''' already had.
    ''' </summary>
    Private InternalReturnCode As Int32

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An auto-property with no control behind it. Ok sets it to 1 and Cancel to 0. If the dialog
    ''' is closed from the title bar, it keeps the default 0 or whatever value the caller gave it.
    ''' </summary>
    Public Property ISGUTTER() As Int32
    ''' <summary>
    ''' Writing this property changes the checkbox, which raises ChkIfUsed_CheckedChanged. The
    ''' centerline offset, elevation and layer boxes are then enabled or disabled to match, so
    ''' setting the flag also sets the row's enabled state.
    ''' </summary>
    Public Property CLUse() As Boolean
        Get
            Return chkCL.Checked
        End Get
        Set(ByVal value As Boolean)
            chkCL.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Reading trims leading and trailing spaces, so "  5.0 " comes back as "5.0". Writing stores
    ''' the value unchanged, and the key filter does not apply to text set in code.
    ''' </summary>
    Public Property CLOffset() As String
        Get
            Return Trim(txtCLO.Text)
        End Get
        Set(ByVal value As String)
            txtCLO.Text = value
        End Set
    End Property
    Public Property CLElev() As String
        Get
            Return Trim(txtCLE.Text)
        End Get
        Set(ByVal value As String)
            txtCLE.Text = value
        End Set
    End Property
    Public Property CLLayer() As String
        Get
            Return Trim(txtCLL.Text)
        End Get
        Set(ByVal value As String)
            txtCLL.Text = value
        End Set
    End Property

    'Usage
    Public Property LeftUse1() As Boolean
        Get
            ' Like CLUse, each LeftUse and RightUse setter fires ChkIfUsed_CheckedChanged, but
            ' only when the value actually changes. Setting a flag to its current value leaves the
            ' row's enabled state as it is.
            Return chkL1.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL1.Checked = value
        End Set
    End Property
    Public Property LeftUse2() As Boolean
        Get
            Return chkL2.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL2.Checked = value
        End Set
    End Property
    Public Property LeftUse3() As Boolean
        Get
            Return chkL3.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL3.Checked = value
        End Set
    End Property
    Public Property LeftUse4() As Boolean
        Get
            Return chkL4.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL4.Checked = value
        End Set
    End Property
    Public Property RightUse1() As Boolean
        Get
            Return chkR1.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR1.Checked = value
        End Set
    End Property
    Public Property RightUse2() As Boolean
        Get
            Return chkR2.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR2.Checked = value
        End Set
    End Property
    Public Property RightUse3() As Boolean
        Get
            Return chkR3.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR3.Checked = value
        End Set
    End Property
    Public Property RightUse4() As Boolean
        Get
            Return chkR4.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR4.Checked = value
        End Set
    End Property

    'offsets
    Public Property LeftOffset1() As String
        Get
            Return Trim(txtL1O.Text)
        End Get
        Set(ByVal value As String)
            txtL1O.Text = value
        End Set
    End Property
    Public Property LeftOffset2() As String
        Get
            Return Trim(txtL2O.Text)
        End Get
        Set(ByVal value As String)
            txtL2O.Text = value
        End Set
    End Property
    Public Property LeftOffset3() As String
        Get
            Return Trim(txtL3O.Text)
        End Get
        Set(ByVal value As String)
            txtL3O.Text = value
        End Set
    End Property
    Public Property LeftOffset4() As String
        Get
            Return Trim(txtL4O.Text)
        End Get
        Set(ByVal value As String)
            txtL4O.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Right offsets are stored exactly as typed, with no sign applied. The mirror button copies
    ''' left offsets here unchanged, so any difference between sides has to come from the code that
    ''' reads these properties.
    ''' </summary>
    Public Property RightOffset1() As String
        Get
            Return Trim(txtR1O.Text)
        End Get
        Set(ByVal value As String)
            txtR1O.Text = value
        End Set
    End Property
    Public Property RightOffset2() As String
        Get
            Return Trim(txtR2O.Text)
        End Get
        Set(ByVal value As String)
            txtR2O.Text = value
        End Set
    End Property
    Public Property RightOffset3() As String
        Get
            Return Trim(txtR3O.Text)
        End Get
        Set(ByVal value As String)
            txtR3O.Text = value
        End Set
    End Property
    Public Property RightOffset4() As String
        Get
            Return Trim(txtR4O.Text)
        End Get
        Set(ByVal value As String)
            txtR4O.Text = value
        End Set
    End Property

    'elevations
    Public Property LeftElev1() As String
        Get
            Return Trim(txtL1E.Text)
        End Get
        Set(ByVal value As String)
            txtL1E.Text = value
        End Set
    End Property
    Public Property LeftElev2() As String
        Get
            Return Trim(txtL2E.Text)
        End Get
        Set(ByVal value As String)
            txtL2E.Text = value
        End Set
    End Property
    Public Property LeftElev3() As String
        Get
            Return Trim(txtL3E.Text)
        End Get
        Set(ByVal value As String)
            txtL3E.Text = value
        End Set
    End Property
    Public Property LeftElev4() As String
        Get
            Return Trim(txtL4E.Text)
        End Get
        Set(ByVal value As String)
            txtL4E.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Right elevations accept a minus sign because their text boxes are filtered with
    ''' DecimalWithNeg, unlike the offset boxes.
    ''' </summary>
    Public Property RightElev1() As String
        Get
            Return Trim(txtR1E.Text)
        End Get
        Set(ByVal value As String)
            txtR1E.Text = value
        End Set
    End Property
    Public Property RightElev2() As String
        Get
            Return Trim(txtR2E.Text)
        End Get
        Set(ByVal value As String)
            txtR2E.Text = value
        End Set
    End Property
    Public Property RightElev3() As String
        Get
            Return Trim(txtR3E.Text)
        End Get
        Set(ByVal value As String)
            txtR3E.Text = value
        End Set
    End Property
    Public Property RightElev4() As String
        Get
            Return Trim(txtR4E.Text)
        End Get
        Set(ByVal value As String)
            txtR4E.Text = value
        End Set
    End Property

    'layers
    Public Property LeftLayer1() As String
        Get
            Return Trim(txtL1L.Text)
        End Get
        Set(ByVal value As String)
            txtL1L.Text = value
        End Set
    End Property
    Public Property LeftLayer2() As String
        Get
            Return Trim(txtL2L.Text)
        End Get
        Set(ByVal value As String)
            txtL2L.Text = value
        End Set
    End Property
    Public Property LeftLayer3() As String
        Get
            Return Trim(txtL3L.Text)
        End Get
        Set(ByVal value As String)
            txtL3L.Text = value
        End Set
    End Property
    Public Property LeftLayer4() As String
        Get
            Return Trim(txtL4L.Text)
        End Get
        Set(ByVal value As String)
            txtL4L.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Layer boxes get no per-box key filter. Only the form-level KeyPress handler can restrict
    ''' what is typed into them.
    ''' </summary>
    Public Property RightLayer1() As String
        Get
            Return Trim(txtR1L.Text)
        End Get
        Set(ByVal value As String)
            txtR1L.Text = value
        End Set
    End Property
    Public Property RightLayer2() As String
        Get
            Return Trim(txtR2L.Text)
        End Get
        Set(ByVal value As String)
            txtR2L.Text = value
        End Set
    End Property
    Public Property RightLayer3() As String
        Get
            Return Trim(txtR3L.Text)
        End Get
        Set(ByVal value As String)
            txtR3L.Text = value
        End Set
    End Property
    Public Property RightLayer4() As String
        Get
            Return Trim(txtR4L.Text)
        End Get
        Set(ByVal value As String)
            txtR4L.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Each block-at-end checkbox is enabled only while its row's use checkbox is ticked. Reading
    ''' the property still returns its Checked state when it is disabled.
    ''' </summary>
    Public Property LeftBlkAtEnd1() As Boolean
        Get
            Return chkL1B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL1B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd2() As Boolean
        Get
            Return chkL2B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL2B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd3() As Boolean
        Get
            Return chkL3B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL3B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd4() As Boolean
        Get
            Return chkL4B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkL4B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd1() As Boolean
        Get
            Return chkR1B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR1B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd2() As Boolean
        Get
            Return chkR2B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR2B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd3() As Boolean
        Get
            Return chkR3B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR3B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd4() As Boolean
        Get
            Return chkR4B.Checked
        End Get
        Set(ByVal value As Boolean)
            chkR4B.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Characters in the Case list (space, ", *, comma, /, :, ;, &lt;, =, &gt;, ?, \, ` and |) fall
    ''' through the empty arms to e.Handled = True and are discarded. Any other character hits Case
    ''' Else and exits, so the keystroke is kept. A form's own KeyPress sees keys typed into its
    ''' child controls only when KeyPreview is enabled.
    ''' </summary>
    Private Sub frm3dCurb_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim chrPressed As Integer = Asc(e.KeyChar)
        Select Case chrPressed
            Case 32
            Case 34
            Case 42
            Case 44
            Case 47
            Case 58
            Case 59
            Case 60
            Case 61
            Case 62
            Case 63
            Case 92
            Case 96
            Case 124
            Case Else
                Exit Sub
        End Select
        ' Supress invalid text
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Puts the caret at the end of the centerline offset text, so a value preset by the caller can
    ''' be extended rather than overwritten.
    ''' </summary>
    Private Sub frm3dCurb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InternalReturnCode = 0
        txtCLO.Focus()
        txtCLO.SelectionStart = txtCLO.TextLength
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Ok and Cancel both call Close; Ok sets CloseIt first so it skips the Closing prompt.
        ISGUTTER = 1

        InternalReturnCode = 1
        ' The order matters: Close raises Closing before it returns, so CloseIt must already be
        ' True or Ok would show the prompt too.
        CloseIt = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' ISGUTTER and InternalReturnCode are set to 0 before the prompt appears. If the user answers
    ''' No and stays in the dialog, they remain 0 until Ok is pressed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ISGUTTER = 0

        InternalReturnCode = 0
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs for every close path, including Ok, Cancel and the title-bar button. Only a close that
    ''' Ok starts skips the question.
    ''' </summary>
    Private Sub FormIs_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If CloseIt = True Then
            ' Resetting here means a dialog instance that is shown again prompts on its next
            ' non-Ok close.
            CloseIt = False
            'let form close
        Else
            Dim msgtext As String = "Exit without saving changes?"
            Dim msgstyle As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
            Dim msgtitle As String = "Civil Essentials - Confirm"
            ' MsgBox shows the prompt modally and blocks here until the user answers Yes or No.
            Dim UserResponse As MsgBoxResult = MsgBox(msgtext, msgstyle, msgtitle)
            If UserResponse = MsgBoxResult.No Then
                'don't let form close
                msgtext = Nothing    ' Final Cleanup
                msgtitle = Nothing    ' Final Cleanup
                msgstyle = Nothing    ' Final Cleanup
                UserResponse = Nothing    ' Final Cleanup
                txtCLO.Focus()
                txtCLO.SelectionStart = txtCLO.TextLength
                ' Cancelling stops the close, and the caret goes back to the end of the centerline
                ' offset box, as on Load.
                e.Cancel = True
            Else
                'let form close
            End If
            ' These assignments run after both answers, including after the No branch has already
            ' cleared the same variables.
            msgtext = Nothing    ' Final Cleanup
            msgtitle = Nothing    ' Final Cleanup
            msgstyle = Nothing    ' Final Cleanup
            UserResponse = Nothing    ' Final Cleanup
        End If
    End Sub
    ''' <summary>
    ''' The centerline elevation box is wired to DecimalOnly along with the offset boxes. The side
    ''' elevation boxes use DecimalWithNeg instead.
    ''' </summary>
    Private Sub txtOFFSETS_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtR1O.KeyPress, txtR2O.KeyPress, txtR3O.KeyPress, txtR4O.KeyPress, txtL1O.KeyPress, txtL2O.KeyPress, txtL3O.KeyPress, txtL4O.KeyPress, txtCLO.KeyPress, txtCLE.KeyPress
        DecimalOnly(sender, e)
    End Sub
    Private Sub txtELEVS_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtR1E.KeyPress, txtR2E.KeyPress, txtR3E.KeyPress, txtR4E.KeyPress, txtL1E.KeyPress, txtL2E.KeyPress, txtL3E.KeyPress, txtL4E.KeyPress
        DecimalWithNeg(sender, e)
    End Sub
    ''' <summary>
    ''' Both buttons share this handler. Only a sender named exactly "cmdAll" selects True, and any
    ''' other sender, including cmdUnAll, clears the flags. The block-at-end checkboxes are left
    ''' alone.
    ''' </summary>
    Private Sub cmdAll_Click(sender As System.Object, e As System.EventArgs) Handles cmdAll.Click, cmdUnAll.Click
        Dim CK As Boolean
        If sender.name = "cmdAll" Then
            CK = True
        Else
            CK = False
        End If
        ' Each assignment that changes a checkbox raises ChkIfUsed_CheckedChanged, so rows are
        ' enabled or disabled one by one as these lines run.
        chkL1.Checked = CK
        chkL2.Checked = CK
        chkL3.Checked = CK
        chkL4.Checked = CK
        chkCL.Checked = CK
        chkR1.Checked = CK
        chkR2.Checked = CK
        chkR3.Checked = CK
        chkR4.Checked = CK
        CK = Nothing    ' Final Cleanup
    End Sub
    ''' <summary>
    ''' Dispatch depends on the checkbox's Name string, so renaming a control means changing its
    ''' Case label too. An unmatched name falls out of the Select and changes nothing.
    ''' </summary>
    Private Sub ChkIfUsed_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkL1.CheckedChanged, chkL2.CheckedChanged, chkL3.CheckedChanged, chkL4.CheckedChanged, chkCL.CheckedChanged, chkR1.CheckedChanged, chkR2.CheckedChanged, chkR3.CheckedChanged, chkR4.CheckedChanged
        Dim CK As Boolean = sender.Checked
        Select Case sender.Name.ToString

            Case "chkL1"
                txtL1O.Enabled = CK
                txtL1E.Enabled = CK
                txtL1L.Enabled = CK
                chkL1B.Enabled = CK
                ' Only rows 1 and 2 on each side have a pick button to toggle; rows 3 and 4 do
                ' not.
                gbnPickL.Enabled = CK
            Case "chkL2"
                txtL2O.Enabled = CK
                txtL2E.Enabled = CK
                txtL2L.Enabled = CK
                chkL2B.Enabled = CK
                gbnPickL2.Enabled = CK
            Case "chkL3"
                txtL3O.Enabled = CK
                txtL3E.Enabled = CK
                txtL3L.Enabled = CK
                chkL3B.Enabled = CK
            Case "chkL4"
                txtL4O.Enabled = CK
                txtL4E.Enabled = CK
                txtL4L.Enabled = CK
                chkL4B.Enabled = CK
            ' The centerline row has no block-at-end checkbox or pick button, so only its three
            ' text boxes are toggled.
            Case "chkCL"
                txtCLO.Enabled = CK
                txtCLE.Enabled = CK
                txtCLL.Enabled = CK
            Case "chkR1"
                txtR1O.Enabled = CK
                txtR1E.Enabled = CK
                txtR1L.Enabled = CK
                chkR1B.Enabled = CK
                gbnPickR.Enabled = CK
            Case "chkR2"
                txtR2O.Enabled = CK
                txtR2E.Enabled = CK
                txtR2L.Enabled = CK
                chkR2B.Enabled = CK
                gbnPickR2.Enabled = CK
            Case "chkR3"
                txtR3O.Enabled = CK
                txtR3E.Enabled = CK
                txtR3L.Enabled = CK
                chkR3B.Enabled = CK
            Case "chkR4"
                txtR4O.Enabled = CK
                txtR4E.Enabled = CK
                txtR4L.Enabled = CK
                chkR4B.Enabled = CK

        End Select
        CK = Nothing    ' Final Cleanup
    End Sub
    ''' <summary>
    ''' Copies the left side onto the right, overwriting whatever the right rows held. The
    ''' centerline is not touched, and text is copied trimmed but otherwise unchanged. For example,
    ''' L1 offset " 12.5" becomes R1 offset "12.5".
    ''' </summary>
    Private Sub cmdMirror_Click(sender As System.Object, e As System.EventArgs) Handles cmdMirror.Click
        txtR1O.Text = Trim(txtL1O.Text)
        txtR2O.Text = Trim(txtL2O.Text)
        txtR3O.Text = Trim(txtL3O.Text)
        txtR4O.Text = Trim(txtL4O.Text)

        txtR1E.Text = Trim(txtL1E.Text)
        txtR2E.Text = Trim(txtL2E.Text)
        txtR3E.Text = Trim(txtL3E.Text)
        txtR4E.Text = Trim(txtL4E.Text)

        txtR1L.Text = Trim(txtL1L.Text)
        txtR2L.Text = Trim(txtL2L.Text)
        txtR3L.Text = Trim(txtL3L.Text)
        txtR4L.Text = Trim(txtL4L.Text)

        ' Copying the use flags raises CheckedChanged on each right checkbox that changes value,
        ' so the right rows end up enabled or disabled the same way as the left.
        chkR1.Checked = chkL1.Checked
        chkR2.Checked = chkL2.Checked
        chkR3.Checked = chkL3.Checked
        chkR4.Checked = chkL4.Checked

        ' Block-at-end flags are copied even for rows whose use flag is off. Their controls stay
        ' disabled, but the properties still report the copied values.
        chkR1B.Checked = chkL1B.Checked
        chkR2B.Checked = chkL2B.Checked
        chkR3B.Checked = chkL3B.Checked
        chkR4B.Checked = chkL4B.Checked
    End Sub
End Class
