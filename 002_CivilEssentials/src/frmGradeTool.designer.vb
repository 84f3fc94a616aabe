<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGradeTool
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGradeTool))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDist2_3 = New System.Windows.Forms.Label()
        Me.lblDelta2_3 = New System.Windows.Forms.Label()
        Me.lblGrade2_3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblElev2 = New System.Windows.Forms.Label()
        Me.lblElev3 = New System.Windows.Forms.Label()
        Me.txtElev1 = New System.Windows.Forms.TextBox()
        Me.txtDist1_2 = New System.Windows.Forms.TextBox()
        Me.txtDelta1_2 = New System.Windows.Forms.TextBox()
        Me.txtGrade1_2 = New System.Windows.Forms.TextBox()
        Me.txtElev2 = New System.Windows.Forms.TextBox()
        Me.txtElev3 = New System.Windows.Forms.TextBox()
        Me.txtDist2_3 = New System.Windows.Forms.TextBox()
        Me.txtDelta2_3 = New System.Windows.Forms.TextBox()
        Me.txtGrade2_3 = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.cmdPick1 = New System.Windows.Forms.Button()
        Me.cmdPick2 = New System.Windows.Forms.Button()
        Me.cmdPick3 = New System.Windows.Forms.Button()
        Me.rbHoldGrade = New System.Windows.Forms.RadioButton()
        Me.rbHoldDelta = New System.Windows.Forms.RadioButton()
        Me.rbHoldDistance = New System.Windows.Forms.RadioButton()
        Me.rbNoBreak = New System.Windows.Forms.RadioButton()
        Me.rbHoldElevation = New System.Windows.Forms.RadioButton()
        Me.rbInterpolate = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbDistanceEntity = New System.Windows.Forms.RadioButton()
        Me.rbDistanceLinear = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtTextSize = New System.Windows.Forms.TextBox()
        Me.txtLeaderArrow = New System.Windows.Forms.TextBox()
        Me.txtLeaderLength = New System.Windows.Forms.TextBox()
        Me.lblTextSize = New System.Windows.Forms.Label()
        Me.lblLeaderArrow = New System.Windows.Forms.Label()
        Me.lblLeaderLength = New System.Windows.Forms.Label()
        Me.chkShowDelta = New System.Windows.Forms.CheckBox()
        Me.chkShowAtSymbol = New System.Windows.Forms.CheckBox()
        Me.chkShowDistance = New System.Windows.Forms.CheckBox()
        Me.chkAppendPct = New System.Windows.Forms.CheckBox()
        Me.chkLabelGrade = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdGrades = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.cmdOptions = New System.Windows.Forms.Button()
        Me.gpOptions = New System.Windows.Forms.GroupBox()
        Me.cboPointGroup = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DropDownData1 = New CivilEssentials.DropDownData()
        Me.lblGrade1_2 = New System.Windows.Forms.Label()
        Me.lblGrade2_3a = New System.Windows.Forms.Label()
        Me.lblGrade1_2b = New System.Windows.Forms.Label()
        Me.lblGrade2_3b = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.gpOptions.SuspendLayout()
        CType(Me.DropDownData1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(-2, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Dist"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(99, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Delta"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(188, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Grade"
        '
        'lblDist2_3
        '
        Me.lblDist2_3.AutoSize = True
        Me.lblDist2_3.Location = New System.Drawing.Point(-2, 83)
        Me.lblDist2_3.Name = "lblDist2_3"
        Me.lblDist2_3.Size = New System.Drawing.Size(25, 13)
        Me.lblDist2_3.TabIndex = 3
        Me.lblDist2_3.Text = "Dist"
        Me.lblDist2_3.Visible = False
        '
        'lblDelta2_3
        '
        Me.lblDelta2_3.AutoSize = True
        Me.lblDelta2_3.Location = New System.Drawing.Point(99, 83)
        Me.lblDelta2_3.Name = "lblDelta2_3"
        Me.lblDelta2_3.Size = New System.Drawing.Size(32, 13)
        Me.lblDelta2_3.TabIndex = 4
        Me.lblDelta2_3.Text = "Delta"
        Me.lblDelta2_3.Visible = False
        '
        'lblGrade2_3
        '
        Me.lblGrade2_3.AutoSize = True
        Me.lblGrade2_3.Location = New System.Drawing.Point(191, 83)
        Me.lblGrade2_3.Name = "lblGrade2_3"
        Me.lblGrade2_3.Size = New System.Drawing.Size(36, 13)
        Me.lblGrade2_3.TabIndex = 5
        Me.lblGrade2_3.Text = "Grade"
        Me.lblGrade2_3.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(176, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Elevation"
        '
        'lblElev2
        '
        Me.lblElev2.AutoSize = True
        Me.lblElev2.Location = New System.Drawing.Point(173, 57)
        Me.lblElev2.Name = "lblElev2"
        Me.lblElev2.Size = New System.Drawing.Size(51, 13)
        Me.lblElev2.TabIndex = 7
        Me.lblElev2.Text = "Elevation"
        '
        'lblElev3
        '
        Me.lblElev3.AutoSize = True
        Me.lblElev3.Location = New System.Drawing.Point(176, 109)
        Me.lblElev3.Name = "lblElev3"
        Me.lblElev3.Size = New System.Drawing.Size(51, 13)
        Me.lblElev3.TabIndex = 8
        Me.lblElev3.Text = "Elevation"
        Me.lblElev3.Visible = False
        '
        'txtElev1
        '
        Me.txtElev1.Location = New System.Drawing.Point(233, 2)
        Me.txtElev1.Name = "txtElev1"
        Me.txtElev1.Size = New System.Drawing.Size(87, 20)
        Me.txtElev1.TabIndex = 9
        '
        'txtDist1_2
        '
        Me.txtDist1_2.Location = New System.Drawing.Point(29, 28)
        Me.txtDist1_2.Name = "txtDist1_2"
        Me.txtDist1_2.Size = New System.Drawing.Size(67, 20)
        Me.txtDist1_2.TabIndex = 10
        '
        'txtDelta1_2
        '
        Me.txtDelta1_2.Location = New System.Drawing.Point(134, 28)
        Me.txtDelta1_2.Name = "txtDelta1_2"
        Me.txtDelta1_2.Size = New System.Drawing.Size(53, 20)
        Me.txtDelta1_2.TabIndex = 11
        '
        'txtGrade1_2
        '
        Me.txtGrade1_2.Location = New System.Drawing.Point(233, 28)
        Me.txtGrade1_2.Name = "txtGrade1_2"
        Me.txtGrade1_2.Size = New System.Drawing.Size(87, 20)
        Me.txtGrade1_2.TabIndex = 12
        '
        'txtElev2
        '
        Me.txtElev2.Location = New System.Drawing.Point(233, 54)
        Me.txtElev2.Name = "txtElev2"
        Me.txtElev2.Size = New System.Drawing.Size(87, 20)
        Me.txtElev2.TabIndex = 13
        '
        'txtElev3
        '
        Me.txtElev3.Location = New System.Drawing.Point(233, 106)
        Me.txtElev3.Name = "txtElev3"
        Me.txtElev3.Size = New System.Drawing.Size(87, 20)
        Me.txtElev3.TabIndex = 14
        Me.txtElev3.Visible = False
        '
        'txtDist2_3
        '
        Me.txtDist2_3.Location = New System.Drawing.Point(29, 80)
        Me.txtDist2_3.Name = "txtDist2_3"
        Me.txtDist2_3.Size = New System.Drawing.Size(67, 20)
        Me.txtDist2_3.TabIndex = 15
        Me.txtDist2_3.Visible = False
        '
        'txtDelta2_3
        '
        Me.txtDelta2_3.Location = New System.Drawing.Point(134, 80)
        Me.txtDelta2_3.Name = "txtDelta2_3"
        Me.txtDelta2_3.Size = New System.Drawing.Size(53, 20)
        Me.txtDelta2_3.TabIndex = 16
        Me.txtDelta2_3.Visible = False
        '
        'txtGrade2_3
        '
        Me.txtGrade2_3.Location = New System.Drawing.Point(233, 80)
        Me.txtGrade2_3.Name = "txtGrade2_3"
        Me.txtGrade2_3.Size = New System.Drawing.Size(87, 20)
        Me.txtGrade2_3.TabIndex = 17
        Me.txtGrade2_3.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(259, 333)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(77, 45)
        Me.cmdClose.TabIndex = 18
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(24, 333)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(99, 45)
        Me.cmdUpdate.TabIndex = 19
        Me.cmdUpdate.Text = "Update Block(s)"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'cmdPick1
        '
        Me.cmdPick1.Image = CType(resources.GetObject("cmdPick1.Image"), System.Drawing.Image)
        Me.cmdPick1.Location = New System.Drawing.Point(325, 2)
        Me.cmdPick1.Name = "cmdPick1"
        Me.cmdPick1.Size = New System.Drawing.Size(28, 26)
        Me.cmdPick1.TabIndex = 20
        Me.cmdPick1.UseVisualStyleBackColor = True
        '
        'cmdPick2
        '
        Me.cmdPick2.Image = CType(resources.GetObject("cmdPick2.Image"), System.Drawing.Image)
        Me.cmdPick2.Location = New System.Drawing.Point(325, 54)
        Me.cmdPick2.Name = "cmdPick2"
        Me.cmdPick2.Size = New System.Drawing.Size(28, 26)
        Me.cmdPick2.TabIndex = 21
        Me.cmdPick2.UseVisualStyleBackColor = True
        '
        'cmdPick3
        '
        Me.cmdPick3.Image = CType(resources.GetObject("cmdPick3.Image"), System.Drawing.Image)
        Me.cmdPick3.Location = New System.Drawing.Point(325, 109)
        Me.cmdPick3.Name = "cmdPick3"
        Me.cmdPick3.Size = New System.Drawing.Size(28, 26)
        Me.cmdPick3.TabIndex = 22
        Me.cmdPick3.UseVisualStyleBackColor = True
        Me.cmdPick3.Visible = False
        '
        'rbHoldGrade
        '
        Me.rbHoldGrade.AutoSize = True
        Me.rbHoldGrade.Location = New System.Drawing.Point(23, 37)
        Me.rbHoldGrade.Name = "rbHoldGrade"
        Me.rbHoldGrade.Size = New System.Drawing.Size(79, 17)
        Me.rbHoldGrade.TabIndex = 23
        Me.rbHoldGrade.TabStop = True
        Me.rbHoldGrade.Text = "Hold Grade"
        Me.rbHoldGrade.UseVisualStyleBackColor = True
        '
        'rbHoldDelta
        '
        Me.rbHoldDelta.AutoSize = True
        Me.rbHoldDelta.Location = New System.Drawing.Point(23, 60)
        Me.rbHoldDelta.Name = "rbHoldDelta"
        Me.rbHoldDelta.Size = New System.Drawing.Size(75, 17)
        Me.rbHoldDelta.TabIndex = 24
        Me.rbHoldDelta.TabStop = True
        Me.rbHoldDelta.Text = "Hold Delta"
        Me.rbHoldDelta.UseVisualStyleBackColor = True
        '
        'rbHoldDistance
        '
        Me.rbHoldDistance.AutoSize = True
        Me.rbHoldDistance.Location = New System.Drawing.Point(23, 83)
        Me.rbHoldDistance.Name = "rbHoldDistance"
        Me.rbHoldDistance.Size = New System.Drawing.Size(92, 17)
        Me.rbHoldDistance.TabIndex = 25
        Me.rbHoldDistance.TabStop = True
        Me.rbHoldDistance.Text = "Hold Distance"
        Me.rbHoldDistance.UseVisualStyleBackColor = True
        '
        'rbNoBreak
        '
        Me.rbNoBreak.AutoSize = True
        Me.rbNoBreak.Location = New System.Drawing.Point(23, 14)
        Me.rbNoBreak.Name = "rbNoBreak"
        Me.rbNoBreak.Size = New System.Drawing.Size(70, 17)
        Me.rbNoBreak.TabIndex = 26
        Me.rbNoBreak.TabStop = True
        Me.rbNoBreak.Text = "No Break"
        Me.rbNoBreak.UseVisualStyleBackColor = True
        '
        'rbHoldElevation
        '
        Me.rbHoldElevation.AutoSize = True
        Me.rbHoldElevation.Location = New System.Drawing.Point(23, 106)
        Me.rbHoldElevation.Name = "rbHoldElevation"
        Me.rbHoldElevation.Size = New System.Drawing.Size(94, 17)
        Me.rbHoldElevation.TabIndex = 27
        Me.rbHoldElevation.TabStop = True
        Me.rbHoldElevation.Text = "Hold Elevation"
        Me.rbHoldElevation.UseVisualStyleBackColor = True
        '
        'rbInterpolate
        '
        Me.rbInterpolate.AutoSize = True
        Me.rbInterpolate.Location = New System.Drawing.Point(23, 129)
        Me.rbInterpolate.Name = "rbInterpolate"
        Me.rbInterpolate.Size = New System.Drawing.Size(75, 17)
        Me.rbInterpolate.TabIndex = 28
        Me.rbInterpolate.TabStop = True
        Me.rbInterpolate.Text = "Interpolate"
        Me.rbInterpolate.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbInterpolate)
        Me.GroupBox1.Controls.Add(Me.rbHoldElevation)
        Me.GroupBox1.Controls.Add(Me.rbNoBreak)
        Me.GroupBox1.Controls.Add(Me.rbHoldDistance)
        Me.GroupBox1.Controls.Add(Me.rbHoldDelta)
        Me.GroupBox1.Controls.Add(Me.rbHoldGrade)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 142)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(126, 175)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Grading Options"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.rbDistanceEntity)
        Me.GroupBox2.Controls.Add(Me.rbDistanceLinear)
        Me.GroupBox2.Location = New System.Drawing.Point(133, 143)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(143, 99)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Distance Option"
        '
        'Button6
        '
        Me.Button6.Enabled = False
        Me.Button6.Location = New System.Drawing.Point(103, 62)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(25, 23)
        Me.Button6.TabIndex = 3
        Me.Button6.Text = "..."
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(34, 62)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Select Entity"
        '
        'rbDistanceEntity
        '
        Me.rbDistanceEntity.AutoSize = True
        Me.rbDistanceEntity.Location = New System.Drawing.Point(19, 42)
        Me.rbDistanceEntity.Name = "rbDistanceEntity"
        Me.rbDistanceEntity.Size = New System.Drawing.Size(120, 17)
        Me.rbDistanceEntity.TabIndex = 1
        Me.rbDistanceEntity.Text = "Distance Along Line"
        Me.rbDistanceEntity.UseVisualStyleBackColor = True
        '
        'rbDistanceLinear
        '
        Me.rbDistanceLinear.AutoSize = True
        Me.rbDistanceLinear.Checked = True
        Me.rbDistanceLinear.Location = New System.Drawing.Point(19, 19)
        Me.rbDistanceLinear.Name = "rbDistanceLinear"
        Me.rbDistanceLinear.Size = New System.Drawing.Size(99, 17)
        Me.rbDistanceLinear.TabIndex = 0
        Me.rbDistanceLinear.TabStop = True
        Me.rbDistanceLinear.Text = "Linear Distance"
        Me.rbDistanceLinear.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtTextSize)
        Me.GroupBox3.Controls.Add(Me.txtLeaderArrow)
        Me.GroupBox3.Controls.Add(Me.txtLeaderLength)
        Me.GroupBox3.Controls.Add(Me.lblTextSize)
        Me.GroupBox3.Controls.Add(Me.lblLeaderArrow)
        Me.GroupBox3.Controls.Add(Me.lblLeaderLength)
        Me.GroupBox3.Controls.Add(Me.chkShowDelta)
        Me.GroupBox3.Controls.Add(Me.chkShowAtSymbol)
        Me.GroupBox3.Controls.Add(Me.chkShowDistance)
        Me.GroupBox3.Controls.Add(Me.chkAppendPct)
        Me.GroupBox3.Controls.Add(Me.chkLabelGrade)
        Me.GroupBox3.Location = New System.Drawing.Point(282, 143)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(178, 174)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'txtTextSize
        '
        Me.txtTextSize.Location = New System.Drawing.Point(115, 98)
        Me.txtTextSize.Name = "txtTextSize"
        Me.txtTextSize.Size = New System.Drawing.Size(57, 20)
        Me.txtTextSize.TabIndex = 52
        '
        'txtLeaderArrow
        '
        Me.txtLeaderArrow.Location = New System.Drawing.Point(115, 138)
        Me.txtLeaderArrow.Name = "txtLeaderArrow"
        Me.txtLeaderArrow.Size = New System.Drawing.Size(57, 20)
        Me.txtLeaderArrow.TabIndex = 51
        '
        'txtLeaderLength
        '
        Me.txtLeaderLength.Location = New System.Drawing.Point(115, 118)
        Me.txtLeaderLength.Name = "txtLeaderLength"
        Me.txtLeaderLength.Size = New System.Drawing.Size(57, 20)
        Me.txtLeaderLength.TabIndex = 50
        '
        'lblTextSize
        '
        Me.lblTextSize.AutoSize = True
        Me.lblTextSize.Location = New System.Drawing.Point(27, 101)
        Me.lblTextSize.Name = "lblTextSize"
        Me.lblTextSize.Size = New System.Drawing.Size(51, 13)
        Me.lblTextSize.TabIndex = 49
        Me.lblTextSize.Text = "Text Size"
        '
        'lblLeaderArrow
        '
        Me.lblLeaderArrow.AutoSize = True
        Me.lblLeaderArrow.Location = New System.Drawing.Point(27, 141)
        Me.lblLeaderArrow.Name = "lblLeaderArrow"
        Me.lblLeaderArrow.Size = New System.Drawing.Size(70, 13)
        Me.lblLeaderArrow.TabIndex = 48
        Me.lblLeaderArrow.Text = "Leader Arrow"
        '
        'lblLeaderLength
        '
        Me.lblLeaderLength.AutoSize = True
        Me.lblLeaderLength.Location = New System.Drawing.Point(27, 121)
        Me.lblLeaderLength.Name = "lblLeaderLength"
        Me.lblLeaderLength.Size = New System.Drawing.Size(76, 13)
        Me.lblLeaderLength.TabIndex = 47
        Me.lblLeaderLength.Text = "Leader Length"
        '
        'chkShowDelta
        '
        Me.chkShowDelta.AutoSize = True
        Me.chkShowDelta.Location = New System.Drawing.Point(30, 77)
        Me.chkShowDelta.Name = "chkShowDelta"
        Me.chkShowDelta.Size = New System.Drawing.Size(81, 17)
        Me.chkShowDelta.TabIndex = 46
        Me.chkShowDelta.Text = "Show Delta"
        Me.chkShowDelta.UseVisualStyleBackColor = True
        '
        'chkShowAtSymbol
        '
        Me.chkShowAtSymbol.AutoSize = True
        Me.chkShowAtSymbol.Location = New System.Drawing.Point(30, 58)
        Me.chkShowAtSymbol.Name = "chkShowAtSymbol"
        Me.chkShowAtSymbol.Size = New System.Drawing.Size(104, 17)
        Me.chkShowAtSymbol.TabIndex = 45
        Me.chkShowAtSymbol.Text = "Show @ Symbol"
        Me.chkShowAtSymbol.UseVisualStyleBackColor = True
        '
        'chkShowDistance
        '
        Me.chkShowDistance.AutoSize = True
        Me.chkShowDistance.Location = New System.Drawing.Point(30, 39)
        Me.chkShowDistance.Name = "chkShowDistance"
        Me.chkShowDistance.Size = New System.Drawing.Size(98, 17)
        Me.chkShowDistance.TabIndex = 44
        Me.chkShowDistance.Text = "Show Distance"
        Me.chkShowDistance.UseVisualStyleBackColor = True
        '
        'chkAppendPct
        '
        Me.chkAppendPct.AutoSize = True
        Me.chkAppendPct.Location = New System.Drawing.Point(30, 20)
        Me.chkAppendPct.Name = "chkAppendPct"
        Me.chkAppendPct.Size = New System.Drawing.Size(74, 17)
        Me.chkAppendPct.TabIndex = 43
        Me.chkAppendPct.Text = "Append %"
        Me.chkAppendPct.UseVisualStyleBackColor = True
        '
        'chkLabelGrade
        '
        Me.chkLabelGrade.AutoSize = True
        Me.chkLabelGrade.Location = New System.Drawing.Point(9, 1)
        Me.chkLabelGrade.Name = "chkLabelGrade"
        Me.chkLabelGrade.Size = New System.Drawing.Size(84, 17)
        Me.chkLabelGrade.TabIndex = 42
        Me.chkLabelGrade.Text = "Label Grade"
        Me.chkLabelGrade.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdGrades)
        Me.GroupBox4.Location = New System.Drawing.Point(133, 248)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(143, 69)
        Me.GroupBox4.TabIndex = 43
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Grades"
        '
        'cmdGrades
        '
        Me.cmdGrades.Location = New System.Drawing.Point(21, 23)
        Me.cmdGrades.Name = "cmdGrades"
        Me.cmdGrades.Size = New System.Drawing.Size(93, 31)
        Me.cmdGrades.TabIndex = 0
        Me.cmdGrades.Text = "Grades"
        Me.cmdGrades.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(351, 333)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(77, 45)
        Me.cmdHelp.TabIndex = 44
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(138, 333)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(99, 45)
        Me.cmdReset.TabIndex = 45
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'cmdOptions
        '
        Me.cmdOptions.Location = New System.Drawing.Point(355, 54)
        Me.cmdOptions.Name = "cmdOptions"
        Me.cmdOptions.Size = New System.Drawing.Size(92, 26)
        Me.cmdOptions.TabIndex = 46
        Me.cmdOptions.Text = ">> Options >>"
        Me.cmdOptions.UseVisualStyleBackColor = True
        Me.cmdOptions.Visible = False
        '
        'gpOptions
        '
        Me.gpOptions.Controls.Add(Me.cboPointGroup)
        Me.gpOptions.Controls.Add(Me.Label4)
        Me.gpOptions.Location = New System.Drawing.Point(495, 31)
        Me.gpOptions.Name = "gpOptions"
        Me.gpOptions.Size = New System.Drawing.Size(248, 104)
        Me.gpOptions.TabIndex = 47
        Me.gpOptions.TabStop = False
        Me.gpOptions.Text = "CreatedPoint Options"
        Me.gpOptions.Visible = False
        '
        'cboPointGroup
        '
        Me.cboPointGroup.FormattingEnabled = True
        Me.cboPointGroup.Location = New System.Drawing.Point(75, 52)
        Me.cboPointGroup.Name = "cboPointGroup"
        Me.cboPointGroup.Size = New System.Drawing.Size(167, 21)
        Me.cboPointGroup.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Point Group"
        '
        'DropDownData1
        '
        Me.DropDownData1.DataSetName = "DropDownData"
        Me.DropDownData1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'lblGrade1_2
        '
        Me.lblGrade1_2.Location = New System.Drawing.Point(361, 31)
        Me.lblGrade1_2.Name = "lblGrade1_2"
        Me.lblGrade1_2.Size = New System.Drawing.Size(104, 17)
        Me.lblGrade1_2.TabIndex = 48
        '
        'lblGrade2_3a
        '
        Me.lblGrade2_3a.Location = New System.Drawing.Point(361, 87)
        Me.lblGrade2_3a.Name = "lblGrade2_3a"
        Me.lblGrade2_3a.Size = New System.Drawing.Size(106, 17)
        Me.lblGrade2_3a.TabIndex = 49
        '
        'lblGrade1_2b
        '
        Me.lblGrade1_2b.AutoSize = True
        Me.lblGrade1_2b.Location = New System.Drawing.Point(322, 31)
        Me.lblGrade1_2b.Name = "lblGrade1_2b"
        Me.lblGrade1_2b.Size = New System.Drawing.Size(40, 13)
        Me.lblGrade1_2b.TabIndex = 50
        Me.lblGrade1_2b.Text = "Actual:"
        '
        'lblGrade2_3b
        '
        Me.lblGrade2_3b.AutoSize = True
        Me.lblGrade2_3b.Location = New System.Drawing.Point(322, 87)
        Me.lblGrade2_3b.Name = "lblGrade2_3b"
        Me.lblGrade2_3b.Size = New System.Drawing.Size(40, 13)
        Me.lblGrade2_3b.TabIndex = 51
        Me.lblGrade2_3b.Text = "Actual:"
        '
        'frmGradeTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 399)
        Me.Controls.Add(Me.cmdPick1)
        Me.Controls.Add(Me.cmdOptions)
        Me.Controls.Add(Me.lblGrade2_3b)
        Me.Controls.Add(Me.lblGrade1_2b)
        Me.Controls.Add(Me.lblGrade2_3a)
        Me.Controls.Add(Me.lblGrade1_2)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdPick3)
        Me.Controls.Add(Me.cmdPick2)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtGrade2_3)
        Me.Controls.Add(Me.txtDelta2_3)
        Me.Controls.Add(Me.txtDist2_3)
        Me.Controls.Add(Me.txtElev3)
        Me.Controls.Add(Me.txtElev2)
        Me.Controls.Add(Me.txtGrade1_2)
        Me.Controls.Add(Me.txtDelta1_2)
        Me.Controls.Add(Me.txtDist1_2)
        Me.Controls.Add(Me.txtElev1)
        Me.Controls.Add(Me.lblElev3)
        Me.Controls.Add(Me.lblElev2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblGrade2_3)
        Me.Controls.Add(Me.lblDelta2_3)
        Me.Controls.Add(Me.lblDist2_3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gpOptions)
        Me.Name = "frmGradeTool"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Place Block!            Copyright© Sample Design Co."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.gpOptions.ResumeLayout(False)
        Me.gpOptions.PerformLayout()
        CType(Me.DropDownData1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDist2_3 As System.Windows.Forms.Label
    Friend WithEvents lblDelta2_3 As System.Windows.Forms.Label
    Friend WithEvents lblGrade2_3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblElev2 As System.Windows.Forms.Label
    Friend WithEvents lblElev3 As System.Windows.Forms.Label
    Friend WithEvents txtElev1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDist1_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtDelta1_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtGrade1_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtElev2 As System.Windows.Forms.TextBox
    Friend WithEvents txtElev3 As System.Windows.Forms.TextBox
    Friend WithEvents txtDist2_3 As System.Windows.Forms.TextBox
    Friend WithEvents txtDelta2_3 As System.Windows.Forms.TextBox
    Friend WithEvents txtGrade2_3 As System.Windows.Forms.TextBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents cmdPick1 As System.Windows.Forms.Button
    Friend WithEvents cmdPick2 As System.Windows.Forms.Button
    Friend WithEvents cmdPick3 As System.Windows.Forms.Button
    Friend WithEvents rbHoldGrade As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldDelta As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldDistance As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoBreak As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldElevation As System.Windows.Forms.RadioButton
    Friend WithEvents rbInterpolate As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDistanceLinear As System.Windows.Forms.RadioButton
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbDistanceEntity As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextSize As System.Windows.Forms.TextBox
    Friend WithEvents txtLeaderArrow As System.Windows.Forms.TextBox
    Friend WithEvents txtLeaderLength As System.Windows.Forms.TextBox
    Friend WithEvents lblTextSize As System.Windows.Forms.Label
    Friend WithEvents lblLeaderArrow As System.Windows.Forms.Label
    Friend WithEvents lblLeaderLength As System.Windows.Forms.Label
    Friend WithEvents chkShowDelta As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAtSymbol As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowDistance As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppendPct As System.Windows.Forms.CheckBox
    Friend WithEvents chkLabelGrade As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdGrades As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents cmdOptions As System.Windows.Forms.Button
    Friend WithEvents gpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cboPointGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DropDownData1 As CivilEssentials.DropDownData
    Friend WithEvents lblGrade1_2 As System.Windows.Forms.Label
    Friend WithEvents lblGrade2_3a As System.Windows.Forms.Label
    Friend WithEvents lblGrade1_2b As System.Windows.Forms.Label
    Friend WithEvents lblGrade2_3b As System.Windows.Forms.Label
End Class
