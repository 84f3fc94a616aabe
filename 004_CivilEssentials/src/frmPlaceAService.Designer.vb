<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlaceAService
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
        Me.cboConnectionPointOnPipe = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInvertIncreaseatPipe = New System.Windows.Forms.TextBox()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboLabelStyle = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtExtendIntoLot = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.rbLabel = New System.Windows.Forms.RadioButton()
        Me.rbCogoPoint = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(89, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "% Grade"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Connection point on Pipe"
        '
        'cboConnectionPointOnPipe
        '
        Me.cboConnectionPointOnPipe.FormattingEnabled = True
        Me.cboConnectionPointOnPipe.Items.AddRange(New Object() {"Bottom", "Middle", "Top"})
        Me.cboConnectionPointOnPipe.Location = New System.Drawing.Point(142, 35)
        Me.cboConnectionPointOnPipe.Name = "cboConnectionPointOnPipe"
        Me.cboConnectionPointOnPipe.Size = New System.Drawing.Size(138, 21)
        Me.cboConnectionPointOnPipe.TabIndex = 2
        Me.cboConnectionPointOnPipe.Text = "Top"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Invert Increase at Pipe"
        '
        'txtInvertIncreaseatPipe
        '
        Me.txtInvertIncreaseatPipe.Location = New System.Drawing.Point(142, 62)
        Me.txtInvertIncreaseatPipe.Name = "txtInvertIncreaseatPipe"
        Me.txtInvertIncreaseatPipe.Size = New System.Drawing.Size(96, 20)
        Me.txtInvertIncreaseatPipe.TabIndex = 4
        Me.txtInvertIncreaseatPipe.Text = "1.25"
        '
        'txtGrade
        '
        Me.txtGrade.Location = New System.Drawing.Point(142, 6)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.Size = New System.Drawing.Size(55, 20)
        Me.txtGrade.TabIndex = 5
        Me.txtGrade.Text = "2"
        Me.txtGrade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(200, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(77, 139)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Label Style"
        '
        'cboLabelStyle
        '
        Me.cboLabelStyle.FormattingEnabled = True
        Me.cboLabelStyle.Location = New System.Drawing.Point(142, 136)
        Me.cboLabelStyle.Name = "cboLabelStyle"
        Me.cboLabelStyle.Size = New System.Drawing.Size(120, 21)
        Me.cboLabelStyle.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(57, 166)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Extend Into Lot"
        '
        'txtExtendIntoLot
        '
        Me.txtExtendIntoLot.Location = New System.Drawing.Point(142, 163)
        Me.txtExtendIntoLot.Name = "txtExtendIntoLot"
        Me.txtExtendIntoLot.Size = New System.Drawing.Size(89, 20)
        Me.txtExtendIntoLot.TabIndex = 10
        Me.txtExtendIntoLot.Text = "0"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(19, 199)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 30)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "&Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(114, 199)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 32)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(207, 199)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 33)
        Me.cmdHelp.TabIndex = 13
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'rbLabel
        '
        Me.rbLabel.AutoSize = True
        Me.rbLabel.Checked = True
        Me.rbLabel.Location = New System.Drawing.Point(3, 8)
        Me.rbLabel.Name = "rbLabel"
        Me.rbLabel.Size = New System.Drawing.Size(51, 17)
        Me.rbLabel.TabIndex = 14
        Me.rbLabel.TabStop = True
        Me.rbLabel.Text = "Label"
        Me.rbLabel.UseVisualStyleBackColor = True
        '
        'rbCogoPoint
        '
        Me.rbCogoPoint.AutoSize = True
        Me.rbCogoPoint.Location = New System.Drawing.Point(3, 28)
        Me.rbCogoPoint.Name = "rbCogoPoint"
        Me.rbCogoPoint.Size = New System.Drawing.Size(77, 17)
        Me.rbCogoPoint.TabIndex = 15
        Me.rbCogoPoint.Text = "Cogo Point"
        Me.rbCogoPoint.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(62, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "What to place"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbLabel)
        Me.GroupBox1.Controls.Add(Me.rbCogoPoint)
        Me.GroupBox1.Location = New System.Drawing.Point(141, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 49)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'frmPlaceAService
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 245)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtExtendIntoLot)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboLabelStyle)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.txtInvertIncreaseatPipe)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboConnectionPointOnPipe)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmPlaceAService"
        Me.Text = "Place a Service"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboConnectionPointOnPipe As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtInvertIncreaseatPipe As System.Windows.Forms.TextBox
    Friend WithEvents txtGrade As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboLabelStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtExtendIntoLot As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents rbLabel As System.Windows.Forms.RadioButton
    Friend WithEvents rbCogoPoint As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
