<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenuSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CivilEssentials.frmMenuSettings))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstCategory = New System.Windows.Forms.ListBox()
        Me.lstSection = New System.Windows.Forms.ListBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.KeyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataValueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IniSettings = New System.Data.DataSet()
        Me.iniTable = New System.Data.DataTable()
        Me.DataColumn1 = New System.Data.DataColumn()
        Me.DataColumn2 = New System.Data.DataColumn()
        Me.DataColumn3 = New System.Data.DataColumn()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblSettingsFile = New System.Windows.Forms.Label()
        Me.cmdSaveLocal = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IniSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.iniTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(681, 37)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'lstCategory
        '
        Me.lstCategory.FormattingEnabled = True
        Me.lstCategory.Location = New System.Drawing.Point(15, 88)
        Me.lstCategory.Name = "lstCategory"
        Me.lstCategory.Size = New System.Drawing.Size(204, 277)
        Me.lstCategory.TabIndex = 1
        '
        'lstSection
        '
        Me.lstSection.FormattingEnabled = True
        Me.lstSection.Location = New System.Drawing.Point(243, 88)
        Me.lstSection.Name = "lstSection"
        Me.lstSection.Size = New System.Drawing.Size(193, 277)
        Me.lstSection.TabIndex = 2
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KeyDataGridViewTextBoxColumn, Me.DataValueDataGridViewTextBoxColumn})
        Me.DataGridView1.DataMember = "iniTable"
        Me.DataGridView1.DataSource = Me.IniSettings
        Me.DataGridView1.Location = New System.Drawing.Point(453, 88)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(279, 192)
        Me.DataGridView1.TabIndex = 3
        '
        'KeyDataGridViewTextBoxColumn
        '
        Me.KeyDataGridViewTextBoxColumn.DataPropertyName = "Key"
        Me.KeyDataGridViewTextBoxColumn.HeaderText = "Key"
        Me.KeyDataGridViewTextBoxColumn.Name = "KeyDataGridViewTextBoxColumn"
        '
        'DataValueDataGridViewTextBoxColumn
        '
        Me.DataValueDataGridViewTextBoxColumn.DataPropertyName = "DataValue"
        Me.DataValueDataGridViewTextBoxColumn.HeaderText = "DataValue"
        Me.DataValueDataGridViewTextBoxColumn.Name = "DataValueDataGridViewTextBoxColumn"
        '
        'IniSettings
        '
        Me.IniSettings.DataSetName = "NewDataSet"
        Me.IniSettings.Tables.AddRange(New System.Data.DataTable() {Me.iniTable})
        '
        'iniTable
        '
        Me.iniTable.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2, Me.DataColumn3})
        Me.iniTable.TableName = "iniTable"
        '
        'DataColumn1
        '
        Me.DataColumn1.ColumnName = "Key"
        '
        'DataColumn2
        '
        Me.DataColumn2.Caption = "Value"
        Me.DataColumn2.ColumnName = "DataValue"
        '
        'DataColumn3
        '
        Me.DataColumn3.ColumnName = "Description"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(286, 371)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(118, 39)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(494, 368)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(59, 35)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IniSettings, "iniTable.Description", True))
        Me.Label2.Location = New System.Drawing.Point(453, 296)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(279, 69)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "n/a"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(15, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(203, 19)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Tool Sets"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(244, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 19)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Tool"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(450, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(282, 19)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Settings"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSettingsFile
        '
        Me.lblSettingsFile.ForeColor = System.Drawing.Color.Red
        Me.lblSettingsFile.Location = New System.Drawing.Point(15, 413)
        Me.lblSettingsFile.Name = "lblSettingsFile"
        Me.lblSettingsFile.Size = New System.Drawing.Size(717, 17)
        Me.lblSettingsFile.TabIndex = 10
        '
        'cmdSaveLocal
        '
        Me.cmdSaveLocal.Location = New System.Drawing.Point(583, 366)
        Me.cmdSaveLocal.Name = "cmdSaveLocal"
        Me.cmdSaveLocal.Size = New System.Drawing.Size(74, 36)
        Me.cmdSaveLocal.TabIndex = 11
        Me.cmdSaveLocal.Text = "Save Local"
        Me.ToolTip1.SetToolTip(Me.cmdSaveLocal, "Saves settings in the Drawing's directory, making a local copy of these settings " & _
        "for drawings in this directory.")
        Me.cmdSaveLocal.UseVisualStyleBackColor = True
        '
        'frmMenuSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 442)
        Me.Controls.Add(Me.cmdSaveLocal)
        Me.Controls.Add(Me.lblSettingsFile)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.lstSection)
        Me.Controls.Add(Me.lstCategory)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmMenuSettings"
        Me.Text = "Menu Settings"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IniSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.iniTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstCategory As System.Windows.Forms.ListBox
    Friend WithEvents lstSection As System.Windows.Forms.ListBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents IniSettings As System.Data.DataSet
    Friend WithEvents iniTable As System.Data.DataTable
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents KeyDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSettingsFile As System.Windows.Forms.Label
    Friend WithEvents cmdSaveLocal As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
