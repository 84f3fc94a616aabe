<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFromDesc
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
        Me.lblJoinCodesFile = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.cmdFile = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbFeatureLine = New System.Windows.Forms.RadioButton()
        Me.rb3dPline = New System.Windows.Forms.RadioButton()
        Me.rb2dPline = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.txtPtNo = New System.Windows.Forms.TextBox()
        Me.rbPointGroup = New System.Windows.Forms.RadioButton()
        Me.chkSelect = New System.Windows.Forms.RadioButton()
        Me.chksortPtNo = New System.Windows.Forms.RadioButton()
        Me.rbUseAll = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblJoinCodesFile
        '
        Me.lblJoinCodesFile.AutoSize = True
        Me.lblJoinCodesFile.Location = New System.Drawing.Point(3, 26)
        Me.lblJoinCodesFile.Name = "lblJoinCodesFile"
        Me.lblJoinCodesFile.Size = New System.Drawing.Size(104, 17)
        Me.lblJoinCodesFile.TabIndex = 0
        Me.lblJoinCodesFile.Text = "Join Codes File"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(126, 23)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(254, 22)
        Me.txtFile.TabIndex = 1
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(386, 22)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(108, 25)
        Me.cmdFile.TabIndex = 2
        Me.cmdFile.Text = "Browse"
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblJoinCodesFile)
        Me.GroupBox1.Controls.Add(Me.txtFile)
        Me.GroupBox1.Controls.Add(Me.cmdFile)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(500, 54)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbFeatureLine)
        Me.GroupBox2.Controls.Add(Me.rb3dPline)
        Me.GroupBox2.Controls.Add(Me.rb2dPline)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 72)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(500, 110)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "What to make?"
        '
        'rbFeatureLine
        '
        Me.rbFeatureLine.AutoSize = True
        Me.rbFeatureLine.Location = New System.Drawing.Point(15, 80)
        Me.rbFeatureLine.Name = "rbFeatureLine"
        Me.rbFeatureLine.Size = New System.Drawing.Size(105, 21)
        Me.rbFeatureLine.TabIndex = 2
        Me.rbFeatureLine.Text = "FeatureLine"
        Me.rbFeatureLine.UseVisualStyleBackColor = True
        '
        'rb3dPline
        '
        Me.rb3dPline.AutoSize = True
        Me.rb3dPline.Checked = True
        Me.rb3dPline.Location = New System.Drawing.Point(15, 53)
        Me.rb3dPline.Name = "rb3dPline"
        Me.rb3dPline.Size = New System.Drawing.Size(80, 21)
        Me.rb3dPline.TabIndex = 1
        Me.rb3dPline.TabStop = True
        Me.rb3dPline.Text = "3d Pline"
        Me.rb3dPline.UseVisualStyleBackColor = True
        '
        'rb2dPline
        '
        Me.rb2dPline.AutoSize = True
        Me.rb2dPline.Location = New System.Drawing.Point(15, 26)
        Me.rb2dPline.Name = "rb2dPline"
        Me.rb2dPline.Size = New System.Drawing.Size(80, 21)
        Me.rb2dPline.TabIndex = 0
        Me.rb2dPline.Text = "2d Pline"
        Me.rb2dPline.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.ListBox1)
        Me.GroupBox3.Controls.Add(Me.txtPtNo)
        Me.GroupBox3.Controls.Add(Me.rbPointGroup)
        Me.GroupBox3.Controls.Add(Me.chkSelect)
        Me.GroupBox3.Controls.Add(Me.chksortPtNo)
        Me.GroupBox3.Controls.Add(Me.rbUseAll)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 188)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(500, 228)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Which Points to Use:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(117, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Which Point Groups"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(276, 119)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(217, 100)
        Me.ListBox1.TabIndex = 5
        '
        'txtPtNo
        '
        Me.txtPtNo.Location = New System.Drawing.Point(271, 58)
        Me.txtPtNo.Name = "txtPtNo"
        Me.txtPtNo.Size = New System.Drawing.Size(223, 22)
        Me.txtPtNo.TabIndex = 4
        '
        'rbPointGroup
        '
        Me.rbPointGroup.AutoSize = True
        Me.rbPointGroup.Location = New System.Drawing.Point(15, 113)
        Me.rbPointGroup.Name = "rbPointGroup"
        Me.rbPointGroup.Size = New System.Drawing.Size(240, 21)
        Me.rbPointGroup.TabIndex = 3
        Me.rbPointGroup.Text = "Select Points from Point Group(s)"
        Me.rbPointGroup.UseVisualStyleBackColor = True
        '
        'chkSelect
        '
        Me.chkSelect.AutoSize = True
        Me.chkSelect.Location = New System.Drawing.Point(15, 86)
        Me.chkSelect.Name = "chkSelect"
        Me.chkSelect.Size = New System.Drawing.Size(159, 21)
        Me.chkSelect.TabIndex = 2
        Me.chkSelect.Text = "Select From Drawing"
        Me.chkSelect.UseVisualStyleBackColor = True
        '
        'chksortPtNo
        '
        Me.chksortPtNo.AutoSize = True
        Me.chksortPtNo.Location = New System.Drawing.Point(15, 59)
        Me.chksortPtNo.Name = "chksortPtNo"
        Me.chksortPtNo.Size = New System.Drawing.Size(236, 21)
        Me.chksortPtNo.TabIndex = 1
        Me.chksortPtNo.Text = "Select By / Sort By Point Number"
        Me.chksortPtNo.UseVisualStyleBackColor = True
        '
        'rbUseAll
        '
        Me.rbUseAll.AutoSize = True
        Me.rbUseAll.Checked = True
        Me.rbUseAll.Location = New System.Drawing.Point(15, 32)
        Me.rbUseAll.Name = "rbUseAll"
        Me.rbUseAll.Size = New System.Drawing.Size(239, 21)
        Me.rbUseAll.TabIndex = 0
        Me.rbUseAll.TabStop = True
        Me.rbUseAll.Text = "Use All Points in Numerical Order"
        Me.rbUseAll.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(18, 436)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(110, 30)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(207, 436)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 30)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(396, 436)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(110, 30)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmFromDesc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 483)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFromDesc"
        Me.Text = "Create Breakline from Descriptors "
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblJoinCodesFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFeatureLine As System.Windows.Forms.RadioButton
    Friend WithEvents rb3dPline As System.Windows.Forms.RadioButton
    Friend WithEvents rb2dPline As System.Windows.Forms.RadioButton
    Friend WithEvents chksortPtNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbUseAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtPtNo As System.Windows.Forms.TextBox
    Friend WithEvents rbPointGroup As System.Windows.Forms.RadioButton
    Friend WithEvents chkSelect As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
