<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSlopeLine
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
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtDist = New System.Windows.Forms.NumericUpDown()
        Me.txtLength = New System.Windows.Forms.NumericUpDown()
        Me.txtNo = New System.Windows.Forms.NumericUpDown()
        Me.Frame1.SuspendLayout()
        CType(Me.txtDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtNo)
        Me.Frame1.Controls.Add(Me.txtLength)
        Me.Frame1.Controls.Add(Me.txtDist)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Location = New System.Drawing.Point(9, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(324, 105)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Distance between slope lines:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(185, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Length of shorter slope line:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(197, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Number of shorts before long:"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(9, 125)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(243, 125)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(90, 25)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(126, 125)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtDist
        '
        Me.txtDist.DecimalPlaces = 2
        Me.txtDist.Location = New System.Drawing.Point(207, 15)
        Me.txtDist.Maximum = New Decimal(New Integer() {1316134912, 2328, 0, 0})
        Me.txtDist.Minimum = New Decimal(New Integer() {1316134912, 2328, 0, -2147483648})
        Me.txtDist.Name = "txtDist"
        Me.txtDist.Size = New System.Drawing.Size(108, 22)
        Me.txtDist.TabIndex = 3
        Me.txtDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDist.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtLength
        '
        Me.txtLength.DecimalPlaces = 2
        Me.txtLength.Location = New System.Drawing.Point(207, 45)
        Me.txtLength.Maximum = New Decimal(New Integer() {1316134912, 2328, 0, 0})
        Me.txtLength.Minimum = New Decimal(New Integer() {1316134912, 2328, 0, -2147483648})
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(108, 22)
        Me.txtLength.TabIndex = 4
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLength.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtNo
        '
        Me.txtNo.Location = New System.Drawing.Point(207, 75)
        Me.txtNo.Maximum = New Decimal(New Integer() {1316134912, 2328, 0, 0})
        Me.txtNo.Name = "txtNo"
        Me.txtNo.Size = New System.Drawing.Size(108, 22)
        Me.txtNo.TabIndex = 5
        Me.txtNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtNo.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'frmSlopeLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(342, 157)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmSlopeLine"
        Me.Text = " Slope Line"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.txtDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtNo As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtLength As System.Windows.Forms.NumericUpDown
End Class
