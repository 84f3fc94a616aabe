<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm2D3D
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
        Me.txtTolerance = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkErasePt = New System.Windows.Forms.CheckBox()
        Me.chkMovePlPt = New System.Windows.Forms.CheckBox()
        Me.chkDelOrg = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        CType(Me.txtTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.chkDelOrg)
        Me.Frame1.Controls.Add(Me.chkMovePlPt)
        Me.Frame1.Controls.Add(Me.chkErasePt)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.txtTolerance)
        Me.Frame1.Location = New System.Drawing.Point(12, 2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(253, 148)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'txtTolerance
        '
        Me.txtTolerance.DecimalPlaces = 3
        Me.txtTolerance.Location = New System.Drawing.Point(132, 16)
        Me.txtTolerance.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.txtTolerance.Minimum = New Decimal(New Integer() {1000000000, 0, 0, -2147483648})
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(111, 22)
        Me.txtTolerance.TabIndex = 0
        Me.txtTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTolerance.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Search tolerance:"
        '
        'chkErasePt
        '
        Me.chkErasePt.AutoSize = True
        Me.chkErasePt.Location = New System.Drawing.Point(9, 58)
        Me.chkErasePt.Name = "chkErasePt"
        Me.chkErasePt.Size = New System.Drawing.Size(109, 21)
        Me.chkErasePt.TabIndex = 2
        Me.chkErasePt.Text = "Erase points"
        Me.chkErasePt.UseVisualStyleBackColor = True
        '
        'chkMovePlPt
        '
        Me.chkMovePlPt.AutoSize = True
        Me.chkMovePlPt.Location = New System.Drawing.Point(9, 85)
        Me.chkMovePlPt.Name = "chkMovePlPt"
        Me.chkMovePlPt.Size = New System.Drawing.Size(149, 21)
        Me.chkMovePlPt.TabIndex = 3
        Me.chkMovePlPt.Text = "Move pline to point"
        Me.chkMovePlPt.UseVisualStyleBackColor = True
        '
        'chkDelOrg
        '
        Me.chkDelOrg.AutoSize = True
        Me.chkDelOrg.Location = New System.Drawing.Point(9, 112)
        Me.chkDelOrg.Name = "chkDelOrg"
        Me.chkDelOrg.Size = New System.Drawing.Size(117, 21)
        Me.chkDelOrg.TabIndex = 4
        Me.chkDelOrg.Text = "Erase original"
        Me.chkDelOrg.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 166)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(184, 166)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(98, 166)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 25)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frm2D3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 204)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm2D3D"
        Me.Text = "3D Poly from 2D Pline"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.txtTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Frame1 As GroupBox
    Friend WithEvents txtTolerance As NumericUpDown
    Friend WithEvents chkDelOrg As CheckBox
    Friend WithEvents chkMovePlPt As CheckBox
    Friend WithEvents chkErasePt As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
End Class
