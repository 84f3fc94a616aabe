<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmO3P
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
        Me.chkGrade = New System.Windows.Forms.CheckBox()
        Me.chkDist = New System.Windows.Forms.CheckBox()
        Me.chkG = New System.Windows.Forms.CheckBox()
        Me.chkPI = New System.Windows.Forms.CheckBox()
        Me.chkExt = New System.Windows.Forms.CheckBox()
        Me.chkLayer = New System.Windows.Forms.CheckBox()
        Me.txtLayer = New System.Windows.Forms.TextBox()
        Me.txtBlkLayer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtOffset = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.optlUseGradePline = New System.Windows.Forms.RadioButton()
        Me.optlUseGradeCL = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        CType(Me.txtOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Frame2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.txtOffset)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.txtBlkLayer)
        Me.Frame1.Controls.Add(Me.txtLayer)
        Me.Frame1.Controls.Add(Me.chkLayer)
        Me.Frame1.Controls.Add(Me.chkExt)
        Me.Frame1.Controls.Add(Me.chkPI)
        Me.Frame1.Controls.Add(Me.chkG)
        Me.Frame1.Controls.Add(Me.chkDist)
        Me.Frame1.Controls.Add(Me.chkGrade)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(326, 348)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'chkGrade
        '
        Me.chkGrade.AutoSize = True
        Me.chkGrade.Location = New System.Drawing.Point(6, 21)
        Me.chkGrade.Name = "chkGrade"
        Me.chkGrade.Size = New System.Drawing.Size(109, 21)
        Me.chkGrade.TabIndex = 0
        Me.chkGrade.Text = "Label Grade"
        Me.chkGrade.UseVisualStyleBackColor = True
        '
        'chkDist
        '
        Me.chkDist.AutoSize = True
        Me.chkDist.Location = New System.Drawing.Point(23, 45)
        Me.chkDist.Name = "chkDist"
        Me.chkDist.Size = New System.Drawing.Size(83, 21)
        Me.chkDist.TabIndex = 1
        Me.chkDist.Text = "distance"
        Me.chkDist.UseVisualStyleBackColor = True
        '
        'chkG
        '
        Me.chkG.AutoSize = True
        Me.chkG.Location = New System.Drawing.Point(23, 72)
        Me.chkG.Name = "chkG"
        Me.chkG.Size = New System.Drawing.Size(67, 21)
        Me.chkG.TabIndex = 2
        Me.chkG.Text = "grade"
        Me.chkG.UseVisualStyleBackColor = True
        '
        'chkPI
        '
        Me.chkPI.AutoSize = True
        Me.chkPI.Location = New System.Drawing.Point(6, 99)
        Me.chkPI.Name = "chkPI"
        Me.chkPI.Size = New System.Drawing.Size(81, 21)
        Me.chkPI.TabIndex = 3
        Me.chkPI.Text = "Label PI"
        Me.chkPI.UseVisualStyleBackColor = True
        '
        'chkExt
        '
        Me.chkExt.AutoSize = True
        Me.chkExt.Location = New System.Drawing.Point(23, 126)
        Me.chkExt.Name = "chkExt"
        Me.chkExt.Size = New System.Drawing.Size(133, 21)
        Me.chkExt.TabIndex = 4
        Me.chkExt.Text = "Extend to Profile"
        Me.chkExt.UseVisualStyleBackColor = True
        '
        'chkLayer
        '
        Me.chkLayer.AutoSize = True
        Me.chkLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLayer.Location = New System.Drawing.Point(6, 153)
        Me.chkLayer.Name = "chkLayer"
        Me.chkLayer.Size = New System.Drawing.Size(186, 21)
        Me.chkLayer.TabIndex = 5
        Me.chkLayer.Text = "Prefix with Polyline Layer"
        Me.chkLayer.UseVisualStyleBackColor = True
        '
        'txtLayer
        '
        Me.txtLayer.Location = New System.Drawing.Point(6, 180)
        Me.txtLayer.Name = "txtLayer"
        Me.txtLayer.Size = New System.Drawing.Size(160, 22)
        Me.txtLayer.TabIndex = 6
        '
        'txtBlkLayer
        '
        Me.txtBlkLayer.Location = New System.Drawing.Point(6, 208)
        Me.txtBlkLayer.Name = "txtBlkLayer"
        Me.txtBlkLayer.Size = New System.Drawing.Size(160, 22)
        Me.txtBlkLayer.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(172, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "pline layer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(172, 211)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 17)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "block layer"
        '
        'txtOffset
        '
        Me.txtOffset.DecimalPlaces = 2
        Me.txtOffset.Location = New System.Drawing.Point(6, 236)
        Me.txtOffset.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.txtOffset.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(160, 22)
        Me.txtOffset.TabIndex = 10
        Me.txtOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(172, 238)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Datum Offset Elevation"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.optlUseGradeCL)
        Me.Frame2.Controls.Add(Me.optlUseGradePline)
        Me.Frame2.Location = New System.Drawing.Point(6, 264)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(160, 77)
        Me.Frame2.TabIndex = 12
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Use grade along"
        '
        'optlUseGradePline
        '
        Me.optlUseGradePline.AutoSize = True
        Me.optlUseGradePline.Location = New System.Drawing.Point(6, 21)
        Me.optlUseGradePline.Name = "optlUseGradePline"
        Me.optlUseGradePline.Size = New System.Drawing.Size(60, 21)
        Me.optlUseGradePline.TabIndex = 0
        Me.optlUseGradePline.TabStop = True
        Me.optlUseGradePline.Text = "Pline"
        Me.optlUseGradePline.UseVisualStyleBackColor = True
        '
        'optlUseGradeCL
        '
        Me.optlUseGradeCL.AutoSize = True
        Me.optlUseGradeCL.Location = New System.Drawing.Point(7, 52)
        Me.optlUseGradeCL.Name = "optlUseGradeCL"
        Me.optlUseGradeCL.Size = New System.Drawing.Size(46, 21)
        Me.optlUseGradeCL.TabIndex = 1
        Me.optlUseGradeCL.TabStop = True
        Me.optlUseGradeCL.Text = "CL"
        Me.optlUseGradeCL.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 366)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(129, 366)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Location = New System.Drawing.Point(246, 366)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(90, 25)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmO3P
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 399)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.Name = "frmO3P"
        Me.Text = "Offset 3D Polyline to Profile"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.txtOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkLayer As System.Windows.Forms.CheckBox
    Friend WithEvents chkExt As System.Windows.Forms.CheckBox
    Friend WithEvents chkPI As System.Windows.Forms.CheckBox
    Friend WithEvents chkG As System.Windows.Forms.CheckBox
    Friend WithEvents chkDist As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrade As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBlkLayer As System.Windows.Forms.TextBox
    Friend WithEvents txtLayer As System.Windows.Forms.TextBox
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents optlUseGradePline As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optlUseGradeCL As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
