<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ceProfileUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ProfileViewListBox = New System.Windows.Forms.ListBox()
        Me.cmdPick = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ProfileViewListBox
        '
        Me.ProfileViewListBox.FormattingEnabled = True
        Me.ProfileViewListBox.Location = New System.Drawing.Point(3, 3)
        Me.ProfileViewListBox.Name = "ProfileViewListBox"
        Me.ProfileViewListBox.Size = New System.Drawing.Size(120, 160)
        Me.ProfileViewListBox.TabIndex = 0
        '
        'cmdPick
        '
        Me.cmdPick.Location = New System.Drawing.Point(129, 3)
        Me.cmdPick.Name = "cmdPick"
        Me.cmdPick.Size = New System.Drawing.Size(31, 27)
        Me.cmdPick.TabIndex = 1
        Me.cmdPick.Text = "..."
        Me.cmdPick.UseVisualStyleBackColor = True
        '
        'ceProfileUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdPick)
        Me.Controls.Add(Me.ProfileViewListBox)
        Me.Name = "ceProfileUserControl"
        Me.Size = New System.Drawing.Size(170, 169)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProfileViewListBox As ListBox
    Friend WithEvents cmdPick As Button
End Class
