<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddProf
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
        Me.chkImpAln = New System.Windows.Forms.CheckBox()
        Me.txtAlnName = New System.Windows.Forms.TextBox()
        Me.txtAlnDesc = New System.Windows.Forms.TextBox()
        Me.cboAln = New System.Windows.Forms.ComboBox()
        Me.txtAlnSta = New System.Windows.Forms.TextBox()
        Me.rbProfCenter = New System.Windows.Forms.RadioButton()
        Me.rbProfRight = New System.Windows.Forms.RadioButton()
        Me.rbProfLeft = New System.Windows.Forms.RadioButton()
        Me.chkImpProf = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkImpAln
        '
        Me.chkImpAln.AutoSize = True
        Me.chkImpAln.Location = New System.Drawing.Point(12, 13)
        Me.chkImpAln.Name = "chkImpAln"
        Me.chkImpAln.Size = New System.Drawing.Size(106, 17)
        Me.chkImpAln.TabIndex = 0
        Me.chkImpAln.Text = "Create Alignment"
        Me.chkImpAln.UseVisualStyleBackColor = True
        '
        'txtAlnName
        '
        Me.txtAlnName.Location = New System.Drawing.Point(80, 48)
        Me.txtAlnName.Name = "txtAlnName"
        Me.txtAlnName.Size = New System.Drawing.Size(151, 20)
        Me.txtAlnName.TabIndex = 1
        '
        'txtAlnDesc
        '
        Me.txtAlnDesc.Location = New System.Drawing.Point(80, 76)
        Me.txtAlnDesc.Name = "txtAlnDesc"
        Me.txtAlnDesc.Size = New System.Drawing.Size(151, 20)
        Me.txtAlnDesc.TabIndex = 2
        '
        'cboAln
        '
        Me.cboAln.FormattingEnabled = True
        Me.cboAln.Location = New System.Drawing.Point(80, 19)
        Me.cboAln.Name = "cboAln"
        Me.cboAln.Size = New System.Drawing.Size(151, 21)
        Me.cboAln.TabIndex = 3
        '
        'txtAlnSta
        '
        Me.txtAlnSta.Location = New System.Drawing.Point(80, 104)
        Me.txtAlnSta.Name = "txtAlnSta"
        Me.txtAlnSta.Size = New System.Drawing.Size(73, 20)
        Me.txtAlnSta.TabIndex = 4
        '
        'rbProfCenter
        '
        Me.rbProfCenter.AutoSize = True
        Me.rbProfCenter.Checked = True
        Me.rbProfCenter.Location = New System.Drawing.Point(80, 15)
        Me.rbProfCenter.Name = "rbProfCenter"
        Me.rbProfCenter.Size = New System.Drawing.Size(56, 17)
        Me.rbProfCenter.TabIndex = 5
        Me.rbProfCenter.TabStop = True
        Me.rbProfCenter.Text = "Center"
        Me.rbProfCenter.UseVisualStyleBackColor = True
        '
        'rbProfRight
        '
        Me.rbProfRight.AutoSize = True
        Me.rbProfRight.Location = New System.Drawing.Point(80, 50)
        Me.rbProfRight.Name = "rbProfRight"
        Me.rbProfRight.Size = New System.Drawing.Size(50, 17)
        Me.rbProfRight.TabIndex = 6
        Me.rbProfRight.Text = "Right"
        Me.rbProfRight.UseVisualStyleBackColor = True
        '
        'rbProfLeft
        '
        Me.rbProfLeft.AutoSize = True
        Me.rbProfLeft.Location = New System.Drawing.Point(80, 31)
        Me.rbProfLeft.Name = "rbProfLeft"
        Me.rbProfLeft.Size = New System.Drawing.Size(43, 17)
        Me.rbProfLeft.TabIndex = 7
        Me.rbProfLeft.Text = "Left"
        Me.rbProfLeft.UseVisualStyleBackColor = True
        '
        'chkImpProf
        '
        Me.chkImpProf.AutoSize = True
        Me.chkImpProf.Location = New System.Drawing.Point(12, 259)
        Me.chkImpProf.Name = "chkImpProf"
        Me.chkImpProf.Size = New System.Drawing.Size(87, 17)
        Me.chkImpProf.TabIndex = 8
        Me.chkImpProf.Text = "Import Profile"
        Me.chkImpProf.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(111, 292)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(53, 22)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(25, 292)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(53, 22)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Current"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Alignment"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Description"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Start"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(190, 292)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(53, 22)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboAln)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtAlnDesc)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtAlnName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtAlnSta)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(258, 134)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbProfLeft)
        Me.GroupBox2.Controls.Add(Me.rbProfCenter)
        Me.GroupBox2.Controls.Add(Me.rbProfRight)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(258, 77)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Profile Option"
        '
        'frmAddProf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 332)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkImpProf)
        Me.Controls.Add(Me.chkImpAln)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmAddProf"
        Me.Text = "Add Profile"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkImpAln As System.Windows.Forms.CheckBox
    Friend WithEvents txtAlnName As System.Windows.Forms.TextBox
    Friend WithEvents txtAlnDesc As System.Windows.Forms.TextBox
    Friend WithEvents cboAln As System.Windows.Forms.ComboBox
    Friend WithEvents txtAlnSta As System.Windows.Forms.TextBox
    Friend WithEvents rbProfCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbProfRight As System.Windows.Forms.RadioButton
    Friend WithEvents rbProfLeft As System.Windows.Forms.RadioButton
    Friend WithEvents chkImpProf As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
