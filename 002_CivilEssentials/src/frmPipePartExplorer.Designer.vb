<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipePartExplorer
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.txtToolTip = New System.Windows.Forms.TextBox()
        Me.cmdLoadAll = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmdLoadPipe = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(2, 2)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(452, 530)
        Me.TextBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(82, 554)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(92, 38)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(990, 2)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.Size = New System.Drawing.Size(452, 530)
        Me.TextBox2.TabIndex = 2
        '
        'TreeView2
        '
        Me.TreeView2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeView2.Location = New System.Drawing.Point(460, 2)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.ShowNodeToolTips = True
        Me.TreeView2.Size = New System.Drawing.Size(524, 394)
        Me.TreeView2.TabIndex = 3
        '
        'txtToolTip
        '
        Me.txtToolTip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtToolTip.Location = New System.Drawing.Point(463, 411)
        Me.txtToolTip.Multiline = True
        Me.txtToolTip.Name = "txtToolTip"
        Me.txtToolTip.ReadOnly = True
        Me.txtToolTip.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtToolTip.Size = New System.Drawing.Size(521, 161)
        Me.txtToolTip.TabIndex = 4
        '
        'cmdLoadAll
        '
        Me.cmdLoadAll.Location = New System.Drawing.Point(308, 554)
        Me.cmdLoadAll.Name = "cmdLoadAll"
        Me.cmdLoadAll.Size = New System.Drawing.Size(106, 38)
        Me.cmdLoadAll.TabIndex = 5
        Me.cmdLoadAll.Text = "Load All Parts >>"
        Me.cmdLoadAll.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(465, 582)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(495, 18)
        Me.lblStatus.TabIndex = 6
        '
        'cmdLoadPipe
        '
        Me.cmdLoadPipe.Location = New System.Drawing.Point(180, 554)
        Me.cmdLoadPipe.Name = "cmdLoadPipe"
        Me.cmdLoadPipe.Size = New System.Drawing.Size(104, 38)
        Me.cmdLoadPipe.TabIndex = 8
        Me.cmdLoadPipe.Text = "Load Pipe"
        Me.cmdLoadPipe.UseVisualStyleBackColor = True
        '
        'frmPipePartExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(996, 604)
        Me.Controls.Add(Me.cmdLoadPipe)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdLoadAll)
        Me.Controls.Add(Me.txtToolTip)
        Me.Controls.Add(Me.TreeView2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "frmPipePartExplorer"
        Me.Text = "Form2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents txtToolTip As TextBox
    Friend WithEvents cmdLoadAll As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents cmdLoadPipe As Button
End Class
