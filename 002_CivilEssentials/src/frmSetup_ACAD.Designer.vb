<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup_ACAD
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 之後可能會修改这个过程。请不要拿代码编辑器修改它。
    '使用窗体设计器可修改该过程。  
    '不能用代码编辑器进行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.cmdFile = New System.Windows.Forms.Button()
        Me.chkUCS = New System.Windows.Forms.CheckBox()
        Me.chkWritePtNo = New System.Windows.Forms.CheckBox()
        Me.chkElev = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbAeccPoint = New System.Windows.Forms.RadioButton()
        Me.rbText = New System.Windows.Forms.RadioButton()
        Me.rbPoint = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTxtH = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbMeters = New System.Windows.Forms.RadioButton()
        Me.rbFeet = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbOverwrite = New System.Windows.Forms.RadioButton()
        Me.rbAppend = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkUsFeet = New System.Windows.Forms.CheckBox()
        Me.chkMetricJob = New System.Windows.Forms.CheckBox()
        Me.chkStripOutZ = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbgsi16 = New System.Windows.Forms.RadioButton()
        Me.rbRw5 = New System.Windows.Forms.RadioButton()
        Me.rbGsi8 = New System.Windows.Forms.RadioButton()
        Me.rbAre = New System.Windows.Forms.RadioButton()
        Me.rbSdr = New System.Windows.Forms.RadioButton()
        Me.rbAuf = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.txtPtNo = New System.Windows.Forms.TextBox()
        Me.txtTxtHt = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Output File"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(12, 25)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(286, 20)
        Me.txtFile.TabIndex = 0
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(304, 25)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(52, 19)
        Me.cmdFile.TabIndex = 1
        Me.cmdFile.Text = "Browse"
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'chkUCS
        '
        Me.chkUCS.AutoSize = True
        Me.chkUCS.Location = New System.Drawing.Point(18, 48)
        Me.chkUCS.Name = "chkUCS"
        Me.chkUCS.Size = New System.Drawing.Size(113, 17)
        Me.chkUCS.TabIndex = 2
        Me.chkUCS.Text = "Use Current UCS?"
        Me.chkUCS.UseVisualStyleBackColor = True
        '
        'chkWritePtNo
        '
        Me.chkWritePtNo.AutoSize = True
        Me.chkWritePtNo.Location = New System.Drawing.Point(18, 66)
        Me.chkWritePtNo.Name = "chkWritePtNo"
        Me.chkWritePtNo.Size = New System.Drawing.Size(170, 17)
        Me.chkWritePtNo.TabIndex = 3
        Me.chkWritePtNo.Text = "Write point number on drawing"
        Me.chkWritePtNo.UseVisualStyleBackColor = True
        '
        'chkElev
        '
        Me.chkElev.AutoSize = True
        Me.chkElev.Location = New System.Drawing.Point(18, 84)
        Me.chkElev.Name = "chkElev"
        Me.chkElev.Size = New System.Drawing.Size(92, 17)
        Me.chkElev.TabIndex = 4
        Me.chkElev.Text = "Add Elevation"
        Me.chkElev.UseVisualStyleBackColor = True
        Me.chkElev.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbAeccPoint)
        Me.GroupBox1.Controls.Add(Me.rbText)
        Me.GroupBox1.Controls.Add(Me.rbPoint)
        Me.GroupBox1.Location = New System.Drawing.Point(204, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 70)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'rbAeccPoint
        '
        Me.rbAeccPoint.AutoSize = True
        Me.rbAeccPoint.Location = New System.Drawing.Point(6, 44)
        Me.rbAeccPoint.Name = "rbAeccPoint"
        Me.rbAeccPoint.Size = New System.Drawing.Size(77, 17)
        Me.rbAeccPoint.TabIndex = 2
        Me.rbAeccPoint.Text = "Aecc Point"
        Me.rbAeccPoint.UseVisualStyleBackColor = True
        '
        'rbText
        '
        Me.rbText.AutoSize = True
        Me.rbText.Location = New System.Drawing.Point(6, 28)
        Me.rbText.Name = "rbText"
        Me.rbText.Size = New System.Drawing.Size(46, 17)
        Me.rbText.TabIndex = 1
        Me.rbText.Text = "Text"
        Me.rbText.UseVisualStyleBackColor = True
        '
        'rbPoint
        '
        Me.rbPoint.AutoSize = True
        Me.rbPoint.Checked = True
        Me.rbPoint.Location = New System.Drawing.Point(6, 12)
        Me.rbPoint.Name = "rbPoint"
        Me.rbPoint.Size = New System.Drawing.Size(49, 17)
        Me.rbPoint.TabIndex = 0
        Me.rbPoint.TabStop = True
        Me.rbPoint.Text = "Point"
        Me.rbPoint.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(116, 134)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Text Justification"
        '
        'cboTxtH
        '
        Me.cboTxtH.FormattingEnabled = True
        Me.cboTxtH.Items.AddRange(New Object() {"Align", "Fit", "Center", "Middle", "Right", "TL", "TC", "TR", "ML", "MC", "MR", "BL", "BC", "BR"})
        Me.cboTxtH.Location = New System.Drawing.Point(204, 130)
        Me.cboTxtH.Name = "cboTxtH"
        Me.cboTxtH.Size = New System.Drawing.Size(140, 21)
        Me.cboTxtH.TabIndex = 6
        Me.cboTxtH.Text = "MC"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox6)
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 162)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(338, 156)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output File"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbMeters)
        Me.GroupBox6.Controls.Add(Me.rbFeet)
        Me.GroupBox6.Location = New System.Drawing.Point(228, 86)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(102, 60)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "GSI Options"
        '
        'rbMeters
        '
        Me.rbMeters.AutoSize = True
        Me.rbMeters.Enabled = False
        Me.rbMeters.Location = New System.Drawing.Point(18, 36)
        Me.rbMeters.Name = "rbMeters"
        Me.rbMeters.Size = New System.Drawing.Size(57, 17)
        Me.rbMeters.TabIndex = 1
        Me.rbMeters.Text = "Meters"
        Me.rbMeters.UseVisualStyleBackColor = True
        '
        'rbFeet
        '
        Me.rbFeet.AutoSize = True
        Me.rbFeet.Checked = True
        Me.rbFeet.Enabled = False
        Me.rbFeet.Location = New System.Drawing.Point(18, 18)
        Me.rbFeet.Name = "rbFeet"
        Me.rbFeet.Size = New System.Drawing.Size(46, 17)
        Me.rbFeet.TabIndex = 0
        Me.rbFeet.TabStop = True
        Me.rbFeet.Text = "Feet"
        Me.rbFeet.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbOverwrite)
        Me.GroupBox5.Controls.Add(Me.rbAppend)
        Me.GroupBox5.Location = New System.Drawing.Point(228, 14)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(96, 70)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "File Switch"
        '
        'rbOverwrite
        '
        Me.rbOverwrite.AutoSize = True
        Me.rbOverwrite.Location = New System.Drawing.Point(12, 38)
        Me.rbOverwrite.Name = "rbOverwrite"
        Me.rbOverwrite.Size = New System.Drawing.Size(70, 17)
        Me.rbOverwrite.TabIndex = 1
        Me.rbOverwrite.Text = "Overwrite"
        Me.rbOverwrite.UseVisualStyleBackColor = True
        '
        'rbAppend
        '
        Me.rbAppend.AutoSize = True
        Me.rbAppend.Checked = True
        Me.rbAppend.Location = New System.Drawing.Point(12, 18)
        Me.rbAppend.Name = "rbAppend"
        Me.rbAppend.Size = New System.Drawing.Size(62, 17)
        Me.rbAppend.TabIndex = 0
        Me.rbAppend.TabStop = True
        Me.rbAppend.Text = "Append"
        Me.rbAppend.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkUsFeet)
        Me.GroupBox4.Controls.Add(Me.chkMetricJob)
        Me.GroupBox4.Controls.Add(Me.chkStripOutZ)
        Me.GroupBox4.Location = New System.Drawing.Point(106, 18)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(114, 70)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "SDR Options"
        '
        'chkUsFeet
        '
        Me.chkUsFeet.AutoSize = True
        Me.chkUsFeet.Enabled = False
        Me.chkUsFeet.Location = New System.Drawing.Point(22, 46)
        Me.chkUsFeet.Name = "chkUsFeet"
        Me.chkUsFeet.Size = New System.Drawing.Size(71, 17)
        Me.chkUsFeet.TabIndex = 2
        Me.chkUsFeet.Text = "US Feet?"
        Me.chkUsFeet.UseVisualStyleBackColor = True
        '
        'chkMetricJob
        '
        Me.chkMetricJob.AutoSize = True
        Me.chkMetricJob.Enabled = False
        Me.chkMetricJob.Location = New System.Drawing.Point(6, 30)
        Me.chkMetricJob.Name = "chkMetricJob"
        Me.chkMetricJob.Size = New System.Drawing.Size(78, 17)
        Me.chkMetricJob.TabIndex = 1
        Me.chkMetricJob.Text = "Metrtic Job"
        Me.chkMetricJob.UseVisualStyleBackColor = True
        '
        'chkStripOutZ
        '
        Me.chkStripOutZ.AutoSize = True
        Me.chkStripOutZ.Enabled = False
        Me.chkStripOutZ.Location = New System.Drawing.Point(6, 14)
        Me.chkStripOutZ.Name = "chkStripOutZ"
        Me.chkStripOutZ.Size = New System.Drawing.Size(75, 17)
        Me.chkStripOutZ.TabIndex = 0
        Me.chkStripOutZ.Text = "Strip out Z"
        Me.chkStripOutZ.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbgsi16)
        Me.GroupBox3.Controls.Add(Me.rbRw5)
        Me.GroupBox3.Controls.Add(Me.rbGsi8)
        Me.GroupBox3.Controls.Add(Me.rbAre)
        Me.GroupBox3.Controls.Add(Me.rbSdr)
        Me.GroupBox3.Controls.Add(Me.rbAuf)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 18)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(92, 132)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "File Option"
        '
        'rbgsi16
        '
        Me.rbgsi16.AutoSize = True
        Me.rbgsi16.Location = New System.Drawing.Point(14, 80)
        Me.rbgsi16.Name = "rbgsi16"
        Me.rbgsi16.Size = New System.Drawing.Size(50, 17)
        Me.rbgsi16.TabIndex = 4
        Me.rbgsi16.Text = "gsi16"
        Me.rbgsi16.UseVisualStyleBackColor = True
        '
        'rbRw5
        '
        Me.rbRw5.AutoSize = True
        Me.rbRw5.Location = New System.Drawing.Point(14, 96)
        Me.rbRw5.Name = "rbRw5"
        Me.rbRw5.Size = New System.Drawing.Size(42, 17)
        Me.rbRw5.TabIndex = 5
        Me.rbRw5.Text = "rw5"
        Me.rbRw5.UseVisualStyleBackColor = True
        '
        'rbGsi8
        '
        Me.rbGsi8.AutoSize = True
        Me.rbGsi8.Location = New System.Drawing.Point(14, 64)
        Me.rbGsi8.Name = "rbGsi8"
        Me.rbGsi8.Size = New System.Drawing.Size(44, 17)
        Me.rbGsi8.TabIndex = 3
        Me.rbGsi8.Text = "gsi8"
        Me.rbGsi8.UseVisualStyleBackColor = True
        '
        'rbAre
        '
        Me.rbAre.AutoSize = True
        Me.rbAre.Location = New System.Drawing.Point(14, 48)
        Me.rbAre.Name = "rbAre"
        Me.rbAre.Size = New System.Drawing.Size(40, 17)
        Me.rbAre.TabIndex = 2
        Me.rbAre.Text = "are"
        Me.rbAre.UseVisualStyleBackColor = True
        '
        'rbSdr
        '
        Me.rbSdr.AutoSize = True
        Me.rbSdr.Location = New System.Drawing.Point(14, 32)
        Me.rbSdr.Name = "rbSdr"
        Me.rbSdr.Size = New System.Drawing.Size(39, 17)
        Me.rbSdr.TabIndex = 1
        Me.rbSdr.Text = "sdr"
        Me.rbSdr.UseVisualStyleBackColor = True
        '
        'rbAuf
        '
        Me.rbAuf.AutoSize = True
        Me.rbAuf.Checked = True
        Me.rbAuf.Location = New System.Drawing.Point(14, 16)
        Me.rbAuf.Name = "rbAuf"
        Me.rbAuf.Size = New System.Drawing.Size(40, 17)
        Me.rbAuf.TabIndex = 0
        Me.rbAuf.TabStop = True
        Me.rbAuf.Text = "auf"
        Me.rbAuf.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 328)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Scale"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 350)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Point Number"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 371)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Text Height"
        '
        'txtScale
        '
        Me.txtScale.Location = New System.Drawing.Point(110, 324)
        Me.txtScale.Name = "txtScale"
        Me.txtScale.Size = New System.Drawing.Size(162, 20)
        Me.txtScale.TabIndex = 13
        Me.txtScale.Visible = False
        '
        'txtPtNo
        '
        Me.txtPtNo.Location = New System.Drawing.Point(110, 346)
        Me.txtPtNo.Name = "txtPtNo"
        Me.txtPtNo.Size = New System.Drawing.Size(162, 20)
        Me.txtPtNo.TabIndex = 14
        '
        'txtTxtHt
        '
        Me.txtTxtHt.Location = New System.Drawing.Point(110, 368)
        Me.txtTxtHt.Name = "txtTxtHt"
        Me.txtTxtHt.Size = New System.Drawing.Size(162, 20)
        Me.txtTxtHt.TabIndex = 15
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(22, 418)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 30)
        Me.cmdOk.TabIndex = 16
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(130, 418)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 30)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(240, 418)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(88, 30)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 462)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtTxtHt)
        Me.Controls.Add(Me.txtPtNo)
        Me.Controls.Add(Me.txtScale)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cboTxtH)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkElev)
        Me.Controls.Add(Me.chkWritePtNo)
        Me.Controls.Add(Me.chkUCS)
        Me.Controls.Add(Me.cmdFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmSetup"
        Me.Text = "Output Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents chkUCS As System.Windows.Forms.CheckBox
    Friend WithEvents chkWritePtNo As System.Windows.Forms.CheckBox
    Friend WithEvents chkElev As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPoint As System.Windows.Forms.RadioButton
    Friend WithEvents rbText As System.Windows.Forms.RadioButton
    Friend WithEvents rbAeccPoint As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTxtH As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMetricJob As System.Windows.Forms.CheckBox
    Friend WithEvents chkStripOutZ As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRw5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbGsi8 As System.Windows.Forms.RadioButton
    Friend WithEvents rbAre As System.Windows.Forms.RadioButton
    Friend WithEvents rbSdr As System.Windows.Forms.RadioButton
    Friend WithEvents rbAuf As System.Windows.Forms.RadioButton
    Friend WithEvents rbMeters As System.Windows.Forms.RadioButton
    Friend WithEvents rbFeet As System.Windows.Forms.RadioButton
    Friend WithEvents rbOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents rbAppend As System.Windows.Forms.RadioButton
    Friend WithEvents chkUsFeet As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents txtPtNo As System.Windows.Forms.TextBox
    Friend WithEvents txtTxtHt As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents rbgsi16 As System.Windows.Forms.RadioButton
End Class
