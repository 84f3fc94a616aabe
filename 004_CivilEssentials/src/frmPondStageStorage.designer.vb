<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPondStageStorage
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
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.txtIncrement = New System.Windows.Forms.TextBox()
        Me.cboSurface = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSelectSurface = New System.Windows.Forms.Button()
        Me.cboSurface2 = New System.Windows.Forms.ComboBox()
        Me.optSelPline = New System.Windows.Forms.RadioButton()
        Me.optMinMax = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.txtExportData2CSV = New System.Windows.Forms.TextBox()
        Me.chkExportData2CSV = New System.Windows.Forms.CheckBox()
        Me.chkInclSurfaceArea = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(38, 358)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 32)
        Me.cmdOk.TabIndex = 14
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(123, 358)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 32)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Surface"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Start Elevation"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "End Elevation"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 110)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Increment"
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(109, 48)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(62, 20)
        Me.txtStart.TabIndex = 1
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(109, 79)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(63, 20)
        Me.txtEnd.TabIndex = 2
        '
        'txtIncrement
        '
        Me.txtIncrement.Location = New System.Drawing.Point(109, 110)
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(63, 20)
        Me.txtIncrement.TabIndex = 3
        Me.txtIncrement.Text = "1"
        '
        'cboSurface
        '
        Me.cboSurface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSurface.FormattingEnabled = True
        Me.cboSurface.Location = New System.Drawing.Point(109, 16)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.Size = New System.Drawing.Size(175, 21)
        Me.cboSurface.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmdSelectSurface)
        Me.GroupBox1.Controls.Add(Me.cboSurface2)
        Me.GroupBox1.Controls.Add(Me.optSelPline)
        Me.GroupBox1.Controls.Add(Me.optMinMax)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 163)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(259, 94)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pond Boundary:"
        '
        'cmdSelectSurface
        '
        Me.cmdSelectSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectSurface.Location = New System.Drawing.Point(222, 37)
        Me.cmdSelectSurface.Name = "cmdSelectSurface"
        Me.cmdSelectSurface.Size = New System.Drawing.Size(28, 19)
        Me.cmdSelectSurface.TabIndex = 8
        Me.cmdSelectSurface.Text = "..."
        Me.cmdSelectSurface.UseVisualStyleBackColor = True
        '
        'cboSurface2
        '
        Me.cboSurface2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSurface2.FormattingEnabled = True
        Me.cboSurface2.Location = New System.Drawing.Point(41, 37)
        Me.cboSurface2.Name = "cboSurface2"
        Me.cboSurface2.Size = New System.Drawing.Size(179, 21)
        Me.cboSurface2.TabIndex = 7
        '
        'optSelPline
        '
        Me.optSelPline.AutoSize = True
        Me.optSelPline.Location = New System.Drawing.Point(22, 64)
        Me.optSelPline.Name = "optSelPline"
        Me.optSelPline.Size = New System.Drawing.Size(129, 17)
        Me.optSelPline.TabIndex = 9
        Me.optSelPline.Text = "Select Pline Boundary"
        Me.optSelPline.UseVisualStyleBackColor = True
        '
        'optMinMax
        '
        Me.optMinMax.AutoSize = True
        Me.optMinMax.Checked = True
        Me.optMinMax.Location = New System.Drawing.Point(22, 19)
        Me.optMinMax.Name = "optMinMax"
        Me.optMinMax.Size = New System.Drawing.Size(110, 17)
        Me.optMinMax.TabIndex = 6
        Me.optMinMax.TabStop = True
        Me.optMinMax.Text = "Surface Boundary"
        Me.optMinMax.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmdBrowse)
        Me.GroupBox2.Controls.Add(Me.txtExportData2CSV)
        Me.GroupBox2.Controls.Add(Me.chkExportData2CSV)
        Me.GroupBox2.Location = New System.Drawing.Point(23, 264)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(257, 75)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Export Data to CSV file"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(215, 47)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(30, 20)
        Me.cmdBrowse.TabIndex = 13
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtExportData2CSV
        '
        Me.txtExportData2CSV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExportData2CSV.Location = New System.Drawing.Point(17, 47)
        Me.txtExportData2CSV.Name = "txtExportData2CSV"
        Me.txtExportData2CSV.Size = New System.Drawing.Size(191, 20)
        Me.txtExportData2CSV.TabIndex = 12
        '
        'chkExportData2CSV
        '
        Me.chkExportData2CSV.AutoSize = True
        Me.chkExportData2CSV.Checked = True
        Me.chkExportData2CSV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportData2CSV.Location = New System.Drawing.Point(17, 23)
        Me.chkExportData2CSV.Name = "chkExportData2CSV"
        Me.chkExportData2CSV.Size = New System.Drawing.Size(134, 17)
        Me.chkExportData2CSV.TabIndex = 11
        Me.chkExportData2CSV.Text = "Export Data to CSV file"
        Me.chkExportData2CSV.UseVisualStyleBackColor = True
        '
        'chkInclSurfaceArea
        '
        Me.chkInclSurfaceArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkInclSurfaceArea.AutoSize = True
        Me.chkInclSurfaceArea.Location = New System.Drawing.Point(21, 140)
        Me.chkInclSurfaceArea.Name = "chkInclSurfaceArea"
        Me.chkInclSurfaceArea.Size = New System.Drawing.Size(193, 17)
        Me.chkInclSurfaceArea.TabIndex = 4
        Me.chkInclSurfaceArea.Text = "Include Surface Areas (runs slower)"
        Me.chkInclSurfaceArea.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(209, 358)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 32)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmPondStageStorage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(302, 402)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.chkInclSurfaceArea)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cboSurface)
        Me.Controls.Add(Me.txtIncrement)
        Me.Controls.Add(Me.txtEnd)
        Me.Controls.Add(Me.txtStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimumSize = New System.Drawing.Size(280, 428)
        Me.Name = "frmPondStageStorage"
        Me.Text = "Pond Storage from Seldador Software Inc."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtIncrement As System.Windows.Forms.TextBox
    Friend WithEvents cboSurface As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optSelPline As System.Windows.Forms.RadioButton
    Friend WithEvents optMinMax As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents txtExportData2CSV As System.Windows.Forms.TextBox
    Friend WithEvents chkExportData2CSV As System.Windows.Forms.CheckBox
    Friend WithEvents chkInclSurfaceArea As System.Windows.Forms.CheckBox
    Friend WithEvents cboSurface2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSelectSurface As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
