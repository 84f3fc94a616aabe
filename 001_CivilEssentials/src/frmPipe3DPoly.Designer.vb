<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipe3DPoly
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
        Me.GroupBoxSelectPipeRuns = New System.Windows.Forms.GroupBox()
        Me.CheckBoxMergePipeRuns = New System.Windows.Forms.CheckBox()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSaveSelection = New System.Windows.Forms.Button()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.lstPipe = New System.Windows.Forms.ListBox()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelCurveIncrement = New System.Windows.Forms.Label()
        Me.RadioButton3DPolyline = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFeatureLine = New System.Windows.Forms.RadioButton()
        Me.TextBoxCurveIncrement = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonBottom = New System.Windows.Forms.RadioButton()
        Me.RadioButtonInvert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCenter = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCrown = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTop = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonShouldAddAtOutside = New System.Windows.Forms.RadioButton()
        Me.RadioButtonShouldAddAtInside = New System.Windows.Forms.RadioButton()
        Me.RadioButtonShouldAddAtCenter = New System.Windows.Forms.RadioButton()
        Me.cmdHelp3 = New System.Windows.Forms.Button()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxIgnoreNullStructures = New System.Windows.Forms.CheckBox()
        Me.RadioButtonContinuous = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBreakAtStructures = New System.Windows.Forms.RadioButton()
        Me.GroupBoxSelectPipeRuns.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxSelectPipeRuns
        '
        Me.GroupBoxSelectPipeRuns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.CheckBoxMergePipeRuns)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.cmdLoad)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.cmdSaveSelection)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.Label49)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.lstPipe)
        Me.GroupBoxSelectPipeRuns.Controls.Add(Me.lblProxy)
        Me.GroupBoxSelectPipeRuns.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxSelectPipeRuns.Name = "GroupBoxSelectPipeRuns"
        Me.GroupBoxSelectPipeRuns.Size = New System.Drawing.Size(573, 404)
        Me.GroupBoxSelectPipeRuns.TabIndex = 43
        Me.GroupBoxSelectPipeRuns.TabStop = False
        Me.GroupBoxSelectPipeRuns.Text = "Pipe Run Selection"
        '
        'CheckBoxMergePipeRuns
        '
        Me.CheckBoxMergePipeRuns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMergePipeRuns.AutoSize = True
        Me.CheckBoxMergePipeRuns.Location = New System.Drawing.Point(268, 356)
        Me.CheckBoxMergePipeRuns.Name = "CheckBoxMergePipeRuns"
        Me.CheckBoxMergePipeRuns.Size = New System.Drawing.Size(115, 30)
        Me.CheckBoxMergePipeRuns.TabIndex = 53
        Me.CheckBoxMergePipeRuns.Text = "Merge connecting " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pipe runs"
        Me.CheckBoxMergePipeRuns.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(389, 358)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(156, 25)
        Me.cmdLoad.TabIndex = 52
        Me.cmdLoad.Text = "Load Selection"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSaveSelection
        '
        Me.cmdSaveSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveSelection.Location = New System.Drawing.Point(389, 327)
        Me.cmdSaveSelection.Name = "cmdSaveSelection"
        Me.cmdSaveSelection.Size = New System.Drawing.Size(156, 25)
        Me.cmdSaveSelection.TabIndex = 51
        Me.cmdSaveSelection.Text = "Save Selection"
        Me.cmdSaveSelection.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(277, 18)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(143, 15)
        Me.Label49.TabIndex = 50
        Me.Label49.Text = "Selected Pipe Run(s)"
        '
        'lstPipe
        '
        Me.lstPipe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstPipe.FormattingEnabled = True
        Me.lstPipe.Location = New System.Drawing.Point(280, 45)
        Me.lstPipe.Name = "lstPipe"
        Me.lstPipe.Size = New System.Drawing.Size(265, 225)
        Me.lstPipe.TabIndex = 49
        '
        'lblProxy
        '
        Me.lblProxy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProxy.Location = New System.Drawing.Point(11, 21)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(249, 362)
        Me.lblProxy.TabIndex = 48
        Me.lblProxy.Text = "Pipe Select Proxy"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(591, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(215, 404)
        Me.GroupBox2.TabIndex = 44
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "PI and Elevation Options"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelCurveIncrement)
        Me.GroupBox1.Controls.Add(Me.RadioButton3DPolyline)
        Me.GroupBox1.Controls.Add(Me.RadioButtonFeatureLine)
        Me.GroupBox1.Controls.Add(Me.TextBoxCurveIncrement)
        Me.GroupBox1.Location = New System.Drawing.Point(88, 247)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(118, 117)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Output Type"
        '
        'LabelCurveIncrement
        '
        Me.LabelCurveIncrement.AutoSize = True
        Me.LabelCurveIncrement.Location = New System.Drawing.Point(19, 69)
        Me.LabelCurveIncrement.Name = "LabelCurveIncrement"
        Me.LabelCurveIncrement.Size = New System.Drawing.Size(85, 13)
        Me.LabelCurveIncrement.TabIndex = 6
        Me.LabelCurveIncrement.Text = "Curve Increment"
        '
        'RadioButton3DPolyline
        '
        Me.RadioButton3DPolyline.AutoSize = True
        Me.RadioButton3DPolyline.Checked = True
        Me.RadioButton3DPolyline.Location = New System.Drawing.Point(10, 43)
        Me.RadioButton3DPolyline.Name = "RadioButton3DPolyline"
        Me.RadioButton3DPolyline.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton3DPolyline.TabIndex = 1
        Me.RadioButton3DPolyline.TabStop = True
        Me.RadioButton3DPolyline.Text = "3D Polyline"
        Me.RadioButton3DPolyline.UseVisualStyleBackColor = True
        '
        'RadioButtonFeatureLine
        '
        Me.RadioButtonFeatureLine.AutoSize = True
        Me.RadioButtonFeatureLine.Location = New System.Drawing.Point(10, 20)
        Me.RadioButtonFeatureLine.Name = "RadioButtonFeatureLine"
        Me.RadioButtonFeatureLine.Size = New System.Drawing.Size(84, 17)
        Me.RadioButtonFeatureLine.TabIndex = 0
        Me.RadioButtonFeatureLine.Text = "Feature Line"
        Me.RadioButtonFeatureLine.UseVisualStyleBackColor = True
        '
        'TextBoxCurveIncrement
        '
        Me.TextBoxCurveIncrement.Location = New System.Drawing.Point(41, 85)
        Me.TextBoxCurveIncrement.Name = "TextBoxCurveIncrement"
        Me.TextBoxCurveIncrement.Size = New System.Drawing.Size(63, 20)
        Me.TextBoxCurveIncrement.TabIndex = 5
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButtonBottom)
        Me.GroupBox4.Controls.Add(Me.RadioButtonInvert)
        Me.GroupBox4.Controls.Add(Me.RadioButtonCenter)
        Me.GroupBox4.Controls.Add(Me.RadioButtonCrown)
        Me.GroupBox4.Controls.Add(Me.RadioButtonTop)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 138)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(76, 179)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Pipe Elevation Location"
        '
        'RadioButtonBottom
        '
        Me.RadioButtonBottom.AutoSize = True
        Me.RadioButtonBottom.Location = New System.Drawing.Point(8, 152)
        Me.RadioButtonBottom.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButtonBottom.Name = "RadioButtonBottom"
        Me.RadioButtonBottom.Size = New System.Drawing.Size(58, 17)
        Me.RadioButtonBottom.TabIndex = 4
        Me.RadioButtonBottom.TabStop = True
        Me.RadioButtonBottom.Text = "Bottom"
        Me.RadioButtonBottom.UseVisualStyleBackColor = True
        '
        'RadioButtonInvert
        '
        Me.RadioButtonInvert.AutoSize = True
        Me.RadioButtonInvert.Location = New System.Drawing.Point(8, 125)
        Me.RadioButtonInvert.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButtonInvert.Name = "RadioButtonInvert"
        Me.RadioButtonInvert.Size = New System.Drawing.Size(52, 17)
        Me.RadioButtonInvert.TabIndex = 3
        Me.RadioButtonInvert.TabStop = True
        Me.RadioButtonInvert.Text = "Invert"
        Me.RadioButtonInvert.UseVisualStyleBackColor = True
        '
        'RadioButtonCenter
        '
        Me.RadioButtonCenter.AutoSize = True
        Me.RadioButtonCenter.Checked = True
        Me.RadioButtonCenter.Location = New System.Drawing.Point(8, 98)
        Me.RadioButtonCenter.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButtonCenter.Name = "RadioButtonCenter"
        Me.RadioButtonCenter.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonCenter.TabIndex = 2
        Me.RadioButtonCenter.TabStop = True
        Me.RadioButtonCenter.Text = "Center"
        Me.RadioButtonCenter.UseVisualStyleBackColor = True
        '
        'RadioButtonCrown
        '
        Me.RadioButtonCrown.AutoSize = True
        Me.RadioButtonCrown.Location = New System.Drawing.Point(8, 70)
        Me.RadioButtonCrown.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButtonCrown.Name = "RadioButtonCrown"
        Me.RadioButtonCrown.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonCrown.TabIndex = 1
        Me.RadioButtonCrown.TabStop = True
        Me.RadioButtonCrown.Text = "Crown"
        Me.RadioButtonCrown.UseVisualStyleBackColor = True
        '
        'RadioButtonTop
        '
        Me.RadioButtonTop.AutoSize = True
        Me.RadioButtonTop.Location = New System.Drawing.Point(8, 44)
        Me.RadioButtonTop.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButtonTop.Name = "RadioButtonTop"
        Me.RadioButtonTop.Size = New System.Drawing.Size(44, 17)
        Me.RadioButtonTop.TabIndex = 0
        Me.RadioButtonTop.TabStop = True
        Me.RadioButtonTop.Text = "Top"
        Me.RadioButtonTop.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButtonShouldAddAtOutside)
        Me.GroupBox3.Controls.Add(Me.RadioButtonShouldAddAtInside)
        Me.GroupBox3.Controls.Add(Me.RadioButtonShouldAddAtCenter)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 21)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(130, 111)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "PI Locations"
        '
        'RadioButtonShouldAddAtOutside
        '
        Me.RadioButtonShouldAddAtOutside.AutoSize = True
        Me.RadioButtonShouldAddAtOutside.Location = New System.Drawing.Point(9, 80)
        Me.RadioButtonShouldAddAtOutside.Name = "RadioButtonShouldAddAtOutside"
        Me.RadioButtonShouldAddAtOutside.Size = New System.Drawing.Size(98, 17)
        Me.RadioButtonShouldAddAtOutside.TabIndex = 5
        Me.RadioButtonShouldAddAtOutside.Text = "At Outside Wall"
        Me.RadioButtonShouldAddAtOutside.UseVisualStyleBackColor = True
        '
        'RadioButtonShouldAddAtInside
        '
        Me.RadioButtonShouldAddAtInside.AutoSize = True
        Me.RadioButtonShouldAddAtInside.Location = New System.Drawing.Point(9, 52)
        Me.RadioButtonShouldAddAtInside.Name = "RadioButtonShouldAddAtInside"
        Me.RadioButtonShouldAddAtInside.Size = New System.Drawing.Size(90, 17)
        Me.RadioButtonShouldAddAtInside.TabIndex = 4
        Me.RadioButtonShouldAddAtInside.Text = "At Inside Wall"
        Me.RadioButtonShouldAddAtInside.UseVisualStyleBackColor = True
        '
        'RadioButtonShouldAddAtCenter
        '
        Me.RadioButtonShouldAddAtCenter.AutoSize = True
        Me.RadioButtonShouldAddAtCenter.Checked = True
        Me.RadioButtonShouldAddAtCenter.Location = New System.Drawing.Point(9, 24)
        Me.RadioButtonShouldAddAtCenter.Name = "RadioButtonShouldAddAtCenter"
        Me.RadioButtonShouldAddAtCenter.Size = New System.Drawing.Size(115, 17)
        Me.RadioButtonShouldAddAtCenter.TabIndex = 3
        Me.RadioButtonShouldAddAtCenter.TabStop = True
        Me.RadioButtonShouldAddAtCenter.Text = "At Structure Center"
        Me.RadioButtonShouldAddAtCenter.UseVisualStyleBackColor = True
        '
        'cmdHelp3
        '
        Me.cmdHelp3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp3.Location = New System.Drawing.Point(725, 422)
        Me.cmdHelp3.Name = "cmdHelp3"
        Me.cmdHelp3.Size = New System.Drawing.Size(69, 28)
        Me.cmdHelp3.TabIndex = 86
        Me.cmdHelp3.Text = "Help"
        Me.cmdHelp3.UseVisualStyleBackColor = True
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRun.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdRun.Location = New System.Drawing.Point(640, 422)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(79, 28)
        Me.cmdRun.TabIndex = 85
        Me.cmdRun.Text = "&Run"
        Me.cmdRun.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(555, 422)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 28)
        Me.cmdCancel.TabIndex = 87
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButtonBreakAtStructures)
        Me.GroupBox5.Controls.Add(Me.RadioButtonContinuous)
        Me.GroupBox5.Controls.Add(Me.CheckBoxIgnoreNullStructures)
        Me.GroupBox5.Location = New System.Drawing.Point(88, 138)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(121, 103)
        Me.GroupBox5.TabIndex = 88
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Segments"
        '
        'CheckBoxIgnoreNullStructures
        '
        Me.CheckBoxIgnoreNullStructures.AutoSize = True
        Me.CheckBoxIgnoreNullStructures.Checked = True
        Me.CheckBoxIgnoreNullStructures.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxIgnoreNullStructures.Location = New System.Drawing.Point(29, 64)
        Me.CheckBoxIgnoreNullStructures.MaximumSize = New System.Drawing.Size(75, 34)
        Me.CheckBoxIgnoreNullStructures.MinimumSize = New System.Drawing.Size(75, 30)
        Me.CheckBoxIgnoreNullStructures.Name = "CheckBoxIgnoreNullStructures"
        Me.CheckBoxIgnoreNullStructures.Size = New System.Drawing.Size(75, 30)
        Me.CheckBoxIgnoreNullStructures.TabIndex = 0
        Me.CheckBoxIgnoreNullStructures.Text = "Ignore null Structures"
        Me.CheckBoxIgnoreNullStructures.UseVisualStyleBackColor = True
        '
        'RadioButtonContinuous
        '
        Me.RadioButtonContinuous.AutoSize = True
        Me.RadioButtonContinuous.Checked = True
        Me.RadioButtonContinuous.Location = New System.Drawing.Point(7, 20)
        Me.RadioButtonContinuous.Name = "RadioButtonContinuous"
        Me.RadioButtonContinuous.Size = New System.Drawing.Size(78, 17)
        Me.RadioButtonContinuous.TabIndex = 1
        Me.RadioButtonContinuous.TabStop = True
        Me.RadioButtonContinuous.Text = "Continuous"
        Me.RadioButtonContinuous.UseVisualStyleBackColor = True
        '
        'RadioButtonBreakAtStructures
        '
        Me.RadioButtonBreakAtStructures.AutoSize = True
        Me.RadioButtonBreakAtStructures.Location = New System.Drawing.Point(7, 44)
        Me.RadioButtonBreakAtStructures.Name = "RadioButtonBreakAtStructures"
        Me.RadioButtonBreakAtStructures.Size = New System.Drawing.Size(111, 17)
        Me.RadioButtonBreakAtStructures.TabIndex = 2
        Me.RadioButtonBreakAtStructures.Text = "Break at Structure"
        Me.RadioButtonBreakAtStructures.UseVisualStyleBackColor = True
        '
        'frmPipe3DPoly
        '
        Me.AcceptButton = Me.cmdRun
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(814, 472)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp3)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxSelectPipeRuns)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(830, 510)
        Me.Name = "frmPipe3DPoly"
        Me.ShowIcon = False
        Me.Text = "Pipe 3DPolylines"
        Me.GroupBoxSelectPipeRuns.ResumeLayout(False)
        Me.GroupBoxSelectPipeRuns.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBoxSelectPipeRuns As System.Windows.Forms.GroupBox
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSelection As System.Windows.Forms.Button
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents lstPipe As System.Windows.Forms.ListBox
    Friend WithEvents lblProxy As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonBottom As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonInvert As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCenter As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCrown As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTop As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp3 As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents LabelCurveIncrement As System.Windows.Forms.Label
    Friend WithEvents TextBoxCurveIncrement As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonShouldAddAtOutside As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonShouldAddAtInside As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonShouldAddAtCenter As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxMergePipeRuns As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3DPolyline As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFeatureLine As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonBreakAtStructures As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonContinuous As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxIgnoreNullStructures As System.Windows.Forms.CheckBox

End Class
