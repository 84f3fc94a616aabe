<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAskStormAndSanitaryNetwork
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
        Me.components = New System.ComponentModel.Container()
        Me.txtSanitaryBand = New System.Windows.Forms.TextBox()
        Me.txtStormBand = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstAllNetworks = New System.Windows.Forms.ListBox()
        Me.lstStorm = New System.Windows.Forms.ListBox()
        Me.lstSanitary = New System.Windows.Forms.ListBox()
        Me.cmdAddToStorm = New System.Windows.Forms.Button()
        Me.cmdRemoveFromStorm = New System.Windows.Forms.Button()
        Me.cmdRemoveFromSanitary = New System.Windows.Forms.Button()
        Me.cmdAddToSanitary = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSanitaryName = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtStormName = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtType3Name = New System.Windows.Forms.TextBox()
        Me.cmdRemoveFromType3 = New System.Windows.Forms.Button()
        Me.txtType3Band = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstType3 = New System.Windows.Forms.ListBox()
        Me.cmdAddToType3 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtType4Name = New System.Windows.Forms.TextBox()
        Me.cmdRemoveFromType4 = New System.Windows.Forms.Button()
        Me.txtType4Band = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lstType4 = New System.Windows.Forms.ListBox()
        Me.cmdAddToType4 = New System.Windows.Forms.Button()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSanitaryBand
        '
        Me.txtSanitaryBand.Location = New System.Drawing.Point(291, 92)
        Me.txtSanitaryBand.Name = "txtSanitaryBand"
        Me.txtSanitaryBand.Size = New System.Drawing.Size(37, 20)
        Me.txtSanitaryBand.TabIndex = 2
        Me.txtSanitaryBand.Text = "2"
        '
        'txtStormBand
        '
        Me.txtStormBand.Location = New System.Drawing.Point(294, 88)
        Me.txtStormBand.Name = "txtStormBand"
        Me.txtStormBand.Size = New System.Drawing.Size(34, 20)
        Me.txtStormBand.TabIndex = 5
        Me.txtStormBand.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(162, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Distance Offset for Band"
        '
        'cmOk
        '
        Me.cmOk.Location = New System.Drawing.Point(101, 551)
        Me.cmOk.Name = "cmOk"
        Me.cmOk.Size = New System.Drawing.Size(78, 38)
        Me.cmOk.TabIndex = 8
        Me.cmOk.Text = "Ok"
        Me.cmOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(196, 551)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 38)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lstAllNetworks
        '
        Me.lstAllNetworks.FormattingEnabled = True
        Me.lstAllNetworks.Location = New System.Drawing.Point(16, 11)
        Me.lstAllNetworks.Name = "lstAllNetworks"
        Me.lstAllNetworks.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstAllNetworks.Size = New System.Drawing.Size(136, 459)
        Me.lstAllNetworks.Sorted = True
        Me.lstAllNetworks.TabIndex = 10
        '
        'lstStorm
        '
        Me.lstStorm.FormattingEnabled = True
        Me.lstStorm.Location = New System.Drawing.Point(165, 32)
        Me.lstStorm.Name = "lstStorm"
        Me.lstStorm.Size = New System.Drawing.Size(163, 56)
        Me.lstStorm.Sorted = True
        Me.lstStorm.TabIndex = 11
        '
        'lstSanitary
        '
        Me.lstSanitary.FormattingEnabled = True
        Me.lstSanitary.Location = New System.Drawing.Point(165, 34)
        Me.lstSanitary.Name = "lstSanitary"
        Me.lstSanitary.Size = New System.Drawing.Size(163, 56)
        Me.lstSanitary.Sorted = True
        Me.lstSanitary.TabIndex = 12
        '
        'cmdAddToStorm
        '
        Me.cmdAddToStorm.Location = New System.Drawing.Point(13, 16)
        Me.cmdAddToStorm.Name = "cmdAddToStorm"
        Me.cmdAddToStorm.Size = New System.Drawing.Size(131, 33)
        Me.cmdAddToStorm.TabIndex = 13
        Me.cmdAddToStorm.Text = ">> Add To  >>"
        Me.cmdAddToStorm.UseVisualStyleBackColor = True
        '
        'cmdRemoveFromStorm
        '
        Me.cmdRemoveFromStorm.Location = New System.Drawing.Point(13, 55)
        Me.cmdRemoveFromStorm.Name = "cmdRemoveFromStorm"
        Me.cmdRemoveFromStorm.Size = New System.Drawing.Size(131, 33)
        Me.cmdRemoveFromStorm.TabIndex = 14
        Me.cmdRemoveFromStorm.Text = "<< Remove <<"
        Me.cmdRemoveFromStorm.UseVisualStyleBackColor = True
        '
        'cmdRemoveFromSanitary
        '
        Me.cmdRemoveFromSanitary.Location = New System.Drawing.Point(13, 55)
        Me.cmdRemoveFromSanitary.Name = "cmdRemoveFromSanitary"
        Me.cmdRemoveFromSanitary.Size = New System.Drawing.Size(131, 33)
        Me.cmdRemoveFromSanitary.TabIndex = 16
        Me.cmdRemoveFromSanitary.Text = "<< Remove <<"
        Me.cmdRemoveFromSanitary.UseVisualStyleBackColor = True
        '
        'cmdAddToSanitary
        '
        Me.cmdAddToSanitary.Location = New System.Drawing.Point(13, 16)
        Me.cmdAddToSanitary.Name = "cmdAddToSanitary"
        Me.cmdAddToSanitary.Size = New System.Drawing.Size(131, 33)
        Me.cmdAddToSanitary.TabIndex = 15
        Me.cmdAddToSanitary.Text = ">> Add To  >>"
        Me.cmdAddToSanitary.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(162, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Name"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(162, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Name"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(293, 551)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(78, 38)
        Me.cmdHelp.TabIndex = 19
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(162, 95)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(123, 13)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Distance Offset for Band"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.txtSanitaryName)
        Me.GroupBox1.Controls.Add(Me.lstSanitary)
        Me.GroupBox1.Controls.Add(Me.txtSanitaryBand)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cmdAddToSanitary)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cmdRemoveFromSanitary)
        Me.GroupBox1.Location = New System.Drawing.Point(174, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(341, 124)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Grouping #1"
        '
        'txtSanitaryName
        '
        Me.txtSanitaryName.Location = New System.Drawing.Point(210, 11)
        Me.txtSanitaryName.Name = "txtSanitaryName"
        Me.txtSanitaryName.Size = New System.Drawing.Size(118, 20)
        Me.txtSanitaryName.TabIndex = 21
        Me.txtSanitaryName.Text = "SAN"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtStormName)
        Me.GroupBox2.Controls.Add(Me.cmdRemoveFromStorm)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtStormBand)
        Me.GroupBox2.Controls.Add(Me.lstStorm)
        Me.GroupBox2.Controls.Add(Me.cmdAddToStorm)
        Me.GroupBox2.Location = New System.Drawing.Point(174, 141)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(344, 124)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Grouping #2"
        '
        'txtStormName
        '
        Me.txtStormName.Location = New System.Drawing.Point(210, 11)
        Me.txtStormName.Name = "txtStormName"
        Me.txtStormName.Size = New System.Drawing.Size(118, 20)
        Me.txtStormName.TabIndex = 22
        Me.txtStormName.Text = "STM"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtType3Name)
        Me.GroupBox3.Controls.Add(Me.cmdRemoveFromType3)
        Me.GroupBox3.Controls.Add(Me.txtType3Band)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.lstType3)
        Me.GroupBox3.Controls.Add(Me.cmdAddToType3)
        Me.GroupBox3.Location = New System.Drawing.Point(174, 271)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(344, 124)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Grouping #3"
        '
        'txtType3Name
        '
        Me.txtType3Name.Location = New System.Drawing.Point(210, 11)
        Me.txtType3Name.Name = "txtType3Name"
        Me.txtType3Name.Size = New System.Drawing.Size(118, 20)
        Me.txtType3Name.TabIndex = 23
        Me.txtType3Name.Text = "CWC"
        '
        'cmdRemoveFromType3
        '
        Me.cmdRemoveFromType3.Location = New System.Drawing.Point(13, 55)
        Me.cmdRemoveFromType3.Name = "cmdRemoveFromType3"
        Me.cmdRemoveFromType3.Size = New System.Drawing.Size(131, 33)
        Me.cmdRemoveFromType3.TabIndex = 14
        Me.cmdRemoveFromType3.Text = "<< Remove <<"
        Me.cmdRemoveFromType3.UseVisualStyleBackColor = True
        '
        'txtType3Band
        '
        Me.txtType3Band.Location = New System.Drawing.Point(291, 89)
        Me.txtType3Band.Name = "txtType3Band"
        Me.txtType3Band.Size = New System.Drawing.Size(37, 20)
        Me.txtType3Band.TabIndex = 2
        Me.txtType3Band.Text = "3"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(162, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(162, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(123, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Distance Offset for Band"
        '
        'lstType3
        '
        Me.lstType3.FormattingEnabled = True
        Me.lstType3.Location = New System.Drawing.Point(165, 32)
        Me.lstType3.Name = "lstType3"
        Me.lstType3.Size = New System.Drawing.Size(163, 56)
        Me.lstType3.Sorted = True
        Me.lstType3.TabIndex = 11
        '
        'cmdAddToType3
        '
        Me.cmdAddToType3.Location = New System.Drawing.Point(13, 16)
        Me.cmdAddToType3.Name = "cmdAddToType3"
        Me.cmdAddToType3.Size = New System.Drawing.Size(131, 33)
        Me.cmdAddToType3.TabIndex = 13
        Me.cmdAddToType3.Text = ">> Add To >>"
        Me.cmdAddToType3.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtType4Name)
        Me.GroupBox4.Controls.Add(Me.cmdRemoveFromType4)
        Me.GroupBox4.Controls.Add(Me.txtType4Band)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lstType4)
        Me.GroupBox4.Controls.Add(Me.cmdAddToType4)
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(174, 405)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(344, 124)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Grouping #4"
        '
        'txtType4Name
        '
        Me.txtType4Name.Location = New System.Drawing.Point(210, 11)
        Me.txtType4Name.Name = "txtType4Name"
        Me.txtType4Name.Size = New System.Drawing.Size(118, 20)
        Me.txtType4Name.TabIndex = 23
        Me.txtType4Name.Text = "WTR"
        '
        'cmdRemoveFromType4
        '
        Me.cmdRemoveFromType4.Location = New System.Drawing.Point(13, 55)
        Me.cmdRemoveFromType4.Name = "cmdRemoveFromType4"
        Me.cmdRemoveFromType4.Size = New System.Drawing.Size(131, 33)
        Me.cmdRemoveFromType4.TabIndex = 14
        Me.cmdRemoveFromType4.Text = "<< Remove <<"
        Me.cmdRemoveFromType4.UseVisualStyleBackColor = True
        '
        'txtType4Band
        '
        Me.txtType4Band.Location = New System.Drawing.Point(291, 89)
        Me.txtType4Band.Name = "txtType4Band"
        Me.txtType4Band.Size = New System.Drawing.Size(37, 20)
        Me.txtType4Band.TabIndex = 2
        Me.txtType4Band.Text = "4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(162, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Name"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(162, 91)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Distance Offset for Band"
        '
        'lstType4
        '
        Me.lstType4.FormattingEnabled = True
        Me.lstType4.Location = New System.Drawing.Point(165, 32)
        Me.lstType4.Name = "lstType4"
        Me.lstType4.Size = New System.Drawing.Size(163, 56)
        Me.lstType4.Sorted = True
        Me.lstType4.TabIndex = 11
        '
        'cmdAddToType4
        '
        Me.cmdAddToType4.Location = New System.Drawing.Point(13, 16)
        Me.cmdAddToType4.Name = "cmdAddToType4"
        Me.cmdAddToType4.Size = New System.Drawing.Size(131, 33)
        Me.cmdAddToType4.TabIndex = 13
        Me.cmdAddToType4.Text = ">> Add To >>"
        Me.cmdAddToType4.UseVisualStyleBackColor = True
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(36, 477)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(98, 52)
        Me.cmdReset.TabIndex = 25
        Me.cmdReset.Text = "Reset and Clear All Groups"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'frmAskStormAndSanitaryNetwork
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 610)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lstAllNetworks)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "frmAskStormAndSanitaryNetwork"
        Me.Text = "Pick Storm and Sanitary Network"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtSanitaryBand As System.Windows.Forms.TextBox
    Friend WithEvents txtStormBand As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstStorm As System.Windows.Forms.ListBox
    Friend WithEvents lstSanitary As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddToStorm As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveFromStorm As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveFromSanitary As System.Windows.Forms.Button
    Friend WithEvents cmdAddToSanitary As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lstAllNetworks As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRemoveFromType3 As System.Windows.Forms.Button
    Friend WithEvents txtType3Band As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstType3 As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddToType3 As System.Windows.Forms.Button
    Friend WithEvents txtSanitaryName As System.Windows.Forms.TextBox
    Friend WithEvents txtStormName As System.Windows.Forms.TextBox
    Friend WithEvents txtType3Name As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtType4Name As System.Windows.Forms.TextBox
    Friend WithEvents cmdRemoveFromType4 As System.Windows.Forms.Button
    Friend WithEvents txtType4Band As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lstType4 As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddToType4 As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
