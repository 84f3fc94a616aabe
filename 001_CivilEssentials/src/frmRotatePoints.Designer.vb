<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRotatePoints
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboMethod = New System.Windows.Forms.ComboBox()
        Me.lblStep2Help = New System.Windows.Forms.Label()
        Me.lblRotateAdditional = New System.Windows.Forms.Label()
        Me.txtRotateAdditional = New System.Windows.Forms.TextBox()
        Me.lblRotate = New System.Windows.Forms.Label()
        Me.lbldegrees = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboLabelStyle = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Step 1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "I want to:"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Pick a Single Point", "Pick Several Points"})
        Me.ComboBox1.Location = New System.Drawing.Point(86, 28)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(173, 21)
        Me.ComboBox1.TabIndex = 2
        Me.ComboBox1.Text = "Pick a Single Point"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Step 2"
        '
        'cboMethod
        '
        Me.cboMethod.FormattingEnabled = True
        Me.cboMethod.Items.AddRange(New Object() {"Align the point(s) with an entity", "Match the rotation of another point", "Adjust the rotation by a specfic amount", "Be prompted for every point to set the rotation"})
        Me.cboMethod.Location = New System.Drawing.Point(84, 67)
        Me.cboMethod.Name = "cboMethod"
        Me.cboMethod.Size = New System.Drawing.Size(175, 21)
        Me.cboMethod.TabIndex = 4
        Me.cboMethod.Text = "Align the point(s) with an entity"
        '
        'lblStep2Help
        '
        Me.lblStep2Help.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStep2Help.Location = New System.Drawing.Point(280, 28)
        Me.lblStep2Help.Name = "lblStep2Help"
        Me.lblStep2Help.Size = New System.Drawing.Size(187, 146)
        Me.lblStep2Help.TabIndex = 5
        Me.lblStep2Help.Text = "Label4"
        '
        'lblRotateAdditional
        '
        Me.lblRotateAdditional.AutoSize = True
        Me.lblRotateAdditional.Location = New System.Drawing.Point(87, 97)
        Me.lblRotateAdditional.Name = "lblRotateAdditional"
        Me.lblRotateAdditional.Size = New System.Drawing.Size(151, 13)
        Me.lblRotateAdditional.TabIndex = 6
        Me.lblRotateAdditional.Text = "And then Rotate an additional:"
        Me.lblRotateAdditional.Visible = False
        '
        'txtRotateAdditional
        '
        Me.txtRotateAdditional.Location = New System.Drawing.Point(92, 116)
        Me.txtRotateAdditional.Name = "txtRotateAdditional"
        Me.txtRotateAdditional.Size = New System.Drawing.Size(51, 20)
        Me.txtRotateAdditional.TabIndex = 7
        Me.txtRotateAdditional.Text = "0"
        '
        'lblRotate
        '
        Me.lblRotate.AutoSize = True
        Me.lblRotate.Location = New System.Drawing.Point(89, 97)
        Me.lblRotate.Name = "lblRotate"
        Me.lblRotate.Size = New System.Drawing.Size(94, 13)
        Me.lblRotate.TabIndex = 8
        Me.lblRotate.Text = "Rotate Each Point"
        Me.lblRotate.Visible = False
        '
        'lbldegrees
        '
        Me.lbldegrees.AutoSize = True
        Me.lbldegrees.Location = New System.Drawing.Point(155, 116)
        Me.lbldegrees.Name = "lbldegrees"
        Me.lbldegrees.Size = New System.Drawing.Size(45, 13)
        Me.lbldegrees.TabIndex = 9
        Me.lbldegrees.Text = "degrees"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 220)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Step 4"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(83, 220)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 31)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Go back to step 1 and see if there is more to do"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(115, 279)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(70, 40)
        Me.cmdOk.TabIndex = 12
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(217, 280)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 38)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(314, 279)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(76, 38)
        Me.cmdHelp.TabIndex = 14
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(29, 153)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Step 3"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(87, 152)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(184, 17)
        Me.CheckBox1.TabIndex = 16
        Me.CheckBox1.Text = "(Optional) Change the Label Style"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(87, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "New Label Style"
        '
        'cboLabelStyle
        '
        Me.cboLabelStyle.Enabled = False
        Me.cboLabelStyle.FormattingEnabled = True
        Me.cboLabelStyle.Location = New System.Drawing.Point(179, 177)
        Me.cboLabelStyle.Name = "cboLabelStyle"
        Me.cboLabelStyle.Size = New System.Drawing.Size(120, 21)
        Me.cboLabelStyle.TabIndex = 18
        '
        'frmRotatePoints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 329)
        Me.Controls.Add(Me.cboLabelStyle)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbldegrees)
        Me.Controls.Add(Me.lblRotate)
        Me.Controls.Add(Me.txtRotateAdditional)
        Me.Controls.Add(Me.lblRotateAdditional)
        Me.Controls.Add(Me.lblStep2Help)
        Me.Controls.Add(Me.cboMethod)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmRotatePoints"
        Me.Text = "frmRotatePoints"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cboMethod As ComboBox
    Friend WithEvents lblStep2Help As Label
    Friend WithEvents lblRotateAdditional As Label
    Friend WithEvents txtRotateAdditional As TextBox
    Friend WithEvents lblRotate As Label
    Friend WithEvents lbldegrees As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cboLabelStyle As ComboBox
End Class
