<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ceSelectPipe2
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSaveSelection = New System.Windows.Forms.Button()
        Me.cmdRename = New System.Windows.Forms.Button()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.lstPipe = New System.Windows.Forms.ListBox()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(273, 481)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(156, 25)
        Me.cmdLoad.TabIndex = 43
        Me.cmdLoad.Text = "Load Selection"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSaveSelection
        '
        Me.cmdSaveSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveSelection.Location = New System.Drawing.Point(273, 450)
        Me.cmdSaveSelection.Name = "cmdSaveSelection"
        Me.cmdSaveSelection.Size = New System.Drawing.Size(156, 25)
        Me.cmdSaveSelection.TabIndex = 42
        Me.cmdSaveSelection.Text = "Save Selection"
        Me.cmdSaveSelection.UseVisualStyleBackColor = True
        '
        'cmdRename
        '
        Me.cmdRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRename.Location = New System.Drawing.Point(273, 421)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.Size = New System.Drawing.Size(156, 25)
        Me.cmdRename.TabIndex = 41
        Me.cmdRename.Text = "Rename Selected Pipes "
        Me.cmdRename.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(228, 7)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(143, 15)
        Me.Label49.TabIndex = 40
        Me.Label49.Text = "Selected Pipe Run(s)"
        '
        'lstPipe
        '
        Me.lstPipe.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lstPipe.FormattingEnabled = True
        Me.lstPipe.Location = New System.Drawing.Point(231, 34)
        Me.lstPipe.Name = "lstPipe"
        Me.lstPipe.Size = New System.Drawing.Size(198, 381)
        Me.lstPipe.TabIndex = 39
        '
        'lblProxy
        '
        Me.lblProxy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProxy.Location = New System.Drawing.Point(0, 8)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(208, 495)
        Me.lblProxy.TabIndex = 38
        Me.lblProxy.Text = "Pipe Select Proxy"
        '
        'ceSelectPipe2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdSaveSelection)
        Me.Controls.Add(Me.cmdRename)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.lstPipe)
        Me.Controls.Add(Me.lblProxy)
        Me.Name = "ceSelectPipe2"
        Me.Size = New System.Drawing.Size(432, 529)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSelection As System.Windows.Forms.Button
    Friend WithEvents cmdRename As System.Windows.Forms.Button
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents lstPipe As System.Windows.Forms.ListBox
    Friend WithEvents lblProxy As System.Windows.Forms.Label

End Class
