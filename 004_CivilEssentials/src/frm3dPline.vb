' Dialog that collects settings for a centreline row and four left and four right rows. Each row
' has a use checkbox, an offset, an elevation and a layer, and each side row also has a
' block-at-end checkbox. The caller sets the public properties before showing the form and reads
' them back afterwards. Every property except ISGUTTER reads or writes a control directly. Ok sets
' ISGUTTER to 1 and closes without asking, while Cancel and any other close go through a
' confirmation that can keep the form open. Option Compare Text makes the string comparisons on
' control names below case-insensitive.
Option Compare Text
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class frm3dPline

    ''' <summary>
    ''' Only Ok sets this, so the next Closing pass skips the confirmation. The Closing handler
    ''' clears it again, so one setting covers one close.
    ''' </summary>
    Private CloseIt As Boolean = False
    ''' <summary>
    ''' Result code: 0 on load and on Cancel, 1 on Ok. It is private, so callers learn the outcome
    ''' from ISGUTTER instead.
    ''' </summary>
    Private InternalReturnCode As Integer

    ''' <summary>
    ''' Plain auto-property and the only public value not backed by a control. Ok sets 1 and Cancel
    ''' sets 0. Closing by the title bar or any other route leaves the value it held before, so a
    ''' caller that needs a definite answer sets it before showing the form.
    ''' </summary>
    Public Property ISGUTTER As Integer
    ''' <summary>
    ''' Each row property maps to one control. Checkbox properties pass Checked straight through.
    ''' Text properties return the trimmed text but store the value as given, so writing " abc " and
    ''' reading it back gives "abc". Setting a use flag here also fires CheckedChanged, which
    ''' enables or disables that row.
    ''' </summary>
    Public Property CLUse As Boolean
        Get
            Return chkCL.Checked
        End Get
        Set(value As Boolean)
            chkCL.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets and elevations are returned as text, not numbers. An empty box gives an empty
    ''' string, and parsing is left to the caller.
    ''' </summary>
    Public Property CLOffset As String
        Get
            Return Trim(txtCLO.Text)
        End Get
        Set(value As String)
            txtCLO.Text = value
        End Set
    End Property
    Public Property CLElev As String
        Get
            Return Trim(txtCLE.Text)
        End Get
        Set(value As String)
            txtCLE.Text = value
        End Set
    End Property
    Public Property CLLayer As String
        Get
            Return Trim(txtCLL.Text)
        End Get
        Set(value As String)
            txtCLL.Text = value
        End Set
    End Property
    Public Property LeftUse1 As Boolean
        Get
            Return chkL1.Checked
        End Get
        Set(value As Boolean)
            chkL1.Checked = value
        End Set
    End Property
    Public Property LeftUse2 As Boolean
        Get
            Return chkL2.Checked
        End Get
        Set(value As Boolean)
            chkL2.Checked = value
        End Set
    End Property
    Public Property LeftUse3 As Boolean
        Get
            Return chkL3.Checked
        End Get
        Set(value As Boolean)
            chkL3.Checked = value
        End Set
    End Property
    Public Property LeftUse4 As Boolean
        Get
            Return chkL4.Checked
        End Get
        Set(value As Boolean)
            chkL4.Checked = value
        End Set
    End Property
    Public Property RightUse1 As Boolean
        Get
            Return chkR1.Checked
        End Get
        Set(value As Boolean)
            chkR1.Checked = value
        End Set
    End Property
    Public Property RightUse2 As Boolean
        Get
            Return chkR2.Checked
        End Get
        Set(value As Boolean)
            chkR2.Checked = value
        End Set
    End Property
    Public Property RightUse3 As Boolean
        Get
            Return chkR3.Checked
        End Get
        Set(value As Boolean)
            chkR3.Checked = value
        End Set
    End Property
    Public Property RightUse4 As Boolean
        Get
            Return chkR4.Checked
        End Get
        Set(value As Boolean)
            chkR4.Checked = value
        End Set
    End Property

    Public Property LeftOffset1 As String
        Get
            Return Trim(txtL1O.Text)
        End Get
        Set(value As String)
            txtL1O.Text = value
        End Set
    End Property
    Public Property LeftOffset2 As String
        Get
            Return Trim(txtL2O.Text)
        End Get
        Set(value As String)
            txtL2O.Text = value
        End Set
    End Property
    Public Property LeftOffset3 As String
        Get
            Return Trim(txtL3O.Text)
        End Get
        Set(value As String)
            txtL3O.Text = value
        End Set
    End Property
    Public Property LeftOffset4 As String
        Get
            Return Trim(txtL4O.Text)
        End Get
        Set(value As String)
            txtL4O.Text = value
        End Set
    End Property

    Public Property RightOffset1 As String
        Get
            Return Trim(txtR1O.Text)
        End Get
        Set(value As String)
            txtR1O.Text = value
        End Set
    End Property
    Public Property RightOffset2 As String
        Get
            Return Trim(txtR2O.Text)
        End Get
        Set(value As String)
            txtR2O.Text = value
        End Set
    End Property
    Public Property RightOffset3 As String
        Get
            Return Trim(txtR3O.Text)
        End Get
        Set(value As String)
            txtR3O.Text = value
        End Set
    End Property
    Public Property RightOffset4 As String
        Get
            Return Trim(txtR4O.Text)
        End Get
        Set(value As String)
            txtR4O.Text = value
        End Set
    End Property


    Public Property LeftElev1 As String
        Get
            Return Trim(txtL1E.Text)
        End Get
        Set(value As String)
            txtL1E.Text = value
        End Set
    End Property
    Public Property LeftElev2 As String
        Get
            Return Trim(txtL2E.Text)
        End Get
        Set(value As String)
            txtL2E.Text = value
        End Set
    End Property
    Public Property LeftElev3 As String
        Get
            Return Trim(txtL3E.Text)
        End Get
        Set(value As String)
            txtL3E.Text = value
        End Set
    End Property
    Public Property LeftElev4 As String
        Get
            Return Trim(txtL4E.Text)
        End Get
        Set(value As String)
            txtL4E.Text = value
        End Set
    End Property

    Public Property RightElev1 As String
        Get
            Return Trim(txtR1E.Text)
        End Get
        Set(value As String)
            txtR1E.Text = value
        End Set
    End Property
    Public Property RightElev2 As String
        Get
            Return Trim(txtR2E.Text)
        End Get
        Set(value As String)
            txtR2E.Text = value
        End Set
    End Property
    Public Property RightElev3 As String
        Get
            Return Trim(txtR3E.Text)
        End Get
        Set(value As String)
            txtR3E.Text = value
        End Set
    End Property
    Public Property RightElev4 As String
        Get
            Return Trim(txtR4E.Text)
        End Get
        Set(value As String)
            txtR4E.Text = value
        End Set
    End Property


    Public Property LeftLayer1 As String
        Get
            Return Trim(txtL1L.Text)
        End Get
        Set(value As String)
            txtL1L.Text = value
        End Set
    End Property

    Public Property LeftLayer2 As String
        Get
            Return Trim(txtL2L.Text)
        End Get
        Set(value As String)
            txtL2L.Text = value
        End Set
    End Property
    Public Property LeftLayer3 As String
        Get
            Return Trim(txtL3L.Text)
        End Get
        Set(value As String)
            txtL3L.Text = value
        End Set
    End Property
    Public Property LeftLayer4 As String
        Get
            Return Trim(txtL4L.Text)
        End Get
        Set(value As String)
            txtL4L.Text = value
        End Set
    End Property

    Public Property RightLayer1 As String
        Get
            Return Trim(txtR1L.Text)
        End Get
        Set(value As String)
            txtR1L.Text = value
        End Set
    End Property
    Public Property RightLayer2 As String
        Get
            Return Trim(txtR2L.Text)
        End Get
        Set(value As String)
            txtR2L.Text = value
        End Set
    End Property
    Public Property RightLayer3 As String
        Get
            Return Trim(txtR3L.Text)
        End Get
        Set(value As String)
            txtR3L.Text = value
        End Set
    End Property
    Public Property RightLayer4 As String
        Get
            Return Trim(txtR4L.Text)
        End Get
        Set(value As String)
            txtR4L.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Block-at-end flags exist only for side rows; the centreline row has none. cmdMirror copies
    ''' these flags from left to right.
    ''' </summary>
    Public Property LeftBlkAtEnd1 As Boolean
        Get
            Return chkL1B.Checked
        End Get
        Set(value As Boolean)
            chkL1B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd2 As Boolean
        Get
            Return chkL2B.Checked
        End Get
        Set(value As Boolean)
            chkL2B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd3 As Boolean
        Get
            Return chkL3B.Checked
        End Get
        Set(value As Boolean)
            chkL3B.Checked = value
        End Set
    End Property
    Public Property LeftBlkAtEnd4 As Boolean
        Get
            Return chkL4B.Checked
        End Get
        Set(value As Boolean)
            chkL4B.Checked = value
        End Set
    End Property


    Public Property RightBlkAtEnd1 As Boolean
        Get
            Return chkR1B.Checked
        End Get
        Set(value As Boolean)
            chkR1B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd2 As Boolean
        Get
            Return chkR2B.Checked
        End Get
        Set(value As Boolean)
            chkR2B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd3 As Boolean
        Get
            Return chkR3B.Checked
        End Get
        Set(value As Boolean)
            chkR3B.Checked = value
        End Set
    End Property
    Public Property RightBlkAtEnd4 As Boolean
        Get
            Return chkR4B.Checked
        End Get
        Set(value As Boolean)
            chkR4B.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Form-level key filter: a matching character is marked handled and discarded. Rejected are
    ''' space, double quote, asterisk, comma, slash, backslash, backtick and pipe, plus 58 to 63,
    ''' which is colon through question mark. Digits, letters, minus and period pass. For example,
    ''' typing ? (63) is dropped, while typing 5 (53) falls to Case Else.
    ''' </summary>
    Private Sub frm3dCurb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim Ch As Integer
        Ch = Asc(e.KeyChar)
        Select Case Ch
            Case 32, 34, 42, 44, 47, 92, 96, 124
                e.Handled = True
            Case 58 To 63
                e.Handled = True
            Case Else
                'do nothing
        End Select

    End Sub
    ''' <summary>
    ''' Resets the result code and places the caret after any text the caller preloaded into the
    ''' centreline offset box, so typing appends rather than replaces.
    ''' </summary>
    Private Sub frm3dCurb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InternalReturnCode = 0
        txtCLO.Focus()
        txtCLO.SelectionStart = txtCLO.TextLength

    End Sub
    
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        ' The caller reads ISGUTTER to learn which button was pressed. CloseIt skips the exit
        ' prompt, as Ok keeps the changes.
        ISGUTTER = 1
        InternalReturnCode = 1
        CloseIt = True
        Close()

    End Sub
    ''' <summary>
    ''' Cancel does not set CloseIt, so the Close below runs the Closing prompt. Answering No there
    ''' keeps the form open with ISGUTTER already 0.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ISGUTTER = 0
        InternalReturnCode = 0
        Close()

    End Sub
    ''' <summary>
    ''' Every close passes through here. After Ok, the flag is consumed and reset, so a later close
    ''' asks again. Otherwise the user must confirm: Yes lets the close proceed, while No cancels it
    ''' and returns focus to the centreline offset box.
    ''' </summary>
    Private Sub FormIs_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        If CloseIt = True Then
            CloseIt = False
        Else
            Dim MsgText As String
            Dim MsgFormat As MsgBoxStyle
            Dim MsgTitle As String

            Dim MsgRetc As MsgBoxResult


            MsgText = "Exit without saving changes?"

            MsgFormat = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
            MsgTitle = "Civil Essentials - Confirm"

            MsgRetc = MsgBox(MsgText, MsgFormat, MsgTitle)

            Select Case MsgRetc

                Case MsgBoxResult.No
                    MsgFormat = MsgBoxStyle.OkOnly
                    MsgTitle = Nothing
                   
                    txtCLO.Focus()
                    txtCLO.SelectionStart = txtCLO.TextLength
                    ' Cancelling the close keeps the form and all entered values on screen.
                    e.Cancel = True
            End Select
            MsgTitle = Nothing
            MsgFormat = MsgBoxStyle.OkOnly

        End If
    End Sub

    ''' <summary>
    ''' The offset boxes and the centreline elevation share DecimalOnly, while side elevations use
    ''' DecimalWithNeg below. So the centreline elevation is filtered the same way as the offsets,
    ''' not like the other elevations.
    ''' </summary>
    Private Sub txtOFFSETS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtL1O.KeyPress, txtL2O.KeyPress, txtL3O.KeyPress, txtL4O.KeyPress, txtR1O.KeyPress, txtR2O.KeyPress, txtR3O.KeyPress, txtR4O.KeyPress, txtCLO.KeyPress, txtCLE.KeyPress
        DecimalOnly(sender, e)
    End Sub
    Private Sub txtELEVS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtL1E.KeyPress, txtL2E.KeyPress, txtL3E.KeyPress, txtL4E.KeyPress, txtR1E.KeyPress, txtR2E.KeyPress, txtR3E.KeyPress, txtR4E.KeyPress
        DecimalWithNeg(sender, e)
    End Sub
    ''' <summary>
    ''' Serves both cmdAll and cmdUnAll and tells them apart by the late-bound Name. Each Checked
    ''' assignment that changes a value raises CheckedChanged, so this also enables or disables the
    ''' inputs of every row it flips.
    ''' </summary>
    Private Sub cmdAll_Click(sender As Object, e As EventArgs) Handles cmdAll.Click, cmdUnAll.Click
        '
        Dim doAll As Boolean
        '
        If sender.name = "cmdAll" Then
            doAll = True
        Else
            doAll = False
        End If
        chkL1.Checked = doAll
        chkL2.Checked = doAll
        chkL3.Checked = doAll
        chkL4.Checked = doAll
        chkCL.Checked = doAll
        chkR1.Checked = doAll
        chkR2.Checked = doAll
        chkR3.Checked = doAll
        chkR4.Checked = doAll

        '
        doAll = Nothing
        '
    End Sub
    ''' <summary>
    ''' Keeps each row's inputs enabled only while its use box is ticked, and the sender's Name
    ''' picks the row. Rows 1 and 2 on each side also toggle a pick button, rows 3 and 4 do not, and
    ''' the centreline row has no block checkbox. This runs only when a state changes, so a box that
    ''' never changes leaves its row as it was.
    ''' </summary>
    Private Sub ChkIfUsed_CheckedChanged(sender As Object, e As EventArgs) Handles chkL1.CheckedChanged, chkL2.CheckedChanged, chkL3.CheckedChanged, chkL4.CheckedChanged, chkR1.CheckedChanged, chkR2.CheckedChanged, chkR3.CheckedChanged, chkR4.CheckedChanged, chkCL.CheckedChanged

        ' Late-bound read of Checked; every event wired here comes from a checkbox.
        Dim ISON As Boolean = sender.Checked

        Select Case sender.Name.ToString
            Case "chkL1"
                txtL1O.Enabled = ISON
                txtL1E.Enabled = ISON
                txtL1L.Enabled = ISON
                chkL1B.Enabled = ISON
                gbnPickL.Enabled = ISON
            Case "chkL2"
                txtL2O.Enabled = ISON
                txtL2E.Enabled = ISON
                txtL2L.Enabled = ISON
                chkL2B.Enabled = ISON
                gbnPickL2.Enabled = ISON
            Case "chkL3"
                txtL3O.Enabled = ISON
                txtL3E.Enabled = ISON
                txtL3L.Enabled = ISON
                chkL3B.Enabled = ISON
            Case "chkL4"
                txtL4O.Enabled = ISON
                txtL4E.Enabled = ISON
                txtL4L.Enabled = ISON
                chkL4B.Enabled = ISON
            Case "chkCL"
                txtCLO.Enabled = ISON
                txtCLE.Enabled = ISON
                txtCLL.Enabled = ISON
            Case "chkR1"
                txtR1O.Enabled = ISON
                txtR1E.Enabled = ISON
                txtR1L.Enabled = ISON
                chkR1B.Enabled = ISON
                gbnPickR.Enabled = ISON
            Case "chkR2"
                txtR2O.Enabled = ISON
                txtR2E.Enabled = ISON
                txtR2L.Enabled = ISON
                chkR2B.Enabled = ISON
                gbnPickR2.Enabled = ISON
            Case "chkR3"
                txtR3O.Enabled = ISON
                txtR3E.Enabled = ISON
                txtR3L.Enabled = ISON
                chkR3B.Enabled = ISON
            Case "chkR4"
                txtR4O.Enabled = ISON
                txtR4E.Enabled = ISON
                txtR4L.Enabled = ISON
                chkR4B.Enabled = ISON
        End Select
        ISON = False
    End Sub
   
    ''' <summary>
    ''' Copies the left rows onto the right with the text trimmed. Offsets keep their value and
    ''' sign, so a left offset of 12.5 becomes a right offset of 12.5. The centreline row is
    ''' untouched.
    ''' </summary>
    Private Sub cmdMirror_Click(sender As Object, e As EventArgs) Handles cmdMirror.Click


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

        ' Use flags are copied after the text. This raises CheckedChanged for any right row whose
        ' state changes, so its inputs end up enabled to match the left side.
        chkR1.Checked = chkL1.Checked
        chkR2.Checked = chkL2.Checked
        chkR3.Checked = chkL3.Checked
        chkR4.Checked = chkL4.Checked

        chkR1B.Checked = chkL1B.Checked
        chkR2B.Checked = chkL2B.Checked
        chkR3B.Checked = chkL3B.Checked
        chkR4B.Checked = chkL4B.Checked

    End Sub
End Class
