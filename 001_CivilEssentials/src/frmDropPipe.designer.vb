<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDropPipe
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDropSize = New System.Windows.Forms.TextBox()
        Me.txtDropOffset = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtElevation = New System.Windows.Forms.TextBox()
        Me.optElevation = New System.Windows.Forms.RadioButton()
        Me.txtDepth = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optSpecifyDepth = New System.Windows.Forms.RadioButton()
        Me.optMatchLowest = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Drop Pipe Size"
        '
        'txtDropSize
        '
        Me.txtDropSize.Location = New System.Drawing.Point(116, 12)
        Me.txtDropSize.Name = "txtDropSize"
        Me.txtDropSize.Size = New System.Drawing.Size(94, 20)
        Me.txtDropSize.TabIndex = 1
        '
        'txtDropOffset
        '
        Me.txtDropOffset.Location = New System.Drawing.Point(116, 38)
        Me.txtDropOffset.Name = "txtDropOffset"
        Me.txtDropOffset.Size = New System.Drawing.Size(94, 20)
        Me.txtDropOffset.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Drop Pipe Offset"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtElevation)
        Me.GroupBox1.Controls.Add(Me.optElevation)
        Me.GroupBox1.Controls.Add(Me.txtDepth)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.optSpecifyDepth)
        Me.GroupBox1.Controls.Add(Me.optMatchLowest)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 143)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Drop Pipe Depth"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Elevation"
        '
        'txtElevation
        '
        Me.txtElevation.Location = New System.Drawing.Point(67, 116)
        Me.txtElevation.Name = "txtElevation"
        Me.txtElevation.Size = New System.Drawing.Size(94, 20)
        Me.txtElevation.TabIndex = 7
        '
        'optElevation
        '
        Me.optElevation.AutoSize = True
        Me.optElevation.Location = New System.Drawing.Point(8, 91)
        Me.optElevation.Name = "optElevation"
        Me.optElevation.Size = New System.Drawing.Size(157, 17)
        Me.optElevation.TabIndex = 6
        Me.optElevation.TabStop = True
        Me.optElevation.Text = "Specify an Obvert Elevation"
        Me.optElevation.UseVisualStyleBackColor = True
        '
        'txtDepth
        '
        Me.txtDepth.Location = New System.Drawing.Point(68, 65)
        Me.txtDepth.Name = "txtDepth"
        Me.txtDepth.Size = New System.Drawing.Size(94, 20)
        Me.txtDepth.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Depth"
        '
        'optSpecifyDepth
        '
        Me.optSpecifyDepth.AutoSize = True
        Me.optSpecifyDepth.Location = New System.Drawing.Point(8, 42)
        Me.optSpecifyDepth.Name = "optSpecifyDepth"
        Me.optSpecifyDepth.Size = New System.Drawing.Size(101, 17)
        Me.optSpecifyDepth.TabIndex = 1
        Me.optSpecifyDepth.TabStop = True
        Me.optSpecifyDepth.Text = "Specify a Depth"
        Me.optSpecifyDepth.UseVisualStyleBackColor = True
        '
        'optMatchLowest
        '
        Me.optMatchLowest.AutoSize = True
        Me.optMatchLowest.Location = New System.Drawing.Point(7, 20)
        Me.optMatchLowest.Name = "optMatchLowest"
        Me.optMatchLowest.Size = New System.Drawing.Size(190, 17)
        Me.optMatchLowest.TabIndex = 0
        Me.optMatchLowest.TabStop = True
        Me.optMatchLowest.Text = "Match Lowest Obvert On Structure"
        Me.optMatchLowest.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.None
        Me.cmdOK.Location = New System.Drawing.Point(35, 221)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(135, 221)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmDropPipe
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(248, 257)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtDropOffset)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDropSize)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmDropPipe"
        Me.Text = "frmDropPipe"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDropSize As System.Windows.Forms.TextBox
    Friend WithEvents txtDropOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDepth As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optSpecifyDepth As System.Windows.Forms.RadioButton
    Friend WithEvents optMatchLowest As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtElevation As System.Windows.Forms.TextBox
    Friend WithEvents optElevation As System.Windows.Forms.RadioButton
End Class
