Partial Class frmExportToExcel
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportToExcel))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.cmdCancel1 = New System.Windows.Forms.Button()
		Me.cmdTab2Next = New System.Windows.Forms.Button()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me.cmdHelp1 = New System.Windows.Forms.Button()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.rbtImportFromExcel = New System.Windows.Forms.RadioButton()
		Me.rdbExport2Excel = New System.Windows.Forms.RadioButton()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmdSelectFile = New System.Windows.Forms.Button()
		Me.cmdTab1Next = New System.Windows.Forms.Button()
		Me.txtExcelFile = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.TabPage2 = New System.Windows.Forms.TabPage()
		Me.cmdHelp2 = New System.Windows.Forms.Button()
		Me.TabControl2 = New System.Windows.Forms.TabControl()
		Me.TabPageMapDataToExcel = New System.Windows.Forms.TabPage()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.dgPipeEndInvert = New System.Windows.Forms.DataGridView()
		Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label51 = New System.Windows.Forms.Label()
		Me.dgPipeStartInvert = New System.Windows.Forms.DataGridView()
		Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgPipeData = New System.Windows.Forms.DataGridView()
		Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ColumnLetter = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Note = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label56 = New System.Windows.Forms.Label()
		Me.dgStartManhole = New System.Windows.Forms.DataGridView()
		Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label55 = New System.Windows.Forms.Label()
		Me.dgEndManhole = New System.Windows.Forms.DataGridView()
		Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label39 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.txtStartRow = New System.Windows.Forms.TextBox()
		Me.cboWorksheetName = New System.Windows.Forms.ComboBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.TabPageAdditionalSettings = New System.Windows.Forms.TabPage()
		Me.CheckBoxInsertEmptyLineBetweenRuns = New System.Windows.Forms.CheckBox()
		Me.chkSkipFormulas = New System.Windows.Forms.CheckBox()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.txtFamiliesColumn = New System.Windows.Forms.TextBox()
		Me.txtFamiliesStartRow = New System.Windows.Forms.TextBox()
		Me.lblFamily4 = New System.Windows.Forms.Label()
		Me.lblFamily3 = New System.Windows.Forms.Label()
		Me.lblFamily2 = New System.Windows.Forms.Label()
		Me.chkDebug = New System.Windows.Forms.CheckBox()
		Me.lblFamly1 = New System.Windows.Forms.Label()
		Me.cboWorkSheetNameFamilies = New System.Windows.Forms.ComboBox()
		Me.chkExportListOfFamilies = New System.Windows.Forms.CheckBox()
		Me.lblExportProcess = New System.Windows.Forms.Label()
		Me.cboExportProcess = New System.Windows.Forms.ComboBox()
		Me.chkUpdateDescription = New System.Windows.Forms.CheckBox()
		Me.lblUpdateDescription = New System.Windows.Forms.Label()
		Me.txtTemplateRow = New System.Windows.Forms.TextBox()
		Me.lblTemplateRow = New System.Windows.Forms.Label()
		Me.lblExportHintCopyTemplate = New System.Windows.Forms.Label()
		Me.lblExportHintInsertBlank = New System.Windows.Forms.Label()
		Me.lblExportHintOverwrite = New System.Windows.Forms.Label()
		Me.lblExportHintUpdateInsert = New System.Windows.Forms.Label()
		Me.lblExportHintUpdateNoInsert = New System.Windows.Forms.Label()
		Me.cmdCancel2 = New System.Windows.Forms.Button()
		Me.cmdLoadSettings = New System.Windows.Forms.Button()
		Me.cmdSaveSettings = New System.Windows.Forms.Button()
		Me.TabPage3 = New System.Windows.Forms.TabPage()
		Me.lstPipe = New System.Windows.Forms.ListView()
		Me.CheckBoxIgnoreNullStructures = New System.Windows.Forms.CheckBox()
		Me.cmdHelp3 = New System.Windows.Forms.Button()
		Me.cmdCancel3 = New System.Windows.Forms.Button()
		Me.cmdExport = New System.Windows.Forms.Button()
		Me.cmdLoad = New System.Windows.Forms.Button()
		Me.cmdSaveSelection = New System.Windows.Forms.Button()
		Me.cmdRename = New System.Windows.Forms.Button()
		Me.Label49 = New System.Windows.Forms.Label()
		Me.TabPage4 = New System.Windows.Forms.TabPage()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.ButtonImportToCivil3D = New System.Windows.Forms.Button()
		Me.ButtonExportToExcel = New System.Windows.Forms.Button()
		Me.OpenExcelFileDialog = New System.Windows.Forms.OpenFileDialog()
		Me.FontDialog1 = New System.Windows.Forms.FontDialog()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.lblProxy = New System.Windows.Forms.Label()
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.TabControl2.SuspendLayout()
		Me.TabPageMapDataToExcel.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.dgPipeEndInvert, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgPipeStartInvert, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgPipeData, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgStartManhole, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgEndManhole, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPageAdditionalSettings.SuspendLayout()
		Me.TabPage3.SuspendLayout()
		Me.TabPage4.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdCancel1
		'
		Me.cmdCancel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdCancel1.Location = New System.Drawing.Point(451, 562)
		Me.cmdCancel1.Name = "cmdCancel1"
		Me.cmdCancel1.Size = New System.Drawing.Size(112, 28)
		Me.cmdCancel1.TabIndex = 2
		Me.cmdCancel1.Text = "&Cancel"
		Me.cmdCancel1.UseVisualStyleBackColor = True
		'
		'cmdTab2Next
		'
		Me.cmdTab2Next.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdTab2Next.Location = New System.Drawing.Point(318, 563)
		Me.cmdTab2Next.Name = "cmdTab2Next"
		Me.cmdTab2Next.Size = New System.Drawing.Size(112, 28)
		Me.cmdTab2Next.TabIndex = 3
		Me.cmdTab2Next.Text = "Next "
		Me.cmdTab2Next.UseVisualStyleBackColor = True
		'
		'TabControl1
		'
		Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Controls.Add(Me.TabPage3)
		Me.TabControl1.Controls.Add(Me.TabPage4)
		Me.TabControl1.ItemSize = New System.Drawing.Size(42, 5)
		Me.TabControl1.Location = New System.Drawing.Point(0, 0)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(694, 612)
		Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
		Me.TabControl1.TabIndex = 6
		Me.TabControl1.TabStop = False
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.cmdHelp1)
		Me.TabPage1.Controls.Add(Me.GroupBox2)
		Me.TabPage1.Controls.Add(Me.Label1)
		Me.TabPage1.Controls.Add(Me.cmdCancel1)
		Me.TabPage1.Controls.Add(Me.cmdSelectFile)
		Me.TabPage1.Controls.Add(Me.cmdTab1Next)
		Me.TabPage1.Controls.Add(Me.txtExcelFile)
		Me.TabPage1.Controls.Add(Me.Label5)
		Me.TabPage1.Controls.Add(Me.Label4)
		Me.TabPage1.Location = New System.Drawing.Point(4, 9)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(686, 599)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'cmdHelp1
		'
		Me.cmdHelp1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdHelp1.Location = New System.Drawing.Point(566, 562)
		Me.cmdHelp1.Name = "cmdHelp1"
		Me.cmdHelp1.Size = New System.Drawing.Size(112, 28)
		Me.cmdHelp1.TabIndex = 7
		Me.cmdHelp1.Text = "Help"
		Me.cmdHelp1.UseVisualStyleBackColor = True
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.rbtImportFromExcel)
		Me.GroupBox2.Controls.Add(Me.rdbExport2Excel)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.GroupBox2.Location = New System.Drawing.Point(21, 114)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(140, 68)
		Me.GroupBox2.TabIndex = 6
		Me.GroupBox2.TabStop = False
		'
		'rbtImportFromExcel
		'
		Me.rbtImportFromExcel.AutoSize = True
		Me.rbtImportFromExcel.Location = New System.Drawing.Point(6, 42)
		Me.rbtImportFromExcel.Name = "rbtImportFromExcel"
		Me.rbtImportFromExcel.Size = New System.Drawing.Size(109, 17)
		Me.rbtImportFromExcel.TabIndex = 1
		Me.rbtImportFromExcel.TabStop = True
		Me.rbtImportFromExcel.Text = "Import From Excel"
		Me.rbtImportFromExcel.UseVisualStyleBackColor = True
		'
		'rdbExport2Excel
		'
		Me.rdbExport2Excel.AutoSize = True
		Me.rdbExport2Excel.Checked = True
		Me.rdbExport2Excel.Location = New System.Drawing.Point(6, 19)
		Me.rdbExport2Excel.Name = "rdbExport2Excel"
		Me.rdbExport2Excel.Size = New System.Drawing.Size(96, 17)
		Me.rdbExport2Excel.TabIndex = 0
		Me.rdbExport2Excel.TabStop = True
		Me.rdbExport2Excel.Text = "Export to Excel"
		Me.rdbExport2Excel.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		Me.Label1.Location = New System.Drawing.Point(18, 401)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(312, 76)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = resources.GetString("Label1.Text")
		'
		'cmdSelectFile
		'
		Me.cmdSelectFile.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdSelectFile.Location = New System.Drawing.Point(646, 87)
		Me.cmdSelectFile.Name = "cmdSelectFile"
		Me.cmdSelectFile.Size = New System.Drawing.Size(32, 20)
		Me.cmdSelectFile.TabIndex = 3
		Me.cmdSelectFile.Text = "..."
		Me.cmdSelectFile.UseVisualStyleBackColor = True
		'
		'cmdTab1Next
		'
		Me.cmdTab1Next.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdTab1Next.Location = New System.Drawing.Point(337, 562)
		Me.cmdTab1Next.Name = "cmdTab1Next"
		Me.cmdTab1Next.Size = New System.Drawing.Size(112, 28)
		Me.cmdTab1Next.TabIndex = 4
		Me.cmdTab1Next.Text = "Next"
		Me.cmdTab1Next.UseVisualStyleBackColor = True
		'
		'txtExcelFile
		'
		Me.txtExcelFile.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.txtExcelFile.Location = New System.Drawing.Point(22, 88)
		Me.txtExcelFile.Name = "txtExcelFile"
		Me.txtExcelFile.Size = New System.Drawing.Size(618, 20)
		Me.txtExcelFile.TabIndex = 2
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(18, 70)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(379, 13)
		Me.Label5.TabIndex = 1
		Me.Label5.Text = "Please select the Existing Excel Worksheet that we will export to or import from:"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(18, 14)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(544, 28)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "`"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.cmdHelp2)
		Me.TabPage2.Controls.Add(Me.TabControl2)
		Me.TabPage2.Controls.Add(Me.cmdCancel2)
		Me.TabPage2.Controls.Add(Me.cmdLoadSettings)
		Me.TabPage2.Controls.Add(Me.cmdSaveSettings)
		Me.TabPage2.Controls.Add(Me.cmdTab2Next)
		Me.TabPage2.Location = New System.Drawing.Point(4, 9)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(686, 599)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'cmdHelp2
		'
		Me.cmdHelp2.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdHelp2.Location = New System.Drawing.Point(546, 563)
		Me.cmdHelp2.Name = "cmdHelp2"
		Me.cmdHelp2.Size = New System.Drawing.Size(112, 28)
		Me.cmdHelp2.TabIndex = 83
		Me.cmdHelp2.Text = "Help"
		Me.cmdHelp2.UseVisualStyleBackColor = True
		'
		'TabControl2
		'
		Me.TabControl2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.TabControl2.Controls.Add(Me.TabPageMapDataToExcel)
		Me.TabControl2.Controls.Add(Me.TabPageAdditionalSettings)
		Me.TabControl2.Location = New System.Drawing.Point(9, 6)
		Me.TabControl2.Name = "TabControl2"
		Me.TabControl2.SelectedIndex = 0
		Me.TabControl2.Size = New System.Drawing.Size(573, 543)
		Me.TabControl2.TabIndex = 82
		'
		'TabPageMapDataToExcel
		'
		Me.TabPageMapDataToExcel.Controls.Add(Me.GroupBox1)
		Me.TabPageMapDataToExcel.Controls.Add(Me.txtStartRow)
		Me.TabPageMapDataToExcel.Controls.Add(Me.cboWorksheetName)
		Me.TabPageMapDataToExcel.Controls.Add(Me.Label3)
		Me.TabPageMapDataToExcel.Controls.Add(Me.Label6)
		Me.TabPageMapDataToExcel.Location = New System.Drawing.Point(4, 22)
		Me.TabPageMapDataToExcel.Name = "TabPageMapDataToExcel"
		Me.TabPageMapDataToExcel.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageMapDataToExcel.Size = New System.Drawing.Size(565, 517)
		Me.TabPageMapDataToExcel.TabIndex = 0
		Me.TabPageMapDataToExcel.Text = "Map Data to Excel Columns"
		Me.TabPageMapDataToExcel.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
		Me.GroupBox1.Controls.Add(Me.Label51)
		Me.GroupBox1.ForeColor = System.Drawing.Color.Fuchsia
		Me.GroupBox1.Location = New System.Drawing.Point(0, 54)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(564, 466)
		Me.GroupBox1.TabIndex = 49
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Map Pipe Data to following Excel Columns"
		'
		'dgPipeEndInvert
		'
		Me.dgPipeEndInvert.AllowUserToAddRows = False
		Me.dgPipeEndInvert.AllowUserToDeleteRows = False
		Me.dgPipeEndInvert.AllowUserToResizeRows = False
		Me.dgPipeEndInvert.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.dgPipeEndInvert.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgPipeEndInvert.ColumnHeadersVisible = False
		Me.dgPipeEndInvert.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12})
		Me.dgPipeEndInvert.Location = New System.Drawing.Point(385, 409)
		Me.dgPipeEndInvert.Margin = New System.Windows.Forms.Padding(1)
		Me.dgPipeEndInvert.Name = "dgPipeEndInvert"
		Me.dgPipeEndInvert.RowHeadersVisible = False
		Me.dgPipeEndInvert.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.dgPipeEndInvert.Size = New System.Drawing.Size(176, 31)
		Me.dgPipeEndInvert.TabIndex = 78
		'
		'DataGridViewTextBoxColumn10
		'
		DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
		Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle1
		Me.DataGridViewTextBoxColumn10.HeaderText = "Name"
		Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
		Me.DataGridViewTextBoxColumn10.ReadOnly = True
		Me.DataGridViewTextBoxColumn10.Width = 110
		'
		'DataGridViewTextBoxColumn11
		'
		Me.DataGridViewTextBoxColumn11.HeaderText = "Excel"
		Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
		Me.DataGridViewTextBoxColumn11.Width = 40
		'
		'DataGridViewTextBoxColumn12
		'
		DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGridViewTextBoxColumn12.HeaderText = ""
		Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
		Me.DataGridViewTextBoxColumn12.Width = 20
		'
		'Label51
		'
		Me.Label51.AutoSize = True
		Me.Label51.ForeColor = System.Drawing.Color.Chartreuse
		Me.Label51.Location = New System.Drawing.Point(11, 444)
		Me.Label51.Name = "Label51"
		Me.Label51.Size = New System.Drawing.Size(19, 13)
		Me.Label51.TabIndex = 76
		Me.Label51.Text = "***"
		'
		'dgPipeStartInvert
		'
		Me.dgPipeStartInvert.AllowUserToAddRows = False
		Me.dgPipeStartInvert.AllowUserToDeleteRows = False
		Me.dgPipeStartInvert.AllowUserToResizeRows = False
		Me.dgPipeStartInvert.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.dgPipeStartInvert.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgPipeStartInvert.ColumnHeadersVisible = False
		Me.dgPipeStartInvert.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
		Me.dgPipeStartInvert.Location = New System.Drawing.Point(1, 409)
		Me.dgPipeStartInvert.Margin = New System.Windows.Forms.Padding(1)
		Me.dgPipeStartInvert.Name = "dgPipeStartInvert"
		Me.dgPipeStartInvert.RowHeadersVisible = False
		Me.dgPipeStartInvert.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.dgPipeStartInvert.Size = New System.Drawing.Size(175, 31)
		Me.dgPipeStartInvert.TabIndex = 77
		'
		'DataGridViewTextBoxColumn7
		'
		DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
		Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle3
		Me.DataGridViewTextBoxColumn7.HeaderText = "Name"
		Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
		Me.DataGridViewTextBoxColumn7.ReadOnly = True
		Me.DataGridViewTextBoxColumn7.Width = 110
		'
		'DataGridViewTextBoxColumn8
		'
		Me.DataGridViewTextBoxColumn8.HeaderText = "Excel"
		Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
		Me.DataGridViewTextBoxColumn8.Width = 40
		'
		'DataGridViewTextBoxColumn9
		'
		DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle4
		Me.DataGridViewTextBoxColumn9.HeaderText = ""
		Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
		Me.DataGridViewTextBoxColumn9.Width = 20
		'
		'dgPipeData
		'
		Me.dgPipeData.AllowUserToAddRows = False
		Me.dgPipeData.AllowUserToDeleteRows = False
		Me.dgPipeData.AllowUserToResizeRows = False
		Me.dgPipeData.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.dgPipeData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgPipeData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnLetter, Me.Note})
		Me.dgPipeData.Location = New System.Drawing.Point(178, 21)
		Me.dgPipeData.Margin = New System.Windows.Forms.Padding(1)
		Me.dgPipeData.Name = "dgPipeData"
		Me.dgPipeData.RowHeadersVisible = False
		Me.TableLayoutPanel1.SetRowSpan(Me.dgPipeData, 3)
		Me.dgPipeData.Size = New System.Drawing.Size(205, 419)
		Me.dgPipeData.TabIndex = 9
		'
		'ColumnName
		'
		DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		DataGridViewCellStyle5.ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
		Me.ColumnName.DefaultCellStyle = DataGridViewCellStyle5
		Me.ColumnName.HeaderText = "Name"
		Me.ColumnName.Name = "ColumnName"
		Me.ColumnName.ReadOnly = True
		Me.ColumnName.Width = 140
		'
		'ColumnLetter
		'
		Me.ColumnLetter.HeaderText = "Excel"
		Me.ColumnLetter.Name = "ColumnLetter"
		Me.ColumnLetter.Width = 40
		'
		'Note
		'
		DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.Note.DefaultCellStyle = DataGridViewCellStyle6
		Me.Note.HeaderText = ""
		Me.Note.Name = "Note"
		Me.Note.Width = 20
		'
		'Label56
		'
		Me.Label56.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		Me.Label56.ForeColor = System.Drawing.Color.Maroon
		Me.Label56.Location = New System.Drawing.Point(387, 388)
		Me.Label56.Name = "Label56"
		Me.Label56.Size = New System.Drawing.Size(136, 20)
		Me.Label56.TabIndex = 76
		Me.Label56.Text = "Pipe End Invert"
		Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'dgStartManhole
		'
		Me.dgStartManhole.AllowUserToAddRows = False
		Me.dgStartManhole.AllowUserToDeleteRows = False
		Me.dgStartManhole.AllowUserToResizeRows = False
		Me.dgStartManhole.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.dgStartManhole.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgStartManhole.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
		Me.dgStartManhole.Location = New System.Drawing.Point(1, 21)
		Me.dgStartManhole.Margin = New System.Windows.Forms.Padding(1)
		Me.dgStartManhole.Name = "dgStartManhole"
		Me.dgStartManhole.RowHeadersVisible = False
		Me.dgStartManhole.Size = New System.Drawing.Size(175, 366)
		Me.dgStartManhole.TabIndex = 10
		'
		'DataGridViewTextBoxColumn1
		'
		DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		DataGridViewCellStyle7.ForeColor = System.Drawing.Color.FromArgb(0, 192, 0)
		Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle7
		Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
		Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
		Me.DataGridViewTextBoxColumn1.ReadOnly = True
		Me.DataGridViewTextBoxColumn1.Width = 110
		'
		'DataGridViewTextBoxColumn2
		'
		Me.DataGridViewTextBoxColumn2.HeaderText = "Excel"
		Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
		Me.DataGridViewTextBoxColumn2.Width = 40
		'
		'DataGridViewTextBoxColumn3
		'
		DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle8
		Me.DataGridViewTextBoxColumn3.HeaderText = ""
		Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
		Me.DataGridViewTextBoxColumn3.Width = 20
		'
		'Label55
		'
		Me.Label55.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.Label55.ForeColor = System.Drawing.Color.Maroon
		Me.Label55.Location = New System.Drawing.Point(3, 390)
		Me.Label55.Name = "Label55"
		Me.Label55.Size = New System.Drawing.Size(117, 16)
		Me.Label55.TabIndex = 76
		Me.Label55.Text = "Pipe Start Invert"
		Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'dgEndManhole
		'
		Me.dgEndManhole.AllowUserToAddRows = False
		Me.dgEndManhole.AllowUserToDeleteRows = False
		Me.dgEndManhole.AllowUserToResizeRows = False
		Me.dgEndManhole.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.dgEndManhole.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgEndManhole.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
		Me.dgEndManhole.Location = New System.Drawing.Point(385, 21)
		Me.dgEndManhole.Margin = New System.Windows.Forms.Padding(1)
		Me.dgEndManhole.Name = "dgEndManhole"
		Me.dgEndManhole.RowHeadersVisible = False
		Me.dgEndManhole.Size = New System.Drawing.Size(176, 366)
		Me.dgEndManhole.TabIndex = 11
		'
		'DataGridViewTextBoxColumn4
		'
		DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		DataGridViewCellStyle9.ForeColor = System.Drawing.Color.Blue
		Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle9
		Me.DataGridViewTextBoxColumn4.HeaderText = "Name"
		Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
		Me.DataGridViewTextBoxColumn4.ReadOnly = True
		Me.DataGridViewTextBoxColumn4.Width = 110
		'
		'DataGridViewTextBoxColumn5
		'
		Me.DataGridViewTextBoxColumn5.HeaderText = "Excel"
		Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
		Me.DataGridViewTextBoxColumn5.Width = 40
		'
		'DataGridViewTextBoxColumn6
		'
		DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle10
		Me.DataGridViewTextBoxColumn6.HeaderText = ""
		Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
		Me.DataGridViewTextBoxColumn6.Width = 20
		'
		'Label39
		'
		Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.Label39.AutoSize = True
		Me.Label39.ForeColor = System.Drawing.Color.Maroon
		Me.Label39.Location = New System.Drawing.Point(180, 0)
		Me.Label39.Name = "Label39"
		Me.Label39.Size = New System.Drawing.Size(201, 20)
		Me.Label39.TabIndex = 76
		Me.Label39.Text = "Pipe Data"
		Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label8
		'
		Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.Label8.AutoSize = True
		Me.Label8.ForeColor = System.Drawing.Color.Green
		Me.Label8.Location = New System.Drawing.Point(3, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(171, 20)
		Me.Label8.TabIndex = 76
		Me.Label8.Text = "Start Manhole"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.Label9.AutoSize = True
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
		Me.Label9.Location = New System.Drawing.Point(387, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(172, 20)
		Me.Label9.TabIndex = 76
		Me.Label9.Text = "End Manhole"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'txtStartRow
		'
		Me.txtStartRow.Location = New System.Drawing.Point(412, 28)
		Me.txtStartRow.Name = "txtStartRow"
		Me.txtStartRow.Size = New System.Drawing.Size(38, 20)
		Me.txtStartRow.TabIndex = 11
		Me.txtStartRow.Text = "1"
		'
		'cboWorksheetName
		'
		Me.cboWorksheetName.FormattingEnabled = True
		Me.cboWorksheetName.Location = New System.Drawing.Point(309, 4)
		Me.cboWorksheetName.Name = "cboWorksheetName"
		Me.cboWorksheetName.Size = New System.Drawing.Size(216, 21)
		Me.cboWorksheetName.TabIndex = 10
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(6, 10)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(327, 13)
		Me.Label3.TabIndex = 9
		Me.Label3.Text = "Which Worksheet should be used to export to/import from:"
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(6, 30)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(408, 18)
		Me.Label6.TabIndex = 12
		Me.Label6.Text = "Which Row should we start inserting at (for export) or start reading at (for import)"
		'
		'TabPageAdditionalSettings
		'
		Me.TabPageAdditionalSettings.Controls.Add(Me.CheckBoxInsertEmptyLineBetweenRuns)
		Me.TabPageAdditionalSettings.Controls.Add(Me.chkSkipFormulas)
		Me.TabPageAdditionalSettings.Controls.Add(Me.Label11)
		Me.TabPageAdditionalSettings.Controls.Add(Me.Label10)
		Me.TabPageAdditionalSettings.Controls.Add(Me.Label7)
		Me.TabPageAdditionalSettings.Controls.Add(Me.txtFamiliesColumn)
		Me.TabPageAdditionalSettings.Controls.Add(Me.txtFamiliesStartRow)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblFamily4)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblFamily3)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblFamily2)
		Me.TabPageAdditionalSettings.Controls.Add(Me.chkDebug)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblFamly1)
		Me.TabPageAdditionalSettings.Controls.Add(Me.cboWorkSheetNameFamilies)
		Me.TabPageAdditionalSettings.Controls.Add(Me.chkExportListOfFamilies)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportProcess)
		Me.TabPageAdditionalSettings.Controls.Add(Me.cboExportProcess)
		Me.TabPageAdditionalSettings.Controls.Add(Me.chkUpdateDescription)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblUpdateDescription)
		Me.TabPageAdditionalSettings.Controls.Add(Me.txtTemplateRow)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblTemplateRow)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportHintCopyTemplate)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportHintInsertBlank)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportHintOverwrite)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportHintUpdateInsert)
		Me.TabPageAdditionalSettings.Controls.Add(Me.lblExportHintUpdateNoInsert)
		Me.TabPageAdditionalSettings.Location = New System.Drawing.Point(4, 22)
		Me.TabPageAdditionalSettings.Name = "TabPageAdditionalSettings"
		Me.TabPageAdditionalSettings.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageAdditionalSettings.Size = New System.Drawing.Size(565, 517)
		Me.TabPageAdditionalSettings.TabIndex = 1
		Me.TabPageAdditionalSettings.Text = "Additional Import / Export Settings"
		Me.TabPageAdditionalSettings.UseVisualStyleBackColor = True
		'
		'CheckBoxInsertEmptyLineBetweenRuns
		'
		Me.CheckBoxInsertEmptyLineBetweenRuns.AutoSize = True
		Me.CheckBoxInsertEmptyLineBetweenRuns.Location = New System.Drawing.Point(67, 184)
		Me.CheckBoxInsertEmptyLineBetweenRuns.Name = "CheckBoxInsertEmptyLineBetweenRuns"
		Me.CheckBoxInsertEmptyLineBetweenRuns.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.CheckBoxInsertEmptyLineBetweenRuns.Size = New System.Drawing.Size(181, 17)
		Me.CheckBoxInsertEmptyLineBetweenRuns.TabIndex = 106
		Me.CheckBoxInsertEmptyLineBetweenRuns.Text = "Insert Empty Between Pipe Runs"
		Me.CheckBoxInsertEmptyLineBetweenRuns.UseVisualStyleBackColor = True
		'
		'chkSkipFormulas
		'
		Me.chkSkipFormulas.AutoSize = True
		Me.chkSkipFormulas.Location = New System.Drawing.Point(68, 161)
		Me.chkSkipFormulas.Name = "chkSkipFormulas"
		Me.chkSkipFormulas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.chkSkipFormulas.Size = New System.Drawing.Size(148, 17)
		Me.chkSkipFormulas.TabIndex = 105
		Me.chkSkipFormulas.Text = "Do Not overwrite formulas"
		Me.chkSkipFormulas.UseVisualStyleBackColor = True
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.Location = New System.Drawing.Point(13, 330)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(104, 15)
		Me.Label11.TabIndex = 104
		Me.Label11.Text = "Import Settings"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.Location = New System.Drawing.Point(13, 4)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(104, 15)
		Me.Label10.TabIndex = 103
		Me.Label10.Text = "Export Settings"
		'
		'Label7
		'
		Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label7.Location = New System.Drawing.Point(0, 311)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(535, 8)
		Me.Label7.TabIndex = 102
		'
		'txtFamiliesColumn
		'
		Me.txtFamiliesColumn.Enabled = False
		Me.txtFamiliesColumn.Location = New System.Drawing.Point(248, 271)
		Me.txtFamiliesColumn.Name = "txtFamiliesColumn"
		Me.txtFamiliesColumn.Size = New System.Drawing.Size(33, 20)
		Me.txtFamiliesColumn.TabIndex = 98
		'
		'txtFamiliesStartRow
		'
		Me.txtFamiliesStartRow.Enabled = False
		Me.txtFamiliesStartRow.Location = New System.Drawing.Point(152, 270)
		Me.txtFamiliesStartRow.Name = "txtFamiliesStartRow"
		Me.txtFamiliesStartRow.Size = New System.Drawing.Size(33, 20)
		Me.txtFamiliesStartRow.TabIndex = 97
		'
		'lblFamily4
		'
		Me.lblFamily4.AutoSize = True
		Me.lblFamily4.Enabled = False
		Me.lblFamily4.Location = New System.Drawing.Point(200, 273)
		Me.lblFamily4.Name = "lblFamily4"
		Me.lblFamily4.Size = New System.Drawing.Size(42, 13)
		Me.lblFamily4.TabIndex = 96
		Me.lblFamily4.Text = "Column"
		'
		'lblFamily3
		'
		Me.lblFamily3.AutoSize = True
		Me.lblFamily3.Enabled = False
		Me.lblFamily3.Location = New System.Drawing.Point(70, 274)
		Me.lblFamily3.Name = "lblFamily3"
		Me.lblFamily3.Size = New System.Drawing.Size(76, 13)
		Me.lblFamily3.TabIndex = 95
		Me.lblFamily3.Text = "Start at Row #"
		'
		'lblFamily2
		'
		Me.lblFamily2.AutoSize = True
		Me.lblFamily2.Enabled = False
		Me.lblFamily2.Location = New System.Drawing.Point(70, 251)
		Me.lblFamily2.Name = "lblFamily2"
		Me.lblFamily2.Size = New System.Drawing.Size(59, 13)
		Me.lblFamily2.TabIndex = 94
		Me.lblFamily2.Text = "Worksheet"
		'
		'chkDebug
		'
		Me.chkDebug.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		Me.chkDebug.AutoSize = True
		Me.chkDebug.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDebug.Location = New System.Drawing.Point(6, 491)
		Me.chkDebug.Name = "chkDebug"
		Me.chkDebug.Size = New System.Drawing.Size(166, 16)
		Me.chkDebug.TabIndex = 53
		Me.chkDebug.Text = "echo progress to the command line"
		Me.chkDebug.UseVisualStyleBackColor = True
		'
		'lblFamly1
		'
		Me.lblFamly1.AutoSize = True
		Me.lblFamly1.Enabled = False
		Me.lblFamly1.Location = New System.Drawing.Point(70, 230)
		Me.lblFamly1.Name = "lblFamly1"
		Me.lblFamly1.Size = New System.Drawing.Size(160, 13)
		Me.lblFamly1.TabIndex = 93
		Me.lblFamly1.Text = "Where should this list be placed:"
		'
		'cboWorkSheetNameFamilies
		'
		Me.cboWorkSheetNameFamilies.Enabled = False
		Me.cboWorkSheetNameFamilies.FormattingEnabled = True
		Me.cboWorkSheetNameFamilies.Location = New System.Drawing.Point(152, 246)
		Me.cboWorkSheetNameFamilies.Name = "cboWorkSheetNameFamilies"
		Me.cboWorkSheetNameFamilies.Size = New System.Drawing.Size(216, 21)
		Me.cboWorkSheetNameFamilies.TabIndex = 92
		'
		'chkExportListOfFamilies
		'
		Me.chkExportListOfFamilies.AutoSize = True
		Me.chkExportListOfFamilies.Location = New System.Drawing.Point(6, 210)
		Me.chkExportListOfFamilies.Name = "chkExportListOfFamilies"
		Me.chkExportListOfFamilies.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.chkExportListOfFamilies.Size = New System.Drawing.Size(195, 17)
		Me.chkExportListOfFamilies.TabIndex = 91
		Me.chkExportListOfFamilies.Text = "Export List of Available Part Families"
		Me.chkExportListOfFamilies.UseVisualStyleBackColor = True
		'
		'lblExportProcess
		'
		Me.lblExportProcess.AutoSize = True
		Me.lblExportProcess.Location = New System.Drawing.Point(6, 30)
		Me.lblExportProcess.Name = "lblExportProcess"
		Me.lblExportProcess.Size = New System.Drawing.Size(189, 13)
		Me.lblExportProcess.TabIndex = 87
		Me.lblExportProcess.Text = "How should we put the data into Excel"
		'
		'cboExportProcess
		'
		Me.cboExportProcess.FormattingEnabled = True
		Me.cboExportProcess.Items.AddRange(New Object() {"Insert Blank New Rows in the Excel Spreadsheet", "Insert New Template Rows in the Excel Spreadsheet", "Overwrite Rows in the Excel Spreadsheet", "Update Existing Excel rows ONLY ", "Update Existing Excel rows, Add new rows if needed "})
		Me.cboExportProcess.Location = New System.Drawing.Point(219, 27)
		Me.cboExportProcess.Name = "cboExportProcess"
		Me.cboExportProcess.Size = New System.Drawing.Size(281, 21)
		Me.cboExportProcess.TabIndex = 86
		Me.cboExportProcess.Text = "Insert New Template Rows in the Excel Spreadsheet"
		'
		'chkUpdateDescription
		'
		Me.chkUpdateDescription.AutoSize = True
		Me.chkUpdateDescription.Checked = True
		Me.chkUpdateDescription.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUpdateDescription.Location = New System.Drawing.Point(412, 374)
		Me.chkUpdateDescription.Name = "chkUpdateDescription"
		Me.chkUpdateDescription.Size = New System.Drawing.Size(29, 17)
		Me.chkUpdateDescription.TabIndex = 85
		Me.chkUpdateDescription.Text = " "
		Me.chkUpdateDescription.UseVisualStyleBackColor = True
		'
		'lblUpdateDescription
		'
		Me.lblUpdateDescription.Location = New System.Drawing.Point(6, 374)
		Me.lblUpdateDescription.Name = "lblUpdateDescription"
		Me.lblUpdateDescription.Size = New System.Drawing.Size(371, 27)
		Me.lblUpdateDescription.TabIndex = 84
		Me.lblUpdateDescription.Text = "When Importing from Excel, automatically update pipe descriptions when pipe diameter changes"
		'
		'txtTemplateRow
		'
		Me.txtTemplateRow.Location = New System.Drawing.Point(426, 142)
		Me.txtTemplateRow.Name = "txtTemplateRow"
		Me.txtTemplateRow.Size = New System.Drawing.Size(38, 20)
		Me.txtTemplateRow.TabIndex = 83
		Me.txtTemplateRow.Text = "1"
		'
		'lblTemplateRow
		'
		Me.lblTemplateRow.AutoSize = True
		Me.lblTemplateRow.Location = New System.Drawing.Point(70, 145)
		Me.lblTemplateRow.Name = "lblTemplateRow"
		Me.lblTemplateRow.Size = New System.Drawing.Size(350, 13)
		Me.lblTemplateRow.TabIndex = 82
		Me.lblTemplateRow.Text = "Which row is your Template Row (leave blank if there is no template row)"
		'
		'lblExportHintCopyTemplate
		'
		Me.lblExportHintCopyTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblExportHintCopyTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExportHintCopyTemplate.Location = New System.Drawing.Point(72, 51)
		Me.lblExportHintCopyTemplate.Name = "lblExportHintCopyTemplate"
		Me.lblExportHintCopyTemplate.Size = New System.Drawing.Size(425, 88)
		Me.lblExportHintCopyTemplate.TabIndex = 90
		Me.lblExportHintCopyTemplate.Text = "For every pipe that is exported to your excel worksheet, the template row will first be copied to the new row so that the new row will contain all your formulas etc..."
		'
		'lblExportHintInsertBlank
		'
		Me.lblExportHintInsertBlank.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblExportHintInsertBlank.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExportHintInsertBlank.Location = New System.Drawing.Point(72, 51)
		Me.lblExportHintInsertBlank.Name = "lblExportHintInsertBlank"
		Me.lblExportHintInsertBlank.Size = New System.Drawing.Size(425, 88)
		Me.lblExportHintInsertBlank.TabIndex = 89
		Me.lblExportHintInsertBlank.Text = "For every pipe that is exported to your excel worksheet, a new blank row will be inserted."
		Me.lblExportHintInsertBlank.Visible = False
		'
		'lblExportHintOverwrite
		'
		Me.lblExportHintOverwrite.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblExportHintOverwrite.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExportHintOverwrite.Location = New System.Drawing.Point(72, 51)
		Me.lblExportHintOverwrite.Name = "lblExportHintOverwrite"
		Me.lblExportHintOverwrite.Size = New System.Drawing.Size(425, 88)
		Me.lblExportHintOverwrite.TabIndex = 88
		Me.lblExportHintOverwrite.Text = "For every pipe that is exported to your excel worksheet, the pipe data will overwrite any infomation in the row that it exported to."
		Me.lblExportHintOverwrite.Visible = False
		'
		'lblExportHintUpdateInsert
		'
		Me.lblExportHintUpdateInsert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblExportHintUpdateInsert.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExportHintUpdateInsert.Location = New System.Drawing.Point(72, 51)
		Me.lblExportHintUpdateInsert.Name = "lblExportHintUpdateInsert"
		Me.lblExportHintUpdateInsert.Size = New System.Drawing.Size(425, 88)
		Me.lblExportHintUpdateInsert.TabIndex = 101
		Me.lblExportHintUpdateInsert.Text = resources.GetString("lblExportHintUpdateInsert.Text")
		Me.lblExportHintUpdateInsert.Visible = False
		'
		'lblExportHintUpdateNoInsert
		'
		Me.lblExportHintUpdateNoInsert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblExportHintUpdateNoInsert.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExportHintUpdateNoInsert.Location = New System.Drawing.Point(72, 51)
		Me.lblExportHintUpdateNoInsert.Name = "lblExportHintUpdateNoInsert"
		Me.lblExportHintUpdateNoInsert.Size = New System.Drawing.Size(425, 88)
		Me.lblExportHintUpdateNoInsert.TabIndex = 100
		Me.lblExportHintUpdateNoInsert.Text = resources.GetString("lblExportHintUpdateNoInsert.Text")
		Me.lblExportHintUpdateNoInsert.Visible = False
		'
		'cmdCancel2
		'
		Me.cmdCancel2.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdCancel2.Location = New System.Drawing.Point(432, 563)
		Me.cmdCancel2.Name = "cmdCancel2"
		Me.cmdCancel2.Size = New System.Drawing.Size(112, 28)
		Me.cmdCancel2.TabIndex = 54
		Me.cmdCancel2.Text = "&Cancel"
		Me.cmdCancel2.UseVisualStyleBackColor = True
		'
		'cmdLoadSettings
		'
		Me.cmdLoadSettings.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdLoadSettings.Location = New System.Drawing.Point(588, 241)
		Me.cmdLoadSettings.Name = "cmdLoadSettings"
		Me.cmdLoadSettings.Size = New System.Drawing.Size(92, 28)
		Me.cmdLoadSettings.TabIndex = 52
		Me.cmdLoadSettings.Text = "Load Settings"
		Me.cmdLoadSettings.UseVisualStyleBackColor = True
		'
		'cmdSaveSettings
		'
		Me.cmdSaveSettings.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdSaveSettings.Location = New System.Drawing.Point(588, 206)
		Me.cmdSaveSettings.Name = "cmdSaveSettings"
		Me.cmdSaveSettings.Size = New System.Drawing.Size(92, 28)
		Me.cmdSaveSettings.TabIndex = 51
		Me.cmdSaveSettings.Text = "Save Settings"
		Me.cmdSaveSettings.UseVisualStyleBackColor = True
		'
		'TabPage3
		'
		Me.TabPage3.Controls.Add(Me.TableLayoutPanel2)
		Me.TabPage3.Controls.Add(Me.cmdHelp3)
		Me.TabPage3.Controls.Add(Me.cmdCancel3)
		Me.TabPage3.Controls.Add(Me.cmdExport)
		Me.TabPage3.Location = New System.Drawing.Point(4, 9)
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage3.Size = New System.Drawing.Size(686, 599)
		Me.TabPage3.TabIndex = 2
		Me.TabPage3.UseVisualStyleBackColor = True
		'
		'lstPipe
		'
		Me.lstPipe.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.lstPipe.CheckBoxes = True
		Me.lstPipe.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lstPipe.Location = New System.Drawing.Point(340, 33)
		Me.lstPipe.Name = "lstPipe"
		Me.lstPipe.Size = New System.Drawing.Size(312, 388)
		Me.lstPipe.TabIndex = 32
		Me.lstPipe.UseCompatibleStateImageBehavior = False
		Me.lstPipe.View = System.Windows.Forms.View.List
		'
		'CheckBoxIgnoreNullStructures
		'
		Me.CheckBoxIgnoreNullStructures.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.CheckBoxIgnoreNullStructures.AutoSize = True
		Me.CheckBoxIgnoreNullStructures.Checked = True
		Me.CheckBoxIgnoreNullStructures.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBoxIgnoreNullStructures.Location = New System.Drawing.Point(153, 97)
		Me.CheckBoxIgnoreNullStructures.Name = "CheckBoxIgnoreNullStructures"
		Me.CheckBoxIgnoreNullStructures.Size = New System.Drawing.Size(124, 17)
		Me.CheckBoxIgnoreNullStructures.TabIndex = 85
		Me.CheckBoxIgnoreNullStructures.Text = "Ignore null structures"
		Me.CheckBoxIgnoreNullStructures.UseVisualStyleBackColor = True
		'
		'cmdHelp3
		'
		Me.cmdHelp3.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdHelp3.Location = New System.Drawing.Point(546, 563)
		Me.cmdHelp3.Name = "cmdHelp3"
		Me.cmdHelp3.Size = New System.Drawing.Size(112, 28)
		Me.cmdHelp3.TabIndex = 84
		Me.cmdHelp3.Text = "Help"
		Me.cmdHelp3.UseVisualStyleBackColor = True
		'
		'cmdCancel3
		'
		Me.cmdCancel3.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdCancel3.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel3.Location = New System.Drawing.Point(432, 563)
		Me.cmdCancel3.Name = "cmdCancel3"
		Me.cmdCancel3.Size = New System.Drawing.Size(112, 28)
		Me.cmdCancel3.TabIndex = 39
		Me.cmdCancel3.Text = "&Close"
		Me.cmdCancel3.UseVisualStyleBackColor = True
		'
		'cmdExport
		'
		Me.cmdExport.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdExport.Enabled = False
		Me.cmdExport.Location = New System.Drawing.Point(318, 563)
		Me.cmdExport.Name = "cmdExport"
		Me.cmdExport.Size = New System.Drawing.Size(112, 28)
		Me.cmdExport.TabIndex = 38
		Me.cmdExport.Text = "&Export To Excel"
		Me.cmdExport.UseVisualStyleBackColor = True
		'
		'cmdLoad
		'
		Me.cmdLoad.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdLoad.Location = New System.Drawing.Point(153, 63)
		Me.cmdLoad.Name = "cmdLoad"
		Me.cmdLoad.Size = New System.Drawing.Size(156, 25)
		Me.cmdLoad.TabIndex = 37
		Me.cmdLoad.Text = "Load Selection"
		Me.cmdLoad.UseVisualStyleBackColor = True
		'
		'cmdSaveSelection
		'
		Me.cmdSaveSelection.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdSaveSelection.Location = New System.Drawing.Point(153, 32)
		Me.cmdSaveSelection.Name = "cmdSaveSelection"
		Me.cmdSaveSelection.Size = New System.Drawing.Size(156, 25)
		Me.cmdSaveSelection.TabIndex = 36
		Me.cmdSaveSelection.Text = "Save Selection"
		Me.cmdSaveSelection.UseVisualStyleBackColor = True
		'
		'cmdRename
		'
		Me.cmdRename.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdRename.Location = New System.Drawing.Point(153, 3)
		Me.cmdRename.Name = "cmdRename"
		Me.cmdRename.Size = New System.Drawing.Size(156, 25)
		Me.cmdRename.TabIndex = 35
		Me.cmdRename.Text = "Rename Selected Pipes "
		Me.cmdRename.UseVisualStyleBackColor = True
		'
		'Label49
		'
		Me.Label49.AutoSize = True
		Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label49.Location = New System.Drawing.Point(340, 0)
		Me.Label49.Name = "Label49"
		Me.Label49.Size = New System.Drawing.Size(143, 15)
		Me.Label49.TabIndex = 33
		Me.Label49.Text = "Selected Pipe Run(s)"
		'
		'TabPage4
		'
		Me.TabPage4.Controls.Add(Me.lblStatus)
		Me.TabPage4.Controls.Add(Me.ButtonImportToCivil3D)
		Me.TabPage4.Controls.Add(Me.ButtonExportToExcel)
		Me.TabPage4.Location = New System.Drawing.Point(4, 9)
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage4.Size = New System.Drawing.Size(686, 599)
		Me.TabPage4.TabIndex = 3
		Me.TabPage4.UseVisualStyleBackColor = True
		'
		'lblStatus
		'
		Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.lblStatus.Location = New System.Drawing.Point(11, 79)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(667, 19)
		Me.lblStatus.TabIndex = 40
		'
		'ButtonImportToCivil3D
		'
		Me.ButtonImportToCivil3D.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.ButtonImportToCivil3D.Location = New System.Drawing.Point(10, 42)
		Me.ButtonImportToCivil3D.Name = "ButtonImportToCivil3D"
		Me.ButtonImportToCivil3D.Size = New System.Drawing.Size(668, 25)
		Me.ButtonImportToCivil3D.TabIndex = 39
		Me.ButtonImportToCivil3D.Text = "Import To Civil 3D"
		Me.ButtonImportToCivil3D.UseVisualStyleBackColor = True
		'
		'ButtonExportToExcel
		'
		Me.ButtonExportToExcel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.ButtonExportToExcel.Location = New System.Drawing.Point(11, 6)
		Me.ButtonExportToExcel.Name = "ButtonExportToExcel"
		Me.ButtonExportToExcel.Size = New System.Drawing.Size(667, 25)
		Me.ButtonExportToExcel.TabIndex = 38
		Me.ButtonExportToExcel.Text = "Export To Excel"
		Me.ButtonExportToExcel.UseVisualStyleBackColor = True
		'
		'OpenExcelFileDialog
		'
		Me.OpenExcelFileDialog.DefaultExt = "xls"
		Me.OpenExcelFileDialog.FileName = "OpenFileDialog1"
		Me.OpenExcelFileDialog.Filter = "Excel Files (*.xls)|*.xls*|All Files|*.*"
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.TableLayoutPanel1.ColumnCount = 3
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.5!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.5!))
		Me.TableLayoutPanel1.Controls.Add(Me.dgPipeData, 1, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.dgStartManhole, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.dgEndManhole, 2, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.dgPipeEndInvert, 2, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.dgPipeStartInvert, 0, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.Label56, 2, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.Label39, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Label55, 0, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.Label9, 2, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 19)
		Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 4
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(562, 441)
		Me.TableLayoutPanel1.TabIndex = 79
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.TableLayoutPanel2.ColumnCount = 3
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.Label49, 2, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.lstPipe, 2, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.lblProxy, 0, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 2, 2)
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 6)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 3
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 127.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(655, 551)
		Me.TableLayoutPanel2.TabIndex = 86
		'
		'Panel1
		'
		Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.Panel1.Controls.Add(Me.cmdLoad)
		Me.Panel1.Controls.Add(Me.CheckBoxIgnoreNullStructures)
		Me.Panel1.Controls.Add(Me.cmdRename)
		Me.Panel1.Controls.Add(Me.cmdSaveSelection)
		Me.Panel1.Location = New System.Drawing.Point(340, 427)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(312, 121)
		Me.Panel1.TabIndex = 34
		'
		'lblProxy
		'
		Me.lblProxy.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblProxy.Location = New System.Drawing.Point(3, 0)
		Me.lblProxy.Name = "lblProxy"
		Me.TableLayoutPanel2.SetRowSpan(Me.lblProxy, 3)
		Me.lblProxy.Size = New System.Drawing.Size(311, 551)
		Me.lblProxy.TabIndex = 31
		Me.lblProxy.Text = "Pipe Select Proxy"
		'
		'frmExportToExcel
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(694, 611)
		Me.Controls.Add(Me.TabControl1)
		Me.Name = "frmExportToExcel"
		Me.Text = "Export and Import Pipes to Excel "
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabPage1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.TabPage2.ResumeLayout(False)
		Me.TabControl2.ResumeLayout(False)
		Me.TabPageMapDataToExcel.ResumeLayout(False)
		Me.TabPageMapDataToExcel.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		CType(Me.dgPipeEndInvert, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgPipeStartInvert, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgPipeData, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgStartManhole, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgEndManhole, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabPageAdditionalSettings.ResumeLayout(False)
		Me.TabPageAdditionalSettings.PerformLayout()
		Me.TabPage3.ResumeLayout(False)
		Me.TabPage4.ResumeLayout(False)
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.TableLayoutPanel1.PerformLayout()
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.TableLayoutPanel2.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
