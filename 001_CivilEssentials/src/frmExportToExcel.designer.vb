Partial Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportToExcel))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        cmdCancel1 = New Button()
        cmdTab2Next = New Button()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        cmdHelp1 = New Button()
        GroupBox2 = New GroupBox()
        rbtImportFromExcel = New RadioButton()
        rdbExport2Excel = New RadioButton()
        Label1 = New Label()
        cmdSelectFile = New Button()
        cmdTab1Next = New Button()
        txtExcelFile = New TextBox()
        Label5 = New Label()
        Label4 = New Label()
        TabPage2 = New TabPage()
        cmdHelp2 = New Button()
        TabControl2 = New TabControl()
        TabPageMapDataToExcel = New TabPage()
        GroupBox1 = New GroupBox()
        dgPipeEndInvert = New DataGridView()
        DataGridViewTextBoxColumn10 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn11 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn12 = New DataGridViewTextBoxColumn()
        Label51 = New Label()
        dgPipeStartInvert = New DataGridView()
        DataGridViewTextBoxColumn7 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn8 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn9 = New DataGridViewTextBoxColumn()
        dgPipeData = New DataGridView()
        ColumnName = New DataGridViewTextBoxColumn()
        ColumnLetter = New DataGridViewTextBoxColumn()
        Note = New DataGridViewTextBoxColumn()
        Label56 = New Label()
        dgStartManhole = New DataGridView()
        DataGridViewTextBoxColumn1 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn2 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn3 = New DataGridViewTextBoxColumn()
        Label55 = New Label()
        dgEndManhole = New DataGridView()
        DataGridViewTextBoxColumn4 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn5 = New DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn6 = New DataGridViewTextBoxColumn()
        Label39 = New Label()
        Label8 = New Label()
        Label9 = New Label()
        txtStartRow = New TextBox()
        cboWorksheetName = New ComboBox()
        Label3 = New Label()
        Label6 = New Label()
        TabPageAdditionalSettings = New TabPage()
        CheckBoxInsertEmptyLineBetweenRuns = New CheckBox()
        chkSkipFormulas = New CheckBox()
        Label11 = New Label()
        Label10 = New Label()
        Label7 = New Label()
        txtFamiliesColumn = New TextBox()
        txtFamiliesStartRow = New TextBox()
        lblFamily4 = New Label()
        lblFamily3 = New Label()
        lblFamily2 = New Label()
        chkDebug = New CheckBox()
        lblFamly1 = New Label()
        cboWorkSheetNameFamilies = New ComboBox()
        chkExportListOfFamilies = New CheckBox()
        lblExportProcess = New Label()
        cboExportProcess = New ComboBox()
        chkUpdateDescription = New CheckBox()
        lblUpdateDescription = New Label()
        txtTemplateRow = New TextBox()
        lblTemplateRow = New Label()
        lblExportHintCopyTemplate = New Label()
        lblExportHintInsertBlank = New Label()
        lblExportHintOverwrite = New Label()
        lblExportHintUpdateInsert = New Label()
        lblExportHintUpdateNoInsert = New Label()
        cmdCancel2 = New Button()
        cmdLoadSettings = New Button()
        cmdSaveSettings = New Button()
        TabPage3 = New TabPage()
        lstPipe = New ListView()
        CheckBoxIgnoreNullStructures = New CheckBox()
        cmdHelp3 = New Button()
        cmdCancel3 = New Button()
        cmdExport = New Button()
        cmdLoad = New Button()
        cmdSaveSelection = New Button()
        cmdRename = New Button()
        Label49 = New Label()
        TabPage4 = New TabPage()
        lblStatus = New Label()
        ButtonImportToCivil3D = New Button()
        ButtonExportToExcel = New Button()
        OpenExcelFileDialog = New OpenFileDialog()
        FontDialog1 = New FontDialog()
        TableLayoutPanel1 = New TableLayoutPanel()
        TableLayoutPanel2 = New TableLayoutPanel()
        Panel1 = New Panel()
        lblProxy = New Label()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        GroupBox2.SuspendLayout()
        TabPage2.SuspendLayout()
        TabControl2.SuspendLayout()
        TabPageMapDataToExcel.SuspendLayout()
        GroupBox1.SuspendLayout()
        CType(dgPipeEndInvert, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgPipeStartInvert, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgPipeData, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgStartManhole, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgEndManhole, ComponentModel.ISupportInitialize).BeginInit()
        TabPageAdditionalSettings.SuspendLayout()
        TabPage3.SuspendLayout()
        TabPage4.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        TableLayoutPanel2.SuspendLayout()
        Panel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' cmdCancel1
        ' 
        cmdCancel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel1.Location = New Point(451, 562)
        cmdCancel1.Name = "cmdCancel1"
        cmdCancel1.Size = New Size(112, 28)
        cmdCancel1.TabIndex = 2
        cmdCancel1.Text = "&Cancel"
        cmdCancel1.UseVisualStyleBackColor = True
        ' 
        ' cmdTab2Next
        ' 
        cmdTab2Next.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdTab2Next.Location = New Point(318, 563)
        cmdTab2Next.Name = "cmdTab2Next"
        cmdTab2Next.Size = New Size(112, 28)
        cmdTab2Next.TabIndex = 3
        cmdTab2Next.Text = "Next "
        cmdTab2Next.UseVisualStyleBackColor = True
        ' 
        ' TabControl1
        ' 
        TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TabControl1.Appearance = TabAppearance.FlatButtons
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Controls.Add(TabPage3)
        TabControl1.Controls.Add(TabPage4)
        TabControl1.ItemSize = New Size(42, 5)
        TabControl1.Location = New Point(0, 0)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(694, 612)
        TabControl1.SizeMode = TabSizeMode.Fixed
        TabControl1.TabIndex = 6
        TabControl1.TabStop = False
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(cmdHelp1)
        TabPage1.Controls.Add(GroupBox2)
        TabPage1.Controls.Add(Label1)
        TabPage1.Controls.Add(cmdCancel1)
        TabPage1.Controls.Add(cmdSelectFile)
        TabPage1.Controls.Add(cmdTab1Next)
        TabPage1.Controls.Add(txtExcelFile)
        TabPage1.Controls.Add(Label5)
        TabPage1.Controls.Add(Label4)
        TabPage1.Location = New Point(4, 9)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(686, 599)
        TabPage1.TabIndex = 0
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp1
        ' 
        cmdHelp1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdHelp1.Location = New Point(566, 562)
        cmdHelp1.Name = "cmdHelp1"
        cmdHelp1.Size = New Size(112, 28)
        cmdHelp1.TabIndex = 7
        cmdHelp1.Text = "Help"
        cmdHelp1.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(rbtImportFromExcel)
        GroupBox2.Controls.Add(rdbExport2Excel)
        GroupBox2.FlatStyle = FlatStyle.Flat
        GroupBox2.Location = New Point(21, 114)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(140, 68)
        GroupBox2.TabIndex = 6
        GroupBox2.TabStop = False
        ' 
        ' rbtImportFromExcel
        ' 
        rbtImportFromExcel.AutoSize = True
        rbtImportFromExcel.Location = New Point(6, 42)
        rbtImportFromExcel.Name = "rbtImportFromExcel"
        rbtImportFromExcel.Size = New Size(109, 17)
        rbtImportFromExcel.TabIndex = 1
        rbtImportFromExcel.TabStop = True
        rbtImportFromExcel.Text = "Import From Excel"
        rbtImportFromExcel.UseVisualStyleBackColor = True
        ' 
        ' rdbExport2Excel
        ' 
        rdbExport2Excel.AutoSize = True
        rdbExport2Excel.Checked = True
        rdbExport2Excel.Location = New Point(6, 19)
        rdbExport2Excel.Name = "rdbExport2Excel"
        rdbExport2Excel.Size = New Size(96, 17)
        rdbExport2Excel.TabIndex = 0
        rdbExport2Excel.TabStop = True
        rdbExport2Excel.Text = "Export to Excel"
        rdbExport2Excel.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label1.Location = New Point(18, 401)
        Label1.Name = "Label1"
        Label1.Size = New Size(312, 76)
        Label1.TabIndex = 5
        Label1.Text = resources.GetString("Label1.Text")
        ' 
        ' cmdSelectFile
        ' 
        cmdSelectFile.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdSelectFile.Location = New Point(646, 87)
        cmdSelectFile.Name = "cmdSelectFile"
        cmdSelectFile.Size = New Size(32, 20)
        cmdSelectFile.TabIndex = 3
        cmdSelectFile.Text = "..."
        cmdSelectFile.UseVisualStyleBackColor = True
        ' 
        ' cmdTab1Next
        ' 
        cmdTab1Next.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdTab1Next.Location = New Point(337, 562)
        cmdTab1Next.Name = "cmdTab1Next"
        cmdTab1Next.Size = New Size(112, 28)
        cmdTab1Next.TabIndex = 4
        cmdTab1Next.Text = "Next"
        cmdTab1Next.UseVisualStyleBackColor = True
        ' 
        ' txtExcelFile
        ' 
        txtExcelFile.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtExcelFile.Location = New Point(22, 88)
        txtExcelFile.Name = "txtExcelFile"
        txtExcelFile.Size = New Size(618, 20)
        txtExcelFile.TabIndex = 2
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(18, 70)
        Label5.Name = "Label5"
        Label5.Size = New Size(379, 13)
        Label5.TabIndex = 1
        Label5.Text = "Please select the Existing Excel Worksheet that we will export to or import from:"
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(18, 14)
        Label4.Name = "Label4"
        Label4.Size = New Size(544, 28)
        Label4.TabIndex = 0
        Label4.Text = "`"
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(cmdHelp2)
        TabPage2.Controls.Add(TabControl2)
        TabPage2.Controls.Add(cmdCancel2)
        TabPage2.Controls.Add(cmdLoadSettings)
        TabPage2.Controls.Add(cmdSaveSettings)
        TabPage2.Controls.Add(cmdTab2Next)
        TabPage2.Location = New Point(4, 9)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(686, 599)
        TabPage2.TabIndex = 1
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp2
        ' 
        cmdHelp2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdHelp2.Location = New Point(546, 563)
        cmdHelp2.Name = "cmdHelp2"
        cmdHelp2.Size = New Size(112, 28)
        cmdHelp2.TabIndex = 83
        cmdHelp2.Text = "Help"
        cmdHelp2.UseVisualStyleBackColor = True
        ' 
        ' TabControl2
        ' 
        TabControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TabControl2.Controls.Add(TabPageMapDataToExcel)
        TabControl2.Controls.Add(TabPageAdditionalSettings)
        TabControl2.Location = New Point(9, 6)
        TabControl2.Name = "TabControl2"
        TabControl2.SelectedIndex = 0
        TabControl2.Size = New Size(573, 543)
        TabControl2.TabIndex = 82
        ' 
        ' TabPageMapDataToExcel
        ' 
        TabPageMapDataToExcel.Controls.Add(GroupBox1)
        TabPageMapDataToExcel.Controls.Add(txtStartRow)
        TabPageMapDataToExcel.Controls.Add(cboWorksheetName)
        TabPageMapDataToExcel.Controls.Add(Label3)
        TabPageMapDataToExcel.Controls.Add(Label6)
        TabPageMapDataToExcel.Location = New Point(4, 22)
        TabPageMapDataToExcel.Name = "TabPageMapDataToExcel"
        TabPageMapDataToExcel.Padding = New Padding(3)
        TabPageMapDataToExcel.Size = New Size(565, 517)
        TabPageMapDataToExcel.TabIndex = 0
        TabPageMapDataToExcel.Text = "Map Data to Excel Columns"
        TabPageMapDataToExcel.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(TableLayoutPanel1)
        GroupBox1.Controls.Add(Label51)
        GroupBox1.ForeColor = Color.Fuchsia
        GroupBox1.Location = New Point(0, 54)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(564, 466)
        GroupBox1.TabIndex = 49
        GroupBox1.TabStop = False
        GroupBox1.Text = "Map Pipe Data to following Excel Columns"
        ' 
        ' dgPipeEndInvert
        ' 
        dgPipeEndInvert.AllowUserToAddRows = False
        dgPipeEndInvert.AllowUserToDeleteRows = False
        dgPipeEndInvert.AllowUserToResizeRows = False
        dgPipeEndInvert.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgPipeEndInvert.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgPipeEndInvert.ColumnHeadersVisible = False
        dgPipeEndInvert.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn10, DataGridViewTextBoxColumn11, DataGridViewTextBoxColumn12})
        dgPipeEndInvert.Location = New Point(385, 409)
        dgPipeEndInvert.Margin = New Padding(1)
        dgPipeEndInvert.Name = "dgPipeEndInvert"
        dgPipeEndInvert.RowHeadersVisible = False
        dgPipeEndInvert.ScrollBars = ScrollBars.None
        dgPipeEndInvert.Size = New Size(176, 31)
        dgPipeEndInvert.TabIndex = 78
        ' 
        ' DataGridViewTextBoxColumn10
        ' 
        DataGridViewCellStyle1.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle1.ForeColor = Color.FromArgb(CByte(128), CByte(64), CByte(0))
        DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle1
        DataGridViewTextBoxColumn10.HeaderText = "Name"
        DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        DataGridViewTextBoxColumn10.ReadOnly = True
        DataGridViewTextBoxColumn10.Width = 110
        ' 
        ' DataGridViewTextBoxColumn11
        ' 
        DataGridViewTextBoxColumn11.HeaderText = "Excel"
        DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        DataGridViewTextBoxColumn11.Width = 40
        ' 
        ' DataGridViewTextBoxColumn12
        ' 
        DataGridViewCellStyle2.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle2
        DataGridViewTextBoxColumn12.HeaderText = ""
        DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        DataGridViewTextBoxColumn12.Width = 20
        ' 
        ' Label51
        ' 
        Label51.AutoSize = True
        Label51.ForeColor = Color.Chartreuse
        Label51.Location = New Point(11, 444)
        Label51.Name = "Label51"
        Label51.Size = New Size(19, 13)
        Label51.TabIndex = 76
        Label51.Text = "***"
        ' 
        ' dgPipeStartInvert
        ' 
        dgPipeStartInvert.AllowUserToAddRows = False
        dgPipeStartInvert.AllowUserToDeleteRows = False
        dgPipeStartInvert.AllowUserToResizeRows = False
        dgPipeStartInvert.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgPipeStartInvert.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgPipeStartInvert.ColumnHeadersVisible = False
        dgPipeStartInvert.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn7, DataGridViewTextBoxColumn8, DataGridViewTextBoxColumn9})
        dgPipeStartInvert.Location = New Point(1, 409)
        dgPipeStartInvert.Margin = New Padding(1)
        dgPipeStartInvert.Name = "dgPipeStartInvert"
        dgPipeStartInvert.RowHeadersVisible = False
        dgPipeStartInvert.ScrollBars = ScrollBars.None
        dgPipeStartInvert.Size = New Size(175, 31)
        dgPipeStartInvert.TabIndex = 77
        ' 
        ' DataGridViewTextBoxColumn7
        ' 
        DataGridViewCellStyle3.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle3.ForeColor = Color.FromArgb(CByte(128), CByte(64), CByte(0))
        DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle3
        DataGridViewTextBoxColumn7.HeaderText = "Name"
        DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        DataGridViewTextBoxColumn7.ReadOnly = True
        DataGridViewTextBoxColumn7.Width = 110
        ' 
        ' DataGridViewTextBoxColumn8
        ' 
        DataGridViewTextBoxColumn8.HeaderText = "Excel"
        DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        DataGridViewTextBoxColumn8.Width = 40
        ' 
        ' DataGridViewTextBoxColumn9
        ' 
        DataGridViewCellStyle8.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle8
        DataGridViewTextBoxColumn9.HeaderText = ""
        DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        DataGridViewTextBoxColumn9.Width = 20
        ' 
        ' dgPipeData
        ' 
        dgPipeData.AllowUserToAddRows = False
        dgPipeData.AllowUserToDeleteRows = False
        dgPipeData.AllowUserToResizeRows = False
        dgPipeData.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgPipeData.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgPipeData.Columns.AddRange(New DataGridViewColumn() {ColumnName, ColumnLetter, Note})
        dgPipeData.Location = New Point(178, 21)
        dgPipeData.Margin = New Padding(1)
        dgPipeData.Name = "dgPipeData"
        dgPipeData.RowHeadersVisible = False
        TableLayoutPanel1.SetRowSpan(dgPipeData, 3)
        dgPipeData.Size = New Size(205, 419)
        dgPipeData.TabIndex = 9
        ' 
        ' ColumnName
        ' 
        DataGridViewCellStyle9.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle9.ForeColor = Color.FromArgb(CByte(128), CByte(64), CByte(0))
        ColumnName.DefaultCellStyle = DataGridViewCellStyle9
        ColumnName.HeaderText = "Name"
        ColumnName.Name = "ColumnName"
        ColumnName.ReadOnly = True
        ColumnName.Width = 140
        ' 
        ' ColumnLetter
        ' 
        ColumnLetter.HeaderText = "Excel"
        ColumnLetter.Name = "ColumnLetter"
        ColumnLetter.Width = 40
        ' 
        ' Note
        ' 
        DataGridViewCellStyle10.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Note.DefaultCellStyle = DataGridViewCellStyle10
        Note.HeaderText = ""
        Note.Name = "Note"
        Note.Width = 20
        ' 
        ' Label56
        ' 
        Label56.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        Label56.ForeColor = Color.Maroon
        Label56.Location = New Point(387, 388)
        Label56.Name = "Label56"
        Label56.Size = New Size(136, 20)
        Label56.TabIndex = 76
        Label56.Text = "Pipe End Invert"
        Label56.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' dgStartManhole
        ' 
        dgStartManhole.AllowUserToAddRows = False
        dgStartManhole.AllowUserToDeleteRows = False
        dgStartManhole.AllowUserToResizeRows = False
        dgStartManhole.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgStartManhole.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgStartManhole.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn1, DataGridViewTextBoxColumn2, DataGridViewTextBoxColumn3})
        dgStartManhole.Location = New Point(1, 21)
        dgStartManhole.Margin = New Padding(1)
        dgStartManhole.Name = "dgStartManhole"
        dgStartManhole.RowHeadersVisible = False
        dgStartManhole.Size = New Size(175, 366)
        dgStartManhole.TabIndex = 10
        ' 
        ' DataGridViewTextBoxColumn1
        ' 
        DataGridViewCellStyle11.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle11.ForeColor = Color.FromArgb(CByte(0), CByte(192), CByte(0))
        DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle11
        DataGridViewTextBoxColumn1.HeaderText = "Name"
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        DataGridViewTextBoxColumn1.ReadOnly = True
        DataGridViewTextBoxColumn1.Width = 110
        ' 
        ' DataGridViewTextBoxColumn2
        ' 
        DataGridViewTextBoxColumn2.HeaderText = "Excel"
        DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        DataGridViewTextBoxColumn2.Width = 40
        ' 
        ' DataGridViewTextBoxColumn3
        ' 
        DataGridViewCellStyle12.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle12
        DataGridViewTextBoxColumn3.HeaderText = ""
        DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        DataGridViewTextBoxColumn3.Width = 20
        ' 
        ' Label55
        ' 
        Label55.Anchor = AnchorStyles.Left
        Label55.ForeColor = Color.Maroon
        Label55.Location = New Point(3, 390)
        Label55.Name = "Label55"
        Label55.Size = New Size(117, 16)
        Label55.TabIndex = 76
        Label55.Text = "Pipe Start Invert"
        Label55.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' dgEndManhole
        ' 
        dgEndManhole.AllowUserToAddRows = False
        dgEndManhole.AllowUserToDeleteRows = False
        dgEndManhole.AllowUserToResizeRows = False
        dgEndManhole.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgEndManhole.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgEndManhole.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn4, DataGridViewTextBoxColumn5, DataGridViewTextBoxColumn6})
        dgEndManhole.Location = New Point(385, 21)
        dgEndManhole.Margin = New Padding(1)
        dgEndManhole.Name = "dgEndManhole"
        dgEndManhole.RowHeadersVisible = False
        dgEndManhole.Size = New Size(176, 366)
        dgEndManhole.TabIndex = 11
        ' 
        ' DataGridViewTextBoxColumn4
        ' 
        DataGridViewCellStyle13.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle13.ForeColor = Color.Blue
        DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle13
        DataGridViewTextBoxColumn4.HeaderText = "Name"
        DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        DataGridViewTextBoxColumn4.ReadOnly = True
        DataGridViewTextBoxColumn4.Width = 110
        ' 
        ' DataGridViewTextBoxColumn5
        ' 
        DataGridViewTextBoxColumn5.HeaderText = "Excel"
        DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        DataGridViewTextBoxColumn5.Width = 40
        ' 
        ' DataGridViewTextBoxColumn6
        ' 
        DataGridViewCellStyle14.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle14
        DataGridViewTextBoxColumn6.HeaderText = ""
        DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        DataGridViewTextBoxColumn6.Width = 20
        ' 
        ' Label39
        ' 
        Label39.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label39.AutoSize = True
        Label39.ForeColor = Color.Maroon
        Label39.Location = New Point(180, 0)
        Label39.Name = "Label39"
        Label39.Size = New Size(201, 20)
        Label39.TabIndex = 76
        Label39.Text = "Pipe Data"
        Label39.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label8
        ' 
        Label8.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label8.AutoSize = True
        Label8.ForeColor = Color.Green
        Label8.Location = New Point(3, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(171, 20)
        Label8.TabIndex = 76
        Label8.Text = "Start Manhole"
        Label8.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label9
        ' 
        Label9.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label9.AutoSize = True
        Label9.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        Label9.Location = New Point(387, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(172, 20)
        Label9.TabIndex = 76
        Label9.Text = "End Manhole"
        Label9.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' txtStartRow
        ' 
        txtStartRow.Location = New Point(412, 28)
        txtStartRow.Name = "txtStartRow"
        txtStartRow.Size = New Size(38, 20)
        txtStartRow.TabIndex = 11
        txtStartRow.Text = "1"
        ' 
        ' cboWorksheetName
        ' 
        cboWorksheetName.FormattingEnabled = True
        cboWorksheetName.Location = New Point(309, 4)
        cboWorksheetName.Name = "cboWorksheetName"
        cboWorksheetName.Size = New Size(216, 21)
        cboWorksheetName.TabIndex = 10
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(6, 10)
        Label3.Name = "Label3"
        Label3.Size = New Size(327, 13)
        Label3.TabIndex = 9
        Label3.Text = "Which Worksheet should be used to export to/import from:"
        ' 
        ' Label6
        ' 
        Label6.Location = New Point(6, 30)
        Label6.Name = "Label6"
        Label6.Size = New Size(408, 18)
        Label6.TabIndex = 12
        Label6.Text = "Which Row should we start inserting at (for export) or start reading at (for import)"
        ' 
        ' TabPageAdditionalSettings
        ' 
        TabPageAdditionalSettings.Controls.Add(CheckBoxInsertEmptyLineBetweenRuns)
        TabPageAdditionalSettings.Controls.Add(chkSkipFormulas)
        TabPageAdditionalSettings.Controls.Add(Label11)
        TabPageAdditionalSettings.Controls.Add(Label10)
        TabPageAdditionalSettings.Controls.Add(Label7)
        TabPageAdditionalSettings.Controls.Add(txtFamiliesColumn)
        TabPageAdditionalSettings.Controls.Add(txtFamiliesStartRow)
        TabPageAdditionalSettings.Controls.Add(lblFamily4)
        TabPageAdditionalSettings.Controls.Add(lblFamily3)
        TabPageAdditionalSettings.Controls.Add(lblFamily2)
        TabPageAdditionalSettings.Controls.Add(chkDebug)
        TabPageAdditionalSettings.Controls.Add(lblFamly1)
        TabPageAdditionalSettings.Controls.Add(cboWorkSheetNameFamilies)
        TabPageAdditionalSettings.Controls.Add(chkExportListOfFamilies)
        TabPageAdditionalSettings.Controls.Add(lblExportProcess)
        TabPageAdditionalSettings.Controls.Add(cboExportProcess)
        TabPageAdditionalSettings.Controls.Add(chkUpdateDescription)
        TabPageAdditionalSettings.Controls.Add(lblUpdateDescription)
        TabPageAdditionalSettings.Controls.Add(txtTemplateRow)
        TabPageAdditionalSettings.Controls.Add(lblTemplateRow)
        TabPageAdditionalSettings.Controls.Add(lblExportHintCopyTemplate)
        TabPageAdditionalSettings.Controls.Add(lblExportHintInsertBlank)
        TabPageAdditionalSettings.Controls.Add(lblExportHintOverwrite)
        TabPageAdditionalSettings.Controls.Add(lblExportHintUpdateInsert)
        TabPageAdditionalSettings.Controls.Add(lblExportHintUpdateNoInsert)
        TabPageAdditionalSettings.Location = New Point(4, 22)
        TabPageAdditionalSettings.Name = "TabPageAdditionalSettings"
        TabPageAdditionalSettings.Padding = New Padding(3)
        TabPageAdditionalSettings.Size = New Size(565, 517)
        TabPageAdditionalSettings.TabIndex = 1
        TabPageAdditionalSettings.Text = "Additional Import / Export Settings"
        TabPageAdditionalSettings.UseVisualStyleBackColor = True
        ' 
        ' CheckBoxInsertEmptyLineBetweenRuns
        ' 
        CheckBoxInsertEmptyLineBetweenRuns.AutoSize = True
        CheckBoxInsertEmptyLineBetweenRuns.Location = New Point(67, 184)
        CheckBoxInsertEmptyLineBetweenRuns.Name = "CheckBoxInsertEmptyLineBetweenRuns"
        CheckBoxInsertEmptyLineBetweenRuns.RightToLeft = RightToLeft.Yes
        CheckBoxInsertEmptyLineBetweenRuns.Size = New Size(181, 17)
        CheckBoxInsertEmptyLineBetweenRuns.TabIndex = 106
        CheckBoxInsertEmptyLineBetweenRuns.Text = "Insert Empty Between Pipe Runs"
        CheckBoxInsertEmptyLineBetweenRuns.UseVisualStyleBackColor = True
        ' 
        ' chkSkipFormulas
        ' 
        chkSkipFormulas.AutoSize = True
        chkSkipFormulas.Location = New Point(68, 161)
        chkSkipFormulas.Name = "chkSkipFormulas"
        chkSkipFormulas.RightToLeft = RightToLeft.Yes
        chkSkipFormulas.Size = New Size(148, 17)
        chkSkipFormulas.TabIndex = 105
        chkSkipFormulas.Text = "Do Not overwrite formulas"
        chkSkipFormulas.UseVisualStyleBackColor = True
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label11.Location = New Point(13, 330)
        Label11.Name = "Label11"
        Label11.Size = New Size(104, 15)
        Label11.TabIndex = 104
        Label11.Text = "Import Settings"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label10.Location = New Point(13, 4)
        Label10.Name = "Label10"
        Label10.Size = New Size(104, 15)
        Label10.TabIndex = 103
        Label10.Text = "Export Settings"
        ' 
        ' Label7
        ' 
        Label7.BorderStyle = BorderStyle.Fixed3D
        Label7.Location = New Point(0, 311)
        Label7.Name = "Label7"
        Label7.Size = New Size(535, 8)
        Label7.TabIndex = 102
        ' 
        ' txtFamiliesColumn
        ' 
        txtFamiliesColumn.Enabled = False
        txtFamiliesColumn.Location = New Point(248, 271)
        txtFamiliesColumn.Name = "txtFamiliesColumn"
        txtFamiliesColumn.Size = New Size(33, 20)
        txtFamiliesColumn.TabIndex = 98
        ' 
        ' txtFamiliesStartRow
        ' 
        txtFamiliesStartRow.Enabled = False
        txtFamiliesStartRow.Location = New Point(152, 270)
        txtFamiliesStartRow.Name = "txtFamiliesStartRow"
        txtFamiliesStartRow.Size = New Size(33, 20)
        txtFamiliesStartRow.TabIndex = 97
        ' 
        ' lblFamily4
        ' 
        lblFamily4.AutoSize = True
        lblFamily4.Enabled = False
        lblFamily4.Location = New Point(200, 273)
        lblFamily4.Name = "lblFamily4"
        lblFamily4.Size = New Size(42, 13)
        lblFamily4.TabIndex = 96
        lblFamily4.Text = "Column"
        ' 
        ' lblFamily3
        ' 
        lblFamily3.AutoSize = True
        lblFamily3.Enabled = False
        lblFamily3.Location = New Point(70, 274)
        lblFamily3.Name = "lblFamily3"
        lblFamily3.Size = New Size(76, 13)
        lblFamily3.TabIndex = 95
        lblFamily3.Text = "Start at Row #"
        ' 
        ' lblFamily2
        ' 
        lblFamily2.AutoSize = True
        lblFamily2.Enabled = False
        lblFamily2.Location = New Point(70, 251)
        lblFamily2.Name = "lblFamily2"
        lblFamily2.Size = New Size(59, 13)
        lblFamily2.TabIndex = 94
        lblFamily2.Text = "Worksheet"
        ' 
        ' chkDebug
        ' 
        chkDebug.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        chkDebug.AutoSize = True
        chkDebug.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkDebug.Location = New Point(6, 491)
        chkDebug.Name = "chkDebug"
        chkDebug.Size = New Size(166, 16)
        chkDebug.TabIndex = 53
        chkDebug.Text = "echo progress to the command line"
        chkDebug.UseVisualStyleBackColor = True
        ' 
        ' lblFamly1
        ' 
        lblFamly1.AutoSize = True
        lblFamly1.Enabled = False
        lblFamly1.Location = New Point(70, 230)
        lblFamly1.Name = "lblFamly1"
        lblFamly1.Size = New Size(160, 13)
        lblFamly1.TabIndex = 93
        lblFamly1.Text = "Where should this list be placed:"
        ' 
        ' cboWorkSheetNameFamilies
        ' 
        cboWorkSheetNameFamilies.Enabled = False
        cboWorkSheetNameFamilies.FormattingEnabled = True
        cboWorkSheetNameFamilies.Location = New Point(152, 246)
        cboWorkSheetNameFamilies.Name = "cboWorkSheetNameFamilies"
        cboWorkSheetNameFamilies.Size = New Size(216, 21)
        cboWorkSheetNameFamilies.TabIndex = 92
        ' 
        ' chkExportListOfFamilies
        ' 
        chkExportListOfFamilies.AutoSize = True
        chkExportListOfFamilies.Location = New Point(6, 210)
        chkExportListOfFamilies.Name = "chkExportListOfFamilies"
        chkExportListOfFamilies.RightToLeft = RightToLeft.Yes
        chkExportListOfFamilies.Size = New Size(195, 17)
        chkExportListOfFamilies.TabIndex = 91
        chkExportListOfFamilies.Text = "Export List of Available Part Families"
        chkExportListOfFamilies.UseVisualStyleBackColor = True
        ' 
        ' lblExportProcess
        ' 
        lblExportProcess.AutoSize = True
        lblExportProcess.Location = New Point(6, 30)
        lblExportProcess.Name = "lblExportProcess"
        lblExportProcess.Size = New Size(189, 13)
        lblExportProcess.TabIndex = 87
        lblExportProcess.Text = "How should we put the data into Excel"
        ' 
        ' cboExportProcess
        ' 
        cboExportProcess.FormattingEnabled = True
        cboExportProcess.Items.AddRange(New Object() {"Insert Blank New Rows in the Excel Spreadsheet", "Insert New Template Rows in the Excel Spreadsheet", "Overwrite Rows in the Excel Spreadsheet", "Update Existing Excel rows ONLY ", "Update Existing Excel rows, Add new rows if needed "})
        cboExportProcess.Location = New Point(219, 27)
        cboExportProcess.Name = "cboExportProcess"
        cboExportProcess.Size = New Size(281, 21)
        cboExportProcess.TabIndex = 86
        cboExportProcess.Text = "Insert New Template Rows in the Excel Spreadsheet"
        ' 
        ' chkUpdateDescription
        ' 
        chkUpdateDescription.AutoSize = True
        chkUpdateDescription.Checked = True
        chkUpdateDescription.CheckState = CheckState.Checked
        chkUpdateDescription.Location = New Point(412, 374)
        chkUpdateDescription.Name = "chkUpdateDescription"
        chkUpdateDescription.Size = New Size(29, 17)
        chkUpdateDescription.TabIndex = 85
        chkUpdateDescription.Text = " "
        chkUpdateDescription.UseVisualStyleBackColor = True
        ' 
        ' lblUpdateDescription
        ' 
        lblUpdateDescription.Location = New Point(6, 374)
        lblUpdateDescription.Name = "lblUpdateDescription"
        lblUpdateDescription.Size = New Size(371, 27)
        lblUpdateDescription.TabIndex = 84
        lblUpdateDescription.Text = "When Importing from Excel, automatically update pipe descriptions when pipe diameter changes"
        ' 
        ' txtTemplateRow
        ' 
        txtTemplateRow.Location = New Point(426, 142)
        txtTemplateRow.Name = "txtTemplateRow"
        txtTemplateRow.Size = New Size(38, 20)
        txtTemplateRow.TabIndex = 83
        txtTemplateRow.Text = "1"
        ' 
        ' lblTemplateRow
        ' 
        lblTemplateRow.AutoSize = True
        lblTemplateRow.Location = New Point(70, 145)
        lblTemplateRow.Name = "lblTemplateRow"
        lblTemplateRow.Size = New Size(350, 13)
        lblTemplateRow.TabIndex = 82
        lblTemplateRow.Text = "Which row is your Template Row (leave blank if there is no template row)"
        ' 
        ' lblExportHintCopyTemplate
        ' 
        lblExportHintCopyTemplate.BorderStyle = BorderStyle.FixedSingle
        lblExportHintCopyTemplate.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblExportHintCopyTemplate.Location = New Point(72, 51)
        lblExportHintCopyTemplate.Name = "lblExportHintCopyTemplate"
        lblExportHintCopyTemplate.Size = New Size(425, 88)
        lblExportHintCopyTemplate.TabIndex = 90
        lblExportHintCopyTemplate.Text = "For every pipe that is exported to your excel worksheet, the template row will first be copied to the new row so that the new row will contain all your formulas etc..."
        ' 
        ' lblExportHintInsertBlank
        ' 
        lblExportHintInsertBlank.BorderStyle = BorderStyle.FixedSingle
        lblExportHintInsertBlank.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblExportHintInsertBlank.Location = New Point(72, 51)
        lblExportHintInsertBlank.Name = "lblExportHintInsertBlank"
        lblExportHintInsertBlank.Size = New Size(425, 88)
        lblExportHintInsertBlank.TabIndex = 89
        lblExportHintInsertBlank.Text = "For every pipe that is exported to your excel worksheet, a new blank row will be inserted."
        lblExportHintInsertBlank.Visible = False
        ' 
        ' lblExportHintOverwrite
        ' 
        lblExportHintOverwrite.BorderStyle = BorderStyle.FixedSingle
        lblExportHintOverwrite.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblExportHintOverwrite.Location = New Point(72, 51)
        lblExportHintOverwrite.Name = "lblExportHintOverwrite"
        lblExportHintOverwrite.Size = New Size(425, 88)
        lblExportHintOverwrite.TabIndex = 88
        lblExportHintOverwrite.Text = "For every pipe that is exported to your excel worksheet, the pipe data will overwrite any infomation in the row that it exported to."
        lblExportHintOverwrite.Visible = False
        ' 
        ' lblExportHintUpdateInsert
        ' 
        lblExportHintUpdateInsert.BorderStyle = BorderStyle.FixedSingle
        lblExportHintUpdateInsert.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblExportHintUpdateInsert.Location = New Point(72, 51)
        lblExportHintUpdateInsert.Name = "lblExportHintUpdateInsert"
        lblExportHintUpdateInsert.Size = New Size(425, 88)
        lblExportHintUpdateInsert.TabIndex = 101
        lblExportHintUpdateInsert.Text = resources.GetString("lblExportHintUpdateInsert.Text")
        lblExportHintUpdateInsert.Visible = False
        ' 
        ' lblExportHintUpdateNoInsert
        ' 
        lblExportHintUpdateNoInsert.BorderStyle = BorderStyle.FixedSingle
        lblExportHintUpdateNoInsert.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblExportHintUpdateNoInsert.Location = New Point(72, 51)
        lblExportHintUpdateNoInsert.Name = "lblExportHintUpdateNoInsert"
        lblExportHintUpdateNoInsert.Size = New Size(425, 88)
        lblExportHintUpdateNoInsert.TabIndex = 100
        lblExportHintUpdateNoInsert.Text = resources.GetString("lblExportHintUpdateNoInsert.Text")
        lblExportHintUpdateNoInsert.Visible = False
        ' 
        ' cmdCancel2
        ' 
        cmdCancel2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel2.Location = New Point(432, 563)
        cmdCancel2.Name = "cmdCancel2"
        cmdCancel2.Size = New Size(112, 28)
        cmdCancel2.TabIndex = 54
        cmdCancel2.Text = "&Cancel"
        cmdCancel2.UseVisualStyleBackColor = True
        ' 
        ' cmdLoadSettings
        ' 
        cmdLoadSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdLoadSettings.Location = New Point(588, 241)
        cmdLoadSettings.Name = "cmdLoadSettings"
        cmdLoadSettings.Size = New Size(92, 28)
        cmdLoadSettings.TabIndex = 52
        cmdLoadSettings.Text = "Load Settings"
        cmdLoadSettings.UseVisualStyleBackColor = True
        ' 
        ' cmdSaveSettings
        ' 
        cmdSaveSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdSaveSettings.Location = New Point(588, 206)
        cmdSaveSettings.Name = "cmdSaveSettings"
        cmdSaveSettings.Size = New Size(92, 28)
        cmdSaveSettings.TabIndex = 51
        cmdSaveSettings.Text = "Save Settings"
        cmdSaveSettings.UseVisualStyleBackColor = True
        ' 
        ' TabPage3
        ' 
        TabPage3.Controls.Add(TableLayoutPanel2)
        TabPage3.Controls.Add(cmdHelp3)
        TabPage3.Controls.Add(cmdCancel3)
        TabPage3.Controls.Add(cmdExport)
        TabPage3.Location = New Point(4, 9)
        TabPage3.Name = "TabPage3"
        TabPage3.Padding = New Padding(3)
        TabPage3.Size = New Size(686, 599)
        TabPage3.TabIndex = 2
        TabPage3.UseVisualStyleBackColor = True
        ' 
        ' lstPipe
        ' 
        lstPipe.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lstPipe.CheckBoxes = True
        lstPipe.HeaderStyle = ColumnHeaderStyle.None
        lstPipe.Location = New Point(340, 33)
        lstPipe.Name = "lstPipe"
        lstPipe.Size = New Size(312, 388)
        lstPipe.TabIndex = 32
        lstPipe.UseCompatibleStateImageBehavior = False
        lstPipe.View = View.List
        ' 
        ' CheckBoxIgnoreNullStructures
        ' 
        CheckBoxIgnoreNullStructures.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        CheckBoxIgnoreNullStructures.AutoSize = True
        CheckBoxIgnoreNullStructures.Checked = True
        CheckBoxIgnoreNullStructures.CheckState = CheckState.Checked
        CheckBoxIgnoreNullStructures.Location = New Point(153, 97)
        CheckBoxIgnoreNullStructures.Name = "CheckBoxIgnoreNullStructures"
        CheckBoxIgnoreNullStructures.Size = New Size(124, 17)
        CheckBoxIgnoreNullStructures.TabIndex = 85
        CheckBoxIgnoreNullStructures.Text = "Ignore null structures"
        CheckBoxIgnoreNullStructures.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp3
        ' 
        cmdHelp3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdHelp3.Location = New Point(546, 563)
        cmdHelp3.Name = "cmdHelp3"
        cmdHelp3.Size = New Size(112, 28)
        cmdHelp3.TabIndex = 84
        cmdHelp3.Text = "Help"
        cmdHelp3.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel3
        ' 
        cmdCancel3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel3.DialogResult = DialogResult.Cancel
        cmdCancel3.Location = New Point(432, 563)
        cmdCancel3.Name = "cmdCancel3"
        cmdCancel3.Size = New Size(112, 28)
        cmdCancel3.TabIndex = 39
        cmdCancel3.Text = "&Close"
        cmdCancel3.UseVisualStyleBackColor = True
        ' 
        ' cmdExport
        ' 
        cmdExport.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdExport.Enabled = False
        cmdExport.Location = New Point(318, 563)
        cmdExport.Name = "cmdExport"
        cmdExport.Size = New Size(112, 28)
        cmdExport.TabIndex = 38
        cmdExport.Text = "&Export To Excel"
        cmdExport.UseVisualStyleBackColor = True
        ' 
        ' cmdLoad
        ' 
        cmdLoad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdLoad.Location = New Point(153, 63)
        cmdLoad.Name = "cmdLoad"
        cmdLoad.Size = New Size(156, 25)
        cmdLoad.TabIndex = 37
        cmdLoad.Text = "Load Selection"
        cmdLoad.UseVisualStyleBackColor = True
        ' 
        ' cmdSaveSelection
        ' 
        cmdSaveSelection.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdSaveSelection.Location = New Point(153, 32)
        cmdSaveSelection.Name = "cmdSaveSelection"
        cmdSaveSelection.Size = New Size(156, 25)
        cmdSaveSelection.TabIndex = 36
        cmdSaveSelection.Text = "Save Selection"
        cmdSaveSelection.UseVisualStyleBackColor = True
        ' 
        ' cmdRename
        ' 
        cmdRename.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdRename.Location = New Point(153, 3)
        cmdRename.Name = "cmdRename"
        cmdRename.Size = New Size(156, 25)
        cmdRename.TabIndex = 35
        cmdRename.Text = "Rename Selected Pipes "
        cmdRename.UseVisualStyleBackColor = True
        ' 
        ' Label49
        ' 
        Label49.AutoSize = True
        Label49.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label49.Location = New Point(340, 0)
        Label49.Name = "Label49"
        Label49.Size = New Size(143, 15)
        Label49.TabIndex = 33
        Label49.Text = "Selected Pipe Run(s)"
        ' 
        ' TabPage4
        ' 
        TabPage4.Controls.Add(lblStatus)
        TabPage4.Controls.Add(ButtonImportToCivil3D)
        TabPage4.Controls.Add(ButtonExportToExcel)
        TabPage4.Location = New Point(4, 9)
        TabPage4.Name = "TabPage4"
        TabPage4.Padding = New Padding(3)
        TabPage4.Size = New Size(686, 599)
        TabPage4.TabIndex = 3
        TabPage4.UseVisualStyleBackColor = True
        ' 
        ' lblStatus
        ' 
        lblStatus.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblStatus.Location = New Point(11, 79)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(667, 19)
        lblStatus.TabIndex = 40
        ' 
        ' ButtonImportToCivil3D
        ' 
        ButtonImportToCivil3D.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ButtonImportToCivil3D.Location = New Point(10, 42)
        ButtonImportToCivil3D.Name = "ButtonImportToCivil3D"
        ButtonImportToCivil3D.Size = New Size(668, 25)
        ButtonImportToCivil3D.TabIndex = 39
        ButtonImportToCivil3D.Text = "Import To Civil 3D"
        ButtonImportToCivil3D.UseVisualStyleBackColor = True
        ' 
        ' ButtonExportToExcel
        ' 
        ButtonExportToExcel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ButtonExportToExcel.Location = New Point(11, 6)
        ButtonExportToExcel.Name = "ButtonExportToExcel"
        ButtonExportToExcel.Size = New Size(667, 25)
        ButtonExportToExcel.TabIndex = 38
        ButtonExportToExcel.Text = "Export To Excel"
        ButtonExportToExcel.UseVisualStyleBackColor = True
        ' 
        ' OpenExcelFileDialog
        ' 
        OpenExcelFileDialog.DefaultExt = "xls"
        OpenExcelFileDialog.FileName = "OpenFileDialog1"
        OpenExcelFileDialog.Filter = "Excel Files (*.xls)|*.xls*|All Files|*.*"
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TableLayoutPanel1.ColumnCount = 3
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 31.5F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 37F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 31.5F))
        TableLayoutPanel1.Controls.Add(dgPipeData, 1, 1)
        TableLayoutPanel1.Controls.Add(dgStartManhole, 0, 1)
        TableLayoutPanel1.Controls.Add(dgEndManhole, 2, 1)
        TableLayoutPanel1.Controls.Add(dgPipeEndInvert, 2, 3)
        TableLayoutPanel1.Controls.Add(dgPipeStartInvert, 0, 3)
        TableLayoutPanel1.Controls.Add(Label56, 2, 2)
        TableLayoutPanel1.Controls.Add(Label39, 1, 0)
        TableLayoutPanel1.Controls.Add(Label8, 0, 0)
        TableLayoutPanel1.Controls.Add(Label55, 0, 2)
        TableLayoutPanel1.Controls.Add(Label9, 2, 0)
        TableLayoutPanel1.Location = New Point(2, 19)
        TableLayoutPanel1.Margin = New Padding(0)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 4
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 20F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 20F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 33F))
        TableLayoutPanel1.Size = New Size(562, 441)
        TableLayoutPanel1.TabIndex = 79
        ' 
        ' TableLayoutPanel2
        ' 
        TableLayoutPanel2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TableLayoutPanel2.ColumnCount = 3
        TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 20F))
        TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel2.Controls.Add(Label49, 2, 0)
        TableLayoutPanel2.Controls.Add(lstPipe, 2, 1)
        TableLayoutPanel2.Controls.Add(lblProxy, 0, 0)
        TableLayoutPanel2.Controls.Add(Panel1, 2, 2)
        TableLayoutPanel2.Location = New Point(3, 6)
        TableLayoutPanel2.Name = "TableLayoutPanel2"
        TableLayoutPanel2.RowCount = 3
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, 127F))
        TableLayoutPanel2.Size = New Size(655, 551)
        TableLayoutPanel2.TabIndex = 86
        ' 
        ' Panel1
        ' 
        Panel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel1.Controls.Add(cmdLoad)
        Panel1.Controls.Add(CheckBoxIgnoreNullStructures)
        Panel1.Controls.Add(cmdRename)
        Panel1.Controls.Add(cmdSaveSelection)
        Panel1.Location = New Point(340, 427)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(312, 121)
        Panel1.TabIndex = 34
        ' 
        ' lblProxy
        ' 
        lblProxy.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblProxy.BorderStyle = BorderStyle.FixedSingle
        lblProxy.Location = New Point(3, 0)
        lblProxy.Name = "lblProxy"
        TableLayoutPanel2.SetRowSpan(lblProxy, 3)
        lblProxy.Size = New Size(311, 551)
        lblProxy.TabIndex = 31
        lblProxy.Text = "Pipe Select Proxy"
        ' 
        ' frmExportToExcel
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(694, 611)
        Controls.Add(TabControl1)
        Name = "frmExportToExcel"
        Text = "Export and Import Pipes to Excel "
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabControl2.ResumeLayout(False)
        TabPageMapDataToExcel.ResumeLayout(False)
        TabPageMapDataToExcel.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(dgPipeEndInvert, ComponentModel.ISupportInitialize).EndInit()
        CType(dgPipeStartInvert, ComponentModel.ISupportInitialize).EndInit()
        CType(dgPipeData, ComponentModel.ISupportInitialize).EndInit()
        CType(dgStartManhole, ComponentModel.ISupportInitialize).EndInit()
        CType(dgEndManhole, ComponentModel.ISupportInitialize).EndInit()
        TabPageAdditionalSettings.ResumeLayout(False)
        TabPageAdditionalSettings.PerformLayout()
        TabPage3.ResumeLayout(False)
        TabPage4.ResumeLayout(False)
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        TableLayoutPanel2.ResumeLayout(False)
        TableLayoutPanel2.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
