Partial Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPipeEdit6))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DataGridViewPipes = New System.Windows.Forms.DataGridView()
        Me.pipeEditPipeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditStartInvertDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditEndInvertDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndinvertprojectedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditSlopeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditEndStructDropDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditStartStructDrop = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditEndStructDrop = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditStartStructDropCenter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditEndStructDropCenter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditPipePartFamilyDropDown = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.pipeEditPipeDiameterValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditPipeWidthValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditPipeHeightValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pipeEditPipeDiameterDropDown = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ContextMenuStripDGV1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemEditValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.PipeEditTableBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.PipeEdit = New CivilEssentials.PipeEdit()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgAttachedPipes = New System.Windows.Forms.DataGridView()
        Me.StructureEditPipeName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditFromStructure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditEndStructure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditFromInvertAtCenter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditToInvertAtCenter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditFromInvert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditToInvert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditPipeLength = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditDiameter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditHeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StructureEditPipeType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewStructures = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.rbShowCenter = New System.Windows.Forms.RadioButton()
        Me.rbShowProjected = New System.Windows.Forms.RadioButton()
        Me.chkShowDrop = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cboSumpSettings = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmdBulkAdjust = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rbEnforceMinimum = New System.Windows.Forms.RadioButton()
        Me.rbHoldDifferences = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbSlopeAjustEnd = New System.Windows.Forms.RadioButton()
        Me.rbSlopeAdjustStart = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboSizeChangeCausesInvertOrObvert = New System.Windows.Forms.ComboBox()
        Me.cboResizePropogation = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.rbHoldGradeDownstream = New System.Windows.Forms.RadioButton()
        Me.rbHoldGradeUpstream = New System.Windows.Forms.RadioButton()
        Me.rbNoHoldGrade = New System.Windows.Forms.RadioButton()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdHere = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lblError = New System.Windows.Forms.Label()
        Me.lblNoPipes = New System.Windows.Forms.Label()
        Me.lblSaving = New System.Windows.Forms.Label()
        Me.lblMessageToUser = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.DropDownData = New CivilEssentials.DropDownData()
        Me.structureEditStartStructnameDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructRimDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructSumpDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructSumpElevDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructDiameterDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructDropDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructDropCenterDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.structureEditStartStructAngleDGVTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNetworkNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructnameDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructRimDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructSumpDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructDropDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructAngleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructRimDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructSumpDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructDropDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructAngleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditAlignmentNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeLengthDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeThicknessDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartInvertDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndInvertDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditSlopeDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditMaterialDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartObvertDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndObvertDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeRunNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe3DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe3DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe4DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditSortOrderDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe5DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe6DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe7DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe8DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe9DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe10DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPrevPipe11DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe5DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe6DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe7DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe8DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe9DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe10DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe11DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditNextPipe4DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridViewPipes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDGV1.SuspendLayout()
        CType(Me.PipeEditTableBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PipeEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgAttachedPipes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewStructures, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.DropDownData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(1, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1312, 551)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGridViewPipes)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1304, 525)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Pipe Data"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DataGridViewPipes
        '
        Me.DataGridViewPipes.AllowUserToAddRows = False
        Me.DataGridViewPipes.AllowUserToDeleteRows = False
        Me.DataGridViewPipes.AllowUserToOrderColumns = True
        Me.DataGridViewPipes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewPipes.AutoGenerateColumns = False
        Me.DataGridViewPipes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPipes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.pipeEditPipeName, Me.pipeEditStartStructNameDataGridViewTextBoxColumn, Me.pipeEditStartInvertDataGridViewTextBoxColumn, Me.pipeEditEndInvertDataGridViewTextBoxColumn, Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn, Me.EndinvertprojectedDataGridViewTextBoxColumn, Me.pipeEditSlopeDataGridViewTextBoxColumn, Me.pipeEditEndStructDropDataGridViewTextBoxColumn, Me.pipeEditStartStructDrop, Me.pipeEditEndStructDrop, Me.pipeEditStartStructDropCenter, Me.pipeEditEndStructDropCenter, Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn, Me.pipeEditPipeLengthDataGridViewTextBoxColumn, Me.pipeEditPipePartFamilyDropDown, Me.pipeEditPipeDiameterValue, Me.pipeEditPipeWidthValue, Me.pipeEditPipeHeightValue, Me.pipeEditPipeDiameterDropDown})
        Me.DataGridViewPipes.ContextMenuStrip = Me.ContextMenuStripDGV1
        Me.DataGridViewPipes.DataSource = Me.PipeEditTableBindingSource
        Me.DataGridViewPipes.Location = New System.Drawing.Point(6, 0)
        Me.DataGridViewPipes.Name = "DataGridViewPipes"
        Me.DataGridViewPipes.Size = New System.Drawing.Size(1290, 513)
        Me.DataGridViewPipes.TabIndex = 0
        '
        'pipeEditPipeName
        '
        Me.pipeEditPipeName.DataPropertyName = "pipeEditPipeName"
        Me.pipeEditPipeName.HeaderText = "Pipe Name"
        Me.pipeEditPipeName.Name = "pipeEditPipeName"
        Me.pipeEditPipeName.ReadOnly = True
        '
        'pipeEditStartStructNameDataGridViewTextBoxColumn
        '
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructname"
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle1
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.HeaderText = "From Structure"
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.Name = "pipeEditStartStructNameDataGridViewTextBoxColumn"
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.pipeEditStartStructNameDataGridViewTextBoxColumn.Width = 86
        '
        'pipeEditStartInvertDataGridViewTextBoxColumn
        '
        Me.pipeEditStartInvertDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartInvert"
        Me.pipeEditStartInvertDataGridViewTextBoxColumn.HeaderText = "From Invert (at Center)"
        Me.pipeEditStartInvertDataGridViewTextBoxColumn.Name = "pipeEditStartInvertDataGridViewTextBoxColumn"
        Me.pipeEditStartInvertDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.pipeEditStartInvertDataGridViewTextBoxColumn.Width = 86
        '
        'pipeEditEndInvertDataGridViewTextBoxColumn
        '
        Me.pipeEditEndInvertDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndInvert"
        Me.pipeEditEndInvertDataGridViewTextBoxColumn.HeaderText = "To Invert (at Center)"
        Me.pipeEditEndInvertDataGridViewTextBoxColumn.Name = "pipeEditEndInvertDataGridViewTextBoxColumn"
        Me.pipeEditEndInvertDataGridViewTextBoxColumn.Width = 86
        '
        'pipeEditStartInvertProjectedDataGridViewTextBoxColumn
        '
        Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartInvertProjected"
        Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.HeaderText = "From Invert"
        Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Name = "pipeEditStartInvertProjectedDataGridViewTextBoxColumn"
        Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Width = 86
        '
        'EndinvertprojectedDataGridViewTextBoxColumn
        '
        Me.EndinvertprojectedDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndInvertProjected"
        Me.EndinvertprojectedDataGridViewTextBoxColumn.HeaderText = "To Invert"
        Me.EndinvertprojectedDataGridViewTextBoxColumn.Name = "EndinvertprojectedDataGridViewTextBoxColumn"
        Me.EndinvertprojectedDataGridViewTextBoxColumn.Width = 86
        '
        'pipeEditSlopeDataGridViewTextBoxColumn
        '
        Me.pipeEditSlopeDataGridViewTextBoxColumn.DataPropertyName = "pipeEditSlope"
        DataGridViewCellStyle2.Format = "N3"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.pipeEditSlopeDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.pipeEditSlopeDataGridViewTextBoxColumn.HeaderText = "Slope"
        Me.pipeEditSlopeDataGridViewTextBoxColumn.Name = "pipeEditSlopeDataGridViewTextBoxColumn"
        Me.pipeEditSlopeDataGridViewTextBoxColumn.Width = 50
        '
        'pipeEditEndStructDropDataGridViewTextBoxColumn
        '
        Me.pipeEditEndStructDropDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructDrop"
        Me.pipeEditEndStructDropDataGridViewTextBoxColumn.HeaderText = "Drop Across MH"
        Me.pipeEditEndStructDropDataGridViewTextBoxColumn.Name = "pipeEditEndStructDropDataGridViewTextBoxColumn"
        '
        'pipeEditStartStructDrop
        '
        Me.pipeEditStartStructDrop.DataPropertyName = "pipeEditStartStructDrop"
        Me.pipeEditStartStructDrop.HeaderText = "Debug StartStructDrop"
        Me.pipeEditStartStructDrop.Name = "pipeEditStartStructDrop"
        Me.pipeEditStartStructDrop.Visible = False
        '
        'pipeEditEndStructDrop
        '
        Me.pipeEditEndStructDrop.DataPropertyName = "pipeEditEndStructDrop"
        Me.pipeEditEndStructDrop.HeaderText = "Debug EndStructDrop"
        Me.pipeEditEndStructDrop.Name = "pipeEditEndStructDrop"
        Me.pipeEditEndStructDrop.Visible = False
        '
        'pipeEditStartStructDropCenter
        '
        Me.pipeEditStartStructDropCenter.DataPropertyName = "pipeEditStartStructDropCenter"
        Me.pipeEditStartStructDropCenter.HeaderText = "Debug StartStructDropCenter"
        Me.pipeEditStartStructDropCenter.Name = "pipeEditStartStructDropCenter"
        Me.pipeEditStartStructDropCenter.Visible = False
        '
        'pipeEditEndStructDropCenter
        '
        Me.pipeEditEndStructDropCenter.DataPropertyName = "pipeEditEndStructDropCenter"
        Me.pipeEditEndStructDropCenter.HeaderText = "Debug EndStructDropCenter"
        Me.pipeEditEndStructDropCenter.Name = "pipeEditEndStructDropCenter"
        Me.pipeEditEndStructDropCenter.Visible = False
        '
        'pipeEditEndstructdropcenterDataGridViewTextBoxColumn
        '
        Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructDropCenter"
        Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.HeaderText = "Drop Across MH (at Center)"
        Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Name = "pipeEditEndstructdropcenterDataGridViewTextBoxColumn"
        '
        'pipeEditPipeLengthDataGridViewTextBoxColumn
        '
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeLength"
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle3
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn.HeaderText = "Pipe Length"
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn.Name = "pipeEditPipeLengthDataGridViewTextBoxColumn"
        Me.pipeEditPipeLengthDataGridViewTextBoxColumn.ReadOnly = True
        '
        'pipeEditPipePartFamilyDropDown
        '
        Me.pipeEditPipePartFamilyDropDown.DataPropertyName = "pipeEditPipePartFamilyDropDown"
        Me.pipeEditPipePartFamilyDropDown.HeaderText = "Part Family"
        Me.pipeEditPipePartFamilyDropDown.Name = "pipeEditPipePartFamilyDropDown"
        Me.pipeEditPipePartFamilyDropDown.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.pipeEditPipePartFamilyDropDown.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'pipeEditPipeDiameterValue
        '
        Me.pipeEditPipeDiameterValue.DataPropertyName = "pipeEditPipeDiameterValue"
        Me.pipeEditPipeDiameterValue.HeaderText = "Diameter"
        Me.pipeEditPipeDiameterValue.Name = "pipeEditPipeDiameterValue"
        '
        'pipeEditPipeWidthValue
        '
        Me.pipeEditPipeWidthValue.DataPropertyName = "pipeEditPipeWidthValue"
        Me.pipeEditPipeWidthValue.HeaderText = "Width"
        Me.pipeEditPipeWidthValue.Name = "pipeEditPipeWidthValue"
        '
        'pipeEditPipeHeightValue
        '
        Me.pipeEditPipeHeightValue.DataPropertyName = "pipeEditPipeHeightValue"
        Me.pipeEditPipeHeightValue.HeaderText = "Height"
        Me.pipeEditPipeHeightValue.Name = "pipeEditPipeHeightValue"
        '
        'pipeEditPipeDiameterDropDown
        '
        Me.pipeEditPipeDiameterDropDown.DataPropertyName = "pipeEditPipeDiameterDropDown"
        Me.pipeEditPipeDiameterDropDown.HeaderText = "Diameter"
        Me.pipeEditPipeDiameterDropDown.Name = "pipeEditPipeDiameterDropDown"
        '
        'ContextMenuStripDGV1
        '
        Me.ContextMenuStripDGV1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemEditValue})
        Me.ContextMenuStripDGV1.Name = "ContextMenuStripDGV1"
        Me.ContextMenuStripDGV1.Size = New System.Drawing.Size(163, 26)
        '
        'ToolStripMenuItemEditValue
        '
        Me.ToolStripMenuItemEditValue.Name = "ToolStripMenuItemEditValue"
        Me.ToolStripMenuItemEditValue.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemEditValue.Size = New System.Drawing.Size(162, 22)
        Me.ToolStripMenuItemEditValue.Text = "Edit Value"
        '
        'PipeEditTableBindingSource
        '
        Me.PipeEditTableBindingSource.DataMember = "PipeEditTable"
        Me.PipeEditTableBindingSource.DataSource = Me.PipeEdit
        Me.PipeEditTableBindingSource.Filter = "PipeEditPipeLength > 0"
        '
        'PipeEdit
        '
        Me.PipeEdit.DataSetName = "PipeEdit"
        Me.PipeEdit.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.dgAttachedPipes)
        Me.TabPage2.Controls.Add(Me.DataGridViewStructures)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1304, 525)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Structures"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 399)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(282, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Pipes that are attached to the currently selected Structure:"
        '
        'dgAttachedPipes
        '
        Me.dgAttachedPipes.AllowUserToAddRows = False
        Me.dgAttachedPipes.AllowUserToDeleteRows = False
        Me.dgAttachedPipes.AllowUserToOrderColumns = True
        Me.dgAttachedPipes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgAttachedPipes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAttachedPipes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StructureEditPipeName, Me.StructureEditFromStructure, Me.StructureEditEndStructure, Me.StructureEditFromInvertAtCenter, Me.StructureEditToInvertAtCenter, Me.StructureEditFromInvert, Me.StructureEditToInvert, Me.StructureEditPipeLength, Me.StructureEditDiameter, Me.StructureEditHeight, Me.StructureEditWidth, Me.StructureEditPipeType})
        Me.dgAttachedPipes.Location = New System.Drawing.Point(5, 413)
        Me.dgAttachedPipes.MultiSelect = False
        Me.dgAttachedPipes.Name = "dgAttachedPipes"
        Me.dgAttachedPipes.ReadOnly = True
        Me.dgAttachedPipes.Size = New System.Drawing.Size(1296, 109)
        Me.dgAttachedPipes.TabIndex = 1
        '
        'StructureEditPipeName
        '
        Me.StructureEditPipeName.HeaderText = "Pipe Name"
        Me.StructureEditPipeName.Name = "StructureEditPipeName"
        Me.StructureEditPipeName.ReadOnly = True
        '
        'StructureEditFromStructure
        '
        Me.StructureEditFromStructure.HeaderText = "From Structure"
        Me.StructureEditFromStructure.Name = "StructureEditFromStructure"
        Me.StructureEditFromStructure.ReadOnly = True
        Me.StructureEditFromStructure.Width = 120
        '
        'StructureEditEndStructure
        '
        Me.StructureEditEndStructure.HeaderText = "End Structure"
        Me.StructureEditEndStructure.Name = "StructureEditEndStructure"
        Me.StructureEditEndStructure.ReadOnly = True
        '
        'StructureEditFromInvertAtCenter
        '
        Me.StructureEditFromInvertAtCenter.HeaderText = "From Invert (at Center)"
        Me.StructureEditFromInvertAtCenter.Name = "StructureEditFromInvertAtCenter"
        Me.StructureEditFromInvertAtCenter.ReadOnly = True
        Me.StructureEditFromInvertAtCenter.Width = 140
        '
        'StructureEditToInvertAtCenter
        '
        Me.StructureEditToInvertAtCenter.HeaderText = "To Invert (at Center)"
        Me.StructureEditToInvertAtCenter.Name = "StructureEditToInvertAtCenter"
        Me.StructureEditToInvertAtCenter.ReadOnly = True
        Me.StructureEditToInvertAtCenter.Width = 130
        '
        'StructureEditFromInvert
        '
        Me.StructureEditFromInvert.HeaderText = "From Invert"
        Me.StructureEditFromInvert.Name = "StructureEditFromInvert"
        Me.StructureEditFromInvert.ReadOnly = True
        '
        'StructureEditToInvert
        '
        Me.StructureEditToInvert.HeaderText = "To Invert"
        Me.StructureEditToInvert.Name = "StructureEditToInvert"
        Me.StructureEditToInvert.ReadOnly = True
        '
        'StructureEditPipeLength
        '
        Me.StructureEditPipeLength.HeaderText = "Length"
        Me.StructureEditPipeLength.Name = "StructureEditPipeLength"
        Me.StructureEditPipeLength.ReadOnly = True
        '
        'StructureEditDiameter
        '
        Me.StructureEditDiameter.HeaderText = "Diameter"
        Me.StructureEditDiameter.Name = "StructureEditDiameter"
        Me.StructureEditDiameter.ReadOnly = True
        '
        'StructureEditHeight
        '
        Me.StructureEditHeight.HeaderText = "Height"
        Me.StructureEditHeight.Name = "StructureEditHeight"
        Me.StructureEditHeight.ReadOnly = True
        '
        'StructureEditWidth
        '
        Me.StructureEditWidth.HeaderText = "Width"
        Me.StructureEditWidth.Name = "StructureEditWidth"
        Me.StructureEditWidth.ReadOnly = True
        '
        'StructureEditPipeType
        '
        Me.StructureEditPipeType.HeaderText = "Shape Code"
        Me.StructureEditPipeType.Name = "StructureEditPipeType"
        Me.StructureEditPipeType.ReadOnly = True
        Me.StructureEditPipeType.Visible = False
        '
        'DataGridViewStructures
        '
        Me.DataGridViewStructures.AllowUserToAddRows = False
        Me.DataGridViewStructures.AllowUserToDeleteRows = False
        Me.DataGridViewStructures.AllowUserToOrderColumns = True
        Me.DataGridViewStructures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewStructures.AutoGenerateColumns = False
        Me.DataGridViewStructures.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewStructures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.structureEditStartStructnameDGVTextBoxColumn, Me.structureEditStartStructRimDGVTextBoxColumn, Me.structureEditStartStructSumpDGVTextBoxColumn, Me.structureEditStartStructSumpElevDGVTextBoxColumn, Me.structureEditStartStructDiameterDGVTextBoxColumn, Me.structureEditStartStructDropDGVTextBoxColumn, Me.structureEditStartStructDropCenterDGVTextBoxColumn, Me.structureEditStartStructAngleDGVTextBoxColumn, Me.PipeEditNetworkNameDataGridViewTextBoxColumn, Me.PipeEditStartStructnameDataGridViewTextBoxColumn1, Me.PipeEditStartStructRimDataGridViewTextBoxColumn, Me.PipeEditStartStructSumpDataGridViewTextBoxColumn, Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn, Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn, Me.PipeEditStartStructDropDataGridViewTextBoxColumn, Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn, Me.PipeEditStartStructAngleDataGridViewTextBoxColumn, Me.PipeEditEndStructNameDataGridViewTextBoxColumn, Me.PipeEditEndStructRimDataGridViewTextBoxColumn, Me.PipeEditEndStructSumpDataGridViewTextBoxColumn, Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn, Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn, Me.PipeEditEndStructDropDataGridViewTextBoxColumn1, Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1, Me.PipeEditEndStructAngleDataGridViewTextBoxColumn, Me.PipeEditAlignmentNameDataGridViewTextBoxColumn, Me.PipeEditPipeNameDataGridViewTextBoxColumn, Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn, Me.PipeEditPipeLengthDataGridViewTextBoxColumn1, Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn, Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn, Me.PipeEditPipeThicknessDataGridViewTextBoxColumn, Me.PipeEditStartInvertDataGridViewTextBoxColumn1, Me.PipeEditEndInvertDataGridViewTextBoxColumn1, Me.PipeEditSlopeDataGridViewTextBoxColumn1, Me.PipeEditMaterialDataGridViewTextBoxColumn, Me.PipeEditStartObvertDataGridViewTextBoxColumn, Me.PipeEditEndObvertDataGridViewTextBoxColumn, Me.PipeEditPipeRunNameDataGridViewTextBoxColumn, Me.PipeEditNextPipe1DataGridViewTextBoxColumn, Me.PipeEditNextPipe2DataGridViewTextBoxColumn, Me.PipeEditNextPipe3DataGridViewTextBoxColumn, Me.PipeEditPrevPipe1DataGridViewTextBoxColumn, Me.PipeEditPrevPipe2DataGridViewTextBoxColumn, Me.PipeEditPrevPipe3DataGridViewTextBoxColumn, Me.PipeEditPrevPipe4DataGridViewTextBoxColumn, Me.PipeEditSortOrderDataGridViewTextBoxColumn, Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1, Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn, Me.PipeEditPrevPipe5DataGridViewTextBoxColumn, Me.PipeEditPrevPipe6DataGridViewTextBoxColumn, Me.PipeEditPrevPipe7DataGridViewTextBoxColumn, Me.PipeEditPrevPipe8DataGridViewTextBoxColumn, Me.PipeEditPrevPipe9DataGridViewTextBoxColumn, Me.PipeEditPrevPipe10DataGridViewTextBoxColumn, Me.PipeEditPrevPipe11DataGridViewTextBoxColumn, Me.PipeEditNextPipe5DataGridViewTextBoxColumn, Me.PipeEditNextPipe6DataGridViewTextBoxColumn, Me.PipeEditNextPipe7DataGridViewTextBoxColumn, Me.PipeEditNextPipe8DataGridViewTextBoxColumn, Me.PipeEditNextPipe9DataGridViewTextBoxColumn, Me.PipeEditNextPipe10DataGridViewTextBoxColumn, Me.PipeEditNextPipe11DataGridViewTextBoxColumn, Me.PipeEditNextPipe4DataGridViewTextBoxColumn, Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn, Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn, Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn, Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn, Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn, Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn})
        Me.DataGridViewStructures.DataSource = Me.PipeEditTableBindingSource
        Me.DataGridViewStructures.Location = New System.Drawing.Point(3, 6)
        Me.DataGridViewStructures.Name = "DataGridViewStructures"
        Me.DataGridViewStructures.Size = New System.Drawing.Size(1294, 381)
        Me.DataGridViewStructures.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.cmdBulkAdjust)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox8)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1304, 525)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Options"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.rbShowCenter)
        Me.GroupBox10.Controls.Add(Me.rbShowProjected)
        Me.GroupBox10.Controls.Add(Me.chkShowDrop)
        Me.GroupBox10.Location = New System.Drawing.Point(5, 409)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(862, 82)
        Me.GroupBox10.TabIndex = 30
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Work at Structure Center, or Outer Wall of Structure"
        '
        'rbShowCenter
        '
        Me.rbShowCenter.AutoSize = True
        Me.rbShowCenter.Location = New System.Drawing.Point(17, 31)
        Me.rbShowCenter.Name = "rbShowCenter"
        Me.rbShowCenter.Size = New System.Drawing.Size(326, 17)
        Me.rbShowCenter.TabIndex = 4
        Me.rbShowCenter.TabStop = True
        Me.rbShowCenter.Text = "Show pipe invert and drops based on the center of the structure"
        Me.rbShowCenter.UseVisualStyleBackColor = True
        '
        'rbShowProjected
        '
        Me.rbShowProjected.AutoSize = True
        Me.rbShowProjected.Checked = True
        Me.rbShowProjected.Location = New System.Drawing.Point(17, 14)
        Me.rbShowProjected.Name = "rbShowProjected"
        Me.rbShowProjected.Size = New System.Drawing.Size(455, 17)
        Me.rbShowProjected.TabIndex = 3
        Me.rbShowProjected.TabStop = True
        Me.rbShowProjected.Text = "Show pipe invert and drops based on where the pipe meets the outside wall of the s" & _
    "tructure"
        Me.rbShowProjected.UseVisualStyleBackColor = True
        '
        'chkShowDrop
        '
        Me.chkShowDrop.AutoSize = True
        Me.chkShowDrop.Checked = True
        Me.chkShowDrop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowDrop.Location = New System.Drawing.Point(17, 60)
        Me.chkShowDrop.Name = "chkShowDrop"
        Me.chkShowDrop.Size = New System.Drawing.Size(266, 17)
        Me.chkShowDrop.TabIndex = 2
        Me.chkShowDrop.Text = "Show drop across structure on the ""Pipe Data"" tab"
        Me.chkShowDrop.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cboSumpSettings)
        Me.GroupBox7.Controls.Add(Me.Label18)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(11, 358)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(859, 45)
        Me.GroupBox7.TabIndex = 29
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Sumps"
        '
        'cboSumpSettings
        '
        Me.cboSumpSettings.FormattingEnabled = True
        Me.cboSumpSettings.Items.AddRange(New Object() {"Raised or Lowered to maintain a sump value lower than the bottom pipe.", "Lowered if required to maintain a sump value. (Never automatically raise the sump)", "Nothing (sump is not adjusted)"})
        Me.cboSumpSettings.Location = New System.Drawing.Point(301, 14)
        Me.cboSumpSettings.Name = "cboSumpSettings"
        Me.cboSumpSettings.Size = New System.Drawing.Size(402, 21)
        Me.cboSumpSettings.TabIndex = 1
        Me.cboSumpSettings.Text = "Raised or Lowered to maintain a sump value lower than the bottom pipe."
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(281, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "When the invert of a pipe is change then the sump will be:"
        '
        'cmdBulkAdjust
        '
        Me.cmdBulkAdjust.Location = New System.Drawing.Point(11, 497)
        Me.cmdBulkAdjust.Name = "cmdBulkAdjust"
        Me.cmdBulkAdjust.Size = New System.Drawing.Size(146, 27)
        Me.cmdBulkAdjust.TabIndex = 28
        Me.cmdBulkAdjust.Text = "Raise/Lower Network"
        Me.cmdBulkAdjust.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.TextBox1)
        Me.GroupBox9.Controls.Add(Me.Label17)
        Me.GroupBox9.Controls.Add(Me.Label19)
        Me.GroupBox9.Controls.Add(Me.Label13)
        Me.GroupBox9.Controls.Add(Me.rbEnforceMinimum)
        Me.GroupBox9.Controls.Add(Me.rbHoldDifferences)
        Me.GroupBox9.Location = New System.Drawing.Point(11, 114)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(859, 95)
        Me.GroupBox9.TabIndex = 27
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Hold Grade Rules"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(116, 64)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(63, 20)
        Me.TextBox1.TabIndex = 18
        Me.TextBox1.Text = "0.15"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(34, 64)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(76, 13)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "Min Difference"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(202, 44)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(505, 40)
        Me.Label19.TabIndex = 16
        Me.Label19.Text = "The upstream and downstream pipes will not be adjusted unless the differences betw" & _
    "een them is less than the minimum amount specified here." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(202, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(643, 28)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "The existing drops across the manholes are maintained.  The upstream or downstream" & _
    " pipes will be moved so that the same drop across the manhole is preserved"
        '
        'rbEnforceMinimum
        '
        Me.rbEnforceMinimum.AutoSize = True
        Me.rbEnforceMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbEnforceMinimum.Location = New System.Drawing.Point(11, 42)
        Me.rbEnforceMinimum.Name = "rbEnforceMinimum"
        Me.rbEnforceMinimum.Size = New System.Drawing.Size(190, 17)
        Me.rbEnforceMinimum.TabIndex = 1
        Me.rbEnforceMinimum.Text = "Enforce Minimum Differences"
        Me.rbEnforceMinimum.UseVisualStyleBackColor = True
        '
        'rbHoldDifferences
        '
        Me.rbHoldDifferences.AutoSize = True
        Me.rbHoldDifferences.Checked = True
        Me.rbHoldDifferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbHoldDifferences.Location = New System.Drawing.Point(11, 19)
        Me.rbHoldDifferences.Name = "rbHoldDifferences"
        Me.rbHoldDifferences.Size = New System.Drawing.Size(120, 17)
        Me.rbHoldDifferences.TabIndex = 0
        Me.rbHoldDifferences.TabStop = True
        Me.rbHoldDifferences.Text = "Hold Differences"
        Me.rbHoldDifferences.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.rbSlopeAjustEnd)
        Me.GroupBox4.Controls.Add(Me.rbSlopeAdjustStart)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 298)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(858, 57)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "When you adjust the slope"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(206, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(617, 28)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "When you adjust the slope, this determines whether the start elevation or the end" & _
    " elevation of the pipe will be adjusted. "
        '
        'rbSlopeAjustEnd
        '
        Me.rbSlopeAjustEnd.AutoSize = True
        Me.rbSlopeAjustEnd.Checked = True
        Me.rbSlopeAjustEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSlopeAjustEnd.Location = New System.Drawing.Point(11, 34)
        Me.rbSlopeAjustEnd.Name = "rbSlopeAjustEnd"
        Me.rbSlopeAjustEnd.Size = New System.Drawing.Size(179, 17)
        Me.rbSlopeAjustEnd.TabIndex = 1
        Me.rbSlopeAjustEnd.TabStop = True
        Me.rbSlopeAjustEnd.Text = "Adjust End Invert / Obvert "
        Me.rbSlopeAjustEnd.UseVisualStyleBackColor = True
        '
        'rbSlopeAdjustStart
        '
        Me.rbSlopeAdjustStart.AutoSize = True
        Me.rbSlopeAdjustStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSlopeAdjustStart.Location = New System.Drawing.Point(11, 16)
        Me.rbSlopeAdjustStart.Name = "rbSlopeAdjustStart"
        Me.rbSlopeAdjustStart.Size = New System.Drawing.Size(180, 17)
        Me.rbSlopeAdjustStart.TabIndex = 0
        Me.rbSlopeAdjustStart.Text = "Adjust Start Invert / Obvert"
        Me.rbSlopeAdjustStart.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.cboSizeChangeCausesInvertOrObvert)
        Me.GroupBox6.Controls.Add(Me.cboResizePropogation)
        Me.GroupBox6.Location = New System.Drawing.Point(11, 211)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(859, 84)
        Me.GroupBox6.TabIndex = 25
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "When Changing Pipe Size"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(336, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(495, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Resizing Upstream only occurs when the upstream pipes are larger than the pipe you" & _
    " are adjusting"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(336, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(453, 26)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Resizing Downstream only occurs when the downstream pipes are smaller than the pip" & _
    "e you are adjusting"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "How to Change Size"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 38)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(97, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Resize Other Pipes"
        '
        'cboSizeChangeCausesInvertOrObvert
        '
        Me.cboSizeChangeCausesInvertOrObvert.FormattingEnabled = True
        Me.cboSizeChangeCausesInvertOrObvert.Items.AddRange(New Object() {"Adjust Obvert (Hold Invert)", "Adjust Invert (Hold Obvert)", "Adjust Invert and Obvert (Hold Center)"})
        Me.cboSizeChangeCausesInvertOrObvert.Location = New System.Drawing.Point(133, 13)
        Me.cboSizeChangeCausesInvertOrObvert.Name = "cboSizeChangeCausesInvertOrObvert"
        Me.cboSizeChangeCausesInvertOrObvert.Size = New System.Drawing.Size(196, 21)
        Me.cboSizeChangeCausesInvertOrObvert.TabIndex = 3
        Me.cboSizeChangeCausesInvertOrObvert.Text = "Adjust Invert (Hold Obvert)"
        '
        'cboResizePropogation
        '
        Me.cboResizePropogation.FormattingEnabled = True
        Me.cboResizePropogation.Items.AddRange(New Object() {"Resize Downstream", "Resize Upstream", "Resize Upstream and Downstream", "Do Not Resize any other Pipes"})
        Me.cboResizePropogation.Location = New System.Drawing.Point(133, 35)
        Me.cboResizePropogation.Name = "cboResizePropogation"
        Me.cboResizePropogation.Size = New System.Drawing.Size(196, 21)
        Me.cboResizePropogation.TabIndex = 2
        Me.cboResizePropogation.Text = "Resize Upstream and Downstream"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.rbHoldGradeDownstream)
        Me.GroupBox8.Controls.Add(Me.rbHoldGradeUpstream)
        Me.GroupBox8.Controls.Add(Me.rbNoHoldGrade)
        Me.GroupBox8.Location = New System.Drawing.Point(11, 18)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(859, 93)
        Me.GroupBox8.TabIndex = 24
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Which way to Work?"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(146, 73)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(550, 20)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "No Invert/Obverts will change. The slope of the current pipe will change."
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(146, 42)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(707, 44)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(146, 10)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(710, 45)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = resources.GetString("Label16.Text")
        '
        'rbHoldGradeDownstream
        '
        Me.rbHoldGradeDownstream.AutoSize = True
        Me.rbHoldGradeDownstream.Checked = True
        Me.rbHoldGradeDownstream.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbHoldGradeDownstream.Location = New System.Drawing.Point(11, 42)
        Me.rbHoldGradeDownstream.Name = "rbHoldGradeDownstream"
        Me.rbHoldGradeDownstream.Size = New System.Drawing.Size(96, 17)
        Me.rbHoldGradeDownstream.TabIndex = 2
        Me.rbHoldGradeDownstream.TabStop = True
        Me.rbHoldGradeDownstream.Text = "DownStream"
        Me.rbHoldGradeDownstream.UseVisualStyleBackColor = True
        '
        'rbHoldGradeUpstream
        '
        Me.rbHoldGradeUpstream.AutoSize = True
        Me.rbHoldGradeUpstream.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbHoldGradeUpstream.Location = New System.Drawing.Point(11, 12)
        Me.rbHoldGradeUpstream.Name = "rbHoldGradeUpstream"
        Me.rbHoldGradeUpstream.Size = New System.Drawing.Size(84, 17)
        Me.rbHoldGradeUpstream.TabIndex = 1
        Me.rbHoldGradeUpstream.Text = "Up Stream"
        Me.rbHoldGradeUpstream.UseVisualStyleBackColor = True
        '
        'rbNoHoldGrade
        '
        Me.rbNoHoldGrade.AutoSize = True
        Me.rbNoHoldGrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNoHoldGrade.Location = New System.Drawing.Point(11, 71)
        Me.rbNoHoldGrade.Name = "rbNoHoldGrade"
        Me.rbNoHoldGrade.Size = New System.Drawing.Size(126, 17)
        Me.rbNoHoldGrade.TabIndex = 3
        Me.rbNoHoldGrade.Text = "No Holding Grade"
        Me.rbNoHoldGrade.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(477, 557)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(79, 38)
        Me.cmdLoad.TabIndex = 31
        Me.cmdLoad.Text = "Load Run"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdHere
        '
        Me.cmdHere.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHere.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHere.ForeColor = System.Drawing.Color.Red
        Me.cmdHere.Location = New System.Drawing.Point(284, 573)
        Me.cmdHere.Name = "cmdHere"
        Me.cmdHere.Size = New System.Drawing.Size(50, 22)
        Me.cmdHere.TabIndex = 29
        Me.cmdHere.Text = "Here"
        Me.cmdHere.UseVisualStyleBackColor = True
        Me.cmdHere.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(692, 557)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(85, 38)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(606, 557)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 38)
        Me.cmdOk.TabIndex = 27
        Me.cmdOk.Text = "Save"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'lblError
        '
        Me.lblError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblError.AutoSize = True
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(37, 578)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(361, 13)
        Me.lblError.TabIndex = 30
        Me.lblError.Text = "There were errors found on the pipe network.  Click                  for more info"
        Me.lblError.Visible = False
        '
        'lblNoPipes
        '
        Me.lblNoPipes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNoPipes.AutoSize = True
        Me.lblNoPipes.Location = New System.Drawing.Point(46, 557)
        Me.lblNoPipes.Name = "lblNoPipes"
        Me.lblNoPipes.Size = New System.Drawing.Size(268, 13)
        Me.lblNoPipes.TabIndex = 36
        Me.lblNoPipes.Text = "There are no pipes selected. There is nothing to display"
        '
        'lblSaving
        '
        Me.lblSaving.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaving.AutoSize = True
        Me.lblSaving.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaving.Location = New System.Drawing.Point(78, 568)
        Me.lblSaving.Name = "lblSaving"
        Me.lblSaving.Size = New System.Drawing.Size(172, 16)
        Me.lblSaving.TabIndex = 37
        Me.lblSaving.Text = "Saving ..... Please Wait!"
        Me.lblSaving.Visible = False
        '
        'lblMessageToUser
        '
        Me.lblMessageToUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessageToUser.Location = New System.Drawing.Point(322, 4)
        Me.lblMessageToUser.Name = "lblMessageToUser"
        Me.lblMessageToUser.Size = New System.Drawing.Size(987, 13)
        Me.lblMessageToUser.TabIndex = 38
        Me.lblMessageToUser.Text = "Message To User"
        Me.lblMessageToUser.Visible = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdHelp.Location = New System.Drawing.Point(798, 557)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 38)
        Me.cmdHelp.TabIndex = 39
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'DropDownData
        '
        Me.DropDownData.DataSetName = "DropDownData"
        Me.DropDownData.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'structureEditStartStructnameDGVTextBoxColumn
        '
        Me.structureEditStartStructnameDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructname"
        Me.structureEditStartStructnameDGVTextBoxColumn.HeaderText = "Struct Name"
        Me.structureEditStartStructnameDGVTextBoxColumn.Name = "structureEditStartStructnameDGVTextBoxColumn"
        Me.structureEditStartStructnameDGVTextBoxColumn.ReadOnly = True
        '
        'structureEditStartStructRimDGVTextBoxColumn
        '
        Me.structureEditStartStructRimDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructRim"
        Me.structureEditStartStructRimDGVTextBoxColumn.HeaderText = "Rim"
        Me.structureEditStartStructRimDGVTextBoxColumn.Name = "structureEditStartStructRimDGVTextBoxColumn"
        '
        'structureEditStartStructSumpDGVTextBoxColumn
        '
        Me.structureEditStartStructSumpDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructSump"
        Me.structureEditStartStructSumpDGVTextBoxColumn.HeaderText = "Sump"
        Me.structureEditStartStructSumpDGVTextBoxColumn.Name = "structureEditStartStructSumpDGVTextBoxColumn"
        '
        'structureEditStartStructSumpElevDGVTextBoxColumn
        '
        Me.structureEditStartStructSumpElevDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructSumpelev"
        Me.structureEditStartStructSumpElevDGVTextBoxColumn.HeaderText = "Sump Elev"
        Me.structureEditStartStructSumpElevDGVTextBoxColumn.Name = "structureEditStartStructSumpElevDGVTextBoxColumn"
        Me.structureEditStartStructSumpElevDGVTextBoxColumn.ReadOnly = True
        '
        'structureEditStartStructDiameterDGVTextBoxColumn
        '
        Me.structureEditStartStructDiameterDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructDiameter"
        Me.structureEditStartStructDiameterDGVTextBoxColumn.HeaderText = "Diameter"
        Me.structureEditStartStructDiameterDGVTextBoxColumn.Name = "structureEditStartStructDiameterDGVTextBoxColumn"
        Me.structureEditStartStructDiameterDGVTextBoxColumn.ReadOnly = True
        '
        'structureEditStartStructDropDGVTextBoxColumn
        '
        Me.structureEditStartStructDropDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructMaxInvertDiff"
        Me.structureEditStartStructDropDGVTextBoxColumn.HeaderText = "Maximum Invert Difference"
        Me.structureEditStartStructDropDGVTextBoxColumn.Name = "structureEditStartStructDropDGVTextBoxColumn"
        Me.structureEditStartStructDropDGVTextBoxColumn.ReadOnly = True
        '
        'structureEditStartStructDropCenterDGVTextBoxColumn
        '
        Me.structureEditStartStructDropCenterDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructMaxInvertDiffCenter"
        Me.structureEditStartStructDropCenterDGVTextBoxColumn.HeaderText = "Maximum Invert Difference (at Center)"
        Me.structureEditStartStructDropCenterDGVTextBoxColumn.Name = "structureEditStartStructDropCenterDGVTextBoxColumn"
        Me.structureEditStartStructDropCenterDGVTextBoxColumn.ReadOnly = True
        '
        'structureEditStartStructAngleDGVTextBoxColumn
        '
        Me.structureEditStartStructAngleDGVTextBoxColumn.DataPropertyName = "pipeEditStartStructAngle"
        Me.structureEditStartStructAngleDGVTextBoxColumn.HeaderText = "Pipe In - Pipe Out Angle"
        Me.structureEditStartStructAngleDGVTextBoxColumn.Name = "structureEditStartStructAngleDGVTextBoxColumn"
        Me.structureEditStartStructAngleDGVTextBoxColumn.ReadOnly = True
        '
        'PipeEditNetworkNameDataGridViewTextBoxColumn
        '
        Me.PipeEditNetworkNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditNetworkName"
        Me.PipeEditNetworkNameDataGridViewTextBoxColumn.HeaderText = "pipeEditNetworkName"
        Me.PipeEditNetworkNameDataGridViewTextBoxColumn.Name = "PipeEditNetworkNameDataGridViewTextBoxColumn"
        Me.PipeEditNetworkNameDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructnameDataGridViewTextBoxColumn1
        '
        Me.PipeEditStartStructnameDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditStartStructname"
        Me.PipeEditStartStructnameDataGridViewTextBoxColumn1.HeaderText = "pipeEditStartStructname"
        Me.PipeEditStartStructnameDataGridViewTextBoxColumn1.Name = "PipeEditStartStructnameDataGridViewTextBoxColumn1"
        Me.PipeEditStartStructnameDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditStartStructRimDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructRimDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructRim"
        Me.PipeEditStartStructRimDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructRim"
        Me.PipeEditStartStructRimDataGridViewTextBoxColumn.Name = "PipeEditStartStructRimDataGridViewTextBoxColumn"
        Me.PipeEditStartStructRimDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructSumpDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructSumpDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructSump"
        Me.PipeEditStartStructSumpDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructSump"
        Me.PipeEditStartStructSumpDataGridViewTextBoxColumn.Name = "PipeEditStartStructSumpDataGridViewTextBoxColumn"
        Me.PipeEditStartStructSumpDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructSumpelevDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructSumpelev"
        Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructSumpelev"
        Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn.Name = "PipeEditStartStructSumpelevDataGridViewTextBoxColumn"
        Me.PipeEditStartStructSumpelevDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructDiameterDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructDiameter"
        Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructDiameter"
        Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn.Name = "PipeEditStartStructDiameterDataGridViewTextBoxColumn"
        Me.PipeEditStartStructDiameterDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructDropDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructDropDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructDrop"
        Me.PipeEditStartStructDropDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructDrop"
        Me.PipeEditStartStructDropDataGridViewTextBoxColumn.Name = "PipeEditStartStructDropDataGridViewTextBoxColumn"
        Me.PipeEditStartStructDropDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructDropCenterDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructDropCenter"
        Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructDropCenter"
        Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn.Name = "PipeEditStartStructDropCenterDataGridViewTextBoxColumn"
        Me.PipeEditStartStructDropCenterDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructAngleDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructAngleDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructAngle"
        Me.PipeEditStartStructAngleDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructAngle"
        Me.PipeEditStartStructAngleDataGridViewTextBoxColumn.Name = "PipeEditStartStructAngleDataGridViewTextBoxColumn"
        Me.PipeEditStartStructAngleDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructNameDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructName"
        Me.PipeEditEndStructNameDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructName"
        Me.PipeEditEndStructNameDataGridViewTextBoxColumn.Name = "PipeEditEndStructNameDataGridViewTextBoxColumn"
        Me.PipeEditEndStructNameDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructRimDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructRimDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructRim"
        Me.PipeEditEndStructRimDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructRim"
        Me.PipeEditEndStructRimDataGridViewTextBoxColumn.Name = "PipeEditEndStructRimDataGridViewTextBoxColumn"
        Me.PipeEditEndStructRimDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructSumpDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructSumpDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructSump"
        Me.PipeEditEndStructSumpDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructSump"
        Me.PipeEditEndStructSumpDataGridViewTextBoxColumn.Name = "PipeEditEndStructSumpDataGridViewTextBoxColumn"
        Me.PipeEditEndStructSumpDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructSumpElevDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructSumpElev"
        Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructSumpElev"
        Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn.Name = "PipeEditEndStructSumpElevDataGridViewTextBoxColumn"
        Me.PipeEditEndStructSumpElevDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructDiameterDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructDiameter"
        Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructDiameter"
        Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn.Name = "PipeEditEndStructDiameterDataGridViewTextBoxColumn"
        Me.PipeEditEndStructDiameterDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructDropDataGridViewTextBoxColumn1
        '
        Me.PipeEditEndStructDropDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditEndStructDrop"
        Me.PipeEditEndStructDropDataGridViewTextBoxColumn1.HeaderText = "pipeEditEndStructDrop"
        Me.PipeEditEndStructDropDataGridViewTextBoxColumn1.Name = "PipeEditEndStructDropDataGridViewTextBoxColumn1"
        Me.PipeEditEndStructDropDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditEndStructDropCenterDataGridViewTextBoxColumn1
        '
        Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditEndStructDropCenter"
        Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1.HeaderText = "pipeEditEndStructDropCenter"
        Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1.Name = "PipeEditEndStructDropCenterDataGridViewTextBoxColumn1"
        Me.PipeEditEndStructDropCenterDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditEndStructAngleDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructAngleDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructAngle"
        Me.PipeEditEndStructAngleDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructAngle"
        Me.PipeEditEndStructAngleDataGridViewTextBoxColumn.Name = "PipeEditEndStructAngleDataGridViewTextBoxColumn"
        Me.PipeEditEndStructAngleDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditAlignmentNameDataGridViewTextBoxColumn
        '
        Me.PipeEditAlignmentNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditAlignmentName"
        Me.PipeEditAlignmentNameDataGridViewTextBoxColumn.HeaderText = "pipeEditAlignmentName"
        Me.PipeEditAlignmentNameDataGridViewTextBoxColumn.Name = "PipeEditAlignmentNameDataGridViewTextBoxColumn"
        Me.PipeEditAlignmentNameDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeNameDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeName"
        Me.PipeEditPipeNameDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeName"
        Me.PipeEditPipeNameDataGridViewTextBoxColumn.Name = "PipeEditPipeNameDataGridViewTextBoxColumn"
        Me.PipeEditPipeNameDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeDescriptionDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeDescription"
        Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeDescription"
        Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn.Name = "PipeEditPipeDescriptionDataGridViewTextBoxColumn"
        Me.PipeEditPipeDescriptionDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeLengthDataGridViewTextBoxColumn1
        '
        Me.PipeEditPipeLengthDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditPipeLength"
        Me.PipeEditPipeLengthDataGridViewTextBoxColumn1.HeaderText = "pipeEditPipeLength"
        Me.PipeEditPipeLengthDataGridViewTextBoxColumn1.Name = "PipeEditPipeLengthDataGridViewTextBoxColumn1"
        Me.PipeEditPipeLengthDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditPipeDiameterValueDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeDiameterValue"
        Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeDiameterValue"
        Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn.Name = "PipeEditPipeDiameterValueDataGridViewTextBoxColumn"
        Me.PipeEditPipeDiameterValueDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn
        '
        Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipePartFamilyDropDown"
        Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn.HeaderText = "pipeEditPipePartFamilyDropDown"
        Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn.Name = "PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn"
        Me.PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeThicknessDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeThicknessDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeThickness"
        Me.PipeEditPipeThicknessDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeThickness"
        Me.PipeEditPipeThicknessDataGridViewTextBoxColumn.Name = "PipeEditPipeThicknessDataGridViewTextBoxColumn"
        Me.PipeEditPipeThicknessDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartInvertDataGridViewTextBoxColumn1
        '
        Me.PipeEditStartInvertDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditStartInvert"
        Me.PipeEditStartInvertDataGridViewTextBoxColumn1.HeaderText = "pipeEditStartInvert"
        Me.PipeEditStartInvertDataGridViewTextBoxColumn1.Name = "PipeEditStartInvertDataGridViewTextBoxColumn1"
        Me.PipeEditStartInvertDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditEndInvertDataGridViewTextBoxColumn1
        '
        Me.PipeEditEndInvertDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditEndInvert"
        Me.PipeEditEndInvertDataGridViewTextBoxColumn1.HeaderText = "pipeEditEndInvert"
        Me.PipeEditEndInvertDataGridViewTextBoxColumn1.Name = "PipeEditEndInvertDataGridViewTextBoxColumn1"
        Me.PipeEditEndInvertDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditSlopeDataGridViewTextBoxColumn1
        '
        Me.PipeEditSlopeDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditSlope"
        Me.PipeEditSlopeDataGridViewTextBoxColumn1.HeaderText = "pipeEditSlope"
        Me.PipeEditSlopeDataGridViewTextBoxColumn1.Name = "PipeEditSlopeDataGridViewTextBoxColumn1"
        Me.PipeEditSlopeDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditMaterialDataGridViewTextBoxColumn
        '
        Me.PipeEditMaterialDataGridViewTextBoxColumn.DataPropertyName = "pipeEditMaterial"
        Me.PipeEditMaterialDataGridViewTextBoxColumn.HeaderText = "pipeEditMaterial"
        Me.PipeEditMaterialDataGridViewTextBoxColumn.Name = "PipeEditMaterialDataGridViewTextBoxColumn"
        Me.PipeEditMaterialDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartObvertDataGridViewTextBoxColumn
        '
        Me.PipeEditStartObvertDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartObvert"
        Me.PipeEditStartObvertDataGridViewTextBoxColumn.HeaderText = "pipeEditStartObvert"
        Me.PipeEditStartObvertDataGridViewTextBoxColumn.Name = "PipeEditStartObvertDataGridViewTextBoxColumn"
        Me.PipeEditStartObvertDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndObvertDataGridViewTextBoxColumn
        '
        Me.PipeEditEndObvertDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndObvert"
        Me.PipeEditEndObvertDataGridViewTextBoxColumn.HeaderText = "pipeEditEndObvert"
        Me.PipeEditEndObvertDataGridViewTextBoxColumn.Name = "PipeEditEndObvertDataGridViewTextBoxColumn"
        Me.PipeEditEndObvertDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeRunNameDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeRunNameDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeRunName"
        Me.PipeEditPipeRunNameDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeRunName"
        Me.PipeEditPipeRunNameDataGridViewTextBoxColumn.Name = "PipeEditPipeRunNameDataGridViewTextBoxColumn"
        Me.PipeEditPipeRunNameDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe1DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe1DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe1"
        Me.PipeEditNextPipe1DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe1"
        Me.PipeEditNextPipe1DataGridViewTextBoxColumn.Name = "PipeEditNextPipe1DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe1DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe2DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe2DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe2"
        Me.PipeEditNextPipe2DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe2"
        Me.PipeEditNextPipe2DataGridViewTextBoxColumn.Name = "PipeEditNextPipe2DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe2DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe3DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe3DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe3"
        Me.PipeEditNextPipe3DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe3"
        Me.PipeEditNextPipe3DataGridViewTextBoxColumn.Name = "PipeEditNextPipe3DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe3DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe1DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe1DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe1"
        Me.PipeEditPrevPipe1DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe1"
        Me.PipeEditPrevPipe1DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe1DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe1DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe2DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe2DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe2"
        Me.PipeEditPrevPipe2DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe2"
        Me.PipeEditPrevPipe2DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe2DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe2DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe3DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe3DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe3"
        Me.PipeEditPrevPipe3DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe3"
        Me.PipeEditPrevPipe3DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe3DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe3DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe4DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe4DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe4"
        Me.PipeEditPrevPipe4DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe4"
        Me.PipeEditPrevPipe4DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe4DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe4DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditSortOrderDataGridViewTextBoxColumn
        '
        Me.PipeEditSortOrderDataGridViewTextBoxColumn.DataPropertyName = "pipeEditSortOrder"
        Me.PipeEditSortOrderDataGridViewTextBoxColumn.HeaderText = "pipeEditSortOrder"
        Me.PipeEditSortOrderDataGridViewTextBoxColumn.Name = "PipeEditSortOrderDataGridViewTextBoxColumn"
        Me.PipeEditSortOrderDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartInvertProjectedDataGridViewTextBoxColumn1
        '
        Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1.DataPropertyName = "pipeEditStartInvertProjected"
        Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1.HeaderText = "pipeEditStartInvertProjected"
        Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1.Name = "PipeEditStartInvertProjectedDataGridViewTextBoxColumn1"
        Me.PipeEditStartInvertProjectedDataGridViewTextBoxColumn1.Visible = False
        '
        'PipeEditEndInvertProjectedDataGridViewTextBoxColumn
        '
        Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndInvertProjected"
        Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn.HeaderText = "pipeEditEndInvertProjected"
        Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn.Name = "PipeEditEndInvertProjectedDataGridViewTextBoxColumn"
        Me.PipeEditEndInvertProjectedDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe5DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe5DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe5"
        Me.PipeEditPrevPipe5DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe5"
        Me.PipeEditPrevPipe5DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe5DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe5DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe6DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe6DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe6"
        Me.PipeEditPrevPipe6DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe6"
        Me.PipeEditPrevPipe6DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe6DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe6DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe7DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe7DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe7"
        Me.PipeEditPrevPipe7DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe7"
        Me.PipeEditPrevPipe7DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe7DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe7DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe8DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe8DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe8"
        Me.PipeEditPrevPipe8DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe8"
        Me.PipeEditPrevPipe8DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe8DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe8DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe9DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe9DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe9"
        Me.PipeEditPrevPipe9DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe9"
        Me.PipeEditPrevPipe9DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe9DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe9DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe10DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe10DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe10"
        Me.PipeEditPrevPipe10DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe10"
        Me.PipeEditPrevPipe10DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe10DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe10DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPrevPipe11DataGridViewTextBoxColumn
        '
        Me.PipeEditPrevPipe11DataGridViewTextBoxColumn.DataPropertyName = "pipeEditPrevPipe11"
        Me.PipeEditPrevPipe11DataGridViewTextBoxColumn.HeaderText = "pipeEditPrevPipe11"
        Me.PipeEditPrevPipe11DataGridViewTextBoxColumn.Name = "PipeEditPrevPipe11DataGridViewTextBoxColumn"
        Me.PipeEditPrevPipe11DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe5DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe5DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe5"
        Me.PipeEditNextPipe5DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe5"
        Me.PipeEditNextPipe5DataGridViewTextBoxColumn.Name = "PipeEditNextPipe5DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe5DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe6DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe6DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe6"
        Me.PipeEditNextPipe6DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe6"
        Me.PipeEditNextPipe6DataGridViewTextBoxColumn.Name = "PipeEditNextPipe6DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe6DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe7DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe7DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe7"
        Me.PipeEditNextPipe7DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe7"
        Me.PipeEditNextPipe7DataGridViewTextBoxColumn.Name = "PipeEditNextPipe7DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe7DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe8DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe8DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe8"
        Me.PipeEditNextPipe8DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe8"
        Me.PipeEditNextPipe8DataGridViewTextBoxColumn.Name = "PipeEditNextPipe8DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe8DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe9DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe9DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe9"
        Me.PipeEditNextPipe9DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe9"
        Me.PipeEditNextPipe9DataGridViewTextBoxColumn.Name = "PipeEditNextPipe9DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe9DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe10DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe10DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe10"
        Me.PipeEditNextPipe10DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe10"
        Me.PipeEditNextPipe10DataGridViewTextBoxColumn.Name = "PipeEditNextPipe10DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe10DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe11DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe11DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe11"
        Me.PipeEditNextPipe11DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe11"
        Me.PipeEditNextPipe11DataGridViewTextBoxColumn.Name = "PipeEditNextPipe11DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe11DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditNextPipe4DataGridViewTextBoxColumn
        '
        Me.PipeEditNextPipe4DataGridViewTextBoxColumn.DataPropertyName = "pipeEditNextPipe4"
        Me.PipeEditNextPipe4DataGridViewTextBoxColumn.HeaderText = "pipeEditNextPipe4"
        Me.PipeEditNextPipe4DataGridViewTextBoxColumn.Name = "PipeEditNextPipe4DataGridViewTextBoxColumn"
        Me.PipeEditNextPipe4DataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeDiameterDropDown"
        Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeDiameterDropDown"
        Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn.Name = "PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn"
        Me.PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeHeightValueDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeHeightValue"
        Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeHeightValue"
        Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn.Name = "PipeEditPipeHeightValueDataGridViewTextBoxColumn"
        Me.PipeEditPipeHeightValueDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeWidthValueDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeWidthValue"
        Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeWidthValue"
        Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn.Name = "PipeEditPipeWidthValueDataGridViewTextBoxColumn"
        Me.PipeEditPipeWidthValueDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditPipeShapeTypeDataGridViewTextBoxColumn
        '
        Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn.DataPropertyName = "pipeEditPipeShapeType"
        Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn.HeaderText = "pipeEditPipeShapeType"
        Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn.Name = "PipeEditPipeShapeTypeDataGridViewTextBoxColumn"
        Me.PipeEditPipeShapeTypeDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditStartStructRadiusDataGridViewTextBoxColumn
        '
        Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn.DataPropertyName = "pipeEditStartStructRadius"
        Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn.HeaderText = "pipeEditStartStructRadius"
        Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn.Name = "PipeEditStartStructRadiusDataGridViewTextBoxColumn"
        Me.PipeEditStartStructRadiusDataGridViewTextBoxColumn.Visible = False
        '
        'PipeEditEndStructRadiusDataGridViewTextBoxColumn
        '
        Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn.DataPropertyName = "pipeEditEndStructRadius"
        Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn.HeaderText = "pipeEditEndStructRadius"
        Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn.Name = "PipeEditEndStructRadiusDataGridViewTextBoxColumn"
        Me.PipeEditEndStructRadiusDataGridViewTextBoxColumn.Visible = False
        '
        'frmPipeEdit6
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1314, 601)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblMessageToUser)
        Me.Controls.Add(Me.lblSaving)
        Me.Controls.Add(Me.lblNoPipes)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdHere)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmPipeEdit6"
        Me.Text = "Pipe Editor"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGridViewPipes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDGV1.ResumeLayout(False)
        CType(Me.PipeEditTableBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PipeEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgAttachedPipes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewStructures, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.DropDownData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
