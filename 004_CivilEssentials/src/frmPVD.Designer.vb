<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPVD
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDist = New System.Windows.Forms.NumericUpDown()
        Me.txtAng = New System.Windows.Forms.NumericUpDown()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        CType(Me.txtDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAng, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Max dist between vertices:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(198, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Max angle between segments:"
        '
        'txtDist
        '
        Me.txtDist.DecimalPlaces = 3
        Me.txtDist.Location = New System.Drawing.Point(228, 18)
        Me.txtDist.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtDist.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtDist.Name = "txtDist"
        Me.txtDist.Size = New System.Drawing.Size(120, 22)
        Me.txtDist.TabIndex = 0
        Me.txtDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDist.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtAng
        '
        Me.txtAng.DecimalPlaces = 3
        Me.txtAng.Location = New System.Drawing.Point(228, 46)
        Me.txtAng.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtAng.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtAng.Name = "txtAng"
        Me.txtAng.Size = New System.Drawing.Size(120, 22)
        Me.txtAng.TabIndex = 1
        Me.txtAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtAng.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(21, 104)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 26)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(153, 104)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 26)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(285, 104)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 26)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.txtDist)
        Me.Frame1.Controls.Add(Me.txtAng)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(359, 79)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        '
        'frmPVD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(385, 137)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPVD"
        Me.Text = "Weed Verties"
        CType(Me.txtDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAng, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtAng As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
End Class
