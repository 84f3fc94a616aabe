<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmUtilities
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents chkAllServers As System.Windows.Forms.CheckBox
    Public WithEvents txtAddress As System.Windows.Forms.TextBox
    Public WithEvents rbCustom As System.Windows.Forms.RadioButton
    Public WithEvents rbPingServer As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents rbAll As System.Windows.Forms.RadioButton
    Public WithEvents rbNormal As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdIpconfig As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdClose = New System.Windows.Forms.Button
        Me.chkAllServers = New System.Windows.Forms.CheckBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.rbCustom = New System.Windows.Forms.RadioButton
        Me.rbPingServer = New System.Windows.Forms.RadioButton
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.rbAll = New System.Windows.Forms.RadioButton
        Me.rbNormal = New System.Windows.Forms.RadioButton
        Me.cmdIpconfig = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(152, 216)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(93, 29)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'chkAllServers
        '
        Me.chkAllServers.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllServers.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllServers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllServers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllServers.Location = New System.Drawing.Point(144, 108)
        Me.chkAllServers.Name = "chkAllServers"
        Me.chkAllServers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllServers.Size = New System.Drawing.Size(249, 17)
        Me.chkAllServers.TabIndex = 10
        Me.chkAllServers.Text = "Try and Check all Services on License Server"
        Me.chkAllServers.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtAddress)
        Me.Frame2.Controls.Add(Me.rbCustom)
        Me.Frame2.Controls.Add(Me.rbPingServer)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(140, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(273, 89)
        Me.Frame2.TabIndex = 6
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Ping / Server Status Address"
        '
        'txtAddress
        '
        Me.txtAddress.AcceptsReturn = True
        Me.txtAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAddress.Location = New System.Drawing.Point(36, 60)
        Me.txtAddress.MaxLength = 0
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAddress.Size = New System.Drawing.Size(177, 21)
        Me.txtAddress.TabIndex = 9
        '
        'rbCustom
        '
        Me.rbCustom.BackColor = System.Drawing.SystemColors.Control
        Me.rbCustom.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbCustom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCustom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbCustom.Location = New System.Drawing.Point(20, 36)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbCustom.Size = New System.Drawing.Size(193, 25)
        Me.rbCustom.TabIndex = 8
        Me.rbCustom.TabStop = True
        Me.rbCustom.Text = "Custom address"
        Me.rbCustom.UseVisualStyleBackColor = False
        '
        'rbPingServer
        '
        Me.rbPingServer.BackColor = System.Drawing.SystemColors.Control
        Me.rbPingServer.Checked = True
        Me.rbPingServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbPingServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPingServer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPingServer.Location = New System.Drawing.Point(20, 20)
        Me.rbPingServer.Name = "rbPingServer"
        Me.rbPingServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbPingServer.Size = New System.Drawing.Size(247, 21)
        Me.rbPingServer.TabIndex = 7
        Me.rbPingServer.TabStop = True
        Me.rbPingServer.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.rbAll)
        Me.Frame1.Controls.Add(Me.rbNormal)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(140, 140)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(261, 61)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "TCP/IP Info Options"
        '
        'rbAll
        '
        Me.rbAll.BackColor = System.Drawing.SystemColors.Control
        Me.rbAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbAll.Location = New System.Drawing.Point(28, 34)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbAll.Size = New System.Drawing.Size(225, 23)
        Me.rbAll.TabIndex = 5
        Me.rbAll.TabStop = True
        Me.rbAll.Text = "Get all Info"
        Me.rbAll.UseVisualStyleBackColor = False
        '
        'rbNormal
        '
        Me.rbNormal.BackColor = System.Drawing.SystemColors.Control
        Me.rbNormal.Checked = True
        Me.rbNormal.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbNormal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNormal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbNormal.Location = New System.Drawing.Point(28, 20)
        Me.rbNormal.Name = "rbNormal"
        Me.rbNormal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbNormal.Size = New System.Drawing.Size(225, 18)
        Me.rbNormal.TabIndex = 4
        Me.rbNormal.TabStop = True
        Me.rbNormal.Text = "Standard"
        Me.rbNormal.UseVisualStyleBackColor = False
        '
        'cmdIpconfig
        '
        Me.cmdIpconfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIpconfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIpconfig.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIpconfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIpconfig.Location = New System.Drawing.Point(24, 148)
        Me.cmdIpconfig.Name = "cmdIpconfig"
        Me.cmdIpconfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIpconfig.Size = New System.Drawing.Size(93, 33)
        Me.cmdIpconfig.TabIndex = 2
        Me.cmdIpconfig.Text = "TCP/IP Info"
        Me.cmdIpconfig.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(20, 80)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(97, 37)
        Me.Command2.TabIndex = 1
        Me.Command2.Text = "Check Server Status"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(20, 16)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(101, 37)
        Me.Command1.TabIndex = 0
        Me.Command1.Text = "Ping"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'frmUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(425, 259)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.chkAllServers)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdIpconfig)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmUtilities"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Additional Utilities"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
