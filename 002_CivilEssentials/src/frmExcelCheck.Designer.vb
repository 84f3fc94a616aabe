<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcelCheck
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
        Me.lstStatus = New System.Windows.Forms.ListBox()
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstStatus
        '
        Me.lstStatus.FormattingEnabled = True
        Me.lstStatus.Location = New System.Drawing.Point(12, 16)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(263, 147)
        Me.lstStatus.TabIndex = 0
        '
        'cmdCheck
        '
        Me.cmdCheck.Location = New System.Drawing.Point(85, 184)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(96, 39)
        Me.cmdCheck.TabIndex = 1
        Me.cmdCheck.Text = "Check Excel"
        Me.cmdCheck.UseVisualStyleBackColor = True
        '
        'frmExcelCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 249)
        Me.Controls.Add(Me.cmdCheck)
        Me.Controls.Add(Me.lstStatus)
        Me.Name = "frmExcelCheck"
        Me.Text = "Excel Check"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
End Class
