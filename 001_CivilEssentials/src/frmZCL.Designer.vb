<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmZCL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.rbPlaceBlock = New System.Windows.Forms.RadioButton()
        Me.rbUpgradeBlocks = New System.Windows.Forms.RadioButton()
        Me.chkAddOffset = New System.Windows.Forms.CheckBox()
        Me.chkAddDescriptor = New System.Windows.Forms.CheckBox()
        Me.txtDeltaOffset = New System.Windows.Forms.NumericUpDown()
        Me.txtPercentGrade = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDeltaElevation = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        CType(Me.txtDeltaOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPercentGrade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDeltaElevation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(163, 220)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(60, 20)
        Me.cmdHelp.TabIndex = 33
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(99, 220)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(60, 20)
        Me.cmdCancel.TabIndex = 32
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(34, 220)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(60, 20)
        Me.cmdOk.TabIndex = 31
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'rbPlaceBlock
        '
        Me.rbPlaceBlock.AutoSize = True
        Me.rbPlaceBlock.Location = New System.Drawing.Point(22, 39)
        Me.rbPlaceBlock.Margin = New System.Windows.Forms.Padding(2)
        Me.rbPlaceBlock.Name = "rbPlaceBlock"
        Me.rbPlaceBlock.Size = New System.Drawing.Size(139, 17)
        Me.rbPlaceBlock.TabIndex = 26
        Me.rbPlaceBlock.Text = "Place Block on Drawing"
        Me.rbPlaceBlock.UseVisualStyleBackColor = True
        '
        'rbUpgradeBlocks
        '
        Me.rbUpgradeBlocks.AutoSize = True
        Me.rbUpgradeBlocks.Checked = True
        Me.rbUpgradeBlocks.Location = New System.Drawing.Point(22, 18)
        Me.rbUpgradeBlocks.Margin = New System.Windows.Forms.Padding(2)
        Me.rbUpgradeBlocks.Name = "rbUpgradeBlocks"
        Me.rbUpgradeBlocks.Size = New System.Drawing.Size(140, 17)
        Me.rbUpgradeBlocks.TabIndex = 25
        Me.rbUpgradeBlocks.TabStop = True
        Me.rbUpgradeBlocks.Text = "Upgrade Existing Blocks"
        Me.rbUpgradeBlocks.UseVisualStyleBackColor = True
        '
        'chkAddOffset
        '
        Me.chkAddOffset.AutoSize = True
        Me.chkAddOffset.Checked = True
        Me.chkAddOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddOffset.Location = New System.Drawing.Point(34, 187)
        Me.chkAddOffset.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAddOffset.Name = "chkAddOffset"
        Me.chkAddOffset.Size = New System.Drawing.Size(144, 17)
        Me.chkAddOffset.TabIndex = 22
        Me.chkAddOffset.Text = "Add offset to each label?"
        Me.chkAddOffset.UseVisualStyleBackColor = True
        '
        'chkAddDescriptor
        '
        Me.chkAddDescriptor.AutoSize = True
        Me.chkAddDescriptor.Checked = True
        Me.chkAddDescriptor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddDescriptor.Location = New System.Drawing.Point(34, 165)
        Me.chkAddDescriptor.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAddDescriptor.Name = "chkAddDescriptor"
        Me.chkAddDescriptor.Size = New System.Drawing.Size(164, 17)
        Me.chkAddDescriptor.TabIndex = 21
        Me.chkAddDescriptor.Text = "Add descriptor to each label?"
        Me.chkAddDescriptor.UseVisualStyleBackColor = True
        '
        'txtDeltaOffset
        '
        Me.txtDeltaOffset.DecimalPlaces = 2
        Me.txtDeltaOffset.Location = New System.Drawing.Point(114, 109)
        Me.txtDeltaOffset.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDeltaOffset.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtDeltaOffset.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtDeltaOffset.Name = "txtDeltaOffset"
        Me.txtDeltaOffset.Size = New System.Drawing.Size(109, 20)
        Me.txtDeltaOffset.TabIndex = 20
        Me.txtDeltaOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPercentGrade
        '
        Me.txtPercentGrade.DecimalPlaces = 2
        Me.txtPercentGrade.Location = New System.Drawing.Point(114, 83)
        Me.txtPercentGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPercentGrade.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtPercentGrade.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtPercentGrade.Name = "txtPercentGrade"
        Me.txtPercentGrade.Size = New System.Drawing.Size(109, 20)
        Me.txtPercentGrade.TabIndex = 19
        Me.txtPercentGrade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AllowDrop = True
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 111)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Delta Offset:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 84)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Percent Grade:"
        '
        'txtDeltaElevation
        '
        Me.txtDeltaElevation.DecimalPlaces = 2
        Me.txtDeltaElevation.Location = New System.Drawing.Point(114, 136)
        Me.txtDeltaElevation.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDeltaElevation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtDeltaElevation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtDeltaElevation.Name = "txtDeltaElevation"
        Me.txtDeltaElevation.Size = New System.Drawing.Size(109, 20)
        Me.txtDeltaElevation.TabIndex = 35
        Me.txtDeltaElevation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 138)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Delta Elevation:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbUpgradeBlocks)
        Me.GroupBox1.Controls.Add(Me.rbPlaceBlock)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 66)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Place / Update Options"
        '
        'frmZCL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 256)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtDeltaElevation)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.chkAddOffset)
        Me.Controls.Add(Me.chkAddDescriptor)
        Me.Controls.Add(Me.txtDeltaOffset)
        Me.Controls.Add(Me.txtPercentGrade)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmZCL"
        Me.Text = "Elev from CL"
        CType(Me.txtDeltaOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPercentGrade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDeltaElevation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents rbPlaceBlock As RadioButton
    Friend WithEvents rbUpgradeBlocks As RadioButton
    Friend WithEvents chkAddOffset As CheckBox
    Friend WithEvents chkAddDescriptor As CheckBox
    Friend WithEvents txtDeltaOffset As NumericUpDown
    Friend WithEvents txtPercentGrade As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDeltaElevation As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox1 As GroupBox
End Class
