<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotLineDesignerLotLineEditor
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
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSkip = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.lstTemplates = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdTemplate = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxEditBackofLot = New System.Windows.Forms.CheckBox()
        Me.rownum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PointName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OSfromCL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Offset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Slope = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Delta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Elevation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Orientation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RawDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbHoldRelative = New System.Windows.Forms.RadioButton()
        Me.rbOSfromCLfixed = New System.Windows.Forms.RadioButton()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(55, 346)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "Button1"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(298, 346)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(217, 346)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSkip
        '
        Me.cmdSkip.Location = New System.Drawing.Point(136, 346)
        Me.cmdSkip.Name = "cmdSkip"
        Me.cmdSkip.Size = New System.Drawing.Size(75, 23)
        Me.cmdSkip.TabIndex = 3
        Me.cmdSkip.Text = "Skip"
        Me.cmdSkip.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.rownum, Me.PointName, Me.OSfromCL, Me.Offset, Me.Slope, Me.Delta, Me.Elevation, Me.Orientation, Me.RawDescription})
        Me.DataGridView1.Location = New System.Drawing.Point(16, 172)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(569, 150)
        Me.DataGridView1.TabIndex = 4
        '
        'lstTemplates
        '
        Me.lstTemplates.FormattingEnabled = True
        Me.lstTemplates.Location = New System.Drawing.Point(80, 84)
        Me.lstTemplates.Name = "lstTemplates"
        Me.lstTemplates.Size = New System.Drawing.Size(105, 82)
        Me.lstTemplates.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Template"
        '
        'cmdTemplate
        '
        Me.cmdTemplate.Location = New System.Drawing.Point(191, 84)
        Me.cmdTemplate.Name = "cmdTemplate"
        Me.cmdTemplate.Size = New System.Drawing.Size(104, 23)
        Me.cmdTemplate.TabIndex = 7
        Me.cmdTemplate.Text = "Template Editor"
        Me.cmdTemplate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Reference Surface"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Reference Profile"
        '
        'cbxEditBackofLot
        '
        Me.cbxEditBackofLot.AutoSize = True
        Me.cbxEditBackofLot.Location = New System.Drawing.Point(436, 328)
        Me.cbxEditBackofLot.Name = "cbxEditBackofLot"
        Me.cbxEditBackofLot.Size = New System.Drawing.Size(149, 17)
        Me.cbxEditBackofLot.TabIndex = 10
        Me.cbxEditBackofLot.Text = "Edit Back of Lot Elevation"
        Me.cbxEditBackofLot.UseVisualStyleBackColor = True
        '
        'rownum
        '
        Me.rownum.HeaderText = "#"
        Me.rownum.Name = "rownum"
        Me.rownum.ReadOnly = True
        Me.rownum.Width = 40
        '
        'PointName
        '
        Me.PointName.HeaderText = "Point"
        Me.PointName.Name = "PointName"
        Me.PointName.ReadOnly = True
        '
        'OSfromCL
        '
        Me.OSfromCL.HeaderText = "OS from CL"
        Me.OSfromCL.Name = "OSfromCL"
        '
        'Offset
        '
        Me.Offset.HeaderText = "Offset"
        Me.Offset.Name = "Offset"
        Me.Offset.Width = 60
        '
        'Slope
        '
        Me.Slope.HeaderText = "Slope"
        Me.Slope.Name = "Slope"
        Me.Slope.Width = 60
        '
        'Delta
        '
        Me.Delta.HeaderText = "Delta"
        Me.Delta.Name = "Delta"
        Me.Delta.Width = 60
        '
        'Elevation
        '
        Me.Elevation.HeaderText = "Elevation"
        Me.Elevation.Name = "Elevation"
        Me.Elevation.Width = 60
        '
        'Orientation
        '
        Me.Orientation.HeaderText = "Orientation"
        Me.Orientation.Name = "Orientation"
        '
        'RawDescription
        '
        Me.RawDescription.HeaderText = "RawDescription"
        Me.RawDescription.Name = "RawDescription"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbOSfromCLfixed)
        Me.GroupBox1.Controls.Add(Me.rbHoldRelative)
        Me.GroupBox1.Location = New System.Drawing.Point(413, 355)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(171, 58)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'rbHoldRelative
        '
        Me.rbHoldRelative.AutoSize = True
        Me.rbHoldRelative.Checked = True
        Me.rbHoldRelative.Location = New System.Drawing.Point(16, 17)
        Me.rbHoldRelative.Name = "rbHoldRelative"
        Me.rbHoldRelative.Size = New System.Drawing.Size(81, 17)
        Me.rbHoldRelative.TabIndex = 0
        Me.rbHoldRelative.TabStop = True
        Me.rbHoldRelative.Text = "Offset Fixed"
        Me.rbHoldRelative.UseVisualStyleBackColor = True
        '
        'rbOSfromCLfixed
        '
        Me.rbOSfromCLfixed.AutoSize = True
        Me.rbOSfromCLfixed.Location = New System.Drawing.Point(16, 35)
        Me.rbOSfromCLfixed.Name = "rbOSfromCLfixed"
        Me.rbOSfromCLfixed.Size = New System.Drawing.Size(105, 17)
        Me.rbOSfromCLfixed.TabIndex = 1
        Me.rbOSfromCLfixed.Text = "Os from CL Fixed"
        Me.rbOSfromCLfixed.UseVisualStyleBackColor = True
        '
        'frmLotLineDesignerLotLineEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(682, 582)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbxEditBackofLot)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdTemplate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstTemplates)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.cmdSkip)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmLotLineDesignerLotLineEditor"
        Me.Text = "Lot Line Editor"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSkip As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents lstTemplates As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdTemplate As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxEditBackofLot As System.Windows.Forms.CheckBox
    Friend WithEvents rownum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OSfromCL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Offset As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Slope As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Delta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Elevation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Orientation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RawDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbOSfromCLfixed As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldRelative As System.Windows.Forms.RadioButton
End Class
