<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipeEdit4SelectRun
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
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rbAdjustEnd = New System.Windows.Forms.RadioButton()
        Me.rbAdjustStart = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboHowToChangeSize = New System.Windows.Forms.ComboBox()
        Me.cboResizeOtherPipes = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rbMatchObvert = New System.Windows.Forms.RadioButton()
        Me.rbMatchInvert = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rbDownStream = New System.Windows.Forms.RadioButton()
        Me.rbUpStream = New System.Windows.Forms.RadioButton()
        Me.rbNoHold = New System.Windows.Forms.RadioButton()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.lstPipe = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.cmdRename = New System.Windows.Forms.Button()
        Me.cmdSaveSelection = New System.Windows.Forms.Button()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Enabled = False
        Me.cmdOk.Location = New System.Drawing.Point(187, 530)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 38)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(293, 530)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(85, 38)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.rbAdjustEnd)
        Me.GroupBox5.Controls.Add(Me.rbAdjustStart)
        Me.GroupBox5.Location = New System.Drawing.Point(9, 244)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(824, 78)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "When you adjust the slope"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(193, 31)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(625, 20)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "When you adjust the slope, this determines whether the start elevation or the end" & _
            " elevation of the pipe will be adjusted. "
        '
        'rbAdjustEnd
        '
        Me.rbAdjustEnd.AutoSize = True
        Me.rbAdjustEnd.Checked = True
        Me.rbAdjustEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAdjustEnd.Location = New System.Drawing.Point(8, 42)
        Me.rbAdjustEnd.Name = "rbAdjustEnd"
        Me.rbAdjustEnd.Size = New System.Drawing.Size(179, 17)
        Me.rbAdjustEnd.TabIndex = 1
        Me.rbAdjustEnd.TabStop = True
        Me.rbAdjustEnd.Text = "Adjust End Invert / Obvert "
        Me.rbAdjustEnd.UseVisualStyleBackColor = True
        '
        'rbAdjustStart
        '
        Me.rbAdjustStart.AutoSize = True
        Me.rbAdjustStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAdjustStart.Location = New System.Drawing.Point(8, 19)
        Me.rbAdjustStart.Name = "rbAdjustStart"
        Me.rbAdjustStart.Size = New System.Drawing.Size(180, 17)
        Me.rbAdjustStart.TabIndex = 0
        Me.rbAdjustStart.Text = "Adjust Start Invert / Obvert"
        Me.rbAdjustStart.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.cboHowToChangeSize)
        Me.GroupBox3.Controls.Add(Me.cboResizeOtherPipes)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 168)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(824, 70)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "When Changing Pipe Size"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "How to Change Size"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Resize Other Pipes"
        '
        'cboHowToChangeSize
        '
        Me.cboHowToChangeSize.FormattingEnabled = True
        Me.cboHowToChangeSize.Items.AddRange(New Object() {"Adjust Obvert (Hold Invert)", "Adjust Invert (Hold Obvert)", "Adjust Invert and Obvert (Hold Center)"})
        Me.cboHowToChangeSize.Location = New System.Drawing.Point(148, 13)
        Me.cboHowToChangeSize.Name = "cboHowToChangeSize"
        Me.cboHowToChangeSize.Size = New System.Drawing.Size(196, 21)
        Me.cboHowToChangeSize.TabIndex = 3
        Me.cboHowToChangeSize.Text = "Adjust Invert (Hold Obvert)"
        '
        'cboResizeOtherPipes
        '
        Me.cboResizeOtherPipes.FormattingEnabled = True
        Me.cboResizeOtherPipes.Items.AddRange(New Object() {"Resize Downstream", "Resize Upstream", "Resize Upstream and Downstream", "Do Not Resize any other Pipes"})
        Me.cboResizeOtherPipes.Location = New System.Drawing.Point(148, 35)
        Me.cboResizeOtherPipes.Name = "cboResizeOtherPipes"
        Me.cboResizeOtherPipes.Size = New System.Drawing.Size(196, 21)
        Me.cboResizeOtherPipes.TabIndex = 2
        Me.cboResizeOtherPipes.Text = "Resize Downstream"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.rbMatchObvert)
        Me.GroupBox2.Controls.Add(Me.rbMatchInvert)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(827, 58)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Which to Match"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(146, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(678, 21)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "If you have selected to hold grade, then this determines we will match obverts or " & _
            "inverts when adjusting the pipe elevations"
        '
        'rbMatchObvert
        '
        Me.rbMatchObvert.AutoSize = True
        Me.rbMatchObvert.Checked = True
        Me.rbMatchObvert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMatchObvert.Location = New System.Drawing.Point(11, 16)
        Me.rbMatchObvert.Name = "rbMatchObvert"
        Me.rbMatchObvert.Size = New System.Drawing.Size(63, 17)
        Me.rbMatchObvert.TabIndex = 7
        Me.rbMatchObvert.TabStop = True
        Me.rbMatchObvert.Text = "Obvert"
        Me.rbMatchObvert.UseVisualStyleBackColor = True
        '
        'rbMatchInvert
        '
        Me.rbMatchInvert.AutoSize = True
        Me.rbMatchInvert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMatchInvert.Location = New System.Drawing.Point(11, 33)
        Me.rbMatchInvert.Name = "rbMatchInvert"
        Me.rbMatchInvert.Size = New System.Drawing.Size(58, 17)
        Me.rbMatchInvert.TabIndex = 8
        Me.rbMatchInvert.Text = "Invert"
        Me.rbMatchInvert.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.rbDownStream)
        Me.GroupBox1.Controls.Add(Me.rbUpStream)
        Me.GroupBox1.Controls.Add(Me.rbNoHold)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(827, 95)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hold Grade Direction"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(146, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(678, 21)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "No Invert/Obverts will change. The slope of the current pipe will change."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(146, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(678, 35)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "All downstream nodes will have their invert/obvert changed to ensure that the cur" & _
            "rent grades are maintained. If changing the end invert / obvert the slop of the " & _
            "current pipe will change"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(146, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(656, 35)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "All upstream nodes will have their invert/obvert changed to ensure that the curre" & _
            "nt grades are maintained. If changing the start invert/obvert the slope of the c" & _
            "urrent pipe will change."
        '
        'rbDownStream
        '
        Me.rbDownStream.AutoSize = True
        Me.rbDownStream.Checked = True
        Me.rbDownStream.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDownStream.Location = New System.Drawing.Point(11, 42)
        Me.rbDownStream.Name = "rbDownStream"
        Me.rbDownStream.Size = New System.Drawing.Size(96, 17)
        Me.rbDownStream.TabIndex = 2
        Me.rbDownStream.TabStop = True
        Me.rbDownStream.Text = "DownStream"
        Me.rbDownStream.UseVisualStyleBackColor = True
        '
        'rbUpStream
        '
        Me.rbUpStream.AutoSize = True
        Me.rbUpStream.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbUpStream.Location = New System.Drawing.Point(11, 13)
        Me.rbUpStream.Name = "rbUpStream"
        Me.rbUpStream.Size = New System.Drawing.Size(84, 17)
        Me.rbUpStream.TabIndex = 1
        Me.rbUpStream.Text = "Up Stream"
        Me.rbUpStream.UseVisualStyleBackColor = True
        '
        'rbNoHold
        '
        Me.rbNoHold.AutoSize = True
        Me.rbNoHold.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNoHold.Location = New System.Drawing.Point(11, 71)
        Me.rbNoHold.Name = "rbNoHold"
        Me.rbNoHold.Size = New System.Drawing.Size(126, 17)
        Me.rbNoHold.TabIndex = 3
        Me.rbNoHold.Text = "No Holding Grade"
        Me.rbNoHold.UseVisualStyleBackColor = True
        '
        'lblProxy
        '
        Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProxy.Location = New System.Drawing.Point(18, 9)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(249, 508)
        Me.lblProxy.TabIndex = 23
        Me.lblProxy.Text = "Pipe Select Proxy"
        '
        'lstPipe
        '
        Me.lstPipe.FormattingEnabled = True
        Me.lstPipe.Location = New System.Drawing.Point(293, 39)
        Me.lstPipe.Name = "lstPipe"
        Me.lstPipe.Size = New System.Drawing.Size(265, 381)
        Me.lstPipe.TabIndex = 25
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(333, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 15)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Selected Pipe Run(s)"
        '
        'lblError
        '
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(273, 425)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(120, 85)
        Me.lblError.TabIndex = 27
        Me.lblError.Text = "The pipes you selected do not create a single continuous pipe run."
        '
        'cmdRename
        '
        Me.cmdRename.Location = New System.Drawing.Point(399, 425)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.Size = New System.Drawing.Size(158, 25)
        Me.cmdRename.TabIndex = 28
        Me.cmdRename.Text = "Rename Selected Pipes "
        Me.cmdRename.UseVisualStyleBackColor = True
        '
        'cmdSaveSelection
        '
        Me.cmdSaveSelection.Location = New System.Drawing.Point(399, 454)
        Me.cmdSaveSelection.Name = "cmdSaveSelection"
        Me.cmdSaveSelection.Size = New System.Drawing.Size(156, 25)
        Me.cmdSaveSelection.TabIndex = 29
        Me.cmdSaveSelection.Text = "Save Selection"
        Me.cmdSaveSelection.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(399, 485)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(156, 25)
        Me.cmdLoad.TabIndex = 30
        Me.cmdLoad.Text = "Load Selection"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'frmPipeEdit4SelectRun
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(573, 580)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdSaveSelection)
        Me.Controls.Add(Me.cmdRename)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstPipe)
        Me.Controls.Add(Me.lblProxy)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Name = "frmPipeEdit4SelectRun"
        Me.Text = "Select a Pipe Run"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbAdjustEnd As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdjustStart As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboHowToChangeSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboResizeOtherPipes As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rbMatchObvert As System.Windows.Forms.RadioButton
    Friend WithEvents rbMatchInvert As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rbDownStream As System.Windows.Forms.RadioButton
    Friend WithEvents rbUpStream As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoHold As System.Windows.Forms.RadioButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents lblProxy As System.Windows.Forms.Label
    Friend WithEvents lstPipe As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents cmdRename As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSelection As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
End Class
