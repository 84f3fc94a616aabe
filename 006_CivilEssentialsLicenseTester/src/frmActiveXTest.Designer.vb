<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActiveXTest
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents rbN030day As System.Windows.Forms.RadioButton
	Public WithEvents rbRegular As System.Windows.Forms.RadioButton
	Public WithEvents cmdGetSettings As System.Windows.Forms.Button
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents cmdCheckinAll As System.Windows.Forms.Button
	Public WithEvents txtVersion As System.Windows.Forms.TextBox
	Public WithEvents cmdDiagnostics As System.Windows.Forms.Button
	Public WithEvents _Checkout_1 As System.Windows.Forms.Button
	Public WithEvents cboLicense As System.Windows.Forms.ComboBox
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents lblRetValue As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Shape1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbN030day = New System.Windows.Forms.RadioButton()
        Me.rbRegular = New System.Windows.Forms.RadioButton()
        Me.cmdGetSettings = New System.Windows.Forms.Button()
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.cmdCheckinAll = New System.Windows.Forms.Button()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.cmdDiagnostics = New System.Windows.Forms.Button()
        Me._Checkout_1 = New System.Windows.Forms.Button()
        Me.cboLicense = New System.Windows.Forms.ComboBox()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.lblRetValue = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Shape1 = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'rbN030day
        '
        Me.rbN030day.BackColor = System.Drawing.SystemColors.Control
        Me.rbN030day.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbN030day.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbN030day.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbN030day.Location = New System.Drawing.Point(216, 80)
        Me.rbN030day.Name = "rbN030day"
        Me.rbN030day.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbN030day.Size = New System.Drawing.Size(209, 17)
        Me.rbN030day.TabIndex = 14
        Me.rbN030day.TabStop = True
        Me.rbN030day.Text = "Restricted (no 30 day Trial)"
        Me.rbN030day.UseVisualStyleBackColor = False
        '
        'rbRegular
        '
        Me.rbRegular.BackColor = System.Drawing.SystemColors.Control
        Me.rbRegular.Checked = True
        Me.rbRegular.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbRegular.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRegular.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbRegular.Location = New System.Drawing.Point(216, 64)
        Me.rbRegular.Name = "rbRegular"
        Me.rbRegular.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbRegular.Size = New System.Drawing.Size(217, 17)
        Me.rbRegular.TabIndex = 13
        Me.rbRegular.TabStop = True
        Me.rbRegular.Text = "Regular Checkout (allows 30 day Trial)"
        Me.rbRegular.UseVisualStyleBackColor = False
        '
        'cmdGetSettings
        '
        Me.cmdGetSettings.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGetSettings.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGetSettings.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGetSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGetSettings.Location = New System.Drawing.Point(256, 192)
        Me.cmdGetSettings.Name = "cmdGetSettings"
        Me.cmdGetSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGetSettings.Size = New System.Drawing.Size(113, 33)
        Me.cmdGetSettings.TabIndex = 12
        Me.cmdGetSettings.Text = "Get Internal Settings"
        Me.cmdGetSettings.UseVisualStyleBackColor = False
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.ItemHeight = 14
        Me.List1.Location = New System.Drawing.Point(16, 232)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(425, 116)
        Me.List1.TabIndex = 11
        '
        'cmdCheckinAll
        '
        Me.cmdCheckinAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCheckinAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCheckinAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCheckinAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCheckinAll.Location = New System.Drawing.Point(16, 144)
        Me.cmdCheckinAll.Name = "cmdCheckinAll"
        Me.cmdCheckinAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCheckinAll.Size = New System.Drawing.Size(113, 33)
        Me.cmdCheckinAll.TabIndex = 10
        Me.cmdCheckinAll.Text = "Check In All"
        Me.cmdCheckinAll.UseVisualStyleBackColor = False
        '
        'txtVersion
        '
        Me.txtVersion.AcceptsReturn = True
        Me.txtVersion.BackColor = System.Drawing.SystemColors.Window
        Me.txtVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVersion.Location = New System.Drawing.Point(216, 40)
        Me.txtVersion.MaxLength = 0
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVersion.Size = New System.Drawing.Size(49, 20)
        Me.txtVersion.TabIndex = 8
        Me.txtVersion.Text = "1"
        '
        'cmdDiagnostics
        '
        Me.cmdDiagnostics.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDiagnostics.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDiagnostics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDiagnostics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDiagnostics.Location = New System.Drawing.Point(16, 192)
        Me.cmdDiagnostics.Name = "cmdDiagnostics"
        Me.cmdDiagnostics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDiagnostics.Size = New System.Drawing.Size(113, 33)
        Me.cmdDiagnostics.TabIndex = 4
        Me.cmdDiagnostics.Text = "Diagnostics"
        Me.cmdDiagnostics.UseVisualStyleBackColor = False
        '
        '_Checkout_1
        '
        Me._Checkout_1.BackColor = System.Drawing.SystemColors.Control
        Me._Checkout_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Checkout_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Checkout_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Checkout_1.Location = New System.Drawing.Point(16, 16)
        Me._Checkout_1.Name = "_Checkout_1"
        Me._Checkout_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Checkout_1.Size = New System.Drawing.Size(113, 33)
        Me._Checkout_1.TabIndex = 3
        Me._Checkout_1.Text = "Checkout"
        Me._Checkout_1.UseVisualStyleBackColor = False
        '
        'cboLicense
        '
        Me.cboLicense.BackColor = System.Drawing.SystemColors.Window
        Me.cboLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLicense.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLicense.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLicense.Items.AddRange(New Object() {"Test", "Seldador Software", "---------------------", "Pipe Utilities", "    PipeTools", "    HydraFlow Tools", "    HydroCad Tools", "---------------------", "SiteTools", "    Dynalot", "    Street Tools", "    Many Areas", "    Site Drafting Tools", "    Site Express Tools", "---------------------", "Road Tools", "    Alignment Tools", "    Profile Tools", "    Road Section Tools", "    RiverTools", "    Rail Tools", "    Road Plan Tools", "    Road Design Tools", "    Road Express Tools", "    Road Grade Reports", "---------------------", "Survey Tools", "    Survey to Plan", "    Breakline Designer", "    Point Groups", "    SurveyDrafting", "    Layout Tools", "    Survey Express", "MappingTools", "ConCast Pipe", "Contractor Tools"})
        Me.cboLicense.Location = New System.Drawing.Point(216, 16)
        Me.cboLicense.Name = "cboLicense"
        Me.cboLicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLicense.Size = New System.Drawing.Size(201, 22)
        Me.cboLicense.TabIndex = 2
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(136, 192)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(113, 33)
        Me.cmdEdit.TabIndex = 1
        Me.cmdEdit.Text = "Edit License Settings"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(189, 364)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(89, 33)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(8, 184)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(448, 1)
        Me.Line2.TabIndex = 25
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(8, 360)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(448, 1)
        Me.Line1.TabIndex = 26
        '
        'lblRetValue
        '
        Me.lblRetValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRetValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRetValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRetValue.Location = New System.Drawing.Point(219, 112)
        Me.lblRetValue.Name = "lblRetValue"
        Me.lblRetValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRetValue.Size = New System.Drawing.Size(46, 17)
        Me.lblRetValue.TabIndex = 9
        Me.lblRetValue.Text = "-"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(136, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Version"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(136, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "License"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(144, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(70, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Return Code"
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Shape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Shape1.Location = New System.Drawing.Point(136, 104)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(135, 33)
        Me.Shape1.TabIndex = 27
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(395, 103)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(45, 32)
        Me.cmdClear.TabIndex = 28
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(270, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 33)
        Me.Label4.TabIndex = 29
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(276, 112)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(110, 17)
        Me.lblDate.TabIndex = 30
        Me.lblDate.Text = "-"
        '
        'frmActiveXTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(467, 419)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.rbN030day)
        Me.Controls.Add(Me.rbRegular)
        Me.Controls.Add(Me.cmdGetSettings)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.cmdCheckinAll)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.cmdDiagnostics)
        Me.Controls.Add(Me._Checkout_1)
        Me.Controls.Add(Me.cboLicense)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.lblRetValue)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Shape1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmActiveXTest"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Standard Tester"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
#End Region
End Class
