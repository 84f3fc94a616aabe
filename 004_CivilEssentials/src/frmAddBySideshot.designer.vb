<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddBySideshot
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtHI = New System.Windows.Forms.TextBox
        Me.txtRodHeight = New System.Windows.Forms.TextBox
        Me.txtHorizontalAngle = New System.Windows.Forms.TextBox
        Me.txtVerticalAngle = New System.Windows.Forms.TextBox
        Me.txtSlopeDistance = New System.Windows.Forms.TextBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SuspendLayout
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(20, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "HI"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(20, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Rod Height"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(20, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Horizontal Angle"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(20, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Vertical Angle"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(20, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Slope Distance"
        '
        'txtHI
        '
        Me.txtHI.Location = New System.Drawing.Point(134, 12)
        Me.txtHI.Name = "txtHI"
        Me.txtHI.Size = New System.Drawing.Size(87, 20)
        Me.txtHI.TabIndex = 0
        '
        'txtRodHeight
        '
        Me.txtRodHeight.Location = New System.Drawing.Point(134, 42)
        Me.txtRodHeight.Name = "txtRodHeight"
        Me.txtRodHeight.Size = New System.Drawing.Size(87, 20)
        Me.txtRodHeight.TabIndex = 1
        '
        'txtHorizontalAngle
        '
        Me.txtHorizontalAngle.Location = New System.Drawing.Point(134, 72)
        Me.txtHorizontalAngle.Name = "txtHorizontalAngle"
        Me.txtHorizontalAngle.Size = New System.Drawing.Size(87, 20)
        Me.txtHorizontalAngle.TabIndex = 2
        '
        'txtVerticalAngle
        '
        Me.txtVerticalAngle.Location = New System.Drawing.Point(134, 102)
        Me.txtVerticalAngle.Name = "txtVerticalAngle"
        Me.txtVerticalAngle.Size = New System.Drawing.Size(87, 20)
        Me.txtVerticalAngle.TabIndex = 3
        '
        'txtSlopeDistance
        '
        Me.txtSlopeDistance.Location = New System.Drawing.Point(134, 132)
        Me.txtSlopeDistance.Name = "txtSlopeDistance"
        Me.txtSlopeDistance.Size = New System.Drawing.Size(87, 20)
        Me.txtSlopeDistance.TabIndex = 4
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(4, 198)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(78, 42)
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.Text = "Place Point"
        Me.cmdOk.UseVisualStyleBackColor = true
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(170, 198)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(78, 42)
        Me.cmdExit.TabIndex = 8
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = true
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(87, 198)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(78, 42)
        Me.cmdNext.TabIndex = 7
        Me.cmdNext.Text = "Move to Next Sighting"
        Me.cmdNext.UseVisualStyleBackColor = true
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(134, 160)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(111, 20)
        Me.txtDescription.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(20, 163)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Description"
        '
        'frmAddBySideshot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(251, 254)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtSlopeDistance)
        Me.Controls.Add(Me.txtVerticalAngle)
        Me.Controls.Add(Me.txtHorizontalAngle)
        Me.Controls.Add(Me.txtRodHeight)
        Me.Controls.Add(Me.txtHI)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmAddBySideshot"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtHI As System.Windows.Forms.TextBox
    Friend WithEvents txtRodHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtHorizontalAngle As System.Windows.Forms.TextBox
    Friend WithEvents txtVerticalAngle As System.Windows.Forms.TextBox
    Friend WithEvents txtSlopeDistance As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
