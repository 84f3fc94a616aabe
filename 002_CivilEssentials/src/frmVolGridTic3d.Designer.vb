<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVolGridTic3d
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblSettingsFile = New System.Windows.Forms.Label()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboSurfaceStyle = New System.Windows.Forms.ComboBox()
        Me.txtParcelVolumeTextHeight = New System.Windows.Forms.TextBox()
        Me.Label4a = New System.Windows.Forms.Label()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.chkImportText = New System.Windows.Forms.CheckBox()
        Me.txtSurfaceToCreate = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkCreateSurface = New System.Windows.Forms.CheckBox()
        Me.txtTableHeight = New System.Windows.Forms.TextBox()
        Me.chkDraftTableInDrawing = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOutputReportFile = New System.Windows.Forms.TextBox()
        Me.chkOutputReport = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFillDepth = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtGridSpacing = New System.Windows.Forms.TextBox()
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
        Me.tbParcels.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgParcel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOverallParcels.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(9, 458)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(191, 458)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(374, 458)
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
        Me.manyarea_VolGridTic3d_TabControl1.Size = New System.Drawing.Size(448, 444)
        Me.manyarea_VolGridTic3d_TabControl1.TabIndex = 3
        '
        'tbSettings
        '
        Me.tbSettings.Controls.Add(Me.GroupBox2)
        Me.tbSettings.Controls.Add(Me.GroupBox1)
        Me.tbSettings.Controls.Add(Me.txtFillDepth)
        Me.tbSettings.Controls.Add(Me.Label7)
        Me.tbSettings.Controls.Add(Me.Label6)
        Me.tbSettings.Controls.Add(Me.txtGridSpacing)
        Me.tbSettings.Controls.Add(Me.cboSecondSurface)
        Me.tbSettings.Controls.Add(Me.Label2)
        Me.tbSettings.Controls.Add(Me.Label1)
        Me.tbSettings.Controls.Add(Me.cboFirstSurface)
        Me.tbSettings.Location = New System.Drawing.Point(4, 22)
        Me.tbSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.tbSettings.Name = "tbSettings"
        Me.tbSettings.Padding = New System.Windows.Forms.Padding(2)
        Me.tbSettings.Size = New System.Drawing.Size(440, 418)
        Me.tbSettings.TabIndex = 0
        Me.tbSettings.Text = "Settings"
        Me.tbSettings.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.lblSettingsFile)
        Me.GroupBox2.Controls.Add(Me.cmdSaveAs)
        Me.GroupBox2.Controls.Add(Me.cmdLoad)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 354)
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
        Me.cmdSaveAs.Location = New System.Drawing.Point(248, 34)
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
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.cboSurfaceStyle)
        Me.GroupBox1.Controls.Add(Me.txtParcelVolumeTextHeight)
        Me.GroupBox1.Controls.Add(Me.Label4a)
        Me.GroupBox1.Controls.Add(Me.txtScale)
        Me.GroupBox1.Controls.Add(Me.chkImportText)
        Me.GroupBox1.Controls.Add(Me.txtSurfaceToCreate)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkCreateSurface)
        Me.GroupBox1.Controls.Add(Me.txtTableHeight)
        Me.GroupBox1.Controls.Add(Me.chkDraftTableInDrawing)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtOutputReportFile)
        Me.GroupBox1.Controls.Add(Me.chkOutputReport)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 120)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(413, 233)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(29, 159)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "Surface Style"
        '
        'cboSurfaceStyle
        '
        Me.cboSurfaceStyle.FormattingEnabled = True
        Me.cboSurfaceStyle.Location = New System.Drawing.Point(145, 156)
        Me.cboSurfaceStyle.Name = "cboSurfaceStyle"
        Me.cboSurfaceStyle.Size = New System.Drawing.Size(211, 21)
        Me.cboSurfaceStyle.TabIndex = 13
        '
        'txtParcelVolumeTextHeight
        '
        Me.txtParcelVolumeTextHeight.Enabled = False
        Me.txtParcelVolumeTextHeight.Location = New System.Drawing.Point(89, 202)
        Me.txtParcelVolumeTextHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.txtParcelVolumeTextHeight.Name = "txtParcelVolumeTextHeight"
        Me.txtParcelVolumeTextHeight.Size = New System.Drawing.Size(81, 20)
        Me.txtParcelVolumeTextHeight.TabIndex = 12
        Me.txtParcelVolumeTextHeight.Text = "1"
        '
        'Label4a
        '
        Me.Label4a.AutoSize = True
        Me.Label4a.Location = New System.Drawing.Point(23, 205)
        Me.Label4a.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4a.Name = "Label4a"
        Me.Label4a.Size = New System.Drawing.Size(62, 13)
        Me.Label4a.TabIndex = 11
        Me.Label4a.Text = "Text Height"
        '
        'txtScale
        '
        Me.txtScale.Location = New System.Drawing.Point(236, 184)
        Me.txtScale.Margin = New System.Windows.Forms.Padding(2)
        Me.txtScale.Name = "txtScale"
        Me.txtScale.Size = New System.Drawing.Size(82, 20)
        Me.txtScale.TabIndex = 10
        Me.txtScale.Text = "1"
        Me.txtScale.Visible = False
        '
        'chkImportText
        '
        Me.chkImportText.AutoSize = True
        Me.chkImportText.Location = New System.Drawing.Point(9, 186)
        Me.chkImportText.Margin = New System.Windows.Forms.Padding(2)
        Me.chkImportText.Name = "chkImportText"
        Me.chkImportText.Size = New System.Drawing.Size(223, 17)
        Me.chkImportText.TabIndex = 9
        Me.chkImportText.Text = "Leave Volume Difference Text in Drawing"
        Me.chkImportText.UseVisualStyleBackColor = True
        '
        'txtSurfaceToCreate
        '
        Me.txtSurfaceToCreate.Location = New System.Drawing.Point(145, 131)
        Me.txtSurfaceToCreate.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSurfaceToCreate.Name = "txtSurfaceToCreate"
        Me.txtSurfaceToCreate.Size = New System.Drawing.Size(118, 20)
        Me.txtSurfaceToCreate.TabIndex = 8
        Me.txtSurfaceToCreate.Text = "ManyArea"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 134)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Name of New Surface"
        '
        'chkCreateSurface
        '
        Me.chkCreateSurface.AutoSize = True
        Me.chkCreateSurface.Checked = True
        Me.chkCreateSurface.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateSurface.Location = New System.Drawing.Point(9, 115)
        Me.chkCreateSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.chkCreateSurface.Name = "chkCreateSurface"
        Me.chkCreateSurface.Size = New System.Drawing.Size(198, 17)
        Me.chkCreateSurface.TabIndex = 6
        Me.chkCreateSurface.Text = "Create TIN Surface for final Volumes"
        Me.chkCreateSurface.UseVisualStyleBackColor = True
        '
        'txtTableHeight
        '
        Me.txtTableHeight.Enabled = False
        Me.txtTableHeight.Location = New System.Drawing.Point(159, 80)
        Me.txtTableHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTableHeight.Name = "txtTableHeight"
        Me.txtTableHeight.Size = New System.Drawing.Size(69, 20)
        Me.txtTableHeight.TabIndex = 5
        Me.txtTableHeight.Text = "1"
        Me.txtTableHeight.Visible = False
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
        'txtFillDepth
        '
        Me.txtFillDepth.Location = New System.Drawing.Point(105, 80)
        Me.txtFillDepth.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFillDepth.Name = "txtFillDepth"
        Me.txtFillDepth.Size = New System.Drawing.Size(120, 20)
        Me.txtFillDepth.TabIndex = 7
        Me.txtFillDepth.Text = "1.200"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 83)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Engineer Fill Depth"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 59)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Grid Spacing"
        '
        'txtGridSpacing
        '
        Me.txtGridSpacing.Location = New System.Drawing.Point(105, 56)
        Me.txtGridSpacing.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGridSpacing.Name = "txtGridSpacing"
        Me.txtGridSpacing.Size = New System.Drawing.Size(120, 20)
        Me.txtGridSpacing.TabIndex = 4
        Me.txtGridSpacing.Text = "5"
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
        Me.tbParcels.Size = New System.Drawing.Size(440, 418)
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
        Me.tpOverallParcels.Size = New System.Drawing.Size(440, 418)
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
        'frmVolGridTic3d
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 490)
        Me.Controls.Add(Me.manyarea_VolGridTic3d_TabControl1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmVolGridTic3d"
        Me.Text = "Volumes from Grid Tics"
        Me.manyarea_VolGridTic3d_TabControl1.ResumeLayout(False)
        Me.tbSettings.ResumeLayout(False)
        Me.tbSettings.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents txtGridSpacing As System.Windows.Forms.TextBox
    Friend WithEvents cboSecondSurface As System.Windows.Forms.ComboBox
    Friend WithEvents txtFillDepth As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOutputReport As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTableHeight As System.Windows.Forms.TextBox
    Friend WithEvents chkDraftTableInDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOutputReportFile As System.Windows.Forms.TextBox
    Friend WithEvents txtSurfaceToCreate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkCreateSurface As System.Windows.Forms.CheckBox
    Friend WithEvents txtParcelVolumeTextHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label4a As System.Windows.Forms.Label
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents chkImportText As System.Windows.Forms.CheckBox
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
    Friend WithEvents tpOverallParcels As System.Windows.Forms.TabPage
    Friend WithEvents chkProcessOverallParcels As System.Windows.Forms.CheckBox
    Friend WithEvents txtOverallPregrade As System.Windows.Forms.TextBox
    Friend WithEvents txtOverallTopSoil As System.Windows.Forms.TextBox
    Friend WithEvents cboOverallParcel As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboOverallSite As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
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
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cboSurfaceStyle As System.Windows.Forms.ComboBox
End Class
