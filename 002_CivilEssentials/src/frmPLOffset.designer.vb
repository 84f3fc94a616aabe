<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPLOffset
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
    Me.Frame2 = New System.Windows.Forms.GroupBox()
    Me.optlLoc0 = New System.Windows.Forms.RadioButton()
    Me.optlLoc1 = New System.Windows.Forms.RadioButton()
    Me.optlLoc2 = New System.Windows.Forms.RadioButton()
    Me.optlLoc3 = New System.Windows.Forms.RadioButton()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.txtDelta = New System.Windows.Forms.NumericUpDown()
    Me.txtDist = New System.Windows.Forms.NumericUpDown()
    Me.chkIgnoreVertices = New System.Windows.Forms.CheckBox()
    Me.txtMAXDIST = New System.Windows.Forms.NumericUpDown()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.frame1 = New System.Windows.Forms.GroupBox()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.cmdHelp = New System.Windows.Forms.Button()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.Frame2.SuspendLayout()
    CType(Me.txtDelta, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtDist, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtMAXDIST, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.frame1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Frame2
    '
    Me.Frame2.Controls.Add(Me.chkIgnoreVertices)
    Me.Frame2.Controls.Add(Me.txtDist)
    Me.Frame2.Controls.Add(Me.txtDelta)
    Me.Frame2.Controls.Add(Me.Label3)
    Me.Frame2.Controls.Add(Me.Label2)
    Me.Frame2.Controls.Add(Me.optlLoc3)
    Me.Frame2.Controls.Add(Me.optlLoc2)
    Me.Frame2.Controls.Add(Me.optlLoc1)
    Me.Frame2.Controls.Add(Me.optlLoc0)
    Me.Frame2.Location = New System.Drawing.Point(4, 69)
    Me.Frame2.Name = "Frame2"
    Me.Frame2.Size = New System.Drawing.Size(241, 220)
    Me.Frame2.TabIndex = 2
    Me.Frame2.TabStop = False
    Me.Frame2.Text = "Offset Options:"
    '
    'optlLoc0
    '
    Me.optlLoc0.Checked = True
    Me.optlLoc0.Location = New System.Drawing.Point(6, 30)
    Me.optlLoc0.Name = "optlLoc0"
    Me.optlLoc0.Size = New System.Drawing.Size(53, 21)
    Me.optlLoc0.TabIndex = 0
    Me.optlLoc0.TabStop = True
    Me.optlLoc0.Text = "Left"
    Me.optlLoc0.UseVisualStyleBackColor = True
    '
    'optlLoc1
    '
    Me.optlLoc1.AutoSize = True
    Me.optlLoc1.Location = New System.Drawing.Point(6, 57)
    Me.optlLoc1.Name = "optlLoc1"
    Me.optlLoc1.Size = New System.Drawing.Size(62, 21)
    Me.optlLoc1.TabIndex = 1
    Me.optlLoc1.Text = "Right"
    Me.optlLoc1.UseVisualStyleBackColor = True
    '
    'optlLoc2
    '
    Me.optlLoc2.AutoSize = True
    Me.optlLoc2.Location = New System.Drawing.Point(6, 84)
    Me.optlLoc2.Name = "optlLoc2"
    Me.optlLoc2.Size = New System.Drawing.Size(58, 21)
    Me.optlLoc2.TabIndex = 2
    Me.optlLoc2.Text = "Both"
    Me.optlLoc2.UseVisualStyleBackColor = True
    '
    'optlLoc3
    '
    Me.optlLoc3.AutoSize = True
    Me.optlLoc3.Location = New System.Drawing.Point(6, 111)
    Me.optlLoc3.Name = "optlLoc3"
    Me.optlLoc3.Size = New System.Drawing.Size(63, 21)
    Me.optlLoc3.TabIndex = 3
    Me.optlLoc3.Text = "None"
    Me.optlLoc3.UseVisualStyleBackColor = True
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(6, 135)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(63, 17)
    Me.Label2.TabIndex = 4
    Me.Label2.Text = "Distance"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(6, 163)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(41, 17)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "Delta"
    '
    'txtDelta
    '
    Me.txtDelta.DecimalPlaces = 2
    Me.txtDelta.Location = New System.Drawing.Point(143, 161)
    Me.txtDelta.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.txtDelta.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
    Me.txtDelta.Name = "txtDelta"
    Me.txtDelta.Size = New System.Drawing.Size(90, 22)
    Me.txtDelta.TabIndex = 10
    Me.txtDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtDelta.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
    '
    'txtDist
    '
    Me.txtDist.DecimalPlaces = 2
    Me.txtDist.Location = New System.Drawing.Point(143, 133)
    Me.txtDist.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.txtDist.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
    Me.txtDist.Name = "txtDist"
    Me.txtDist.Size = New System.Drawing.Size(90, 22)
    Me.txtDist.TabIndex = 9
    Me.txtDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtDist.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
    '
    'chkIgnoreVertices
    '
    Me.chkIgnoreVertices.AutoSize = True
    Me.chkIgnoreVertices.Location = New System.Drawing.Point(6, 192)
    Me.chkIgnoreVertices.Name = "chkIgnoreVertices"
    Me.chkIgnoreVertices.Size = New System.Drawing.Size(129, 21)
    Me.chkIgnoreVertices.TabIndex = 11
    Me.chkIgnoreVertices.Text = "Ignore Vertices "
    Me.chkIgnoreVertices.UseVisualStyleBackColor = True
    '
    'txtMAXDIST
    '
    Me.txtMAXDIST.DecimalPlaces = 2
    Me.txtMAXDIST.Location = New System.Drawing.Point(148, 32)
    Me.txtMAXDIST.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.txtMAXDIST.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
    Me.txtMAXDIST.Name = "txtMAXDIST"
    Me.txtMAXDIST.Size = New System.Drawing.Size(90, 22)
    Me.txtMAXDIST.TabIndex = 8
    Me.txtMAXDIST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtMAXDIST.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(12, 20)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(133, 34)
    Me.Label1.TabIndex = 24
    Me.Label1.Text = "Maximum Distance along pline"
    '
    'frame1
    '
    Me.frame1.Controls.Add(Me.Label1)
    Me.frame1.Controls.Add(Me.txtMAXDIST)
    Me.frame1.Controls.Add(Me.Frame2)
    Me.frame1.Location = New System.Drawing.Point(12, 12)
    Me.frame1.Name = "frame1"
    Me.frame1.Size = New System.Drawing.Size(249, 293)
    Me.frame1.TabIndex = 0
    Me.frame1.TabStop = False
    '
    'cmdOK
    '
    Me.cmdOK.Location = New System.Drawing.Point(12, 313)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.Size = New System.Drawing.Size(75, 25)
    Me.cmdOK.TabIndex = 1
    Me.cmdOK.Text = "OK"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'cmdHelp
    '
    Me.cmdHelp.Location = New System.Drawing.Point(186, 313)
    Me.cmdHelp.Name = "cmdHelp"
    Me.cmdHelp.Size = New System.Drawing.Size(75, 25)
    Me.cmdHelp.TabIndex = 2
    Me.cmdHelp.Text = "Help"
    Me.cmdHelp.UseVisualStyleBackColor = True
    '
    'cmdCancel
    '
    Me.cmdCancel.Location = New System.Drawing.Point(99, 313)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
    Me.cmdCancel.TabIndex = 3
    Me.cmdCancel.Text = "Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'frmPLOffset
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(273, 350)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdHelp)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.frame1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Name = "frmPLOffset"
    Me.Text = "Pline Offset"
    Me.Frame2.ResumeLayout(False)
    Me.Frame2.PerformLayout()
    CType(Me.txtDelta, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtDist, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtMAXDIST, System.ComponentModel.ISupportInitialize).EndInit()
    Me.frame1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Frame2 As GroupBox
  Friend WithEvents chkIgnoreVertices As CheckBox
  Friend WithEvents txtDist As NumericUpDown
  Friend WithEvents txtDelta As NumericUpDown
  Friend WithEvents Label3 As Label
  Friend WithEvents Label2 As Label
  Friend WithEvents optlLoc3 As RadioButton
  Friend WithEvents optlLoc2 As RadioButton
  Friend WithEvents optlLoc1 As RadioButton
  Friend WithEvents optlLoc0 As RadioButton
  Friend WithEvents txtMAXDIST As NumericUpDown
  Friend WithEvents Label1 As Label
  Friend WithEvents frame1 As GroupBox
  Friend WithEvents cmdOK As Button
  Friend WithEvents cmdHelp As Button
  Friend WithEvents cmdCancel As Button
End Class
