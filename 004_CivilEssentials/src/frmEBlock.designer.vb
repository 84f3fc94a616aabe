<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEBlock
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboPointGroup = New System.Windows.Forms.ComboBox
        Me.cboLabelStyle = New System.Windows.Forms.ComboBox
        Me.chkDescriptor = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboSurface = New System.Windows.Forms.ComboBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cboLayer = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkDelta = New System.Windows.Forms.CheckBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.txtElevationDelta = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Point Group"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label Style"
        '
        'cboPointGroup
        '
        Me.cboPointGroup.FormattingEnabled = True
        Me.cboPointGroup.Location = New System.Drawing.Point(103, 12)
        Me.cboPointGroup.Name = "cboPointGroup"
        Me.cboPointGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPointGroup.Size = New System.Drawing.Size(143, 21)
        Me.cboPointGroup.TabIndex = 4
        '
        'cboLabelStyle
        '
        Me.cboLabelStyle.FormattingEnabled = True
        Me.cboLabelStyle.Location = New System.Drawing.Point(103, 44)
        Me.cboLabelStyle.Name = "cboLabelStyle"
        Me.cboLabelStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLabelStyle.Size = New System.Drawing.Size(142, 21)
        Me.cboLabelStyle.TabIndex = 5
        '
        'chkDescriptor
        '
        Me.chkDescriptor.AutoSize = True
        Me.chkDescriptor.Location = New System.Drawing.Point(12, 139)
        Me.chkDescriptor.Name = "chkDescriptor"
        Me.chkDescriptor.Size = New System.Drawing.Size(139, 17)
        Me.chkDescriptor.TabIndex = 7
        Me.chkDescriptor.Text = "Place Elev in Descriptor"
        Me.chkDescriptor.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Surface"
        '
        'cboSurface
        '
        Me.cboSurface.FormattingEnabled = True
        Me.cboSurface.Location = New System.Drawing.Point(103, 76)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSurface.Size = New System.Drawing.Size(142, 21)
        Me.cboSurface.TabIndex = 9
        Me.cboSurface.Text = " "
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(4, 200)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(79, 33)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(109, 200)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 33)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cboLayer
        '
        Me.cboLayer.FormattingEnabled = True
        Me.cboLayer.Location = New System.Drawing.Point(103, 108)
        Me.cboLayer.Name = "cboLayer"
        Me.cboLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLayer.Size = New System.Drawing.Size(141, 21)
        Me.cboLayer.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Layer"
        '
        'chkDelta
        '
        Me.chkDelta.AutoSize = True
        Me.chkDelta.Location = New System.Drawing.Point(12, 167)
        Me.chkDelta.Name = "chkDelta"
        Me.chkDelta.Size = New System.Drawing.Size(51, 17)
        Me.chkDelta.TabIndex = 14
        Me.chkDelta.Text = "Delta"
        Me.chkDelta.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(206, 200)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(79, 33)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtElevationDelta
        '
        Me.txtElevationDelta.Enabled = False
        Me.txtElevationDelta.Location = New System.Drawing.Point(103, 162)
        Me.txtElevationDelta.Name = "txtElevationDelta"
        Me.txtElevationDelta.Size = New System.Drawing.Size(125, 20)
        Me.txtElevationDelta.TabIndex = 17
        '
        'frmEBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 253)
        Me.Controls.Add(Me.txtElevationDelta)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.chkDelta)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboLayer)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cboSurface)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkDescriptor)
        Me.Controls.Add(Me.cboLabelStyle)
        Me.Controls.Add(Me.cboPointGroup)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmEBlock"
        Me.Text = "Place Elev Block manual"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboPointGroup As System.Windows.Forms.ComboBox
    Friend WithEvents cboLabelStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkDescriptor As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboSurface As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cboLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkDelta As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtElevationDelta As System.Windows.Forms.TextBox
End Class
