<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlacePointsOnFeatureLines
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
		Me.rbFeatureLine = New System.Windows.Forms.RadioButton()
		Me.rbInterval = New System.Windows.Forms.RadioButton()
		Me.rbSelect = New System.Windows.Forms.RadioButton()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.txtInterval = New System.Windows.Forms.TextBox()
		Me.cboVertices = New System.Windows.Forms.ComboBox()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.cboRotate = New System.Windows.Forms.ComboBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.cboPointGroup = New System.Windows.Forms.ComboBox()
		Me.cboStyle = New System.Windows.Forms.ComboBox()
		Me.txtDescription = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.txtTolerance = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.rbSelectCogo = New System.Windows.Forms.RadioButton()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'rbFeatureLine
		'
		Me.rbFeatureLine.AutoSize = true
		Me.rbFeatureLine.Checked = true
		Me.rbFeatureLine.Location = New System.Drawing.Point(12, 18)
		Me.rbFeatureLine.Name = "rbFeatureLine"
		Me.rbFeatureLine.Size = New System.Drawing.Size(167, 17)
		Me.rbFeatureLine.TabIndex = 1
		Me.rbFeatureLine.TabStop = true
		Me.rbFeatureLine.Text = "Place at Feature Line Vertices"
		Me.rbFeatureLine.UseVisualStyleBackColor = true
		'
		'rbInterval
		'
		Me.rbInterval.AutoSize = true
		Me.rbInterval.Location = New System.Drawing.Point(12, 60)
		Me.rbInterval.Name = "rbInterval"
		Me.rbInterval.Size = New System.Drawing.Size(107, 17)
		Me.rbInterval.TabIndex = 3
		Me.rbInterval.Text = "Place at Intervals"
		Me.rbInterval.UseVisualStyleBackColor = true
		'
		'rbSelect
		'
		Me.rbSelect.AutoSize = true
		Me.rbSelect.Location = New System.Drawing.Point(12, 105)
		Me.rbSelect.Name = "rbSelect"
		Me.rbSelect.Size = New System.Drawing.Size(141, 17)
		Me.rbSelect.TabIndex = 5
		Me.rbSelect.Text = "Place at Selected Points"
		Me.rbSelect.UseVisualStyleBackColor = true
		'
		'Label1
		'
		Me.Label1.AutoSize = true
		Me.Label1.Location = New System.Drawing.Point(46, 40)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(79, 13)
		Me.Label1.TabIndex = 30
		Me.Label1.Text = "Which Vertices"
		'
		'Label2
		'
		Me.Label2.AutoSize = true
		Me.Label2.Location = New System.Drawing.Point(46, 84)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(42, 13)
		Me.Label2.TabIndex = 31
		Me.Label2.Text = "Interval"
		'
		'txtInterval
		'
		Me.txtInterval.Enabled = false
		Me.txtInterval.Location = New System.Drawing.Point(99, 81)
		Me.txtInterval.Name = "txtInterval"
		Me.txtInterval.Size = New System.Drawing.Size(93, 20)
		Me.txtInterval.TabIndex = 4
		Me.txtInterval.Text = "5"
		'
		'cboVertices
		'
		Me.cboVertices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboVertices.FormattingEnabled = true
		Me.cboVertices.Items.AddRange(New Object() {"PI Vertices", "Elevation Vertices", "PI and Elevation Vertices"})
		Me.cboVertices.Location = New System.Drawing.Point(131, 37)
		Me.cboVertices.Name = "cboVertices"
		Me.cboVertices.Size = New System.Drawing.Size(132, 21)
		Me.cboVertices.TabIndex = 2
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.cboRotate)
		Me.GroupBox1.Controls.Add(Me.Label6)
		Me.GroupBox1.Controls.Add(Me.cboPointGroup)
		Me.GroupBox1.Controls.Add(Me.cboStyle)
		Me.GroupBox1.Controls.Add(Me.txtDescription)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Location = New System.Drawing.Point(12, 189)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(297, 133)
		Me.GroupBox1.TabIndex = 7
		Me.GroupBox1.TabStop = false
		Me.GroupBox1.Text = "Point Options"
		'
		'cboRotate
		'
		Me.cboRotate.FormattingEnabled = true
		Me.cboRotate.Items.AddRange(New Object() {"0 (zero)", "Parallel", "Perpendicular"})
		Me.cboRotate.Location = New System.Drawing.Point(121, 96)
		Me.cboRotate.Name = "cboRotate"
		Me.cboRotate.Size = New System.Drawing.Size(147, 21)
		Me.cboRotate.TabIndex = 36
		Me.cboRotate.Text = "Perpendicular"
		'
		'Label6
		'
		Me.Label6.AutoSize = true
		Me.Label6.Location = New System.Drawing.Point(23, 99)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(39, 13)
		Me.Label6.TabIndex = 35
		Me.Label6.Text = "Rotate"
		'
		'cboPointGroup
		'
		Me.cboPointGroup.FormattingEnabled = true
		Me.cboPointGroup.Location = New System.Drawing.Point(121, 69)
		Me.cboPointGroup.Name = "cboPointGroup"
		Me.cboPointGroup.Size = New System.Drawing.Size(147, 21)
		Me.cboPointGroup.TabIndex = 10
		'
		'cboStyle
		'
		Me.cboStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStyle.FormattingEnabled = true
		Me.cboStyle.Location = New System.Drawing.Point(121, 43)
		Me.cboStyle.Name = "cboStyle"
		Me.cboStyle.Size = New System.Drawing.Size(147, 21)
		Me.cboStyle.TabIndex = 9
		'
		'txtDescription
		'
		Me.txtDescription.Location = New System.Drawing.Point(121, 18)
		Me.txtDescription.Name = "txtDescription"
		Me.txtDescription.Size = New System.Drawing.Size(147, 20)
		Me.txtDescription.TabIndex = 8
		'
		'Label5
		'
		Me.Label5.AutoSize = true
		Me.Label5.Location = New System.Drawing.Point(23, 43)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(30, 13)
		Me.Label5.TabIndex = 33
		Me.Label5.Text = "Style"
		'
		'Label4
		'
		Me.Label4.AutoSize = true
		Me.Label4.Location = New System.Drawing.Point(23, 69)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(63, 13)
		Me.Label4.TabIndex = 34
		Me.Label4.Text = "Point Group"
		'
		'Label3
		'
		Me.Label3.AutoSize = true
		Me.Label3.Location = New System.Drawing.Point(23, 18)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(87, 13)
		Me.Label3.TabIndex = 32
		Me.Label3.Text = "Point Description"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.txtTolerance)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.rbSelectCogo)
		Me.GroupBox2.Controls.Add(Me.rbInterval)
		Me.GroupBox2.Controls.Add(Me.rbFeatureLine)
		Me.GroupBox2.Controls.Add(Me.cboVertices)
		Me.GroupBox2.Controls.Add(Me.rbSelect)
		Me.GroupBox2.Controls.Add(Me.txtInterval)
		Me.GroupBox2.Controls.Add(Me.Label1)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Location = New System.Drawing.Point(12, 3)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(297, 183)
		Me.GroupBox2.TabIndex = 0
		Me.GroupBox2.TabStop = false
		Me.GroupBox2.Text = "Placement Options"
		'
		'txtTolerance
		'
		Me.txtTolerance.Enabled = false
		Me.txtTolerance.Location = New System.Drawing.Point(98, 156)
		Me.txtTolerance.Name = "txtTolerance"
		Me.txtTolerance.Size = New System.Drawing.Size(93, 20)
		Me.txtTolerance.TabIndex = 33
		Me.txtTolerance.Text = "1"
		'
		'Label7
		'
		Me.Label7.AutoSize = true
		Me.Label7.Location = New System.Drawing.Point(45, 158)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(55, 13)
		Me.Label7.TabIndex = 34
		Me.Label7.Text = "Tolerance"
		'
		'rbSelectCogo
		'
		Me.rbSelectCogo.AutoSize = true
		Me.rbSelectCogo.Location = New System.Drawing.Point(12, 138)
		Me.rbSelectCogo.Name = "rbSelectCogo"
		Me.rbSelectCogo.Size = New System.Drawing.Size(115, 17)
		Me.rbSelectCogo.TabIndex = 32
		Me.rbSelectCogo.Text = "Select Cogo Points"
		Me.rbSelectCogo.UseVisualStyleBackColor = true
		'
		'cmdOk
		'
		Me.cmdOk.Location = New System.Drawing.Point(16, 328)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(82, 35)
		Me.cmdOk.TabIndex = 12
		Me.cmdOk.Text = "Ok"
		Me.cmdOk.UseVisualStyleBackColor = true
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(123, 329)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(80, 33)
		Me.cmdCancel.TabIndex = 13
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = true
		'
		'cmdHelp
		'
		Me.cmdHelp.Location = New System.Drawing.Point(229, 329)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(80, 33)
		Me.cmdHelp.TabIndex = 14
		Me.cmdHelp.Text = "Help"
		Me.cmdHelp.UseVisualStyleBackColor = true
		'
		'frmPlacePointsOnFeatureLines
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(325, 369)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmPlacePointsOnFeatureLines"
		Me.Text = "Place Points on Feature Lines"
		Me.GroupBox1.ResumeLayout(false)
		Me.GroupBox1.PerformLayout
		Me.GroupBox2.ResumeLayout(false)
		Me.GroupBox2.PerformLayout
		Me.ResumeLayout(false)

End Sub
	Friend WithEvents rbFeatureLine As System.Windows.Forms.RadioButton
	Friend WithEvents rbInterval As System.Windows.Forms.RadioButton
	Friend WithEvents rbSelect As System.Windows.Forms.RadioButton
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtInterval As System.Windows.Forms.TextBox
	Friend WithEvents cboVertices As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents txtDescription As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cboPointGroup As System.Windows.Forms.ComboBox
	Friend WithEvents cboStyle As System.Windows.Forms.ComboBox
	Friend WithEvents cmdOk As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cboRotate As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents rbSelectCogo As System.Windows.Forms.RadioButton
	Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
