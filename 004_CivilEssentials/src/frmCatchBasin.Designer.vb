<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCatchBasin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCatchBasin))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxStructureName = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.ComboBoxStructurePartSize = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComboBoxStructurePartFamily = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ComboBoxPipePartSize = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ComboBoxPipePartFamily = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboSurface = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkAddToProfile = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBoxPipeCover = New System.Windows.Forms.TextBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.ComboBoxPipePartList = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBoxStructurePartsList = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxMinimumPipeSlope = New System.Windows.Forms.TextBox
        Me.lblSlope = New System.Windows.Forms.Label
        Me.cbxBreakPipes = New System.Windows.Forms.CheckBox
        Me.gbExistingPipe = New System.Windows.Forms.GroupBox
        Me.TextBoxStructureNameBreak = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBoxStructurePartSizeBreak = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ComboBoxStructurePartFamilyBreak = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblislessthan = New System.Windows.Forms.Label
        Me.cboNewInvertCenterObvert = New System.Windows.Forms.ComboBox
        Me.cboExistingInvertCenterObvert = New System.Windows.Forms.ComboBox
        Me.lblaboveexisting = New System.Windows.Forms.Label
        Me.TextDistanceAboveExisting = New System.Windows.Forms.TextBox
        Me.lblthenew = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblawarrningwill = New System.Windows.Forms.Label
        Me.lblstep3 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblHint = New System.Windows.Forms.Label
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.chkApplyPipeRules = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbExistingPipe.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(195, 641)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 34)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(109, 641)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(72, 34)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TextBoxStructureName)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.ComboBoxStructurePartSize)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboBoxStructurePartFamily)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 538)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(348, 93)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Default Structure Type and Size for Catch Basin"
        '
        'TextBoxStructureName
        '
        Me.TextBoxStructureName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStructureName.Location = New System.Drawing.Point(104, 66)
        Me.TextBoxStructureName.Name = "TextBoxStructureName"
        Me.TextBoxStructureName.Size = New System.Drawing.Size(235, 20)
        Me.TextBoxStructureName.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Structure Name"
        '
        'ComboBoxStructurePartSize
        '
        Me.ComboBoxStructurePartSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartSize.FormattingEnabled = True
        Me.ComboBoxStructurePartSize.Location = New System.Drawing.Point(81, 42)
        Me.ComboBoxStructurePartSize.Name = "ComboBoxStructurePartSize"
        Me.ComboBoxStructurePartSize.Size = New System.Drawing.Size(258, 21)
        Me.ComboBoxStructurePartSize.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Part Size"
        '
        'ComboBoxStructurePartFamily
        '
        Me.ComboBoxStructurePartFamily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartFamily.FormattingEnabled = True
        Me.ComboBoxStructurePartFamily.Location = New System.Drawing.Point(81, 19)
        Me.ComboBoxStructurePartFamily.Name = "ComboBoxStructurePartFamily"
        Me.ComboBoxStructurePartFamily.Size = New System.Drawing.Size(258, 21)
        Me.ComboBoxStructurePartFamily.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Part Family"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 300)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(211, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Select a default structure size and pipe size"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ComboBoxPipePartSize)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ComboBoxPipePartFamily)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(22, 465)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(348, 66)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Default Pipe Type and Size"
        '
        'ComboBoxPipePartSize
        '
        Me.ComboBoxPipePartSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPipePartSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPipePartSize.FormattingEnabled = True
        Me.ComboBoxPipePartSize.Location = New System.Drawing.Point(81, 39)
        Me.ComboBoxPipePartSize.Name = "ComboBoxPipePartSize"
        Me.ComboBoxPipePartSize.Size = New System.Drawing.Size(258, 21)
        Me.ComboBoxPipePartSize.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Part Size"
        '
        'ComboBoxPipePartFamily
        '
        Me.ComboBoxPipePartFamily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPipePartFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPipePartFamily.FormattingEnabled = True
        Me.ComboBoxPipePartFamily.Location = New System.Drawing.Point(81, 16)
        Me.ComboBoxPipePartFamily.Name = "ComboBoxPipePartFamily"
        Me.ComboBoxPipePartFamily.Size = New System.Drawing.Size(258, 21)
        Me.ComboBoxPipePartFamily.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Part Family"
        '
        'cboSurface
        '
        Me.cboSurface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSurface.FormattingEnabled = True
        Me.cboSurface.Location = New System.Drawing.Point(97, 6)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.Size = New System.Drawing.Size(140, 21)
        Me.cboSurface.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Select Surface"
        '
        'chkAddToProfile
        '
        Me.chkAddToProfile.AutoSize = True
        Me.chkAddToProfile.Location = New System.Drawing.Point(12, 32)
        Me.chkAddToProfile.Name = "chkAddToProfile"
        Me.chkAddToProfile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkAddToProfile.Size = New System.Drawing.Size(93, 17)
        Me.chkAddToProfile.TabIndex = 10
        Me.chkAddToProfile.Text = "Draw in profile"
        Me.chkAddToProfile.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(56, 83)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(131, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Pipe Cover at Catch Basin"
        '
        'TextBoxPipeCover
        '
        Me.TextBoxPipeCover.Location = New System.Drawing.Point(194, 80)
        Me.TextBoxPipeCover.Name = "TextBoxPipeCover"
        Me.TextBoxPipeCover.Size = New System.Drawing.Size(44, 20)
        Me.TextBoxPipeCover.TabIndex = 12
        Me.TextBoxPipeCover.Text = "2"
        Me.TextBoxPipeCover.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.None
        Me.cmdHelp.Location = New System.Drawing.Point(278, 641)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 34)
        Me.cmdHelp.TabIndex = 14
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'ComboBoxPipePartList
        '
        Me.ComboBoxPipePartList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPipePartList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPipePartList.FormattingEnabled = True
        Me.ComboBoxPipePartList.Location = New System.Drawing.Point(76, 319)
        Me.ComboBoxPipePartList.Name = "ComboBoxPipePartList"
        Me.ComboBoxPipePartList.Size = New System.Drawing.Size(273, 21)
        Me.ComboBoxPipePartList.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 326)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Parts List"
        '
        'ComboBoxStructurePartsList
        '
        Me.ComboBoxStructurePartsList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartsList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartsList.FormattingEnabled = True
        Me.ComboBoxStructurePartsList.Location = New System.Drawing.Point(66, 649)
        Me.ComboBoxStructurePartsList.Name = "ComboBoxStructurePartsList"
        Me.ComboBoxStructurePartsList.Size = New System.Drawing.Size(21, 21)
        Me.ComboBoxStructurePartsList.TabIndex = 18
        Me.ComboBoxStructurePartsList.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 652)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Parts List"
        Me.Label1.Visible = False
        '
        'TextBoxMinimumPipeSlope
        '
        Me.TextBoxMinimumPipeSlope.Location = New System.Drawing.Point(194, 104)
        Me.TextBoxMinimumPipeSlope.Name = "TextBoxMinimumPipeSlope"
        Me.TextBoxMinimumPipeSlope.Size = New System.Drawing.Size(47, 20)
        Me.TextBoxMinimumPipeSlope.TabIndex = 20
        Me.TextBoxMinimumPipeSlope.Text = "2.0%"
        Me.TextBoxMinimumPipeSlope.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSlope
        '
        Me.lblSlope.Location = New System.Drawing.Point(80, 107)
        Me.lblSlope.Name = "lblSlope"
        Me.lblSlope.Size = New System.Drawing.Size(107, 13)
        Me.lblSlope.TabIndex = 19
        Me.lblSlope.Text = "Slope"
        Me.lblSlope.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxBreakPipes
        '
        Me.cbxBreakPipes.AutoSize = True
        Me.cbxBreakPipes.Checked = True
        Me.cbxBreakPipes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxBreakPipes.Location = New System.Drawing.Point(13, 16)
        Me.cbxBreakPipes.Name = "cbxBreakPipes"
        Me.cbxBreakPipes.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbxBreakPipes.Size = New System.Drawing.Size(237, 17)
        Me.cbxBreakPipes.TabIndex = 21
        Me.cbxBreakPipes.Text = "Break Existing Pipes and Add Null Structures"
        Me.cbxBreakPipes.UseVisualStyleBackColor = True
        '
        'gbExistingPipe
        '
        Me.gbExistingPipe.Controls.Add(Me.TextBoxStructureNameBreak)
        Me.gbExistingPipe.Controls.Add(Me.Label11)
        Me.gbExistingPipe.Controls.Add(Me.ComboBoxStructurePartSizeBreak)
        Me.gbExistingPipe.Controls.Add(Me.Label12)
        Me.gbExistingPipe.Controls.Add(Me.ComboBoxStructurePartFamilyBreak)
        Me.gbExistingPipe.Controls.Add(Me.Label13)
        Me.gbExistingPipe.Controls.Add(Me.cbxBreakPipes)
        Me.gbExistingPipe.Location = New System.Drawing.Point(23, 348)
        Me.gbExistingPipe.Name = "gbExistingPipe"
        Me.gbExistingPipe.Size = New System.Drawing.Size(346, 113)
        Me.gbExistingPipe.TabIndex = 23
        Me.gbExistingPipe.TabStop = False
        Me.gbExistingPipe.Text = "If connecting to an existing Pipe..."
        '
        'TextBoxStructureNameBreak
        '
        Me.TextBoxStructureNameBreak.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStructureNameBreak.Location = New System.Drawing.Point(110, 83)
        Me.TextBoxStructureNameBreak.Name = "TextBoxStructureNameBreak"
        Me.TextBoxStructureNameBreak.Size = New System.Drawing.Size(227, 20)
        Me.TextBoxStructureNameBreak.TabIndex = 27
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 86)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(81, 13)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Structure Name"
        '
        'ComboBoxStructurePartSizeBreak
        '
        Me.ComboBoxStructurePartSizeBreak.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartSizeBreak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartSizeBreak.FormattingEnabled = True
        Me.ComboBoxStructurePartSizeBreak.Location = New System.Drawing.Point(87, 59)
        Me.ComboBoxStructurePartSizeBreak.Name = "ComboBoxStructurePartSizeBreak"
        Me.ComboBoxStructurePartSizeBreak.Size = New System.Drawing.Size(250, 21)
        Me.ComboBoxStructurePartSizeBreak.TabIndex = 25
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(16, 62)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Part Size"
        '
        'ComboBoxStructurePartFamilyBreak
        '
        Me.ComboBoxStructurePartFamilyBreak.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartFamilyBreak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartFamilyBreak.FormattingEnabled = True
        Me.ComboBoxStructurePartFamilyBreak.Location = New System.Drawing.Point(87, 36)
        Me.ComboBoxStructurePartFamilyBreak.Name = "ComboBoxStructurePartFamilyBreak"
        Me.ComboBoxStructurePartFamilyBreak.Size = New System.Drawing.Size(250, 21)
        Me.ComboBoxStructurePartFamilyBreak.TabIndex = 23
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(16, 39)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Part Family"
        '
        'lblislessthan
        '
        Me.lblislessthan.Location = New System.Drawing.Point(87, 174)
        Me.lblislessthan.Name = "lblislessthan"
        Me.lblislessthan.Size = New System.Drawing.Size(100, 13)
        Me.lblislessthan.TabIndex = 32
        Me.lblislessthan.Text = "is less than"
        Me.lblislessthan.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboNewInvertCenterObvert
        '
        Me.cboNewInvertCenterObvert.FormattingEnabled = True
        Me.cboNewInvertCenterObvert.Items.AddRange(New Object() {"Invert", "Center", "Obvert"})
        Me.cboNewInvertCenterObvert.Location = New System.Drawing.Point(194, 150)
        Me.cboNewInvertCenterObvert.Name = "cboNewInvertCenterObvert"
        Me.cboNewInvertCenterObvert.Size = New System.Drawing.Size(68, 21)
        Me.cboNewInvertCenterObvert.TabIndex = 31
        Me.cboNewInvertCenterObvert.Text = "Obvert"
        '
        'cboExistingInvertCenterObvert
        '
        Me.cboExistingInvertCenterObvert.FormattingEnabled = True
        Me.cboExistingInvertCenterObvert.Items.AddRange(New Object() {"Invert", "Center", "Obvert"})
        Me.cboExistingInvertCenterObvert.Location = New System.Drawing.Point(193, 196)
        Me.cboExistingInvertCenterObvert.Name = "cboExistingInvertCenterObvert"
        Me.cboExistingInvertCenterObvert.Size = New System.Drawing.Size(70, 21)
        Me.cboExistingInvertCenterObvert.TabIndex = 27
        Me.cboExistingInvertCenterObvert.Text = "Obvert"
        '
        'lblaboveexisting
        '
        Me.lblaboveexisting.AutoSize = True
        Me.lblaboveexisting.Location = New System.Drawing.Point(112, 196)
        Me.lblaboveexisting.Name = "lblaboveexisting"
        Me.lblaboveexisting.Size = New System.Drawing.Size(75, 13)
        Me.lblaboveexisting.TabIndex = 24
        Me.lblaboveexisting.Text = "above existing"
        '
        'TextDistanceAboveExisting
        '
        Me.TextDistanceAboveExisting.Location = New System.Drawing.Point(194, 174)
        Me.TextDistanceAboveExisting.Name = "TextDistanceAboveExisting"
        Me.TextDistanceAboveExisting.Size = New System.Drawing.Size(68, 20)
        Me.TextDistanceAboveExisting.TabIndex = 23
        Me.TextDistanceAboveExisting.Text = "0.0"
        '
        'lblthenew
        '
        Me.lblthenew.AutoSize = True
        Me.lblthenew.Location = New System.Drawing.Point(142, 153)
        Me.lblthenew.Name = "lblthenew"
        Me.lblthenew.Size = New System.Drawing.Size(45, 13)
        Me.lblthenew.TabIndex = 33
        Me.lblthenew.Text = "the new"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblawarrningwill)
        Me.GroupBox3.Controls.Add(Me.lblstep3)
        Me.GroupBox3.Controls.Add(Me.lblthenew)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.lblislessthan)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.cboNewInvertCenterObvert)
        Me.GroupBox3.Controls.Add(Me.lblHint)
        Me.GroupBox3.Controls.Add(Me.cboExistingInvertCenterObvert)
        Me.GroupBox3.Controls.Add(Me.TextBoxMinimumPipeSlope)
        Me.GroupBox3.Controls.Add(Me.lblaboveexisting)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TextDistanceAboveExisting)
        Me.GroupBox3.Controls.Add(Me.TextBoxPipeCover)
        Me.GroupBox3.Controls.Add(Me.lblSlope)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 60)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(359, 229)
        Me.GroupBox3.TabIndex = 34
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Priority in Design:"
        '
        'lblawarrningwill
        '
        Me.lblawarrningwill.AutoSize = True
        Me.lblawarrningwill.Location = New System.Drawing.Point(56, 130)
        Me.lblawarrningwill.Name = "lblawarrningwill"
        Me.lblawarrningwill.Size = New System.Drawing.Size(147, 13)
        Me.lblawarrningwill.TabIndex = 21
        Me.lblawarrningwill.Text = "A Warning will be displayed if:"
        '
        'lblstep3
        '
        Me.lblstep3.AutoSize = True
        Me.lblstep3.ForeColor = System.Drawing.Color.Fuchsia
        Me.lblstep3.Location = New System.Drawing.Point(9, 130)
        Me.lblstep3.Name = "lblstep3"
        Me.lblstep3.Size = New System.Drawing.Size(38, 13)
        Me.lblstep3.TabIndex = 3
        Me.lblstep3.Text = "Step 3"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.Fuchsia
        Me.Label17.Location = New System.Drawing.Point(9, 107)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(38, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Step 2"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Fuchsia
        Me.Label16.Location = New System.Drawing.Point(9, 83)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(38, 13)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Step 1"
        '
        'lblHint
        '
        Me.lblHint.Location = New System.Drawing.Point(8, 20)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(342, 59)
        Me.lblHint.TabIndex = 0
        Me.lblHint.Text = resources.GetString("lblHint.Text")
        '
        'cboPriority
        '
        Me.cboPriority.FormattingEnabled = True
        Me.cboPriority.Items.AddRange(New Object() {"Fixed Slope from CB to existing Pipe ", "Variable Slope, to a fixed height above existing Pipe"})
        Me.cboPriority.Location = New System.Drawing.Point(109, 56)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(257, 21)
        Me.cboPriority.TabIndex = 35
        Me.cboPriority.Text = "Fixed Slope from CB to existing Pipe"
        '
        'chkApplyPipeRules
        '
        Me.chkApplyPipeRules.AutoSize = True
        Me.chkApplyPipeRules.Location = New System.Drawing.Point(120, 32)
        Me.chkApplyPipeRules.Name = "chkApplyPipeRules"
        Me.chkApplyPipeRules.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkApplyPipeRules.Size = New System.Drawing.Size(106, 17)
        Me.chkApplyPipeRules.TabIndex = 36
        Me.chkApplyPipeRules.Text = "Apply Pipe Rules"
        Me.chkApplyPipeRules.UseVisualStyleBackColor = True
        '
        'frmCatchBasin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(381, 680)
        Me.Controls.Add(Me.chkApplyPipeRules)
        Me.Controls.Add(Me.cboPriority)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.gbExistingPipe)
        Me.Controls.Add(Me.ComboBoxStructurePartsList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxPipePartList)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.chkAddToProfile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboSurface)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1000, 1000)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(389, 708)
        Me.Name = "frmCatchBasin"
        Me.ShowIcon = False
        Me.Text = "www.seldadorsoftware.com"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gbExistingPipe.ResumeLayout(False)
        Me.gbExistingPipe.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartFamily As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxPipePartSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPipePartFamily As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkAddToProfile As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPipeCover As System.Windows.Forms.TextBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ComboBoxPipePartList As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartsList As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStructureName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMinimumPipeSlope As System.Windows.Forms.TextBox
    Friend WithEvents lblSlope As System.Windows.Forms.Label
    Friend WithEvents cbxBreakPipes As System.Windows.Forms.CheckBox
    Friend WithEvents gbExistingPipe As System.Windows.Forms.GroupBox
    Friend WithEvents lblaboveexisting As System.Windows.Forms.Label
    Friend WithEvents TextDistanceAboveExisting As System.Windows.Forms.TextBox
    Friend WithEvents cboExistingInvertCenterObvert As System.Windows.Forms.ComboBox
    Friend WithEvents lblislessthan As System.Windows.Forms.Label
    Friend WithEvents cboNewInvertCenterObvert As System.Windows.Forms.ComboBox
    Friend WithEvents lblthenew As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblawarrningwill As System.Windows.Forms.Label
    Friend WithEvents lblstep3 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxStructureNameBreak As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartSizeBreak As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartFamilyBreak As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkApplyPipeRules As System.Windows.Forms.CheckBox
End Class
