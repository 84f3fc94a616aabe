<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRawFlexTest
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents List1 As System.Windows.Forms.ListBox
    Public WithEvents txtLicenseLocation As System.Windows.Forms.TextBox
    Public WithEvents cboLicense As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Hostid As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents Crypt As System.Windows.Forms.Button
    Public WithEvents Heartbeat As System.Windows.Forms.Button
    Public WithEvents Checkin As System.Windows.Forms.Button
    Public WithEvents _Checkout_1 As System.Windows.Forms.Button
    Public WithEvents _Init_0 As System.Windows.Forms.Button
    Public WithEvents cmdCheckinAll As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtVersion As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRawFlexTest))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.List1 = New System.Windows.Forms.ListBox
        Me.txtLicenseLocation = New System.Windows.Forms.TextBox
        Me.cboLicense = New System.Windows.Forms.ComboBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Hostid = New System.Windows.Forms.Button
        Me.Exit_Renamed = New System.Windows.Forms.Button
        Me.Crypt = New System.Windows.Forms.Button
        Me.Heartbeat = New System.Windows.Forms.Button
        Me.Checkin = New System.Windows.Forms.Button
        Me._Checkout_1 = New System.Windows.Forms.Button
        Me._Init_0 = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.cmdCheckinAll = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmRawFlexTest
        '
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "License Testing Utility"
        Me.ClientSize = New System.Drawing.Size(516, 509)
        Me.Location = New System.Drawing.Point(119, 122)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmRawFlexTest"
        '
        'List1
        '
        Me.List1.Size = New System.Drawing.Size(153, 72)
        Me.List1.Location = New System.Drawing.Point(208, 176)
        Me.List1.TabIndex = 16
        Me.List1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.CausesValidation = True
        Me.List1.Enabled = True
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.IntegralHeight = True
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Sorted = False
        Me.List1.TabStop = True
        Me.List1.Visible = True
        Me.List1.MultiColumn = False
        Me.List1.Name = "List1"
        '
        'txtLicenseLocation
        '
        Me.txtLicenseLocation.AutoSize = False
        Me.txtLicenseLocation.Font = New System.Drawing.Font("Franklin Gothic Medium", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseLocation.Size = New System.Drawing.Size(289, 19)
        Me.txtLicenseLocation.Location = New System.Drawing.Point(208, 80)
        Me.txtLicenseLocation.TabIndex = 9
        Me.txtLicenseLocation.Text = "c:\program files\civil essentials 3"
        Me.txtLicenseLocation.AcceptsReturn = True
        Me.txtLicenseLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtLicenseLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtLicenseLocation.CausesValidation = True
        Me.txtLicenseLocation.Enabled = True
        Me.txtLicenseLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLicenseLocation.HideSelection = True
        Me.txtLicenseLocation.ReadOnly = False
        Me.txtLicenseLocation.MaxLength = 0
        Me.txtLicenseLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLicenseLocation.Multiline = False
        Me.txtLicenseLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLicenseLocation.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtLicenseLocation.TabStop = True
        Me.txtLicenseLocation.Visible = True
        Me.txtLicenseLocation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtLicenseLocation.Name = "txtLicenseLocation"
        '
        'cboLicense
        '
        Me.cboLicense.Size = New System.Drawing.Size(201, 21)
        Me.cboLicense.Location = New System.Drawing.Point(208, 104)
        Me.cboLicense.Items.AddRange(New Object(){"Test", "Seldador Software", "---------------------", "Pipe Utilities", "    PipeTools", "    HydraFlow Tools", "    HydraCad Tools", "---------------------", "SiteTools", "    Dynalot", "    Street Tools", "    Many Areas", "    Site Drafting Tools", "    Site Express Tools", "---------------------", "Road Tools", "    Alignment Tools", "    Profile Tools", "    Road Section Tools", "    RiverTools", "    Rail Tools", "    Road Plan Tools", "    Road Design Tools", "    Road Express Tools", "    Road Grade Reports", "---------------------", "Survey Tools", "    Survey to Plan", "    Breakline Designer", "    Point Groups", "    SurveyDrafting", "    Layout Tools", "    Survey Express", "MappingTools", "ConCast Pipe", "Contractor Tools"})
        Me.cboLicense.TabIndex = 8
        Me.cboLicense.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLicense.BackColor = System.Drawing.SystemColors.Window
        Me.cboLicense.CausesValidation = True
        Me.cboLicense.Enabled = True
        Me.cboLicense.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLicense.IntegralHeight = True
        Me.cboLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLicense.Sorted = False
        Me.cboLicense.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboLicense.TabStop = True
        Me.cboLicense.Visible = True
        Me.cboLicense.Name = "cboLicense"
        '
        'Text1
        '
        Me.Text1.AutoSize = False
        Me.Text1.Size = New System.Drawing.Size(489, 145)
        Me.Text1.Location = New System.Drawing.Point(8, 320)
        Me.Text1.TabIndex = 7
        Me.Text1.Text = "Text1"
        Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.AcceptsReturn = True
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.CausesValidation = True
        Me.Text1.Enabled = True
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.HideSelection = True
        Me.Text1.ReadOnly = False
        Me.Text1.MaxLength = 0
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Multiline = False
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.Text1.TabStop = True
        Me.Text1.Visible = True
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Text1.Name = "Text1"
        '
        'Hostid
        '
        Me.Hostid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Hostid.Text = "Hostid"
        Me.Hostid.Size = New System.Drawing.Size(81, 25)
        Me.Hostid.Location = New System.Drawing.Point(104, 280)
        Me.Hostid.TabIndex = 6
        Me.Hostid.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hostid.BackColor = System.Drawing.SystemColors.Control
        Me.Hostid.CausesValidation = True
        Me.Hostid.Enabled = True
        Me.Hostid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Hostid.Cursor = System.Windows.Forms.Cursors.Default
        Me.Hostid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hostid.TabStop = True
        Me.Hostid.Name = "Hostid"
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Exit_Renamed
        Me.Exit_Renamed.Text = "Close"
        Me.Exit_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.Exit_Renamed.Location = New System.Drawing.Point(216, 472)
        Me.Exit_Renamed.TabIndex = 5
        Me.Exit_Renamed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.CausesValidation = True
        Me.Exit_Renamed.Enabled = True
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.TabStop = True
        Me.Exit_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Exit_Renamed.Name = "Exit_Renamed"
        '
        'Crypt
        '
        Me.Crypt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Crypt.BackColor = System.Drawing.SystemColors.Control
        Me.Crypt.Text = "Crypt"
        Me.Crypt.Size = New System.Drawing.Size(81, 25)
        Me.Crypt.Location = New System.Drawing.Point(16, 280)
        Me.Crypt.TabIndex = 4
        Me.Crypt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Crypt.CausesValidation = True
        Me.Crypt.Enabled = True
        Me.Crypt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Crypt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Crypt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Crypt.TabStop = True
        Me.Crypt.Name = "Crypt"
        '
        'Heartbeat
        '
        Me.Heartbeat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Heartbeat.BackColor = System.Drawing.SystemColors.Control
        Me.Heartbeat.Text = "Heartbeat"
        Me.Heartbeat.Size = New System.Drawing.Size(73, 25)
        Me.Heartbeat.Location = New System.Drawing.Point(16, 176)
        Me.Heartbeat.TabIndex = 3
        Me.Heartbeat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Heartbeat.CausesValidation = True
        Me.Heartbeat.Enabled = True
        Me.Heartbeat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Heartbeat.Cursor = System.Windows.Forms.Cursors.Default
        Me.Heartbeat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Heartbeat.TabStop = True
        Me.Heartbeat.Name = "Heartbeat"
        '
        'Checkin
        '
        Me.Checkin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Checkin.BackColor = System.Drawing.SystemColors.Control
        Me.Checkin.Text = "Checkin"
        Me.Checkin.Size = New System.Drawing.Size(89, 25)
        Me.Checkin.Location = New System.Drawing.Point(104, 176)
        Me.Checkin.TabIndex = 2
        Me.Checkin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Checkin.CausesValidation = True
        Me.Checkin.Enabled = True
        Me.Checkin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkin.TabStop = True
        Me.Checkin.Name = "Checkin"
        '
        'Checkout[1]
        '
        Me._Checkout_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Checkout_1.BackColor = System.Drawing.SystemColors.Control
        Me._Checkout_1.Text = "Checkout"
        Me._Checkout_1.Size = New System.Drawing.Size(81, 25)
        Me._Checkout_1.Location = New System.Drawing.Point(16, 80)
        Me._Checkout_1.TabIndex = 1
        Me._Checkout_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Checkout_1.CausesValidation = True
        Me._Checkout_1.Enabled = True
        Me._Checkout_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Checkout_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Checkout_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Checkout_1.TabStop = True
        Me._Checkout_1.Name = "_Checkout_1"
        '
        'Init[0]
        '
        Me._Init_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Init_0.BackColor = System.Drawing.SystemColors.Control
        Me._Init_0.Text = "Init"
        Me._Init_0.Size = New System.Drawing.Size(81, 25)
        Me._Init_0.Location = New System.Drawing.Point(16, 24)
        Me._Init_0.TabIndex = 0
        Me._Init_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Init_0.CausesValidation = True
        Me._Init_0.Enabled = True
        Me._Init_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Init_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Init_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Init_0.TabStop = True
        Me._Init_0.Name = "_Init_0"
        '
        'Frame3
        '
        Me.Frame3.Text = "Step 3"
        Me.Frame3.Size = New System.Drawing.Size(497, 97)
        Me.Frame3.Location = New System.Drawing.Point(8, 160)
        Me.Frame3.TabIndex = 12
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Enabled = True
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Visible = True
        Me.Frame3.Name = "Frame3"
        '
        'cmdCheckinAll
        '
        Me.cmdCheckinAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCheckinAll.Text = "Check In All"
        Me.cmdCheckinAll.Size = New System.Drawing.Size(89, 25)
        Me.cmdCheckinAll.Location = New System.Drawing.Point(96, 56)
        Me.cmdCheckinAll.TabIndex = 17
        Me.cmdCheckinAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCheckinAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCheckinAll.CausesValidation = True
        Me.cmdCheckinAll.Enabled = True
        Me.cmdCheckinAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCheckinAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCheckinAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCheckinAll.TabStop = True
        Me.cmdCheckinAll.Name = "cmdCheckinAll"
        '
        'Frame4
        '
        Me.Frame4.Text = "Misc"
        Me.Frame4.Size = New System.Drawing.Size(497, 49)
        Me.Frame4.Location = New System.Drawing.Point(8, 264)
        Me.Frame4.TabIndex = 13
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Enabled = True
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Visible = True
        Me.Frame4.Name = "Frame4"
        '
        'Frame1
        '
        Me.Frame1.Text = "Step 1"
        Me.Frame1.Size = New System.Drawing.Size(497, 49)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.TabIndex = 10
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Name = "Frame1"
        '
        'Frame2
        '
        Me.Frame2.Text = "Step 2"
        Me.Frame2.Size = New System.Drawing.Size(497, 89)
        Me.Frame2.Location = New System.Drawing.Point(8, 64)
        Me.Frame2.TabIndex = 11
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Enabled = True
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Visible = True
        Me.Frame2.Name = "Frame2"
        '
        'txtVersion
        '
        Me.txtVersion.AutoSize = False
        Me.txtVersion.Size = New System.Drawing.Size(49, 19)
        Me.txtVersion.Location = New System.Drawing.Point(200, 64)
        Me.txtVersion.TabIndex = 19
        Me.txtVersion.Text = "1"
        Me.txtVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVersion.AcceptsReturn = True
        Me.txtVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtVersion.BackColor = System.Drawing.SystemColors.Window
        Me.txtVersion.CausesValidation = True
        Me.txtVersion.Enabled = True
        Me.txtVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVersion.HideSelection = True
        Me.txtVersion.ReadOnly = False
        Me.txtVersion.MaxLength = 0
        Me.txtVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVersion.Multiline = False
        Me.txtVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVersion.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtVersion.TabStop = True
        Me.txtVersion.Visible = True
        Me.txtVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtVersion.Name = "txtVersion"
        '
        'Label1
        '
        Me.Label1.Text = "Version"
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.Location = New System.Drawing.Point(104, 64)
        Me.Label1.TabIndex = 18
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        '
        'Label3
        '
        Me.Label3.Text = "License"
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.Location = New System.Drawing.Point(104, 40)
        Me.Label3.TabIndex = 15
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Enabled = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.UseMnemonic = True
        Me.Label3.Visible = True
        Me.Label3.AutoSize = False
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        Me.Label2.Text = "License Location"
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.Location = New System.Drawing.Point(96, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Enabled = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.UseMnemonic = True
        Me.Label2.Visible = True
        Me.Label2.AutoSize = False
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Name = "Label2"
        '
        'Controls Added
        '
        Me.Controls.Add(List1)
        Me.Controls.Add(txtLicenseLocation)
        Me.Controls.Add(cboLicense)
        Me.Controls.Add(Text1)
        Me.Controls.Add(Hostid)
        Me.Controls.Add(Exit_Renamed)
        Me.Controls.Add(Crypt)
        Me.Controls.Add(Heartbeat)
        Me.Controls.Add(Checkin)
        Me.Controls.Add(_Checkout_1)
        Me.Controls.Add(_Init_0)
        Me.Controls.Add(Frame3)
        Me.Controls.Add(Frame4)
        Me.Controls.Add(Frame1)
        Me.Controls.Add(Frame2)
        Me.Frame3.Controls.Add(cmdCheckinAll)
        Me.Frame2.Controls.Add(txtVersion)
        Me.Frame2.Controls.Add(Label1)
        Me.Frame2.Controls.Add(Label3)
        Me.Frame2.Controls.Add(Label2)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
