<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAsbuilt3d
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblSettingsFile = New System.Windows.Forms.Label()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cbopointGroup = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkCreatePregrade = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboFirstSurface = New System.Windows.Forms.ComboBox()
        Me.txtCutDesc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFillDesc = New System.Windows.Forms.TextBox()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.lblSettingsFile)
        Me.GroupBox2.Controls.Add(Me.cmdLoad)
        Me.GroupBox2.Location = New System.Drawing.Point(29, 162)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(304, 59)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 15)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(67, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Settings File:"
        '
        'lblSettingsFile
        '
        Me.lblSettingsFile.AutoSize = True
        Me.lblSettingsFile.Location = New System.Drawing.Point(74, 15)
        Me.lblSettingsFile.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSettingsFile.Name = "lblSettingsFile"
        Me.lblSettingsFile.Size = New System.Drawing.Size(0, 13)
        Me.lblSettingsFile.TabIndex = 2
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(77, 35)
        Me.cmdLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(90, 20)
        Me.cmdLoad.TabIndex = 0
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(258, 244)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 24)
        Me.cmdHelp.TabIndex = 21
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(152, 244)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cbopointGroup
        '
        Me.cbopointGroup.FormattingEnabled = True
        Me.cbopointGroup.Location = New System.Drawing.Point(130, 57)
        Me.cbopointGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.cbopointGroup.Name = "cbopointGroup"
        Me.cbopointGroup.Size = New System.Drawing.Size(203, 21)
        Me.cbopointGroup.TabIndex = 23
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(50, 244)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 60)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Point Group "
        '
        'chkCreatePregrade
        '
        Me.chkCreatePregrade.AutoSize = True
        Me.chkCreatePregrade.Checked = True
        Me.chkCreatePregrade.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreatePregrade.Location = New System.Drawing.Point(32, 141)
        Me.chkCreatePregrade.Margin = New System.Windows.Forms.Padding(2)
        Me.chkCreatePregrade.Name = "chkCreatePregrade"
        Me.chkCreatePregrade.Size = New System.Drawing.Size(110, 17)
        Me.chkCreatePregrade.TabIndex = 28
        Me.chkCreatePregrade.Text = "Process Pregrade"
        Me.chkCreatePregrade.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 36)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Surface"
        '
        'cboFirstSurface
        '
        Me.cboFirstSurface.FormattingEnabled = True
        Me.cboFirstSurface.Location = New System.Drawing.Point(130, 33)
        Me.cboFirstSurface.Margin = New System.Windows.Forms.Padding(2)
        Me.cboFirstSurface.Name = "cboFirstSurface"
        Me.cboFirstSurface.Size = New System.Drawing.Size(203, 21)
        Me.cboFirstSurface.TabIndex = 16
        '
        'txtCutDesc
        '
        Me.txtCutDesc.Location = New System.Drawing.Point(130, 82)
        Me.txtCutDesc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCutDesc.Name = "txtCutDesc"
        Me.txtCutDesc.Size = New System.Drawing.Size(203, 20)
        Me.txtCutDesc.TabIndex = 22
        Me.txtCutDesc.Text = "AsBuilt_Cut"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 109)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Fill Description"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(29, 85)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Cut Description"
        '
        'txtFillDesc
        '
        Me.txtFillDesc.Location = New System.Drawing.Point(130, 106)
        Me.txtFillDesc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFillDesc.Name = "txtFillDesc"
        Me.txtFillDesc.Size = New System.Drawing.Size(203, 20)
        Me.txtFillDesc.TabIndex = 26
        Me.txtFillDesc.Text = "AsBuilt_Fill"
        '
        'frmAsbuilt3d
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 301)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cbopointGroup)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkCreatePregrade)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboFirstSurface)
        Me.Controls.Add(Me.txtCutDesc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtFillDesc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmAsbuilt3d"
        Me.Text = "As Built Survey Analysis"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents lblSettingsFile As Label
    Friend WithEvents cmdLoad As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cbopointGroup As ComboBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents chkCreatePregrade As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cboFirstSurface As ComboBox
    Friend WithEvents txtCutDesc As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtFillDesc As TextBox
End Class
