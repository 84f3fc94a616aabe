<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVolumeBySlice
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
        Me.cboFirstSurface = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboSecondSurface = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.NumericUpDown()
        Me.txtTo = New System.Windows.Forms.NumericUpDown()
        Me.txtIncrement = New System.Windows.Forms.NumericUpDown()
        Me.txtGridSpacing = New System.Windows.Forms.NumericUpDown()
        Me.txtReportFile = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        CType(Me.txtFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIncrement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGridSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "First Surface"
        '
        'cboFirstSurface
        '
        Me.cboFirstSurface.FormattingEnabled = True
        Me.cboFirstSurface.Location = New System.Drawing.Point(142, 12)
        Me.cboFirstSurface.Name = "cboFirstSurface"
        Me.cboFirstSurface.Size = New System.Drawing.Size(197, 24)
        Me.cboFirstSurface.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Second Surface"
        '
        'cboSecondSurface
        '
        Me.cboSecondSurface.FormattingEnabled = True
        Me.cboSecondSurface.Location = New System.Drawing.Point(142, 42)
        Me.cboSecondSurface.Name = "cboSecondSurface"
        Me.cboSecondSurface.Size = New System.Drawing.Size(197, 24)
        Me.cboSecondSurface.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Process Elevations"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(38, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "From:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(38, 138)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 17)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Increments:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(237, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(25, 17)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "To"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(38, 182)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 17)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Grid Spacing:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 221)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 17)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Report File:"
        '
        'txtFrom
        '
        Me.txtFrom.DecimalPlaces = 2
        Me.txtFrom.Location = New System.Drawing.Point(142, 108)
        Me.txtFrom.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtFrom.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(70, 22)
        Me.txtFrom.TabIndex = 10
        Me.txtFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFrom.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtTo
        '
        Me.txtTo.DecimalPlaces = 2
        Me.txtTo.Location = New System.Drawing.Point(268, 110)
        Me.txtTo.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtTo.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(70, 22)
        Me.txtTo.TabIndex = 11
        Me.txtTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTo.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtIncrement
        '
        Me.txtIncrement.DecimalPlaces = 2
        Me.txtIncrement.Location = New System.Drawing.Point(142, 136)
        Me.txtIncrement.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtIncrement.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(70, 22)
        Me.txtIncrement.TabIndex = 12
        Me.txtIncrement.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtIncrement.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtIncrement.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtGridSpacing
        '
        Me.txtGridSpacing.DecimalPlaces = 2
        Me.txtGridSpacing.Location = New System.Drawing.Point(142, 182)
        Me.txtGridSpacing.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtGridSpacing.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtGridSpacing.Name = "txtGridSpacing"
        Me.txtGridSpacing.Size = New System.Drawing.Size(70, 22)
        Me.txtGridSpacing.TabIndex = 13
        Me.txtGridSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtGridSpacing.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtGridSpacing.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'txtReportFile
        '
        Me.txtReportFile.Location = New System.Drawing.Point(12, 241)
        Me.txtReportFile.Name = "txtReportFile"
        Me.txtReportFile.Size = New System.Drawing.Size(230, 22)
        Me.txtReportFile.TabIndex = 14
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(249, 239)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(90, 26)
        Me.cmdBrowse.TabIndex = 15
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(15, 288)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 26)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(131, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(247, 288)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(90, 26)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmVolumeBySlice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 321)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtReportFile)
        Me.Controls.Add(Me.txtGridSpacing)
        Me.Controls.Add(Me.txtIncrement)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboSecondSurface)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboFirstSurface)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVolumeBySlice"
        Me.Text = "Volumes Between Surfaces and Slice"
        CType(Me.txtFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIncrement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGridSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFirstSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSecondSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtIncrement As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtGridSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtReportFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
