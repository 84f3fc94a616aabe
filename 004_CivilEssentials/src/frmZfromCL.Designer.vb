<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZfromCL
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
        Me.txtPercentGrade = New System.Windows.Forms.NumericUpDown()
        Me.txtDeltaElevation = New System.Windows.Forms.NumericUpDown()
        Me.chkAddDescriptor = New System.Windows.Forms.CheckBox()
        Me.chkAddOffset = New System.Windows.Forms.CheckBox()
        Me.chkAddElevation = New System.Windows.Forms.CheckBox()
        Me.chkPlace = New System.Windows.Forms.CheckBox()
        Me.rbPlacePoint = New System.Windows.Forms.RadioButton()
        Me.rbPlaceBlock = New System.Windows.Forms.RadioButton()
        Me.txtBlockFile = New System.Windows.Forms.TextBox()
        Me.cmdFileSelect = New System.Windows.Forms.Button()
        Me.lblScalefactor = New System.Windows.Forms.Label()
        Me.txtScaleFactor = New System.Windows.Forms.NumericUpDown()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        CType(Me.txtPercentGrade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDeltaElevation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Percent Grade:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Delta Elevation:"
        '
        'txtPercentGrade
        '
        Me.txtPercentGrade.DecimalPlaces = 2
        Me.txtPercentGrade.Location = New System.Drawing.Point(123, 7)
        Me.txtPercentGrade.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtPercentGrade.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtPercentGrade.Name = "txtPercentGrade"
        Me.txtPercentGrade.Size = New System.Drawing.Size(145, 22)
        Me.txtPercentGrade.TabIndex = 2
        Me.txtPercentGrade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDeltaElevation
        '
        Me.txtDeltaElevation.DecimalPlaces = 2
        Me.txtDeltaElevation.Location = New System.Drawing.Point(123, 40)
        Me.txtDeltaElevation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtDeltaElevation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtDeltaElevation.Name = "txtDeltaElevation"
        Me.txtDeltaElevation.Size = New System.Drawing.Size(145, 22)
        Me.txtDeltaElevation.TabIndex = 3
        Me.txtDeltaElevation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkAddDescriptor
        '
        Me.chkAddDescriptor.AutoSize = True
        Me.chkAddDescriptor.Checked = True
        Me.chkAddDescriptor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddDescriptor.Location = New System.Drawing.Point(15, 78)
        Me.chkAddDescriptor.Name = "chkAddDescriptor"
        Me.chkAddDescriptor.Size = New System.Drawing.Size(215, 21)
        Me.chkAddDescriptor.TabIndex = 4
        Me.chkAddDescriptor.Text = "Add descriptor to each label?"
        Me.chkAddDescriptor.UseVisualStyleBackColor = True
        '
        'chkAddOffset
        '
        Me.chkAddOffset.AutoSize = True
        Me.chkAddOffset.Checked = True
        Me.chkAddOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddOffset.Location = New System.Drawing.Point(15, 105)
        Me.chkAddOffset.Name = "chkAddOffset"
        Me.chkAddOffset.Size = New System.Drawing.Size(187, 21)
        Me.chkAddOffset.TabIndex = 5
        Me.chkAddOffset.Text = "Add offset to each label?"
        Me.chkAddOffset.UseVisualStyleBackColor = True
        '
        'chkAddElevation
        '
        Me.chkAddElevation.AutoSize = True
        Me.chkAddElevation.Checked = True
        Me.chkAddElevation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddElevation.Location = New System.Drawing.Point(15, 132)
        Me.chkAddElevation.Name = "chkAddElevation"
        Me.chkAddElevation.Size = New System.Drawing.Size(210, 21)
        Me.chkAddElevation.TabIndex = 6
        Me.chkAddElevation.Text = "Add Elevation to each label?"
        Me.chkAddElevation.UseVisualStyleBackColor = True
        '
        'chkPlace
        '
        Me.chkPlace.AutoSize = True
        Me.chkPlace.Checked = True
        Me.chkPlace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlace.Location = New System.Drawing.Point(15, 159)
        Me.chkPlace.Name = "chkPlace"
        Me.chkPlace.Size = New System.Drawing.Size(158, 21)
        Me.chkPlace.TabIndex = 7
        Me.chkPlace.Text = "Place at each label?"
        Me.chkPlace.UseVisualStyleBackColor = True
        '
        'rbPlacePoint
        '
        Me.rbPlacePoint.AutoSize = True
        Me.rbPlacePoint.Checked = True
        Me.rbPlacePoint.Location = New System.Drawing.Point(31, 186)
        Me.rbPlacePoint.Name = "rbPlacePoint"
        Me.rbPlacePoint.Size = New System.Drawing.Size(171, 21)
        Me.rbPlacePoint.TabIndex = 8
        Me.rbPlacePoint.TabStop = True
        Me.rbPlacePoint.Text = "Place Point"
        Me.rbPlacePoint.UseVisualStyleBackColor = True
        '
        'rbPlaceBlock
        '
        Me.rbPlaceBlock.AutoSize = True
        Me.rbPlaceBlock.Location = New System.Drawing.Point(31, 213)
        Me.rbPlaceBlock.Name = "rbPlaceBlock"
        Me.rbPlaceBlock.Size = New System.Drawing.Size(102, 21)
        Me.rbPlaceBlock.TabIndex = 9
        Me.rbPlaceBlock.Text = "Place Block"
        Me.rbPlaceBlock.UseVisualStyleBackColor = True
        '
        'txtBlockFile
        '
        Me.txtBlockFile.Location = New System.Drawing.Point(31, 240)
        Me.txtBlockFile.Name = "txtBlockFile"
        Me.txtBlockFile.Size = New System.Drawing.Size(166, 22)
        Me.txtBlockFile.TabIndex = 10
        '
        'cmdFileSelect
        '
        Me.cmdFileSelect.Location = New System.Drawing.Point(202, 239)
        Me.cmdFileSelect.Name = "cmdFileSelect"
        Me.cmdFileSelect.Size = New System.Drawing.Size(65, 25)
        Me.cmdFileSelect.TabIndex = 11
        Me.cmdFileSelect.Text = "&Browse"
        Me.cmdFileSelect.UseVisualStyleBackColor = True
        '
        'lblScalefactor
        '
        Me.lblScalefactor.AutoSize = True
        Me.lblScalefactor.Location = New System.Drawing.Point(28, 275)
        Me.lblScalefactor.Name = "lblScalefactor"
        Me.lblScalefactor.Size = New System.Drawing.Size(87, 17)
        Me.lblScalefactor.TabIndex = 12
        Me.lblScalefactor.Text = "Scale Factor"
        '
        'txtScaleFactor
        '
        Me.txtScaleFactor.DecimalPlaces = 2
        Me.txtScaleFactor.Location = New System.Drawing.Point(123, 273)
        Me.txtScaleFactor.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtScaleFactor.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtScaleFactor.Name = "txtScaleFactor"
        Me.txtScaleFactor.Size = New System.Drawing.Size(145, 22)
        Me.txtScaleFactor.TabIndex = 13
        Me.txtScaleFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtScaleFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(15, 326)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 25)
        Me.cmdOk.TabIndex = 14
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(101, 326)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(187, 326)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 25)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmZfromCL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 360)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtScaleFactor)
        Me.Controls.Add(Me.lblScalefactor)
        Me.Controls.Add(Me.cmdFileSelect)
        Me.Controls.Add(Me.txtBlockFile)
        Me.Controls.Add(Me.rbPlaceBlock)
        Me.Controls.Add(Me.rbPlacePoint)
        Me.Controls.Add(Me.chkPlace)
        Me.Controls.Add(Me.chkAddElevation)
        Me.Controls.Add(Me.chkAddOffset)
        Me.Controls.Add(Me.chkAddDescriptor)
        Me.Controls.Add(Me.txtDeltaElevation)
        Me.Controls.Add(Me.txtPercentGrade)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZfromCL"
        Me.Text = "Contoso Land Design"
        CType(Me.txtPercentGrade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDeltaElevation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPercentGrade As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtDeltaElevation As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAddDescriptor As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddOffset As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddElevation As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlace As System.Windows.Forms.CheckBox
    Friend WithEvents rbPlacePoint As System.Windows.Forms.RadioButton
    Friend WithEvents rbPlaceBlock As System.Windows.Forms.RadioButton
    Friend WithEvents txtBlockFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdFileSelect As System.Windows.Forms.Button
    Friend WithEvents lblScalefactor As System.Windows.Forms.Label
    Friend WithEvents txtScaleFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button

End Class
