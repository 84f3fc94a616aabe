<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotLineDesigner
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
        Me.components = New System.ComponentModel.Container()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.RowNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PointName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Anchor = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Offset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RefType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GradeBefore = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeltaBefore = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GradeAfter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeltaAfter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Orientation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RawDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAddRow = New System.Windows.Forms.Button()
        Me.cmdDeleteRow = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstSelectedTemplate = New System.Windows.Forms.ListBox()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(12, 601)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(107, 38)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Location = New System.Drawing.Point(263, 601)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(107, 38)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(386, 602)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(107, 38)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.LightGray
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RowNum, Me.PointName, Me.Anchor, Me.Offset, Me.RefType, Me.GradeBefore, Me.DeltaBefore, Me.GradeAfter, Me.DeltaAfter, Me.Orientation, Me.RawDescription})
        Me.DataGridView1.GridColor = System.Drawing.Color.Black
        Me.DataGridView1.Location = New System.Drawing.Point(15, 123)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1007, 353)
        Me.DataGridView1.TabIndex = 11
        '
        'RowNum
        '
        Me.RowNum.HeaderText = "#"
        Me.RowNum.Name = "RowNum"
        Me.RowNum.ReadOnly = True
        Me.RowNum.Width = 30
        '
        'PointName
        '
        Me.PointName.HeaderText = "Point Name"
        Me.PointName.Name = "PointName"
        '
        'Anchor
        '
        Me.Anchor.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.Anchor.HeaderText = "Anchor"
        Me.Anchor.Items.AddRange(New Object() {"Alignment / Profile", "Front of Lot", "Previous Point", "Next Point (backwards)", "Back of Lot (backwards)", "Calculate by Intersect by Grade"})
        Me.Anchor.Name = "Anchor"
        Me.Anchor.Width = 120
        '
        'Offset
        '
        Me.Offset.HeaderText = "Offset From Anchor"
        Me.Offset.Name = "Offset"
        Me.Offset.Width = 60
        '
        'RefType
        '
        Me.RefType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.RefType.HeaderText = "Elevation Reference"
        Me.RefType.Items.AddRange(New Object() {"Slope/Delta from Profile/Centerline", "Slope/Delta from Front of Lot", "Slope/Delta from Previous", "Slope/Delta to Next Point", "Slope/Delta to Back of Lot", "Delta from Surface"})
        Me.RefType.Name = "RefType"
        Me.RefType.Width = 160
        '
        'GradeBefore
        '
        Me.GradeBefore.HeaderText = "Grade from Prev"
        Me.GradeBefore.Name = "GradeBefore"
        Me.GradeBefore.Width = 60
        '
        'DeltaBefore
        '
        Me.DeltaBefore.HeaderText = "Delta from Prev"
        Me.DeltaBefore.Name = "DeltaBefore"
        Me.DeltaBefore.Width = 60
        '
        'GradeAfter
        '
        Me.GradeAfter.HeaderText = "Grade To Next"
        Me.GradeAfter.Name = "GradeAfter"
        Me.GradeAfter.Width = 60
        '
        'DeltaAfter
        '
        Me.DeltaAfter.HeaderText = "Delta To Next"
        Me.DeltaAfter.Name = "DeltaAfter"
        Me.DeltaAfter.Width = 60
        '
        'Orientation
        '
        Me.Orientation.HeaderText = "Orientation"
        Me.Orientation.Name = "Orientation"
        '
        'RawDescription
        '
        Me.RawDescription.HeaderText = "Raw Description"
        Me.RawDescription.Name = "RawDescription"
        '
        'cmdAddRow
        '
        Me.cmdAddRow.Location = New System.Drawing.Point(270, 489)
        Me.cmdAddRow.Name = "cmdAddRow"
        Me.cmdAddRow.Size = New System.Drawing.Size(100, 45)
        Me.cmdAddRow.TabIndex = 15
        Me.cmdAddRow.Text = "Add Lot Point"
        Me.cmdAddRow.UseVisualStyleBackColor = True
        '
        'cmdDeleteRow
        '
        Me.cmdDeleteRow.Location = New System.Drawing.Point(376, 489)
        Me.cmdDeleteRow.Name = "cmdDeleteRow"
        Me.cmdDeleteRow.Size = New System.Drawing.Size(100, 45)
        Me.cmdDeleteRow.TabIndex = 16
        Me.cmdDeleteRow.Text = "Delete Lot Point"
        Me.cmdDeleteRow.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Selected Template:"
        '
        'lstSelectedTemplate
        '
        Me.lstSelectedTemplate.FormattingEnabled = True
        Me.lstSelectedTemplate.Location = New System.Drawing.Point(117, 9)
        Me.lstSelectedTemplate.Name = "lstSelectedTemplate"
        Me.lstSelectedTemplate.Size = New System.Drawing.Size(131, 108)
        Me.lstSelectedTemplate.TabIndex = 18
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Location = New System.Drawing.Point(265, 13)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(104, 30)
        Me.cmdSaveAs.TabIndex = 19
        Me.cmdSaveAs.Text = "Save As"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Location = New System.Drawing.Point(265, 48)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(104, 29)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Location = New System.Drawing.Point(265, 84)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(104, 29)
        Me.cmdDelete.TabIndex = 21
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'frmLotLineDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1144, 651)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.lstSelectedTemplate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdDeleteRow)
        Me.Controls.Add(Me.cmdAddRow)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "frmLotLineDesigner"
        Me.Text = "Lot Line Designer Templates"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAddRow As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteRow As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstSelectedTemplate As System.Windows.Forms.ListBox
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents RowNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Anchor As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Offset As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RefType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents GradeBefore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeltaBefore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GradeAfter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeltaAfter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Orientation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RawDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
End Class
