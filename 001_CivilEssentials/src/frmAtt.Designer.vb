<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAtt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtObli = New System.Windows.Forms.NumericUpDown()
        Me.txtTxtAng = New System.Windows.Forms.NumericUpDown()
        Me.txtTxtH = New System.Windows.Forms.NumericUpDown()
        Me.chkStyle = New System.Windows.Forms.CheckBox()
        Me.txtPref = New System.Windows.Forms.TextBox()
        Me.txtAppend = New System.Windows.Forms.TextBox()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.cboStyle = New System.Windows.Forms.ComboBox()
        Me.chkPref = New System.Windows.Forms.CheckBox()
        Me.chkAppend = New System.Windows.Forms.CheckBox()
        Me.chkReplace = New System.Windows.Forms.CheckBox()
        Me.chkCenter = New System.Windows.Forms.CheckBox()
        Me.chkObli = New System.Windows.Forms.CheckBox()
        Me.chkTxtAng = New System.Windows.Forms.CheckBox()
        Me.chkTxtH = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.cmdColor = New System.Windows.Forms.Button()
        Me.cboLayer = New System.Windows.Forms.ComboBox()
        Me.chkColor = New System.Windows.Forms.CheckBox()
        Me.chkLayer = New System.Windows.Forms.CheckBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.lyrBlk = New System.Windows.Forms.Label()
        Me.gbnPick = New System.Windows.Forms.Button()
        Me.optlSel2 = New System.Windows.Forms.RadioButton()
        Me.optlSel1 = New System.Windows.Forms.RadioButton()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTags = New System.Windows.Forms.ComboBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optlRound3 = New System.Windows.Forms.RadioButton()
        Me.optlRound2 = New System.Windows.Forms.RadioButton()
        Me.optlRound1 = New System.Windows.Forms.RadioButton()
        Me.txtPNO = New System.Windows.Forms.TextBox()
        Me.chkToTxt = New System.Windows.Forms.CheckBox()
        Me.chkAddZ = New System.Windows.Forms.CheckBox()
        Me.chkBox = New System.Windows.Forms.CheckBox()
        Me.chkElli = New System.Windows.Forms.CheckBox()
        Me.chkRound = New System.Windows.Forms.CheckBox()
        Me.chkONOFF = New System.Windows.Forms.CheckBox()
        Me.chkON = New System.Windows.Forms.CheckBox()
        Me.chkPNO = New System.Windows.Forms.CheckBox()
        Me.chkReNo = New System.Windows.Forms.CheckBox()
        Me.chkMutiply = New System.Windows.Forms.CheckBox()
        Me.chkStrip = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtColor = New System.Windows.Forms.NumericUpDown()
        Me.txtMutiply = New System.Windows.Forms.NumericUpDown()
        Me.txtRound = New System.Windows.Forms.NumericUpDown()
        Me.txtReNo = New System.Windows.Forms.NumericUpDown()
        Me.txtDeci = New System.Windows.Forms.NumericUpDown()
        Me.Frame1.SuspendLayout()
        CType(Me.txtObli, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTxtAng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTxtH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        CType(Me.txtColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMutiply, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDeci, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtObli)
        Me.Frame1.Controls.Add(Me.txtTxtAng)
        Me.Frame1.Controls.Add(Me.txtTxtH)
        Me.Frame1.Controls.Add(Me.chkStyle)
        Me.Frame1.Controls.Add(Me.txtPref)
        Me.Frame1.Controls.Add(Me.txtAppend)
        Me.Frame1.Controls.Add(Me.txtReplace)
        Me.Frame1.Controls.Add(Me.cboStyle)
        Me.Frame1.Controls.Add(Me.chkPref)
        Me.Frame1.Controls.Add(Me.chkAppend)
        Me.Frame1.Controls.Add(Me.chkReplace)
        Me.Frame1.Controls.Add(Me.chkCenter)
        Me.Frame1.Controls.Add(Me.chkObli)
        Me.Frame1.Controls.Add(Me.chkTxtAng)
        Me.Frame1.Controls.Add(Me.chkTxtH)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(325, 238)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Text Options"
        '
        'txtObli
        '
        Me.txtObli.DecimalPlaces = 2
        Me.txtObli.Enabled = False
        Me.txtObli.Location = New System.Drawing.Point(134, 101)
        Me.txtObli.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtObli.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtObli.Name = "txtObli"
        Me.txtObli.Size = New System.Drawing.Size(180, 22)
        Me.txtObli.TabIndex = 18
        Me.txtObli.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtObli.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtTxtAng
        '
        Me.txtTxtAng.DecimalPlaces = 2
        Me.txtTxtAng.Enabled = False
        Me.txtTxtAng.Location = New System.Drawing.Point(134, 74)
        Me.txtTxtAng.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtTxtAng.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtTxtAng.Name = "txtTxtAng"
        Me.txtTxtAng.Size = New System.Drawing.Size(180, 22)
        Me.txtTxtAng.TabIndex = 17
        Me.txtTxtAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTxtAng.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtTxtH
        '
        Me.txtTxtH.DecimalPlaces = 2
        Me.txtTxtH.Enabled = False
        Me.txtTxtH.Location = New System.Drawing.Point(134, 47)
        Me.txtTxtH.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtTxtH.Name = "txtTxtH"
        Me.txtTxtH.Size = New System.Drawing.Size(180, 22)
        Me.txtTxtH.TabIndex = 16
        Me.txtTxtH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTxtH.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'chkStyle
        '
        Me.chkStyle.AutoSize = True
        Me.chkStyle.Location = New System.Drawing.Point(6, 21)
        Me.chkStyle.Name = "chkStyle"
        Me.chkStyle.Size = New System.Drawing.Size(61, 21)
        Me.chkStyle.TabIndex = 15
        Me.chkStyle.Text = "Style"
        Me.chkStyle.UseVisualStyleBackColor = True
        '
        'txtPref
        '
        Me.txtPref.AcceptsReturn = True
        Me.txtPref.Enabled = False
        Me.txtPref.Location = New System.Drawing.Point(134, 209)
        Me.txtPref.Name = "txtPref"
        Me.txtPref.Size = New System.Drawing.Size(180, 22)
        Me.txtPref.TabIndex = 14
        '
        'txtAppend
        '
        Me.txtAppend.Enabled = False
        Me.txtAppend.Location = New System.Drawing.Point(134, 182)
        Me.txtAppend.Name = "txtAppend"
        Me.txtAppend.Size = New System.Drawing.Size(180, 22)
        Me.txtAppend.TabIndex = 13
        '
        'txtReplace
        '
        Me.txtReplace.Enabled = False
        Me.txtReplace.Location = New System.Drawing.Point(134, 155)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(180, 22)
        Me.txtReplace.TabIndex = 12
        '
        'cboStyle
        '
        Me.cboStyle.Enabled = False
        Me.cboStyle.FormattingEnabled = True
        Me.cboStyle.Location = New System.Drawing.Point(134, 18)
        Me.cboStyle.Name = "cboStyle"
        Me.cboStyle.Size = New System.Drawing.Size(180, 24)
        Me.cboStyle.TabIndex = 8
        '
        'chkPref
        '
        Me.chkPref.AutoSize = True
        Me.chkPref.Location = New System.Drawing.Point(6, 210)
        Me.chkPref.Name = "chkPref"
        Me.chkPref.Size = New System.Drawing.Size(65, 21)
        Me.chkPref.TabIndex = 7
        Me.chkPref.Text = "Prefix"
        Me.chkPref.UseVisualStyleBackColor = True
        '
        'chkAppend
        '
        Me.chkAppend.AutoSize = True
        Me.chkAppend.Location = New System.Drawing.Point(6, 183)
        Me.chkAppend.Name = "chkAppend"
        Me.chkAppend.Size = New System.Drawing.Size(79, 21)
        Me.chkAppend.TabIndex = 6
        Me.chkAppend.Text = "Append"
        Me.chkAppend.UseVisualStyleBackColor = True
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(6, 156)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(114, 21)
        Me.chkReplace.TabIndex = 5
        Me.chkReplace.Text = "Replace With"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'chkCenter
        '
        Me.chkCenter.AutoSize = True
        Me.chkCenter.Location = New System.Drawing.Point(6, 129)
        Me.chkCenter.Name = "chkCenter"
        Me.chkCenter.Size = New System.Drawing.Size(122, 21)
        Me.chkCenter.TabIndex = 4
        Me.chkCenter.Text = "Center on deci"
        Me.chkCenter.UseVisualStyleBackColor = True
        '
        'chkObli
        '
        Me.chkObli.AutoSize = True
        Me.chkObli.Location = New System.Drawing.Point(6, 102)
        Me.chkObli.Name = "chkObli"
        Me.chkObli.Size = New System.Drawing.Size(130, 21)
        Me.chkObli.TabIndex = 3
        Me.chkObli.Text = "Obliquing Angle"
        Me.chkObli.UseVisualStyleBackColor = True
        '
        'chkTxtAng
        '
        Me.chkTxtAng.AutoSize = True
        Me.chkTxtAng.Location = New System.Drawing.Point(6, 75)
        Me.chkTxtAng.Name = "chkTxtAng"
        Me.chkTxtAng.Size = New System.Drawing.Size(97, 21)
        Me.chkTxtAng.TabIndex = 2
        Me.chkTxtAng.Text = "Text Angle"
        Me.chkTxtAng.UseVisualStyleBackColor = True
        '
        'chkTxtH
        '
        Me.chkTxtH.AutoSize = True
        Me.chkTxtH.Location = New System.Drawing.Point(6, 48)
        Me.chkTxtH.Name = "chkTxtH"
        Me.chkTxtH.Size = New System.Drawing.Size(102, 21)
        Me.chkTxtH.TabIndex = 1
        Me.chkTxtH.Text = "Text Height"
        Me.chkTxtH.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.txtColor)
        Me.Frame2.Controls.Add(Me.cmdColor)
        Me.Frame2.Controls.Add(Me.cboLayer)
        Me.Frame2.Controls.Add(Me.chkColor)
        Me.Frame2.Controls.Add(Me.chkLayer)
        Me.Frame2.Location = New System.Drawing.Point(12, 256)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(325, 77)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Properties"
        '
        'cmdColor
        '
        Me.cmdColor.Enabled = False
        Me.cmdColor.Location = New System.Drawing.Point(263, 48)
        Me.cmdColor.Name = "cmdColor"
        Me.cmdColor.Size = New System.Drawing.Size(50, 22)
        Me.cmdColor.TabIndex = 17
        Me.cmdColor.Text = ">>"
        Me.cmdColor.UseVisualStyleBackColor = True
        '
        'cboLayer
        '
        Me.cboLayer.Enabled = False
        Me.cboLayer.FormattingEnabled = True
        Me.cboLayer.Location = New System.Drawing.Point(134, 18)
        Me.cboLayer.Name = "cboLayer"
        Me.cboLayer.Size = New System.Drawing.Size(180, 24)
        Me.cboLayer.TabIndex = 15
        '
        'chkColor
        '
        Me.chkColor.AutoSize = True
        Me.chkColor.Location = New System.Drawing.Point(6, 48)
        Me.chkColor.Name = "chkColor"
        Me.chkColor.Size = New System.Drawing.Size(63, 21)
        Me.chkColor.TabIndex = 1
        Me.chkColor.Text = "Color"
        Me.chkColor.UseVisualStyleBackColor = True
        '
        'chkLayer
        '
        Me.chkLayer.AutoSize = True
        Me.chkLayer.Location = New System.Drawing.Point(5, 21)
        Me.chkLayer.Name = "chkLayer"
        Me.chkLayer.Size = New System.Drawing.Size(66, 21)
        Me.chkLayer.TabIndex = 0
        Me.chkLayer.Text = "Layer"
        Me.chkLayer.UseVisualStyleBackColor = True
        '
        'Frame6
        '
        Me.Frame6.Controls.Add(Me.lyrBlk)
        Me.Frame6.Controls.Add(Me.gbnPick)
        Me.Frame6.Controls.Add(Me.optlSel2)
        Me.Frame6.Controls.Add(Me.optlSel1)
        Me.Frame6.Location = New System.Drawing.Point(12, 339)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(325, 80)
        Me.Frame6.TabIndex = 2
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Select Option"
        '
        'lyrBlk
        '
        Me.lyrBlk.AutoSize = True
        Me.lyrBlk.Location = New System.Drawing.Point(142, 51)
        Me.lyrBlk.Name = "lyrBlk"
        Me.lyrBlk.Size = New System.Drawing.Size(51, 17)
        Me.lyrBlk.TabIndex = 19
        Me.lyrBlk.Text = "Label5"
        '
        'gbnPick
        '
        Me.gbnPick.Enabled = False
        Me.gbnPick.Location = New System.Drawing.Point(86, 47)
        Me.gbnPick.Name = "gbnPick"
        Me.gbnPick.Size = New System.Drawing.Size(50, 25)
        Me.gbnPick.TabIndex = 18
        Me.gbnPick.Text = "Pick"
        Me.gbnPick.UseVisualStyleBackColor = True
        '
        'optlSel2
        '
        Me.optlSel2.AutoSize = True
        Me.optlSel2.Location = New System.Drawing.Point(6, 49)
        Me.optlSel2.Name = "optlSel2"
        Me.optlSel2.Size = New System.Drawing.Size(65, 21)
        Me.optlSel2.TabIndex = 1
        Me.optlSel2.TabStop = True
        Me.optlSel2.Text = "Layer"
        Me.optlSel2.UseVisualStyleBackColor = True
        '
        'optlSel1
        '
        Me.optlSel1.AutoSize = True
        Me.optlSel1.Location = New System.Drawing.Point(6, 22)
        Me.optlSel1.Name = "optlSel1"
        Me.optlSel1.Size = New System.Drawing.Size(68, 21)
        Me.optlSel1.TabIndex = 0
        Me.optlSel1.TabStop = True
        Me.optlSel1.Text = "Select"
        Me.optlSel1.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.txtReNo)
        Me.Frame3.Controls.Add(Me.txtMutiply)
        Me.Frame3.Controls.Add(Me.Frame5)
        Me.Frame3.Controls.Add(Me.cboTags)
        Me.Frame3.Controls.Add(Me.Frame4)
        Me.Frame3.Controls.Add(Me.txtPNO)
        Me.Frame3.Controls.Add(Me.chkToTxt)
        Me.Frame3.Controls.Add(Me.chkAddZ)
        Me.Frame3.Controls.Add(Me.chkBox)
        Me.Frame3.Controls.Add(Me.chkElli)
        Me.Frame3.Controls.Add(Me.chkRound)
        Me.Frame3.Controls.Add(Me.chkONOFF)
        Me.Frame3.Controls.Add(Me.chkON)
        Me.Frame3.Controls.Add(Me.chkPNO)
        Me.Frame3.Controls.Add(Me.chkReNo)
        Me.Frame3.Controls.Add(Me.chkMutiply)
        Me.Frame3.Controls.Add(Me.chkStrip)
        Me.Frame3.Location = New System.Drawing.Point(343, 12)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(325, 406)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Attribute"
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.txtDeci)
        Me.Frame5.Controls.Add(Me.txtSuffix)
        Me.Frame5.Controls.Add(Me.Label4)
        Me.Frame5.Controls.Add(Me.txtPrefix)
        Me.Frame5.Controls.Add(Me.Label3)
        Me.Frame5.Controls.Add(Me.Label2)
        Me.Frame5.Location = New System.Drawing.Point(130, 285)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(184, 111)
        Me.Frame5.TabIndex = 20
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "To Text"
        '
        'txtSuffix
        '
        Me.txtSuffix.Enabled = False
        Me.txtSuffix.Location = New System.Drawing.Point(68, 70)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(110, 22)
        Me.txtSuffix.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 17)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Suffix"
        '
        'txtPrefix
        '
        Me.txtPrefix.Enabled = False
        Me.txtPrefix.Location = New System.Drawing.Point(68, 42)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(110, 22)
        Me.txtPrefix.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 17)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Prefix"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 17)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Decimal"
        '
        'cboTags
        '
        Me.cboTags.Enabled = False
        Me.cboTags.FormattingEnabled = True
        Me.cboTags.Location = New System.Drawing.Point(130, 127)
        Me.cboTags.Name = "cboTags"
        Me.cboTags.Size = New System.Drawing.Size(180, 24)
        Me.cboTags.TabIndex = 15
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.txtRound)
        Me.Frame4.Controls.Add(Me.Label1)
        Me.Frame4.Controls.Add(Me.optlRound3)
        Me.Frame4.Controls.Add(Me.optlRound2)
        Me.Frame4.Controls.Add(Me.optlRound1)
        Me.Frame4.Location = New System.Drawing.Point(130, 154)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(184, 125)
        Me.Frame4.TabIndex = 19
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Round"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 17)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Decimal"
        '
        'optlRound3
        '
        Me.optlRound3.AutoSize = True
        Me.optlRound3.Enabled = False
        Me.optlRound3.Location = New System.Drawing.Point(6, 100)
        Me.optlRound3.Name = "optlRound3"
        Me.optlRound3.Size = New System.Drawing.Size(50, 21)
        Me.optlRound3.TabIndex = 22
        Me.optlRound3.TabStop = True
        Me.optlRound3.Text = "Set"
        Me.optlRound3.UseVisualStyleBackColor = True
        '
        'optlRound2
        '
        Me.optlRound2.AutoSize = True
        Me.optlRound2.Enabled = False
        Me.optlRound2.Location = New System.Drawing.Point(6, 73)
        Me.optlRound2.Name = "optlRound2"
        Me.optlRound2.Size = New System.Drawing.Size(110, 21)
        Me.optlRound2.TabIndex = 21
        Me.optlRound2.TabStop = True
        Me.optlRound2.Text = "Round Down"
        Me.optlRound2.UseVisualStyleBackColor = True
        '
        'optlRound1
        '
        Me.optlRound1.AutoSize = True
        Me.optlRound1.Enabled = False
        Me.optlRound1.Location = New System.Drawing.Point(6, 46)
        Me.optlRound1.Name = "optlRound1"
        Me.optlRound1.Size = New System.Drawing.Size(93, 21)
        Me.optlRound1.TabIndex = 20
        Me.optlRound1.TabStop = True
        Me.optlRound1.Text = "Round Up"
        Me.optlRound1.UseVisualStyleBackColor = True
        '
        'txtPNO
        '
        Me.txtPNO.CausesValidation = False
        Me.txtPNO.Enabled = False
        Me.txtPNO.Location = New System.Drawing.Point(130, 101)
        Me.txtPNO.Name = "txtPNO"
        Me.txtPNO.Size = New System.Drawing.Size(180, 22)
        Me.txtPNO.TabIndex = 18
        '
        'chkToTxt
        '
        Me.chkToTxt.AutoSize = True
        Me.chkToTxt.Location = New System.Drawing.Point(6, 291)
        Me.chkToTxt.Name = "chkToTxt"
        Me.chkToTxt.Size = New System.Drawing.Size(78, 21)
        Me.chkToTxt.TabIndex = 10
        Me.chkToTxt.Text = "To Text"
        Me.chkToTxt.UseVisualStyleBackColor = True
        '
        'chkAddZ
        '
        Me.chkAddZ.AutoSize = True
        Me.chkAddZ.Location = New System.Drawing.Point(6, 264)
        Me.chkAddZ.Name = "chkAddZ"
        Me.chkAddZ.Size = New System.Drawing.Size(68, 21)
        Me.chkAddZ.TabIndex = 9
        Me.chkAddZ.Text = "Add Z"
        Me.chkAddZ.UseVisualStyleBackColor = True
        '
        'chkBox
        '
        Me.chkBox.AutoSize = True
        Me.chkBox.Location = New System.Drawing.Point(6, 210)
        Me.chkBox.Name = "chkBox"
        Me.chkBox.Size = New System.Drawing.Size(82, 21)
        Me.chkBox.TabIndex = 8
        Me.chkBox.Text = "Add Box"
        Me.chkBox.UseVisualStyleBackColor = True
        '
        'chkElli
        '
        Me.chkElli.AutoSize = True
        Me.chkElli.Location = New System.Drawing.Point(6, 237)
        Me.chkElli.Name = "chkElli"
        Me.chkElli.Size = New System.Drawing.Size(71, 21)
        Me.chkElli.TabIndex = 7
        Me.chkElli.Text = "Ellipse"
        Me.chkElli.UseVisualStyleBackColor = True
        '
        'chkRound
        '
        Me.chkRound.AutoSize = True
        Me.chkRound.Location = New System.Drawing.Point(6, 183)
        Me.chkRound.Name = "chkRound"
        Me.chkRound.Size = New System.Drawing.Size(119, 21)
        Me.chkRound.TabIndex = 6
        Me.chkRound.Text = "Decimal Place"
        Me.chkRound.UseVisualStyleBackColor = True
        '
        'chkONOFF
        '
        Me.chkONOFF.AutoSize = True
        Me.chkONOFF.Location = New System.Drawing.Point(6, 156)
        Me.chkONOFF.Name = "chkONOFF"
        Me.chkONOFF.Size = New System.Drawing.Size(57, 21)
        Me.chkONOFF.TabIndex = 5
        Me.chkONOFF.Text = "OFF"
        Me.chkONOFF.UseVisualStyleBackColor = True
        '
        'chkON
        '
        Me.chkON.AutoSize = True
        Me.chkON.Location = New System.Drawing.Point(6, 129)
        Me.chkON.Name = "chkON"
        Me.chkON.Size = New System.Drawing.Size(51, 21)
        Me.chkON.TabIndex = 4
        Me.chkON.Text = "ON"
        Me.chkON.UseVisualStyleBackColor = True
        '
        'chkPNO
        '
        Me.chkPNO.AutoSize = True
        Me.chkPNO.Location = New System.Drawing.Point(6, 102)
        Me.chkPNO.Name = "chkPNO"
        Me.chkPNO.Size = New System.Drawing.Size(108, 21)
        Me.chkPNO.TabIndex = 3
        Me.chkPNO.Text = "Raise/Lower"
        Me.chkPNO.UseVisualStyleBackColor = True
        '
        'chkReNo
        '
        Me.chkReNo.AutoSize = True
        Me.chkReNo.Location = New System.Drawing.Point(6, 75)
        Me.chkReNo.Name = "chkReNo"
        Me.chkReNo.Size = New System.Drawing.Size(96, 21)
        Me.chkReNo.TabIndex = 2
        Me.chkReNo.Text = "Renumber"
        Me.chkReNo.UseVisualStyleBackColor = True
        '
        'chkMutiply
        '
        Me.chkMutiply.AutoSize = True
        Me.chkMutiply.Location = New System.Drawing.Point(6, 48)
        Me.chkMutiply.Name = "chkMutiply"
        Me.chkMutiply.Size = New System.Drawing.Size(74, 21)
        Me.chkMutiply.TabIndex = 1
        Me.chkMutiply.Text = "Mutiply"
        Me.chkMutiply.UseVisualStyleBackColor = True
        '
        'chkStrip
        '
        Me.chkStrip.AutoSize = True
        Me.chkStrip.Location = New System.Drawing.Point(6, 21)
        Me.chkStrip.Name = "chkStrip"
        Me.chkStrip.Size = New System.Drawing.Size(118, 21)
        Me.chkStrip.TabIndex = 0
        Me.chkStrip.Text = "Strip Brackets"
        Me.chkStrip.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 436)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 25)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(300, 436)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(588, 436)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(79, 25)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtColor
        '
        Me.txtColor.Enabled = False
        Me.txtColor.Location = New System.Drawing.Point(134, 49)
        Me.txtColor.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(123, 22)
        Me.txtColor.TabIndex = 19
        Me.txtColor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColor.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtMutiply
        '
        Me.txtMutiply.DecimalPlaces = 2
        Me.txtMutiply.Enabled = False
        Me.txtMutiply.Location = New System.Drawing.Point(130, 47)
        Me.txtMutiply.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtMutiply.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtMutiply.Name = "txtMutiply"
        Me.txtMutiply.Size = New System.Drawing.Size(180, 22)
        Me.txtMutiply.TabIndex = 19
        Me.txtMutiply.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMutiply.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtRound
        '
        Me.txtRound.DecimalPlaces = 2
        Me.txtRound.Enabled = False
        Me.txtRound.Location = New System.Drawing.Point(70, 15)
        Me.txtRound.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtRound.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtRound.Name = "txtRound"
        Me.txtRound.Size = New System.Drawing.Size(110, 22)
        Me.txtRound.TabIndex = 21
        Me.txtRound.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRound.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtReNo
        '
        Me.txtReNo.DecimalPlaces = 2
        Me.txtReNo.Enabled = False
        Me.txtReNo.Location = New System.Drawing.Point(130, 74)
        Me.txtReNo.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtReNo.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtReNo.Name = "txtReNo"
        Me.txtReNo.Size = New System.Drawing.Size(180, 22)
        Me.txtReNo.TabIndex = 21
        Me.txtReNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtReNo.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtDeci
        '
        Me.txtDeci.DecimalPlaces = 2
        Me.txtDeci.Enabled = False
        Me.txtDeci.Location = New System.Drawing.Point(68, 14)
        Me.txtDeci.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtDeci.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtDeci.Name = "txtDeci"
        Me.txtDeci.Size = New System.Drawing.Size(110, 22)
        Me.txtDeci.TabIndex = 24
        Me.txtDeci.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDeci.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'frmAtt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 469)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame6)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmAtt"
        Me.Text = "Attributes"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.txtObli, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTxtAng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTxtH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me.Frame6.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        CType(Me.txtColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMutiply, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtReNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDeci, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPref As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents chkReplace As System.Windows.Forms.CheckBox
    Friend WithEvents chkCenter As System.Windows.Forms.CheckBox
    Friend WithEvents chkObli As System.Windows.Forms.CheckBox
    Friend WithEvents chkTxtAng As System.Windows.Forms.CheckBox
    Friend WithEvents chkTxtH As System.Windows.Forms.CheckBox
    Friend WithEvents txtPref As System.Windows.Forms.TextBox
    Friend WithEvents txtAppend As System.Windows.Forms.TextBox
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents cboStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdColor As System.Windows.Forms.Button
    Friend WithEvents cboLayer As System.Windows.Forms.ComboBox
    Friend WithEvents chkColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkLayer As System.Windows.Forms.CheckBox
    Friend WithEvents Frame6 As System.Windows.Forms.GroupBox
    Friend WithEvents optlSel2 As System.Windows.Forms.RadioButton
    Friend WithEvents optlSel1 As System.Windows.Forms.RadioButton
    Friend WithEvents gbnPick As System.Windows.Forms.Button
    Friend WithEvents lyrBlk As System.Windows.Forms.Label
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkToTxt As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkElli As System.Windows.Forms.CheckBox
    Friend WithEvents chkRound As System.Windows.Forms.CheckBox
    Friend WithEvents chkONOFF As System.Windows.Forms.CheckBox
    Friend WithEvents chkON As System.Windows.Forms.CheckBox
    Friend WithEvents chkPNO As System.Windows.Forms.CheckBox
    Friend WithEvents chkReNo As System.Windows.Forms.CheckBox
    Friend WithEvents chkMutiply As System.Windows.Forms.CheckBox
    Friend WithEvents chkStrip As System.Windows.Forms.CheckBox
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPNO As System.Windows.Forms.TextBox
    Friend WithEvents optlRound3 As System.Windows.Forms.RadioButton
    Friend WithEvents optlRound2 As System.Windows.Forms.RadioButton
    Friend WithEvents optlRound1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTags As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents chkStyle As System.Windows.Forms.CheckBox
    Friend WithEvents txtObli As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtTxtAng As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtTxtH As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtColor As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMutiply As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtRound As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtReNo As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtDeci As System.Windows.Forms.NumericUpDown
End Class
