<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubsiteManager
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents pbar1 As System.Windows.Forms.ProgressBar
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Public WithEvents txtclip As System.Windows.Forms.TextBox
	Public WithEvents lstLayers As System.Windows.Forms.ComboBox
	Public WithEvents chkAppendList As System.Windows.Forms.CheckBox
	Public WithEvents cmdSaveSubDefaults As System.Windows.Forms.Button
	Public cd1Open As System.Windows.Forms.OpenFileDialog
	Public cd1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdResetHandles As System.Windows.Forms.Button
	Public WithEvents cmdPaste As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents cmdMoveUp As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmdLoad As System.Windows.Forms.Button
	Public WithEvents cmdClear As System.Windows.Forms.Button
	Public WithEvents chkZoomTo As System.Windows.Forms.CheckBox
	Public WithEvents cmdLabel As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _StatusBar1_Panel1 As System.Windows.Forms.ToolStripStatusLabel
	Public WithEvents _StatusBar1_Panel2 As System.Windows.Forms.ToolStripStatusLabel
	Public WithEvents StatusBar1 As System.Windows.Forms.StatusStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubsiteManager))
		Dim style1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdSelect = New System.Windows.Forms.Button
		Me.cmdSaveSubDefaults = New System.Windows.Forms.Button
		Me.cmdResetHandles = New System.Windows.Forms.Button
		Me.cmdPaste = New System.Windows.Forms.Button
		Me.cmdCopy = New System.Windows.Forms.Button
		Me.cmdMoveDown = New System.Windows.Forms.Button
		Me.cmdMoveUp = New System.Windows.Forms.Button
		Me.cmdRemove = New System.Windows.Forms.Button
		Me.cmdSave = New System.Windows.Forms.Button
		Me.cmdLoad = New System.Windows.Forms.Button
		Me.cmdClear = New System.Windows.Forms.Button
		Me.cmdLabel = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.cmdSort = New System.Windows.Forms.Button
		Me.Button1 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.rbSelectOnScreen = New System.Windows.Forms.RadioButton
		Me.rbSelectByLayer = New System.Windows.Forms.RadioButton
		Me.dgDefault = New System.Windows.Forms.DataGridView
		Me.PropertyName = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.DefaultValue = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.pbar1 = New System.Windows.Forms.ProgressBar
		Me.txtclip = New System.Windows.Forms.TextBox
		Me.lstLayers = New System.Windows.Forms.ComboBox
		Me.chkAppendList = New System.Windows.Forms.CheckBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.cd1Open = New System.Windows.Forms.OpenFileDialog
		Me.cd1Save = New System.Windows.Forms.SaveFileDialog
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.lblNotClosed = New System.Windows.Forms.Label
		Me.dgSubsites = New System.Windows.Forms.DataGridView
		Me.subsite_name = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.area = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.group = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.grid_size = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.cut_factor = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.fill_factor = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.topsoil = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.pregrade = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.object_handle = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.chkZoomTo = New System.Windows.Forms.CheckBox
		Me.StatusBar1 = New System.Windows.Forms.StatusStrip
		Me._StatusBar1_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
		Me._StatusBar1_Panel2 = New System.Windows.Forms.ToolStripStatusLabel
		Me.lblSubsitemissing = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		CType(Me.dgDefault, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame2.SuspendLayout()
		CType(Me.dgSubsites, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StatusBar1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdSelect
		'
		Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelect.Image = CType(resources.GetObject("cmdSelect.Image"), System.Drawing.Image)
		Me.cmdSelect.Location = New System.Drawing.Point(573, 21)
		Me.cmdSelect.Name = "cmdSelect"
		Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelect.Size = New System.Drawing.Size(73, 70)
		Me.cmdSelect.TabIndex = 15
		Me.cmdSelect.Text = "Select " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Subsites"
		Me.cmdSelect.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdSelect, "Select Subsites")
		Me.cmdSelect.UseVisualStyleBackColor = False
		'
		'cmdSaveSubDefaults
		'
		Me.cmdSaveSubDefaults.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSaveSubDefaults.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSaveSubDefaults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSaveSubDefaults.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSaveSubDefaults.Image = CType(resources.GetObject("cmdSaveSubDefaults.Image"), System.Drawing.Image)
		Me.cmdSaveSubDefaults.Location = New System.Drawing.Point(501, 21)
		Me.cmdSaveSubDefaults.Name = "cmdSaveSubDefaults"
		Me.cmdSaveSubDefaults.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSaveSubDefaults.Size = New System.Drawing.Size(73, 70)
		Me.cmdSaveSubDefaults.TabIndex = 16
		Me.cmdSaveSubDefaults.Text = "Save " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Defaults"
		Me.cmdSaveSubDefaults.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdSaveSubDefaults, "Save Subsite Defaults")
		Me.cmdSaveSubDefaults.UseVisualStyleBackColor = False
		'
		'cmdResetHandles
		'
		Me.cmdResetHandles.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResetHandles.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResetHandles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResetHandles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResetHandles.Image = CType(resources.GetObject("cmdResetHandles.Image"), System.Drawing.Image)
		Me.cmdResetHandles.Location = New System.Drawing.Point(417, 19)
		Me.cmdResetHandles.Name = "cmdResetHandles"
		Me.cmdResetHandles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdResetHandles.Size = New System.Drawing.Size(41, 33)
		Me.cmdResetHandles.TabIndex = 2
		Me.cmdResetHandles.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdResetHandles, "Reset Subsite Handles")
		Me.cmdResetHandles.UseVisualStyleBackColor = False
		'
		'cmdPaste
		'
		Me.cmdPaste.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPaste.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPaste.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPaste.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPaste.Image = CType(resources.GetObject("cmdPaste.Image"), System.Drawing.Image)
		Me.cmdPaste.Location = New System.Drawing.Point(377, 19)
		Me.cmdPaste.Name = "cmdPaste"
		Me.cmdPaste.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPaste.Size = New System.Drawing.Size(41, 33)
		Me.cmdPaste.TabIndex = 3
		Me.cmdPaste.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdPaste, "Paste Clipboard Value to Selected Cells")
		Me.cmdPaste.UseVisualStyleBackColor = False
		'
		'cmdCopy
		'
		Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCopy.Image = CType(resources.GetObject("cmdCopy.Image"), System.Drawing.Image)
		Me.cmdCopy.Location = New System.Drawing.Point(337, 19)
		Me.cmdCopy.Name = "cmdCopy"
		Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCopy.Size = New System.Drawing.Size(41, 33)
		Me.cmdCopy.TabIndex = 4
		Me.cmdCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdCopy, "Copy Current Cell Value to Clipboard")
		Me.cmdCopy.UseVisualStyleBackColor = False
		'
		'cmdMoveDown
		'
		Me.cmdMoveDown.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveDown.Image = CType(resources.GetObject("cmdMoveDown.Image"), System.Drawing.Image)
		Me.cmdMoveDown.Location = New System.Drawing.Point(252, 19)
		Me.cmdMoveDown.Name = "cmdMoveDown"
		Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveDown.Size = New System.Drawing.Size(41, 33)
		Me.cmdMoveDown.TabIndex = 6
		Me.cmdMoveDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdMoveDown, "Move Down")
		Me.cmdMoveDown.UseVisualStyleBackColor = False
		'
		'cmdMoveUp
		'
		Me.cmdMoveUp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveUp.Image = CType(resources.GetObject("cmdMoveUp.Image"), System.Drawing.Image)
		Me.cmdMoveUp.Location = New System.Drawing.Point(212, 19)
		Me.cmdMoveUp.Name = "cmdMoveUp"
		Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveUp.Size = New System.Drawing.Size(41, 33)
		Me.cmdMoveUp.TabIndex = 7
		Me.cmdMoveUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdMoveUp, "Move Up")
		Me.cmdMoveUp.UseVisualStyleBackColor = False
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemove.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
		Me.cmdRemove.Location = New System.Drawing.Point(172, 19)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(41, 33)
		Me.cmdRemove.TabIndex = 9
		Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdRemove, "Remove Subsite from List")
		Me.cmdRemove.UseVisualStyleBackColor = False
		'
		'cmdSave
		'
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
		Me.cmdSave.Location = New System.Drawing.Point(88, 19)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.Size = New System.Drawing.Size(41, 33)
		Me.cmdSave.TabIndex = 10
		Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdSave, "Save Subsite List *.ASC")
		Me.cmdSave.UseVisualStyleBackColor = False
		'
		'cmdLoad
		'
		Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLoad.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLoad.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLoad.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLoad.Image = CType(resources.GetObject("cmdLoad.Image"), System.Drawing.Image)
		Me.cmdLoad.Location = New System.Drawing.Point(48, 19)
		Me.cmdLoad.Name = "cmdLoad"
		Me.cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLoad.Size = New System.Drawing.Size(41, 33)
		Me.cmdLoad.TabIndex = 11
		Me.cmdLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdLoad, "Load Subsite List *.ASC")
		Me.cmdLoad.UseVisualStyleBackColor = False
		'
		'cmdClear
		'
		Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClear.Image = CType(resources.GetObject("cmdClear.Image"), System.Drawing.Image)
		Me.cmdClear.Location = New System.Drawing.Point(8, 19)
		Me.cmdClear.Name = "cmdClear"
		Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClear.Size = New System.Drawing.Size(41, 33)
		Me.cmdClear.TabIndex = 12
		Me.cmdClear.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdClear, "Clear Subsite List")
		Me.cmdClear.UseVisualStyleBackColor = False
		'
		'cmdLabel
		'
		Me.cmdLabel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLabel.Image = CType(resources.GetObject("cmdLabel.Image"), System.Drawing.Image)
		Me.cmdLabel.Location = New System.Drawing.Point(462, 19)
		Me.cmdLabel.Name = "cmdLabel"
		Me.cmdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLabel.Size = New System.Drawing.Size(41, 33)
		Me.cmdLabel.TabIndex = 5
		Me.cmdLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdLabel, "Create Subsite Labels")
		Me.cmdLabel.UseVisualStyleBackColor = False
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(166, 463)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(75, 33)
		Me.cmdClose.TabIndex = 21
		Me.cmdClose.Text = "Close"
		Me.ToolTip1.SetToolTip(Me.cmdClose, "Reset Subsite Handles")
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
		Me.cmdHelp.Location = New System.Drawing.Point(370, 463)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(75, 33)
		Me.cmdHelp.TabIndex = 20
		Me.cmdHelp.Text = "Help"
		Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ToolTip1.SetToolTip(Me.cmdHelp, "Reset Subsite Handles")
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'cmdSort
		'
		Me.cmdSort.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSort.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSort.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSort.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSort.Image = CType(resources.GetObject("cmdSort.Image"), System.Drawing.Image)
		Me.cmdSort.Location = New System.Drawing.Point(292, 19)
		Me.cmdSort.Name = "cmdSort"
		Me.cmdSort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSort.Size = New System.Drawing.Size(41, 33)
		Me.cmdSort.TabIndex = 16
		Me.cmdSort.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdSort, "Sort Subsites")
		Me.cmdSort.UseVisualStyleBackColor = False
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.Location = New System.Drawing.Point(128, 19)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(41, 33)
		Me.Button1.TabIndex = 17
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Button1, "Save AS")
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.rbSelectOnScreen)
		Me.Frame1.Controls.Add(Me.rbSelectByLayer)
		Me.Frame1.Controls.Add(Me.dgDefault)
		Me.Frame1.Controls.Add(Me.pbar1)
		Me.Frame1.Controls.Add(Me.cmdSelect)
		Me.Frame1.Controls.Add(Me.txtclip)
		Me.Frame1.Controls.Add(Me.lstLayers)
		Me.Frame1.Controls.Add(Me.chkAppendList)
		Me.Frame1.Controls.Add(Me.cmdSaveSubDefaults)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(653, 168)
		Me.Frame1.TabIndex = 14
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Default Settings:"
		'
		'rbSelectOnScreen
		'
		Me.rbSelectOnScreen.AutoSize = True
		Me.rbSelectOnScreen.Location = New System.Drawing.Point(340, 19)
		Me.rbSelectOnScreen.Name = "rbSelectOnScreen"
		Me.rbSelectOnScreen.Size = New System.Drawing.Size(126, 18)
		Me.rbSelectOnScreen.TabIndex = 27
		Me.rbSelectOnScreen.TabStop = True
		Me.rbSelectOnScreen.Text = "Select From Drawing"
		Me.rbSelectOnScreen.UseVisualStyleBackColor = True
		'
		'rbSelectByLayer
		'
		Me.rbSelectByLayer.AutoSize = True
		Me.rbSelectByLayer.Checked = True
		Me.rbSelectByLayer.Location = New System.Drawing.Point(208, 19)
		Me.rbSelectByLayer.Name = "rbSelectByLayer"
		Me.rbSelectByLayer.Size = New System.Drawing.Size(102, 18)
		Me.rbSelectByLayer.TabIndex = 26
		Me.rbSelectByLayer.TabStop = True
		Me.rbSelectByLayer.Text = "Select By Layer"
		Me.rbSelectByLayer.UseVisualStyleBackColor = True
		'
		'dgDefault
		'
		Me.dgDefault.AllowUserToAddRows = False
		Me.dgDefault.AllowUserToDeleteRows = False
		Me.dgDefault.AllowUserToResizeColumns = False
		Me.dgDefault.AllowUserToResizeRows = False
		Me.dgDefault.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dgDefault.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgDefault.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropertyName, Me.DefaultValue})
		Me.dgDefault.Location = New System.Drawing.Point(8, 20)
		Me.dgDefault.MultiSelect = False
		Me.dgDefault.Name = "dgDefault"
		Me.dgDefault.RowHeadersVisible = False
		Me.dgDefault.RowTemplate.Height = 17
		Me.dgDefault.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.dgDefault.Size = New System.Drawing.Size(174, 134)
		Me.dgDefault.TabIndex = 25
		'
		'PropertyName
		'
		style1.BackColor = System.Drawing.SystemColors.Control
		style1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PropertyName.DefaultCellStyle = style1
		Me.PropertyName.HeaderText = "Property"
		Me.PropertyName.Name = "PropertyName"
		Me.PropertyName.ReadOnly = True
		Me.PropertyName.Width = 70
		'
		'DefaultValue
		'
		Me.DefaultValue.HeaderText = "Default"
		Me.DefaultValue.Name = "DefaultValue"
		'
		'pbar1
		'
		Me.pbar1.Location = New System.Drawing.Point(208, 126)
		Me.pbar1.Name = "pbar1"
		Me.pbar1.Size = New System.Drawing.Size(369, 25)
		Me.pbar1.TabIndex = 24
		'
		'txtclip
		'
		Me.txtclip.AcceptsReturn = True
		Me.txtclip.BackColor = System.Drawing.SystemColors.Window
		Me.txtclip.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtclip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtclip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtclip.Location = New System.Drawing.Point(464, 104)
		Me.txtclip.MaxLength = 0
		Me.txtclip.Name = "txtclip"
		Me.txtclip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtclip.Size = New System.Drawing.Size(81, 20)
		Me.txtclip.TabIndex = 23
		Me.txtclip.Visible = False
		'
		'lstLayers
		'
		Me.lstLayers.BackColor = System.Drawing.SystemColors.Window
		Me.lstLayers.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstLayers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstLayers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstLayers.Location = New System.Drawing.Point(208, 64)
		Me.lstLayers.Name = "lstLayers"
		Me.lstLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstLayers.Size = New System.Drawing.Size(209, 22)
		Me.lstLayers.Sorted = True
		Me.lstLayers.TabIndex = 20
		'
		'chkAppendList
		'
		Me.chkAppendList.BackColor = System.Drawing.SystemColors.Control
		Me.chkAppendList.Checked = True
		Me.chkAppendList.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAppendList.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAppendList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAppendList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAppendList.Location = New System.Drawing.Point(208, 96)
		Me.chkAppendList.Name = "chkAppendList"
		Me.chkAppendList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAppendList.Size = New System.Drawing.Size(177, 21)
		Me.chkAppendList.TabIndex = 17
		Me.chkAppendList.Text = "Append to Current List"
		Me.chkAppendList.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(208, 48)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(64, 14)
		Me.Label1.TabIndex = 22
		Me.Label1.Text = "Layer Filter:"
		'
		'Frame2
		'
		Me.Frame2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.lblSubsitemissing)
		Me.Frame2.Controls.Add(Me.lblNotClosed)
		Me.Frame2.Controls.Add(Me.Button1)
		Me.Frame2.Controls.Add(Me.cmdSort)
		Me.Frame2.Controls.Add(Me.dgSubsites)
		Me.Frame2.Controls.Add(Me.cmdResetHandles)
		Me.Frame2.Controls.Add(Me.cmdPaste)
		Me.Frame2.Controls.Add(Me.cmdCopy)
		Me.Frame2.Controls.Add(Me.cmdMoveDown)
		Me.Frame2.Controls.Add(Me.cmdMoveUp)
		Me.Frame2.Controls.Add(Me.cmdRemove)
		Me.Frame2.Controls.Add(Me.cmdSave)
		Me.Frame2.Controls.Add(Me.cmdLoad)
		Me.Frame2.Controls.Add(Me.cmdClear)
		Me.Frame2.Controls.Add(Me.chkZoomTo)
		Me.Frame2.Controls.Add(Me.cmdLabel)
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 182)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(654, 271)
		Me.Frame2.TabIndex = 1
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Subsite Editor:"
		'
		'lblNotClosed
		'
		Me.lblNotClosed.Location = New System.Drawing.Point(551, 98)
		Me.lblNotClosed.Name = "lblNotClosed"
		Me.lblNotClosed.Size = New System.Drawing.Size(91, 94)
		Me.lblNotClosed.TabIndex = 18
		Me.lblNotClosed.Text = "Subsites that are highlighted yellow are not closed polylines"
		Me.lblNotClosed.Visible = False
		'
		'dgSubsites
		'
		Me.dgSubsites.AllowUserToAddRows = False
		Me.dgSubsites.AllowUserToDeleteRows = False
		Me.dgSubsites.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgSubsites.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgSubsites.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.subsite_name, Me.area, Me.group, Me.grid_size, Me.cut_factor, Me.fill_factor, Me.topsoil, Me.pregrade, Me.object_handle})
		Me.dgSubsites.Location = New System.Drawing.Point(8, 59)
		Me.dgSubsites.Name = "dgSubsites"
		Me.dgSubsites.RowHeadersVisible = False
		Me.dgSubsites.Size = New System.Drawing.Size(537, 205)
		Me.dgSubsites.TabIndex = 15
		'
		'subsite_name
		'
		Me.subsite_name.HeaderText = "Name"
		Me.subsite_name.Name = "subsite_name"
		Me.subsite_name.Width = 120
		'
		'area
		'
		Me.area.HeaderText = "Subsite Area"
		Me.area.Name = "area"
		Me.area.ReadOnly = True
		Me.area.Width = 90
		'
		'group
		'
		Me.group.HeaderText = "Group"
		Me.group.Name = "group"
		Me.group.Width = 80
		'
		'grid_size
		'
		Me.grid_size.HeaderText = "Grid Size"
		Me.grid_size.Name = "grid_size"
		Me.grid_size.Visible = False
		Me.grid_size.Width = 80
		'
		'cut_factor
		'
		Me.cut_factor.HeaderText = "Cut Factor"
		Me.cut_factor.Name = "cut_factor"
		Me.cut_factor.Visible = False
		Me.cut_factor.Width = 80
		'
		'fill_factor
		'
		Me.fill_factor.HeaderText = "Fill Factor"
		Me.fill_factor.Name = "fill_factor"
		Me.fill_factor.Visible = False
		Me.fill_factor.Width = 80
		'
		'topsoil
		'
		Me.topsoil.HeaderText = "Topsoil"
		Me.topsoil.Name = "topsoil"
		Me.topsoil.Width = 80
		'
		'pregrade
		'
		Me.pregrade.HeaderText = "Pregrade"
		Me.pregrade.Name = "pregrade"
		Me.pregrade.Width = 80
		'
		'object_handle
		'
		Me.object_handle.HeaderText = "Handle"
		Me.object_handle.Name = "object_handle"
		Me.object_handle.ReadOnly = True
		Me.object_handle.Visible = False
		Me.object_handle.Width = 120
		'
		'chkZoomTo
		'
		Me.chkZoomTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkZoomTo.BackColor = System.Drawing.SystemColors.Control
		Me.chkZoomTo.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkZoomTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkZoomTo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkZoomTo.Location = New System.Drawing.Point(552, 55)
		Me.chkZoomTo.Name = "chkZoomTo"
		Me.chkZoomTo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkZoomTo.Size = New System.Drawing.Size(90, 17)
		Me.chkZoomTo.TabIndex = 8
		Me.chkZoomTo.Text = "Zoom To Selected"
		Me.chkZoomTo.UseVisualStyleBackColor = False
		'
		'StatusBar1
		'
		Me.StatusBar1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StatusBar1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.StatusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._StatusBar1_Panel1, Me._StatusBar1_Panel2})
		Me.StatusBar1.Location = New System.Drawing.Point(0, 502)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(673, 25)
		Me.StatusBar1.TabIndex = 0
		'
		'_StatusBar1_Panel1
		'
		Me._StatusBar1_Panel1.AutoSize = False
		Me._StatusBar1_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
		Me._StatusBar1_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
		Me._StatusBar1_Panel1.Margin = New System.Windows.Forms.Padding(0)
		Me._StatusBar1_Panel1.Name = "_StatusBar1_Panel1"
		Me._StatusBar1_Panel1.Size = New System.Drawing.Size(329, 25)
		Me._StatusBar1_Panel1.Spring = True
		Me._StatusBar1_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'_StatusBar1_Panel2
		'
		Me._StatusBar1_Panel2.AutoSize = False
		Me._StatusBar1_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
		Me._StatusBar1_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
		Me._StatusBar1_Panel2.Margin = New System.Windows.Forms.Padding(0)
		Me._StatusBar1_Panel2.Name = "_StatusBar1_Panel2"
		Me._StatusBar1_Panel2.Size = New System.Drawing.Size(329, 25)
		Me._StatusBar1_Panel2.Spring = True
		Me._StatusBar1_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblSubsitemissing
		'
		Me.lblSubsitemissing.Location = New System.Drawing.Point(551, 98)
		Me.lblSubsitemissing.Name = "lblSubsitemissing"
		Me.lblSubsitemissing.Size = New System.Drawing.Size(91, 166)
		Me.lblSubsitemissing.TabIndex = 19
		Me.lblSubsitemissing.Text = "Subsites that are highlighted blue could not be found in the drawing. These subsi" & _
			"tes have probably been deleted since the subsite file was last saved."
		Me.lblSubsitemissing.Visible = False
		'
		'frmSubsiteManager
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(673, 527)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.StatusBar1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(386, 255)
		Me.Name = "frmSubsiteManager"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Subsite Manager  "
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.dgDefault, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame2.ResumeLayout(False)
		CType(Me.dgSubsites, System.ComponentModel.ISupportInitialize).EndInit()
		Me.StatusBar1.ResumeLayout(False)
		Me.StatusBar1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents dgDefault As System.Windows.Forms.DataGridView
	Friend WithEvents PropertyName As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents DefaultValue As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dgSubsites As System.Windows.Forms.DataGridView
    Friend WithEvents rbSelectOnScreen As System.Windows.Forms.RadioButton
    Friend WithEvents rbSelectByLayer As System.Windows.Forms.RadioButton
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdSort As System.Windows.Forms.Button
	Public WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents subsite_name As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents area As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents group As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents grid_size As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents cut_factor As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents fill_factor As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents topsoil As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents pregrade As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents object_handle As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents lblNotClosed As System.Windows.Forms.Label
	Friend WithEvents lblSubsitemissing As System.Windows.Forms.Label
#End Region
End Class
