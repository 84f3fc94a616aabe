<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttributeTool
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboPointStyle = New System.Windows.Forms.ComboBox()
        Me.optPointStyle = New System.Windows.Forms.RadioButton()
        Me.cboPointGroup = New System.Windows.Forms.ComboBox()
        Me.optPointGroup = New System.Windows.Forms.RadioButton()
        Me.optSelect = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRoundDecimal = New System.Windows.Forms.TextBox()
        Me.optRoundSet = New System.Windows.Forms.RadioButton()
        Me.optRoundDown = New System.Windows.Forms.RadioButton()
        Me.optRoundUp = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboPointStyle)
        Me.GroupBox1.Controls.Add(Me.optPointStyle)
        Me.GroupBox1.Controls.Add(Me.cboPointGroup)
        Me.GroupBox1.Controls.Add(Me.optPointGroup)
        Me.GroupBox1.Controls.Add(Me.optSelect)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 97)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Option"
        '
        'cboPointStyle
        '
        Me.cboPointStyle.FormattingEnabled = True
        Me.cboPointStyle.Location = New System.Drawing.Point(94, 69)
        Me.cboPointStyle.Name = "cboPointStyle"
        Me.cboPointStyle.Size = New System.Drawing.Size(184, 21)
        Me.cboPointStyle.TabIndex = 5
        '
        'optPointStyle
        '
        Me.optPointStyle.AutoSize = True
        Me.optPointStyle.Location = New System.Drawing.Point(6, 70)
        Me.optPointStyle.Name = "optPointStyle"
        Me.optPointStyle.Size = New System.Drawing.Size(75, 17)
        Me.optPointStyle.TabIndex = 4
        Me.optPointStyle.TabStop = True
        Me.optPointStyle.Text = "Point Style"
        Me.optPointStyle.UseVisualStyleBackColor = True
        '
        'cboPointGroup
        '
        Me.cboPointGroup.FormattingEnabled = True
        Me.cboPointGroup.Location = New System.Drawing.Point(94, 42)
        Me.cboPointGroup.Name = "cboPointGroup"
        Me.cboPointGroup.Size = New System.Drawing.Size(184, 21)
        Me.cboPointGroup.TabIndex = 3
        '
        'optPointGroup
        '
        Me.optPointGroup.AutoSize = True
        Me.optPointGroup.Location = New System.Drawing.Point(6, 42)
        Me.optPointGroup.Name = "optPointGroup"
        Me.optPointGroup.Size = New System.Drawing.Size(81, 17)
        Me.optPointGroup.TabIndex = 2
        Me.optPointGroup.TabStop = True
        Me.optPointGroup.Text = "Point Group"
        Me.optPointGroup.UseVisualStyleBackColor = True
        '
        'optSelect
        '
        Me.optSelect.AutoSize = True
        Me.optSelect.Location = New System.Drawing.Point(6, 19)
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Size = New System.Drawing.Size(55, 17)
        Me.optSelect.TabIndex = 1
        Me.optSelect.TabStop = True
        Me.optSelect.Text = "Select"
        Me.optSelect.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtRoundDecimal)
        Me.GroupBox2.Controls.Add(Me.optRoundSet)
        Me.GroupBox2.Controls.Add(Me.optRoundDown)
        Me.GroupBox2.Controls.Add(Me.optRoundUp)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 115)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(284, 141)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Round"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(244, 40)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "When you round to the nearest half, the last decimal place will be either 0 or 5." &
    "  (UP or DOWN determines how to round that last decimal)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Decimal"
        '
        'txtRoundDecimal
        '
        Me.txtRoundDecimal.Location = New System.Drawing.Point(94, 19)
        Me.txtRoundDecimal.Name = "txtRoundDecimal"
        Me.txtRoundDecimal.Size = New System.Drawing.Size(184, 20)
        Me.txtRoundDecimal.TabIndex = 7
        '
        'optRoundSet
        '
        Me.optRoundSet.AutoSize = True
        Me.optRoundSet.Checked = True
        Me.optRoundSet.Location = New System.Drawing.Point(10, 41)
        Me.optRoundSet.Name = "optRoundSet"
        Me.optRoundSet.Size = New System.Drawing.Size(168, 17)
        Me.optRoundSet.TabIndex = 8
        Me.optRoundSet.TabStop = True
        Me.optRoundSet.Text = "Round to the Nearest Decimal"
        Me.optRoundSet.UseVisualStyleBackColor = True
        '
        'optRoundDown
        '
        Me.optRoundDown.AutoSize = True
        Me.optRoundDown.Location = New System.Drawing.Point(10, 79)
        Me.optRoundDown.Name = "optRoundDown"
        Me.optRoundDown.Size = New System.Drawing.Size(189, 17)
        Me.optRoundDown.TabIndex = 10
        Me.optRoundDown.Text = "Round to the nearest half (DOWN)"
        Me.optRoundDown.UseVisualStyleBackColor = True
        '
        'optRoundUp
        '
        Me.optRoundUp.AutoSize = True
        Me.optRoundUp.Location = New System.Drawing.Point(10, 60)
        Me.optRoundUp.Name = "optRoundUp"
        Me.optRoundUp.Size = New System.Drawing.Size(169, 17)
        Me.optRoundUp.TabIndex = 9
        Me.optRoundUp.Text = "Round to the nearest half (UP)"
        Me.optRoundUp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(51, 262)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(173, 262)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmAttributeTool
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(308, 297)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAttributeTool"
        Me.ShowInTaskbar = False
        Me.Text = "frmAttributeTool"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optPointStyle As System.Windows.Forms.RadioButton
    Friend WithEvents cboPointGroup As System.Windows.Forms.ComboBox
    Friend WithEvents optPointGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optSelect As System.Windows.Forms.RadioButton
    Friend WithEvents cboPointStyle As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRoundDecimal As System.Windows.Forms.TextBox
    Friend WithEvents optRoundSet As System.Windows.Forms.RadioButton
    Friend WithEvents optRoundDown As System.Windows.Forms.RadioButton
    Friend WithEvents optRoundUp As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As Label
End Class
