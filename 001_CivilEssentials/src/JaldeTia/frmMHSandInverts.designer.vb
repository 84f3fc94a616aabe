Imports CivilEssentials
Namespace Global.JaldeTia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMHSandInverts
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.chkPipes = New System.Windows.Forms.CheckBox()
        Me.chkExportManholes = New System.Windows.Forms.CheckBox()
        Me.rbRim = New System.Windows.Forms.RadioButton()
        Me.rbSump = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbOutsideWall = New System.Windows.Forms.RadioButton()
        Me.rbInsideWall = New System.Windows.Forms.RadioButton()
        Me.rbCenter = New System.Windows.Forms.RadioButton()
        Me.lstNetworks = New System.Windows.Forms.ListBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Pipe Network(s)"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(186, 267)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(92, 32)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(43, 267)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(92, 32)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'chkPipes
        '
        Me.chkPipes.AutoSize = True
        Me.chkPipes.Checked = True
        Me.chkPipes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPipes.Location = New System.Drawing.Point(6, 0)
        Me.chkPipes.Name = "chkPipes"
        Me.chkPipes.Size = New System.Drawing.Size(106, 17)
        Me.chkPipes.TabIndex = 2
        Me.chkPipes.Text = "Export Pipe Data"
        Me.chkPipes.UseVisualStyleBackColor = True
        '
        'chkExportManholes
        '
        Me.chkExportManholes.AutoSize = True
        Me.chkExportManholes.Checked = True
        Me.chkExportManholes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportManholes.Location = New System.Drawing.Point(6, 0)
        Me.chkExportManholes.Name = "chkExportManholes"
        Me.chkExportManholes.Size = New System.Drawing.Size(105, 17)
        Me.chkExportManholes.TabIndex = 3
        Me.chkExportManholes.Text = "Export Manholes"
        Me.chkExportManholes.UseVisualStyleBackColor = True
        '
        'rbRim
        '
        Me.rbRim.AutoSize = True
        Me.rbRim.Checked = True
        Me.rbRim.Location = New System.Drawing.Point(32, 23)
        Me.rbRim.Name = "rbRim"
        Me.rbRim.Size = New System.Drawing.Size(43, 17)
        Me.rbRim.TabIndex = 4
        Me.rbRim.TabStop = True
        Me.rbRim.Text = "Rim"
        Me.rbRim.UseVisualStyleBackColor = True
        '
        'rbSump
        '
        Me.rbSump.AutoSize = True
        Me.rbSump.Location = New System.Drawing.Point(32, 46)
        Me.rbSump.Name = "rbSump"
        Me.rbSump.Size = New System.Drawing.Size(52, 17)
        Me.rbSump.TabIndex = 5
        Me.rbSump.TabStop = True
        Me.rbSump.Text = "Sump"
        Me.rbSump.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 130)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Which Information To Export?"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbSump)
        Me.GroupBox3.Controls.Add(Me.chkExportManholes)
        Me.GroupBox3.Controls.Add(Me.rbRim)
        Me.GroupBox3.Location = New System.Drawing.Point(148, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(135, 100)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbOutsideWall)
        Me.GroupBox2.Controls.Add(Me.chkPipes)
        Me.GroupBox2.Controls.Add(Me.rbInsideWall)
        Me.GroupBox2.Controls.Add(Me.rbCenter)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(135, 100)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        '
        'rbOutsideWall
        '
        Me.rbOutsideWall.AutoSize = True
        Me.rbOutsideWall.Location = New System.Drawing.Point(28, 69)
        Me.rbOutsideWall.Name = "rbOutsideWall"
        Me.rbOutsideWall.Size = New System.Drawing.Size(89, 17)
        Me.rbOutsideWall.TabIndex = 8
        Me.rbOutsideWall.TabStop = True
        Me.rbOutsideWall.Text = "Outside Edge"
        Me.rbOutsideWall.UseVisualStyleBackColor = True
        '
        'rbInsideWall
        '
        Me.rbInsideWall.AutoSize = True
        Me.rbInsideWall.Location = New System.Drawing.Point(28, 46)
        Me.rbInsideWall.Name = "rbInsideWall"
        Me.rbInsideWall.Size = New System.Drawing.Size(81, 17)
        Me.rbInsideWall.TabIndex = 7
        Me.rbInsideWall.TabStop = True
        Me.rbInsideWall.Text = "Inside Edge"
        Me.rbInsideWall.UseVisualStyleBackColor = True
        '
        'rbCenter
        '
        Me.rbCenter.AutoSize = True
        Me.rbCenter.Checked = True
        Me.rbCenter.Location = New System.Drawing.Point(28, 23)
        Me.rbCenter.Name = "rbCenter"
        Me.rbCenter.Size = New System.Drawing.Size(56, 17)
        Me.rbCenter.TabIndex = 6
        Me.rbCenter.TabStop = True
        Me.rbCenter.Text = "Center"
        Me.rbCenter.UseVisualStyleBackColor = True
        '
        'lstNetworks
        '
        Me.lstNetworks.FormattingEnabled = True
        Me.lstNetworks.Location = New System.Drawing.Point(24, 23)
        Me.lstNetworks.Name = "lstNetworks"
        Me.lstNetworks.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstNetworks.Size = New System.Drawing.Size(295, 95)
        Me.lstNetworks.TabIndex = 0
        '
        'frmMHSandInverts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 318)
        Me.Controls.Add(Me.lstNetworks)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmMHSandInverts"
        Me.Text = "Manholes and Inverts"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents chkPipes As CheckBox
    Friend WithEvents chkExportManholes As CheckBox
    Friend WithEvents rbRim As RadioButton
    Friend WithEvents rbSump As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lstNetworks As ListBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents rbOutsideWall As RadioButton
    Friend WithEvents rbInsideWall As RadioButton
    Friend WithEvents rbCenter As RadioButton
End Class
End Namespace
