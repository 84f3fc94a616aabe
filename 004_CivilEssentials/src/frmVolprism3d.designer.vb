<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVolprism3d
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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.manyarea_VolGridTic3d_TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbSettings = New System.Windows.Forms.TabPage()
        Me.chkUseTopologies = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblSettingsFile = New System.Windows.Forms.Label()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Txtengineerfill = New System.Windows.Forms.TextBox()
        Me.Checkengineerfill = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboThirdSurface = New System.Windows.Forms.ComboBox()
        Me.txtStripSurfaceToCreate = New System.Windows.Forms.TextBox()
        Me.rbNone = New System.Windows.Forms.RadioButton()
        Me.rbBoundingBox = New System.Windows.Forms.RadioButton()
        Me.rbOriginalSurface = New System.Windows.Forms.RadioButton()
        Me.txtPregradeSurfaceToCreate = New System.Windows.Forms.TextBox()
        Me.chkCreatePregrade = New System.Windows.Forms.CheckBox()
        Me.Label4a = New System.Windows.Forms.Label()
        Me.txtSurfaceToCreate = New System.Windows.Forms.TextBox()
        Me.chkCreateSurface = New System.Windows.Forms.CheckBox()
        Me.txtTableHeight = New System.Windows.Forms.TextBox()
        Me.chkDraftTableInDrawing = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOutputReportFile = New System.Windows.Forms.TextBox()
        Me.chkOutputReport = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboSecondSurface = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboFirstSurface = New System.Windows.Forms.ComboBox()
        Me.tbParcels = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPregrade = New System.Windows.Forms.TextBox()
        Me.txtTopSoil = New System.Windows.Forms.TextBox()
        Me.dgParcel = New System.Windows.Forms.DataGridView()
        Me.ParcelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParcelTopSoil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParcePregrade = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lstParcel = New System.Windows.Forms.ListBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdSort = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboSite = New System.Windows.Forms.ComboBox()
        Me.tpOverallParcels = New System.Windows.Forms.TabPage()
        Me.txtOverallPregrade = New System.Windows.Forms.TextBox()
        Me.txtOverallTopSoil = New System.Windows.Forms.TextBox()
        Me.cboOverallParcel = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboOverallSite = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkProcessOverallParcels = New System.Windows.Forms.CheckBox()
        Me.manyarea_VolGridTic3d_TabControl1.SuspendLayout()
        Me.tbSettings.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tbParcels.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgParcel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOverallParcels.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(10, 563)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(192, 563)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(375, 563)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 24)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'manyarea_VolGridTic3d_TabControl1
        '
        Me.manyarea_VolGridTic3d_TabControl1.Controls.Add(Me.tbSettings)
        Me.manyarea_VolGridTic3d_TabControl1.Controls.Add(Me.tbParcels)
        Me.manyarea_VolGridTic3d_TabControl1.Controls.Add(Me.tpOverallParcels)
        Me.manyarea_VolGridTic3d_TabControl1.Location = New System.Drawing.Point(5, 10)
        Me.manyarea_VolGridTic3d_TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.manyarea_VolGridTic3d_TabControl1.Name = "manyarea_VolGridTic3d_TabControl1"
        Me.manyarea_VolGridTic3d_TabControl1.SelectedIndex = 0
        Me.manyarea_VolGridTic3d_TabControl1.Size = New System.Drawing.Size(448, 549)
        Me.manyarea_VolGridTic3d_TabControl1.TabIndex = 3
        '
        'tbSettings
        '
        Me.tbSettings.Controls.Add(Me.chkUseTopologies)
        Me.tbSettings.Controls.Add(Me.GroupBox2)
        Me.tbSettings.Controls.Add(Me.GroupBox1)
        Me.tbSettings.Controls.Add(Me.cboSecondSurface)
        Me.tbSettings.Controls.Add(Me.Label2)
        Me.tbSettings.Controls.Add(Me.Label1)
        Me.tbSettings.Controls.Add(Me.cboFirstSurface)
        Me.tbSettings.Location = New System.Drawing.Point(4, 22)
        Me.tbSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.tbSettings.Name = "tbSettings"
        Me.tbSettings.Padding = New System.Windows.Forms.Padding(2)
        Me.tbSettings.Size = New System.Drawing.Size(440, 523)
        Me.tbSettings.TabIndex = 0
        Me.tbSettings.Text = "Settings"
        Me.tbSettings.UseVisualStyleBackColor = True
        '
        'chkUseTopologies
        '
        Me.chkUseTopologies.AutoSize = True
        Me.chkUseTopologies.Location = New System.Drawing.Point(14, 488)
        Me.chkUseTopologies.Name = "chkUseTopologies"
        Me.chkUseTopologies.Size = New System.Drawing.Size(313, 17)
        Me.chkUseTopologies.TabIndex = 10
        Me.chkUseTopologies.Text = "Use Advanced Surface and Subsite Intersection Techniques"
        Me.chkUseTopologies.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.lblSettingsFile)
        Me.GroupBox2.Controls.Add(Me.cmdSaveAs)
        Me.GroupBox2.Controls.Add(Me.cmdLoad)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 414)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(413, 59)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 15)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(67, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Settings File:"
        '
        'lblSettingsFile
        '
        Me.lblSettingsFile.AutoSize = True
        Me.lblSettingsFile.Location = New System.Drawing.Point(74, 15)
        Me.lblSettingsFile.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSettingsFile.Name = "lblSettingsFile"
        Me.lblSettingsFile.Size = New System.Drawing.Size(0, 13)
        Me.lblSettingsFile.TabIndex = 2
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Location = New System.Drawing.Point(242, 34)
        Me.cmdSaveAs.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(90, 20)
        Me.cmdSaveAs.TabIndex = 1
        Me.cmdSaveAs.Text = "Save As"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(144, 34)
        Me.cmdLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(90, 20)
        Me.cmdLoad.TabIndex = 0
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Txtengineerfill)
        Me.GroupBox1.Controls.Add(Me.Checkengineerfill)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.txtPregradeSurfaceToCreate)
        Me.GroupBox1.Controls.Add(Me.chkCreatePregrade)
        Me.GroupBox1.Controls.Add(Me.Label4a)
        Me.GroupBox1.Controls.Add(Me.txtSurfaceToCreate)
        Me.GroupBox1.Controls.Add(Me.chkCreateSurface)
        Me.GroupBox1.Controls.Add(Me.txtTableHeight)
        Me.GroupBox1.Controls.Add(Me.chkDraftTableInDrawing)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtOutputReportFile)
        Me.GroupBox1.Controls.Add(Me.chkOutputReport)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 74)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(413, 336)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Txtengineerfill
        '
        Me.Txtengineerfill.Location = New System.Drawing.Point(183, 290)
        Me.Txtengineerfill.Margin = New System.Windows.Forms.Padding(2)
        Me.Txtengineerfill.Name = "Txtengineerfill"
        Me.Txtengineerfill.Size = New System.Drawing.Size(118, 20)
        Me.Txtengineerfill.TabIndex = 40
        Me.Txtengineerfill.Text = "1.2"
        '
        'Checkengineerfill
        '
        Me.Checkengineerfill.AutoSize = True
        Me.Checkengineerfill.Checked = True
        Me.Checkengineerfill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Checkengineerfill.Location = New System.Drawing.Point(10, 290)
        Me.Checkengineerfill.Margin = New System.Windows.Forms.Padding(2)
        Me.Checkengineerfill.Name = "Checkengineerfill"
        Me.Checkengineerfill.Size = New System.Drawing.Size(83, 17)
        Me.Checkengineerfill.TabIndex = 39
        Me.Checkengineerfill.Text = "Engineer Fill"
        Me.Checkengineerfill.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboThirdSurface)
        Me.GroupBox4.Controls.Add(Me.txtStripSurfaceToCreate)
        Me.GroupBox4.Controls.Add(Me.rbNone)
        Me.GroupBox4.Controls.Add(Me.rbBoundingBox)
        Me.GroupBox4.Controls.Add(Me.rbOriginalSurface)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(10, 150)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(398, 93)
        Me.GroupBox4.TabIndex = 38
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Strip Surface"
        '
        'cboThirdSurface
        '
        Me.cboThirdSurface.FormattingEnabled = True
        Me.cboThirdSurface.Location = New System.Drawing.Point(173, 45)
        Me.cboThirdSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.cboThirdSurface.Name = "cboThirdSurface"
        Me.cboThirdSurface.Size = New System.Drawing.Size(203, 21)
        Me.cboThirdSurface.TabIndex = 18
        '
        'txtStripSurfaceToCreate
        '
        Me.txtStripSurfaceToCreate.Location = New System.Drawing.Point(173, 25)
        Me.txtStripSurfaceToCreate.Margin = New System.Windows.Forms.Padding(2)
        Me.txtStripSurfaceToCreate.Name = "txtStripSurfaceToCreate"
        Me.txtStripSurfaceToCreate.Size = New System.Drawing.Size(118, 20)
        Me.txtStripSurfaceToCreate.TabIndex = 19
        Me.txtStripSurfaceToCreate.Text = "Strip"
        '
        'rbNone
        '
        Me.rbNone.AutoSize = True
        Me.rbNone.Location = New System.Drawing.Point(9, 66)
        Me.rbNone.Name = "rbNone"
        Me.rbNone.Size = New System.Drawing.Size(49, 17)
        Me.rbNone.TabIndex = 7
        Me.rbNone.Text = "none"
        Me.rbNone.UseVisualStyleBackColor = True
        '
        'rbBoundingBox
        '
        Me.rbBoundingBox.AutoSize = True
        Me.rbBoundingBox.Location = New System.Drawing.Point(9, 46)
        Me.rbBoundingBox.Name = "rbBoundingBox"
        Me.rbBoundingBox.Size = New System.Drawing.Size(83, 17)
        Me.rbBoundingBox.TabIndex = 6
        Me.rbBoundingBox.Text = "use existing "
        Me.rbBoundingBox.UseVisualStyleBackColor = True
        '
        'rbOriginalSurface
        '
        Me.rbOriginalSurface.AutoSize = True
        Me.rbOriginalSurface.Checked = True
        Me.rbOriginalSurface.Location = New System.Drawing.Point(9, 26)
        Me.rbOriginalSurface.Name = "rbOriginalSurface"
        Me.rbOriginalSurface.Size = New System.Drawing.Size(56, 17)
        Me.rbOriginalSurface.TabIndex = 5
        Me.rbOriginalSurface.TabStop = True
        Me.rbOriginalSurface.Text = "Create"
        Me.rbOriginalSurface.UseVisualStyleBackColor = True
        '
        'txtPregradeSurfaceToCreate
        '
        Me.txtPregradeSurfaceToCreate.Location = New System.Drawing.Point(183, 247)
        Me.txtPregradeSurfaceToCreate.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPregradeSurfaceToCreate.Name = "txtPregradeSurfaceToCreate"
        Me.txtPregradeSurfaceToCreate.Size = New System.Drawing.Size(118, 20)
        Me.txtPregradeSurfaceToCreate.TabIndex = 17
        Me.txtPregradeSurfaceToCreate.Text = "PreGrade"
        '
        'chkCreatePregrade
        '
        Me.chkCreatePregrade.AutoSize = True
        Me.chkCreatePregrade.Checked = True
        Me.chkCreatePregrade.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreatePregrade.Location = New System.Drawing.Point(10, 250)
        Me.chkCreatePregrade.Margin = New System.Windows.Forms.Padding(2)
        Me.chkCreatePregrade.Name = "chkCreatePregrade"
        Me.chkCreatePregrade.Size = New System.Drawing.Size(140, 17)
        Me.chkCreatePregrade.TabIndex = 15
        Me.chkCreatePregrade.Text = "CreatePregrade Surface"
        Me.chkCreatePregrade.UseVisualStyleBackColor = True
        '
        'Label4a
        '
        Me.Label4a.AutoSize = True
        Me.Label4a.Location = New System.Drawing.Point(148, 83)
        Me.Label4a.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4a.Name = "Label4a"
        Me.Label4a.Size = New System.Drawing.Size(62, 13)
        Me.Label4a.TabIndex = 11
        Me.Label4a.Text = "Text Height"
        '
        'txtSurfaceToCreate
        '
        Me.txtSurfaceToCreate.Location = New System.Drawing.Point(183, 113)
        Me.txtSurfaceToCreate.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSurfaceToCreate.Name = "txtSurfaceToCreate"
        Me.txtSurfaceToCreate.Size = New System.Drawing.Size(118, 20)
        Me.txtSurfaceToCreate.TabIndex = 8
        Me.txtSurfaceToCreate.Text = "ManyArea"
        '
        'chkCreateSurface
        '
        Me.chkCreateSurface.AutoSize = True
        Me.chkCreateSurface.Checked = True
        Me.chkCreateSurface.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateSurface.Location = New System.Drawing.Point(9, 115)
        Me.chkCreateSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.chkCreateSurface.Name = "chkCreateSurface"
        Me.chkCreateSurface.Size = New System.Drawing.Size(150, 17)
        Me.chkCreateSurface.TabIndex = 6
        Me.chkCreateSurface.Text = "Create Differential Surface"
        Me.chkCreateSurface.UseVisualStyleBackColor = True
        '
        'txtTableHeight
        '
        Me.txtTableHeight.Location = New System.Drawing.Point(232, 79)
        Me.txtTableHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTableHeight.Name = "txtTableHeight"
        Me.txtTableHeight.Size = New System.Drawing.Size(69, 20)
        Me.txtTableHeight.TabIndex = 5
        Me.txtTableHeight.Text = "1"
        '
        'chkDraftTableInDrawing
        '
        Me.chkDraftTableInDrawing.AutoSize = True
        Me.chkDraftTableInDrawing.Location = New System.Drawing.Point(9, 82)
        Me.chkDraftTableInDrawing.Margin = New System.Windows.Forms.Padding(2)
        Me.chkDraftTableInDrawing.Name = "chkDraftTableInDrawing"
        Me.chkDraftTableInDrawing.Size = New System.Drawing.Size(135, 17)
        Me.chkDraftTableInDrawing.TabIndex = 4
        Me.chkDraftTableInDrawing.Text = "Draft Table in Drawing "
        Me.chkDraftTableInDrawing.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(29, 49)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Output Report File:"
        '
        'txtOutputReportFile
        '
        Me.txtOutputReportFile.Location = New System.Drawing.Point(129, 46)
        Me.txtOutputReportFile.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOutputReportFile.Name = "txtOutputReportFile"
        Me.txtOutputReportFile.Size = New System.Drawing.Size(265, 20)
        Me.txtOutputReportFile.TabIndex = 2
        '
        'chkOutputReport
        '
        Me.chkOutputReport.AutoSize = True
        Me.chkOutputReport.Checked = True
        Me.chkOutputReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOutputReport.Location = New System.Drawing.Point(10, 32)
        Me.chkOutputReport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkOutputReport.Name = "chkOutputReport"
        Me.chkOutputReport.Size = New System.Drawing.Size(124, 17)
        Me.chkOutputReport.TabIndex = 1
        Me.chkOutputReport.Text = "Generate Report File"
        Me.chkOutputReport.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 15)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Output Options"
        '
        'cboSecondSurface
        '
        Me.cboSecondSurface.FormattingEnabled = True
        Me.cboSecondSurface.Location = New System.Drawing.Point(105, 31)
        Me.cboSecondSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.cboSecondSurface.Name = "cboSecondSurface"
        Me.cboSecondSurface.Size = New System.Drawing.Size(203, 21)
        Me.cboSecondSurface.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Second Surface"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "First Surface"
        '
        'cboFirstSurface
        '
        Me.cboFirstSurface.FormattingEnabled = True
        Me.cboFirstSurface.Location = New System.Drawing.Point(105, 7)
        Me.cboFirstSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.cboFirstSurface.Name = "cboFirstSurface"
        Me.cboFirstSurface.Size = New System.Drawing.Size(203, 21)
        Me.cboFirstSurface.TabIndex = 0
        '
        'tbParcels
        '
        Me.tbParcels.Controls.Add(Me.GroupBox3)
        Me.tbParcels.Controls.Add(Me.Label4)
        Me.tbParcels.Controls.Add(Me.cboSite)
        Me.tbParcels.Location = New System.Drawing.Point(4, 22)
        Me.tbParcels.Margin = New System.Windows.Forms.Padding(2)
        Me.tbParcels.Name = "tbParcels"
        Me.tbParcels.Padding = New System.Windows.Forms.Padding(2)
        Me.tbParcels.Size = New System.Drawing.Size(440, 523)
        Me.tbParcels.TabIndex = 1
        Me.tbParcels.Text = "Parcels"
        Me.tbParcels.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.txtPregrade)
        Me.GroupBox3.Controls.Add(Me.txtTopSoil)
        Me.GroupBox3.Controls.Add(Me.dgParcel)
        Me.GroupBox3.Controls.Add(Me.lstParcel)
        Me.GroupBox3.Controls.Add(Me.cmdAdd)
        Me.GroupBox3.Controls.Add(Me.cmdSort)
        Me.GroupBox3.Controls.Add(Me.cmdDelete)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 33)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(433, 378)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(283, 267)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(50, 13)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Pregrade"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(175, 267)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(46, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Top Soil"
        '
        'txtPregrade
        '
        Me.txtPregrade.Location = New System.Drawing.Point(256, 287)
        Me.txtPregrade.Name = "txtPregrade"
        Me.txtPregrade.Size = New System.Drawing.Size(90, 20)
        Me.txtPregrade.TabIndex = 18
        Me.txtPregrade.Text = "0.0"
        '
        'txtTopSoil
        '
        Me.txtTopSoil.Location = New System.Drawing.Point(153, 287)
        Me.txtTopSoil.Name = "txtTopSoil"
        Me.txtTopSoil.Size = New System.Drawing.Size(87, 20)
        Me.txtTopSoil.TabIndex = 17
        Me.txtTopSoil.Text = "0.0"
        '
        'dgParcel
        '
        Me.dgParcel.AllowUserToAddRows = False
        Me.dgParcel.AllowUserToDeleteRows = False
        Me.dgParcel.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgParcel.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParcelName, Me.ParcelTopSoil, Me.ParcePregrade})
        Me.dgParcel.Location = New System.Drawing.Point(7, 18)
        Me.dgParcel.Name = "dgParcel"
        Me.dgParcel.Size = New System.Drawing.Size(356, 170)
        Me.dgParcel.TabIndex = 16
        '
        'ParcelName
        '
        Me.ParcelName.HeaderText = "Parcel"
        Me.ParcelName.Name = "ParcelName"
        Me.ParcelName.ReadOnly = True
        Me.ParcelName.Width = 140
        '
        'ParcelTopSoil
        '
        Me.ParcelTopSoil.HeaderText = "Top Soil"
        Me.ParcelTopSoil.Name = "ParcelTopSoil"
        Me.ParcelTopSoil.Width = 70
        '
        'ParcePregrade
        '
        Me.ParcePregrade.HeaderText = "Pregrade"
        Me.ParcePregrade.Name = "ParcePregrade"
        Me.ParcePregrade.Width = 60
        '
        'lstParcel
        '
        Me.lstParcel.FormattingEnabled = True
        Me.lstParcel.Location = New System.Drawing.Point(7, 233)
        Me.lstParcel.Margin = New System.Windows.Forms.Padding(2)
        Me.lstParcel.Name = "lstParcel"
        Me.lstParcel.Size = New System.Drawing.Size(130, 134)
        Me.lstParcel.TabIndex = 11
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(361, 287)
        Me.cmdAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(60, 20)
        Me.cmdAdd.TabIndex = 6
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdSort
        '
        Me.cmdSort.Location = New System.Drawing.Point(364, 67)
        Me.cmdSort.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSort.Name = "cmdSort"
        Me.cmdSort.Size = New System.Drawing.Size(60, 20)
        Me.cmdSort.TabIndex = 2
        Me.cmdSort.Text = "Sort"
        Me.cmdSort.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(364, 42)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(60, 20)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 11)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Site"
        '
        'cboSite
        '
        Me.cboSite.FormattingEnabled = True
        Me.cboSite.Location = New System.Drawing.Point(33, 8)
        Me.cboSite.Margin = New System.Windows.Forms.Padding(2)
        Me.cboSite.Name = "cboSite"
        Me.cboSite.Size = New System.Drawing.Size(127, 21)
        Me.cboSite.TabIndex = 0
        '
        'tpOverallParcels
        '
        Me.tpOverallParcels.Controls.Add(Me.txtOverallPregrade)
        Me.tpOverallParcels.Controls.Add(Me.txtOverallTopSoil)
        Me.tpOverallParcels.Controls.Add(Me.cboOverallParcel)
        Me.tpOverallParcels.Controls.Add(Me.Label10)
        Me.tpOverallParcels.Controls.Add(Me.Label11)
        Me.tpOverallParcels.Controls.Add(Me.Label9)
        Me.tpOverallParcels.Controls.Add(Me.cboOverallSite)
        Me.tpOverallParcels.Controls.Add(Me.Label12)
        Me.tpOverallParcels.Controls.Add(Me.chkProcessOverallParcels)
        Me.tpOverallParcels.Location = New System.Drawing.Point(4, 22)
        Me.tpOverallParcels.Margin = New System.Windows.Forms.Padding(2)
        Me.tpOverallParcels.Name = "tpOverallParcels"
        Me.tpOverallParcels.Padding = New System.Windows.Forms.Padding(2)
        Me.tpOverallParcels.Size = New System.Drawing.Size(440, 523)
        Me.tpOverallParcels.TabIndex = 2
        Me.tpOverallParcels.Text = "Overall Parcels"
        Me.tpOverallParcels.UseVisualStyleBackColor = True
        '
        'txtOverallPregrade
        '
        Me.txtOverallPregrade.Enabled = False
        Me.txtOverallPregrade.Location = New System.Drawing.Point(264, 78)
        Me.txtOverallPregrade.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOverallPregrade.Name = "txtOverallPregrade"
        Me.txtOverallPregrade.Size = New System.Drawing.Size(72, 20)
        Me.txtOverallPregrade.TabIndex = 8
        Me.txtOverallPregrade.Text = "0"
        '
        'txtOverallTopSoil
        '
        Me.txtOverallTopSoil.Enabled = False
        Me.txtOverallTopSoil.Location = New System.Drawing.Point(178, 78)
        Me.txtOverallTopSoil.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOverallTopSoil.Name = "txtOverallTopSoil"
        Me.txtOverallTopSoil.Size = New System.Drawing.Size(72, 20)
        Me.txtOverallTopSoil.TabIndex = 7
        Me.txtOverallTopSoil.Text = "0"
        '
        'cboOverallParcel
        '
        Me.cboOverallParcel.Enabled = False
        Me.cboOverallParcel.FormattingEnabled = True
        Me.cboOverallParcel.Location = New System.Drawing.Point(36, 77)
        Me.cboOverallParcel.Margin = New System.Windows.Forms.Padding(2)
        Me.cboOverallParcel.Name = "cboOverallParcel"
        Me.cboOverallParcel.Size = New System.Drawing.Size(126, 21)
        Me.cboOverallParcel.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(176, 62)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "TopSoil"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(261, 60)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Pregrade"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(32, 62)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Parcel"
        '
        'cboOverallSite
        '
        Me.cboOverallSite.Enabled = False
        Me.cboOverallSite.FormattingEnabled = True
        Me.cboOverallSite.Location = New System.Drawing.Point(62, 32)
        Me.cboOverallSite.Margin = New System.Windows.Forms.Padding(2)
        Me.cboOverallSite.Name = "cboOverallSite"
        Me.cboOverallSite.Size = New System.Drawing.Size(145, 21)
        Me.cboOverallSite.TabIndex = 2
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(33, 35)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(25, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Site"
        '
        'chkProcessOverallParcels
        '
        Me.chkProcessOverallParcels.AutoSize = True
        Me.chkProcessOverallParcels.Location = New System.Drawing.Point(15, 16)
        Me.chkProcessOverallParcels.Margin = New System.Windows.Forms.Padding(2)
        Me.chkProcessOverallParcels.Name = "chkProcessOverallParcels"
        Me.chkProcessOverallParcels.Size = New System.Drawing.Size(133, 17)
        Me.chkProcessOverallParcels.TabIndex = 0
        Me.chkProcessOverallParcels.Text = "Process Overall Parcel"
        Me.chkProcessOverallParcels.UseVisualStyleBackColor = True
        '
        'frmVolprism3d
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 598)
        Me.Controls.Add(Me.manyarea_VolGridTic3d_TabControl1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmVolprism3d"
        Me.Text = "Prismodal Volumes"
        Me.manyarea_VolGridTic3d_TabControl1.ResumeLayout(False)
        Me.tbSettings.ResumeLayout(False)
        Me.tbSettings.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.tbParcels.ResumeLayout(False)
        Me.tbParcels.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgParcel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOverallParcels.ResumeLayout(False)
        Me.tpOverallParcels.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents manyarea_VolGridTic3d_TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbSettings As System.Windows.Forms.TabPage
    Friend WithEvents tbParcels As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFirstSurface As System.Windows.Forms.ComboBox
    Friend WithEvents cboSecondSurface As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOutputReport As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTableHeight As System.Windows.Forms.TextBox
    Friend WithEvents chkDraftTableInDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOutputReportFile As System.Windows.Forms.TextBox
    Friend WithEvents txtSurfaceToCreate As System.Windows.Forms.TextBox
    Friend WithEvents chkCreateSurface As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboSite As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdSort As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents lstParcel As System.Windows.Forms.ListBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblSettingsFile As System.Windows.Forms.Label
    Friend WithEvents dgParcel As System.Windows.Forms.DataGridView
    Friend WithEvents ParcelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParcelTopSoil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParcePregrade As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtPregrade As System.Windows.Forms.TextBox
    Friend WithEvents txtTopSoil As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPregradeSurfaceToCreate As System.Windows.Forms.TextBox
    Friend WithEvents chkCreatePregrade As System.Windows.Forms.CheckBox
    Friend WithEvents Label4a As System.Windows.Forms.Label
    Friend WithEvents tpOverallParcels As System.Windows.Forms.TabPage
    Friend WithEvents txtOverallPregrade As System.Windows.Forms.TextBox
    Friend WithEvents txtOverallTopSoil As System.Windows.Forms.TextBox
    Friend WithEvents cboOverallParcel As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboOverallSite As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkProcessOverallParcels As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbBoundingBox As System.Windows.Forms.RadioButton
    Friend WithEvents rbOriginalSurface As System.Windows.Forms.RadioButton
    Friend WithEvents rbNone As System.Windows.Forms.RadioButton
    Friend WithEvents cboThirdSurface As System.Windows.Forms.ComboBox
    Friend WithEvents txtStripSurfaceToCreate As System.Windows.Forms.TextBox
    Friend WithEvents Txtengineerfill As System.Windows.Forms.TextBox
    Friend WithEvents Checkengineerfill As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseTopologies As System.Windows.Forms.CheckBox
End Class
