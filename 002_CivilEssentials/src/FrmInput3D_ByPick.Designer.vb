<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInput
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
        Me.txtR1L = New System.Windows.Forms.ComboBox()
        Me.txtR2E = New System.Windows.Forms.NumericUpDown()
        Me.txtR2O = New System.Windows.Forms.NumericUpDown()
        Me.txtR2L = New System.Windows.Forms.ComboBox()
        Me.txtR1E = New System.Windows.Forms.NumericUpDown()
        Me.grBoxRight4 = New System.Windows.Forms.GroupBox()
        Me.txtR4L = New System.Windows.Forms.ComboBox()
        Me.txtR4E = New System.Windows.Forms.NumericUpDown()
        Me.txtR4O = New System.Windows.Forms.NumericUpDown()
        Me.chkR4B = New System.Windows.Forms.CheckBox()
        Me.chkR4 = New System.Windows.Forms.CheckBox()
        Me.cmdMirror = New System.Windows.Forms.Button()
        Me.chkR1 = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkR2 = New System.Windows.Forms.CheckBox()
        Me.txtR1O = New System.Windows.Forms.NumericUpDown()
        Me.grBoxRight3 = New System.Windows.Forms.GroupBox()
        Me.txtR3L = New System.Windows.Forms.ComboBox()
        Me.txtR3E = New System.Windows.Forms.NumericUpDown()
        Me.txtR3O = New System.Windows.Forms.NumericUpDown()
        Me.chkR3B = New System.Windows.Forms.CheckBox()
        Me.chkR3 = New System.Windows.Forms.CheckBox()
        Me.grBoxRight2 = New System.Windows.Forms.GroupBox()
        Me.gbnPickR2 = New System.Windows.Forms.Button()
        Me.chkR2B = New System.Windows.Forms.CheckBox()
        Me.txtCLL = New System.Windows.Forms.ComboBox()
        Me.grBoxRight1 = New System.Windows.Forms.GroupBox()
        Me.gbnPickR = New System.Windows.Forms.Button()
        Me.chkR1B = New System.Windows.Forms.CheckBox()
        Me.grBoxLeft4 = New System.Windows.Forms.GroupBox()
        Me.txtL4L = New System.Windows.Forms.ComboBox()
        Me.txtL4E = New System.Windows.Forms.NumericUpDown()
        Me.txtL4O = New System.Windows.Forms.NumericUpDown()
        Me.chkL4B = New System.Windows.Forms.CheckBox()
        Me.chkL4 = New System.Windows.Forms.CheckBox()
        Me.grBoxCenter = New System.Windows.Forms.GroupBox()
        Me.txtCLE = New System.Windows.Forms.NumericUpDown()
        Me.txtCLO = New System.Windows.Forms.NumericUpDown()
        Me.chkCL = New System.Windows.Forms.CheckBox()
        Me.txtL3L = New System.Windows.Forms.ComboBox()
        Me.grBoxLeft2 = New System.Windows.Forms.GroupBox()
        Me.gbnPickL2 = New System.Windows.Forms.Button()
        Me.txtL2L = New System.Windows.Forms.ComboBox()
        Me.txtL2E = New System.Windows.Forms.NumericUpDown()
        Me.txtL2O = New System.Windows.Forms.NumericUpDown()
        Me.chkL2B = New System.Windows.Forms.CheckBox()
        Me.chkL2 = New System.Windows.Forms.CheckBox()
        Me.grBoxLeft3 = New System.Windows.Forms.GroupBox()
        Me.txtL3E = New System.Windows.Forms.NumericUpDown()
        Me.txtL3O = New System.Windows.Forms.NumericUpDown()
        Me.chkL3B = New System.Windows.Forms.CheckBox()
        Me.chkL3 = New System.Windows.Forms.CheckBox()
        Me.txtL1L = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtL1E = New System.Windows.Forms.NumericUpDown()
        Me.txtL1O = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grBoxLeft1 = New System.Windows.Forms.GroupBox()
        Me.gbnPickL = New System.Windows.Forms.Button()
        Me.chkL1B = New System.Windows.Forms.CheckBox()
        Me.chkL1 = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdAll = New System.Windows.Forms.Button()
        Me.cmdUnAll = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdRead = New System.Windows.Forms.Button()
        CType(Me.txtR2E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtR2O, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtR1E, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight4.SuspendLayout()
        CType(Me.txtR4E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtR4O, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtR1O, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight3.SuspendLayout()
        CType(Me.txtR3E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtR3O, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight2.SuspendLayout()
        Me.grBoxRight1.SuspendLayout()
        Me.grBoxLeft4.SuspendLayout()
        CType(Me.txtL4E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtL4O, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxCenter.SuspendLayout()
        CType(Me.txtCLE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCLO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft2.SuspendLayout()
        CType(Me.txtL2E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtL2O, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft3.SuspendLayout()
        CType(Me.txtL3E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtL3O, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtL1E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtL1O, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtR1L
        '
        Me.txtR1L.Enabled = False
        Me.txtR1L.FormattingEnabled = True
        Me.txtR1L.Location = New System.Drawing.Point(267, 12)
        Me.txtR1L.Name = "txtR1L"
        Me.txtR1L.Size = New System.Drawing.Size(186, 21)
        Me.txtR1L.TabIndex = 5
        '
        'txtR2E
        '
        Me.txtR2E.DecimalPlaces = 3
        Me.txtR2E.Enabled = False
        Me.txtR2E.Location = New System.Drawing.Point(162, 12)
        Me.txtR2E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR2E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtR2E.Name = "txtR2E"
        Me.txtR2E.Size = New System.Drawing.Size(99, 20)
        Me.txtR2E.TabIndex = 2
        Me.txtR2E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtR2O
        '
        Me.txtR2O.DecimalPlaces = 3
        Me.txtR2O.Enabled = False
        Me.txtR2O.Location = New System.Drawing.Point(57, 12)
        Me.txtR2O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR2O.Name = "txtR2O"
        Me.txtR2O.Size = New System.Drawing.Size(99, 20)
        Me.txtR2O.TabIndex = 1
        Me.txtR2O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtR2L
        '
        Me.txtR2L.Enabled = False
        Me.txtR2L.FormattingEnabled = True
        Me.txtR2L.Location = New System.Drawing.Point(267, 12)
        Me.txtR2L.Name = "txtR2L"
        Me.txtR2L.Size = New System.Drawing.Size(186, 21)
        Me.txtR2L.TabIndex = 5
        '
        'txtR1E
        '
        Me.txtR1E.DecimalPlaces = 3
        Me.txtR1E.Enabled = False
        Me.txtR1E.Location = New System.Drawing.Point(162, 12)
        Me.txtR1E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR1E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtR1E.Name = "txtR1E"
        Me.txtR1E.Size = New System.Drawing.Size(99, 20)
        Me.txtR1E.TabIndex = 2
        Me.txtR1E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grBoxRight4
        '
        Me.grBoxRight4.Controls.Add(Me.txtR4L)
        Me.grBoxRight4.Controls.Add(Me.txtR4E)
        Me.grBoxRight4.Controls.Add(Me.txtR4O)
        Me.grBoxRight4.Controls.Add(Me.chkR4B)
        Me.grBoxRight4.Controls.Add(Me.chkR4)
        Me.grBoxRight4.Location = New System.Drawing.Point(10, 379)
        Me.grBoxRight4.Name = "grBoxRight4"
        Me.grBoxRight4.Size = New System.Drawing.Size(545, 38)
        Me.grBoxRight4.TabIndex = 24
        Me.grBoxRight4.TabStop = False
        Me.grBoxRight4.Text = "Right 4"
        '
        'txtR4L
        '
        Me.txtR4L.Enabled = False
        Me.txtR4L.FormattingEnabled = True
        Me.txtR4L.Location = New System.Drawing.Point(267, 12)
        Me.txtR4L.Name = "txtR4L"
        Me.txtR4L.Size = New System.Drawing.Size(186, 21)
        Me.txtR4L.TabIndex = 5
        '
        'txtR4E
        '
        Me.txtR4E.DecimalPlaces = 3
        Me.txtR4E.Enabled = False
        Me.txtR4E.Location = New System.Drawing.Point(162, 12)
        Me.txtR4E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR4E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtR4E.Name = "txtR4E"
        Me.txtR4E.Size = New System.Drawing.Size(99, 20)
        Me.txtR4E.TabIndex = 2
        Me.txtR4E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtR4O
        '
        Me.txtR4O.DecimalPlaces = 3
        Me.txtR4O.Enabled = False
        Me.txtR4O.Location = New System.Drawing.Point(57, 12)
        Me.txtR4O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR4O.Name = "txtR4O"
        Me.txtR4O.Size = New System.Drawing.Size(99, 20)
        Me.txtR4O.TabIndex = 1
        Me.txtR4O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkR4B
        '
        Me.chkR4B.AutoSize = True
        Me.chkR4B.Enabled = False
        Me.chkR4B.Location = New System.Drawing.Point(465, 15)
        Me.chkR4B.Name = "chkR4B"
        Me.chkR4B.Size = New System.Drawing.Size(15, 14)
        Me.chkR4B.TabIndex = 0
        Me.chkR4B.UseVisualStyleBackColor = True
        '
        'chkR4
        '
        Me.chkR4.AutoSize = True
        Me.chkR4.Location = New System.Drawing.Point(6, 19)
        Me.chkR4.Name = "chkR4"
        Me.chkR4.Size = New System.Drawing.Size(15, 14)
        Me.chkR4.TabIndex = 0
        Me.chkR4.UseVisualStyleBackColor = True
        '
        'cmdMirror
        '
        Me.cmdMirror.Location = New System.Drawing.Point(463, 423)
        Me.cmdMirror.Name = "cmdMirror"
        Me.cmdMirror.Size = New System.Drawing.Size(92, 21)
        Me.cmdMirror.TabIndex = 31
        Me.cmdMirror.Text = "Mirror"
        Me.cmdMirror.UseVisualStyleBackColor = True
        '
        'chkR1
        '
        Me.chkR1.AutoSize = True
        Me.chkR1.Location = New System.Drawing.Point(6, 19)
        Me.chkR1.Name = "chkR1"
        Me.chkR1.Size = New System.Drawing.Size(15, 14)
        Me.chkR1.TabIndex = 0
        Me.chkR1.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(10, 462)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(92, 21)
        Me.cmdOK.TabIndex = 30
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkR2
        '
        Me.chkR2.AutoSize = True
        Me.chkR2.Location = New System.Drawing.Point(6, 19)
        Me.chkR2.Name = "chkR2"
        Me.chkR2.Size = New System.Drawing.Size(15, 14)
        Me.chkR2.TabIndex = 0
        Me.chkR2.UseVisualStyleBackColor = True
        '
        'txtR1O
        '
        Me.txtR1O.DecimalPlaces = 3
        Me.txtR1O.Enabled = False
        Me.txtR1O.Location = New System.Drawing.Point(57, 12)
        Me.txtR1O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR1O.Name = "txtR1O"
        Me.txtR1O.Size = New System.Drawing.Size(99, 20)
        Me.txtR1O.TabIndex = 1
        Me.txtR1O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grBoxRight3
        '
        Me.grBoxRight3.Controls.Add(Me.txtR3L)
        Me.grBoxRight3.Controls.Add(Me.txtR3E)
        Me.grBoxRight3.Controls.Add(Me.txtR3O)
        Me.grBoxRight3.Controls.Add(Me.chkR3B)
        Me.grBoxRight3.Controls.Add(Me.chkR3)
        Me.grBoxRight3.Location = New System.Drawing.Point(10, 335)
        Me.grBoxRight3.Name = "grBoxRight3"
        Me.grBoxRight3.Size = New System.Drawing.Size(545, 38)
        Me.grBoxRight3.TabIndex = 27
        Me.grBoxRight3.TabStop = False
        Me.grBoxRight3.Text = "Right 3"
        '
        'txtR3L
        '
        Me.txtR3L.Enabled = False
        Me.txtR3L.FormattingEnabled = True
        Me.txtR3L.Location = New System.Drawing.Point(267, 12)
        Me.txtR3L.Name = "txtR3L"
        Me.txtR3L.Size = New System.Drawing.Size(186, 21)
        Me.txtR3L.TabIndex = 5
        '
        'txtR3E
        '
        Me.txtR3E.DecimalPlaces = 3
        Me.txtR3E.Enabled = False
        Me.txtR3E.Location = New System.Drawing.Point(162, 12)
        Me.txtR3E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR3E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtR3E.Name = "txtR3E"
        Me.txtR3E.Size = New System.Drawing.Size(99, 20)
        Me.txtR3E.TabIndex = 2
        Me.txtR3E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtR3O
        '
        Me.txtR3O.DecimalPlaces = 3
        Me.txtR3O.Enabled = False
        Me.txtR3O.Location = New System.Drawing.Point(57, 12)
        Me.txtR3O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtR3O.Name = "txtR3O"
        Me.txtR3O.Size = New System.Drawing.Size(99, 20)
        Me.txtR3O.TabIndex = 1
        Me.txtR3O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkR3B
        '
        Me.chkR3B.AutoSize = True
        Me.chkR3B.Enabled = False
        Me.chkR3B.Location = New System.Drawing.Point(465, 15)
        Me.chkR3B.Name = "chkR3B"
        Me.chkR3B.Size = New System.Drawing.Size(15, 14)
        Me.chkR3B.TabIndex = 0
        Me.chkR3B.UseVisualStyleBackColor = True
        '
        'chkR3
        '
        Me.chkR3.AutoSize = True
        Me.chkR3.Location = New System.Drawing.Point(6, 19)
        Me.chkR3.Name = "chkR3"
        Me.chkR3.Size = New System.Drawing.Size(15, 14)
        Me.chkR3.TabIndex = 0
        Me.chkR3.UseVisualStyleBackColor = True
        '
        'grBoxRight2
        '
        Me.grBoxRight2.Controls.Add(Me.gbnPickR2)
        Me.grBoxRight2.Controls.Add(Me.txtR2L)
        Me.grBoxRight2.Controls.Add(Me.txtR2E)
        Me.grBoxRight2.Controls.Add(Me.txtR2O)
        Me.grBoxRight2.Controls.Add(Me.chkR2B)
        Me.grBoxRight2.Controls.Add(Me.chkR2)
        Me.grBoxRight2.Location = New System.Drawing.Point(10, 291)
        Me.grBoxRight2.Name = "grBoxRight2"
        Me.grBoxRight2.Size = New System.Drawing.Size(545, 38)
        Me.grBoxRight2.TabIndex = 26
        Me.grBoxRight2.TabStop = False
        Me.grBoxRight2.Text = "Right 2"
        '
        'gbnPickR2
        '
        Me.gbnPickR2.Enabled = False
        Me.gbnPickR2.Location = New System.Drawing.Point(494, 11)
        Me.gbnPickR2.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnPickR2.Name = "gbnPickR2"
        Me.gbnPickR2.Size = New System.Drawing.Size(34, 20)
        Me.gbnPickR2.TabIndex = 7
        Me.gbnPickR2.Text = "Pick"
        Me.gbnPickR2.UseVisualStyleBackColor = True
        '
        'chkR2B
        '
        Me.chkR2B.AutoSize = True
        Me.chkR2B.Enabled = False
        Me.chkR2B.Location = New System.Drawing.Point(465, 15)
        Me.chkR2B.Name = "chkR2B"
        Me.chkR2B.Size = New System.Drawing.Size(15, 14)
        Me.chkR2B.TabIndex = 0
        Me.chkR2B.UseVisualStyleBackColor = True
        '
        'txtCLL
        '
        Me.txtCLL.Enabled = False
        Me.txtCLL.FormattingEnabled = True
        Me.txtCLL.Location = New System.Drawing.Point(267, 12)
        Me.txtCLL.Name = "txtCLL"
        Me.txtCLL.Size = New System.Drawing.Size(186, 21)
        Me.txtCLL.TabIndex = 5
        '
        'grBoxRight1
        '
        Me.grBoxRight1.Controls.Add(Me.gbnPickR)
        Me.grBoxRight1.Controls.Add(Me.txtR1L)
        Me.grBoxRight1.Controls.Add(Me.txtR1E)
        Me.grBoxRight1.Controls.Add(Me.txtR1O)
        Me.grBoxRight1.Controls.Add(Me.chkR1B)
        Me.grBoxRight1.Controls.Add(Me.chkR1)
        Me.grBoxRight1.Location = New System.Drawing.Point(10, 247)
        Me.grBoxRight1.Name = "grBoxRight1"
        Me.grBoxRight1.Size = New System.Drawing.Size(545, 38)
        Me.grBoxRight1.TabIndex = 22
        Me.grBoxRight1.TabStop = False
        Me.grBoxRight1.Text = "Right 1"
        '
        'gbnPickR
        '
        Me.gbnPickR.Enabled = False
        Me.gbnPickR.Location = New System.Drawing.Point(494, 11)
        Me.gbnPickR.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnPickR.Name = "gbnPickR"
        Me.gbnPickR.Size = New System.Drawing.Size(34, 20)
        Me.gbnPickR.TabIndex = 6
        Me.gbnPickR.Text = "Pick"
        Me.gbnPickR.UseVisualStyleBackColor = True
        '
        'chkR1B
        '
        Me.chkR1B.AutoSize = True
        Me.chkR1B.Enabled = False
        Me.chkR1B.Location = New System.Drawing.Point(465, 15)
        Me.chkR1B.Name = "chkR1B"
        Me.chkR1B.Size = New System.Drawing.Size(15, 14)
        Me.chkR1B.TabIndex = 0
        Me.chkR1B.UseVisualStyleBackColor = True
        '
        'grBoxLeft4
        '
        Me.grBoxLeft4.Controls.Add(Me.txtL4L)
        Me.grBoxLeft4.Controls.Add(Me.txtL4E)
        Me.grBoxLeft4.Controls.Add(Me.txtL4O)
        Me.grBoxLeft4.Controls.Add(Me.chkL4B)
        Me.grBoxLeft4.Controls.Add(Me.chkL4)
        Me.grBoxLeft4.Location = New System.Drawing.Point(10, 27)
        Me.grBoxLeft4.Name = "grBoxLeft4"
        Me.grBoxLeft4.Size = New System.Drawing.Size(545, 38)
        Me.grBoxLeft4.TabIndex = 17
        Me.grBoxLeft4.TabStop = False
        Me.grBoxLeft4.Text = "Left 4"
        '
        'txtL4L
        '
        Me.txtL4L.Enabled = False
        Me.txtL4L.FormattingEnabled = True
        Me.txtL4L.Location = New System.Drawing.Point(267, 11)
        Me.txtL4L.Name = "txtL4L"
        Me.txtL4L.Size = New System.Drawing.Size(186, 21)
        Me.txtL4L.TabIndex = 5
        '
        'txtL4E
        '
        Me.txtL4E.DecimalPlaces = 3
        Me.txtL4E.Enabled = False
        Me.txtL4E.Location = New System.Drawing.Point(162, 11)
        Me.txtL4E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL4E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtL4E.Name = "txtL4E"
        Me.txtL4E.Size = New System.Drawing.Size(99, 20)
        Me.txtL4E.TabIndex = 2
        Me.txtL4E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL4O
        '
        Me.txtL4O.DecimalPlaces = 3
        Me.txtL4O.Enabled = False
        Me.txtL4O.Location = New System.Drawing.Point(57, 11)
        Me.txtL4O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL4O.Name = "txtL4O"
        Me.txtL4O.Size = New System.Drawing.Size(99, 20)
        Me.txtL4O.TabIndex = 1
        Me.txtL4O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkL4B
        '
        Me.chkL4B.AutoSize = True
        Me.chkL4B.Enabled = False
        Me.chkL4B.Location = New System.Drawing.Point(465, 14)
        Me.chkL4B.Name = "chkL4B"
        Me.chkL4B.Size = New System.Drawing.Size(15, 14)
        Me.chkL4B.TabIndex = 0
        Me.chkL4B.UseVisualStyleBackColor = True
        '
        'chkL4
        '
        Me.chkL4.AutoSize = True
        Me.chkL4.Location = New System.Drawing.Point(6, 19)
        Me.chkL4.Name = "chkL4"
        Me.chkL4.Size = New System.Drawing.Size(15, 14)
        Me.chkL4.TabIndex = 0
        Me.chkL4.UseVisualStyleBackColor = True
        '
        'grBoxCenter
        '
        Me.grBoxCenter.Controls.Add(Me.txtCLL)
        Me.grBoxCenter.Controls.Add(Me.txtCLE)
        Me.grBoxCenter.Controls.Add(Me.txtCLO)
        Me.grBoxCenter.Controls.Add(Me.chkCL)
        Me.grBoxCenter.Location = New System.Drawing.Point(10, 203)
        Me.grBoxCenter.Name = "grBoxCenter"
        Me.grBoxCenter.Size = New System.Drawing.Size(545, 38)
        Me.grBoxCenter.TabIndex = 23
        Me.grBoxCenter.TabStop = False
        Me.grBoxCenter.Text = "Center"
        '
        'txtCLE
        '
        Me.txtCLE.DecimalPlaces = 3
        Me.txtCLE.Enabled = False
        Me.txtCLE.Location = New System.Drawing.Point(162, 12)
        Me.txtCLE.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtCLE.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtCLE.Name = "txtCLE"
        Me.txtCLE.Size = New System.Drawing.Size(99, 20)
        Me.txtCLE.TabIndex = 2
        Me.txtCLE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCLO
        '
        Me.txtCLO.DecimalPlaces = 3
        Me.txtCLO.Enabled = False
        Me.txtCLO.Location = New System.Drawing.Point(57, 12)
        Me.txtCLO.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtCLO.Name = "txtCLO"
        Me.txtCLO.Size = New System.Drawing.Size(99, 20)
        Me.txtCLO.TabIndex = 1
        Me.txtCLO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkCL
        '
        Me.chkCL.AutoSize = True
        Me.chkCL.Location = New System.Drawing.Point(6, 19)
        Me.chkCL.Name = "chkCL"
        Me.chkCL.Size = New System.Drawing.Size(15, 14)
        Me.chkCL.TabIndex = 0
        Me.chkCL.UseVisualStyleBackColor = True
        '
        'txtL3L
        '
        Me.txtL3L.Enabled = False
        Me.txtL3L.FormattingEnabled = True
        Me.txtL3L.Location = New System.Drawing.Point(267, 12)
        Me.txtL3L.Name = "txtL3L"
        Me.txtL3L.Size = New System.Drawing.Size(186, 21)
        Me.txtL3L.TabIndex = 5
        '
        'grBoxLeft2
        '
        Me.grBoxLeft2.Controls.Add(Me.gbnPickL2)
        Me.grBoxLeft2.Controls.Add(Me.txtL2L)
        Me.grBoxLeft2.Controls.Add(Me.txtL2E)
        Me.grBoxLeft2.Controls.Add(Me.txtL2O)
        Me.grBoxLeft2.Controls.Add(Me.chkL2B)
        Me.grBoxLeft2.Controls.Add(Me.chkL2)
        Me.grBoxLeft2.Location = New System.Drawing.Point(10, 115)
        Me.grBoxLeft2.Name = "grBoxLeft2"
        Me.grBoxLeft2.Size = New System.Drawing.Size(545, 38)
        Me.grBoxLeft2.TabIndex = 19
        Me.grBoxLeft2.TabStop = False
        Me.grBoxLeft2.Text = "Left 2"
        '
        'gbnPickL2
        '
        Me.gbnPickL2.Enabled = False
        Me.gbnPickL2.Location = New System.Drawing.Point(494, 12)
        Me.gbnPickL2.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnPickL2.Name = "gbnPickL2"
        Me.gbnPickL2.Size = New System.Drawing.Size(34, 20)
        Me.gbnPickL2.TabIndex = 9
        Me.gbnPickL2.Text = "Pick"
        Me.gbnPickL2.UseVisualStyleBackColor = True
        '
        'txtL2L
        '
        Me.txtL2L.Enabled = False
        Me.txtL2L.FormattingEnabled = True
        Me.txtL2L.Location = New System.Drawing.Point(267, 12)
        Me.txtL2L.Name = "txtL2L"
        Me.txtL2L.Size = New System.Drawing.Size(186, 21)
        Me.txtL2L.TabIndex = 5
        '
        'txtL2E
        '
        Me.txtL2E.DecimalPlaces = 3
        Me.txtL2E.Enabled = False
        Me.txtL2E.Location = New System.Drawing.Point(162, 12)
        Me.txtL2E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL2E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtL2E.Name = "txtL2E"
        Me.txtL2E.Size = New System.Drawing.Size(99, 20)
        Me.txtL2E.TabIndex = 2
        Me.txtL2E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL2O
        '
        Me.txtL2O.DecimalPlaces = 3
        Me.txtL2O.Enabled = False
        Me.txtL2O.Location = New System.Drawing.Point(57, 12)
        Me.txtL2O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL2O.Name = "txtL2O"
        Me.txtL2O.Size = New System.Drawing.Size(99, 20)
        Me.txtL2O.TabIndex = 1
        Me.txtL2O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkL2B
        '
        Me.chkL2B.AutoSize = True
        Me.chkL2B.Enabled = False
        Me.chkL2B.Location = New System.Drawing.Point(465, 15)
        Me.chkL2B.Name = "chkL2B"
        Me.chkL2B.Size = New System.Drawing.Size(15, 14)
        Me.chkL2B.TabIndex = 0
        Me.chkL2B.UseVisualStyleBackColor = True
        '
        'chkL2
        '
        Me.chkL2.AutoSize = True
        Me.chkL2.Location = New System.Drawing.Point(6, 19)
        Me.chkL2.Name = "chkL2"
        Me.chkL2.Size = New System.Drawing.Size(15, 14)
        Me.chkL2.TabIndex = 0
        Me.chkL2.UseVisualStyleBackColor = True
        '
        'grBoxLeft3
        '
        Me.grBoxLeft3.Controls.Add(Me.txtL3L)
        Me.grBoxLeft3.Controls.Add(Me.txtL3E)
        Me.grBoxLeft3.Controls.Add(Me.txtL3O)
        Me.grBoxLeft3.Controls.Add(Me.chkL3B)
        Me.grBoxLeft3.Controls.Add(Me.chkL3)
        Me.grBoxLeft3.Location = New System.Drawing.Point(10, 71)
        Me.grBoxLeft3.Name = "grBoxLeft3"
        Me.grBoxLeft3.Size = New System.Drawing.Size(545, 38)
        Me.grBoxLeft3.TabIndex = 18
        Me.grBoxLeft3.TabStop = False
        Me.grBoxLeft3.Text = "Left 3"
        '
        'txtL3E
        '
        Me.txtL3E.DecimalPlaces = 3
        Me.txtL3E.Enabled = False
        Me.txtL3E.Location = New System.Drawing.Point(162, 12)
        Me.txtL3E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL3E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtL3E.Name = "txtL3E"
        Me.txtL3E.Size = New System.Drawing.Size(99, 20)
        Me.txtL3E.TabIndex = 2
        Me.txtL3E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL3O
        '
        Me.txtL3O.DecimalPlaces = 3
        Me.txtL3O.Enabled = False
        Me.txtL3O.Location = New System.Drawing.Point(57, 12)
        Me.txtL3O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL3O.Name = "txtL3O"
        Me.txtL3O.Size = New System.Drawing.Size(99, 20)
        Me.txtL3O.TabIndex = 1
        Me.txtL3O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkL3B
        '
        Me.chkL3B.AutoSize = True
        Me.chkL3B.Enabled = False
        Me.chkL3B.Location = New System.Drawing.Point(465, 14)
        Me.chkL3B.Name = "chkL3B"
        Me.chkL3B.Size = New System.Drawing.Size(15, 14)
        Me.chkL3B.TabIndex = 0
        Me.chkL3B.UseVisualStyleBackColor = True
        '
        'chkL3
        '
        Me.chkL3.AutoSize = True
        Me.chkL3.Location = New System.Drawing.Point(6, 19)
        Me.chkL3.Name = "chkL3"
        Me.chkL3.Size = New System.Drawing.Size(15, 14)
        Me.chkL3.TabIndex = 0
        Me.chkL3.UseVisualStyleBackColor = True
        '
        'txtL1L
        '
        Me.txtL1L.Enabled = False
        Me.txtL1L.FormattingEnabled = True
        Me.txtL1L.Location = New System.Drawing.Point(267, 12)
        Me.txtL1L.Name = "txtL1L"
        Me.txtL1L.Size = New System.Drawing.Size(186, 21)
        Me.txtL1L.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(350, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Layer"
        '
        'txtL1E
        '
        Me.txtL1E.DecimalPlaces = 3
        Me.txtL1E.Enabled = False
        Me.txtL1E.Location = New System.Drawing.Point(162, 12)
        Me.txtL1E.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL1E.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtL1E.Name = "txtL1E"
        Me.txtL1E.Size = New System.Drawing.Size(99, 20)
        Me.txtL1E.TabIndex = 2
        Me.txtL1E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL1O
        '
        Me.txtL1O.DecimalPlaces = 3
        Me.txtL1O.Enabled = False
        Me.txtL1O.Location = New System.Drawing.Point(57, 12)
        Me.txtL1O.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtL1O.Name = "txtL1O"
        Me.txtL1O.Size = New System.Drawing.Size(99, 20)
        Me.txtL1O.TabIndex = 1
        Me.txtL1O.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(198, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Elev Diff"
        '
        'grBoxLeft1
        '
        Me.grBoxLeft1.Controls.Add(Me.gbnPickL)
        Me.grBoxLeft1.Controls.Add(Me.txtL1L)
        Me.grBoxLeft1.Controls.Add(Me.txtL1E)
        Me.grBoxLeft1.Controls.Add(Me.txtL1O)
        Me.grBoxLeft1.Controls.Add(Me.chkL1B)
        Me.grBoxLeft1.Controls.Add(Me.chkL1)
        Me.grBoxLeft1.Location = New System.Drawing.Point(10, 159)
        Me.grBoxLeft1.Name = "grBoxLeft1"
        Me.grBoxLeft1.Size = New System.Drawing.Size(545, 38)
        Me.grBoxLeft1.TabIndex = 20
        Me.grBoxLeft1.TabStop = False
        Me.grBoxLeft1.Text = "Left 1"
        '
        'gbnPickL
        '
        Me.gbnPickL.Enabled = False
        Me.gbnPickL.Location = New System.Drawing.Point(494, 11)
        Me.gbnPickL.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnPickL.Name = "gbnPickL"
        Me.gbnPickL.Size = New System.Drawing.Size(34, 20)
        Me.gbnPickL.TabIndex = 8
        Me.gbnPickL.Text = "Pick"
        Me.gbnPickL.UseVisualStyleBackColor = True
        '
        'chkL1B
        '
        Me.chkL1B.AutoSize = True
        Me.chkL1B.Enabled = False
        Me.chkL1B.Location = New System.Drawing.Point(465, 15)
        Me.chkL1B.Name = "chkL1B"
        Me.chkL1B.Size = New System.Drawing.Size(15, 14)
        Me.chkL1B.TabIndex = 0
        Me.chkL1B.UseVisualStyleBackColor = True
        '
        'chkL1
        '
        Me.chkL1.AutoSize = True
        Me.chkL1.Location = New System.Drawing.Point(6, 19)
        Me.chkL1.Name = "chkL1"
        Me.chkL1.Size = New System.Drawing.Size(15, 14)
        Me.chkL1.TabIndex = 0
        Me.chkL1.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(108, 462)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(92, 21)
        Me.cmdCancel.TabIndex = 32
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(100, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Offset"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(472, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Block at End"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(463, 462)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(92, 21)
        Me.cmdHelp.TabIndex = 33
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdAll
        '
        Me.cmdAll.Location = New System.Drawing.Point(10, 423)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(92, 21)
        Me.cmdAll.TabIndex = 34
        Me.cmdAll.Text = "Check All"
        Me.cmdAll.UseVisualStyleBackColor = True
        '
        'cmdUnAll
        '
        Me.cmdUnAll.Location = New System.Drawing.Point(108, 423)
        Me.cmdUnAll.Name = "cmdUnAll"
        Me.cmdUnAll.Size = New System.Drawing.Size(92, 21)
        Me.cmdUnAll.TabIndex = 35
        Me.cmdUnAll.Text = "Uncheck All"
        Me.cmdUnAll.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(334, 423)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(92, 21)
        Me.cmdSave.TabIndex = 36
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdRead
        '
        Me.cmdRead.Location = New System.Drawing.Point(236, 423)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(92, 21)
        Me.cmdRead.TabIndex = 37
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'frmInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 488)
        Me.Controls.Add(Me.cmdRead)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdUnAll)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.grBoxRight4)
        Me.Controls.Add(Me.cmdMirror)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grBoxRight3)
        Me.Controls.Add(Me.grBoxRight2)
        Me.Controls.Add(Me.grBoxRight1)
        Me.Controls.Add(Me.grBoxLeft4)
        Me.Controls.Add(Me.grBoxCenter)
        Me.Controls.Add(Me.grBoxLeft2)
        Me.Controls.Add(Me.grBoxLeft3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.grBoxLeft1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmInput"
        Me.Text = "Mutiply 3D Polyline"
        CType(Me.txtR2E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtR2O, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtR1E, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight4.ResumeLayout(False)
        Me.grBoxRight4.PerformLayout()
        CType(Me.txtR4E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtR4O, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtR1O, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight3.ResumeLayout(False)
        Me.grBoxRight3.PerformLayout()
        CType(Me.txtR3E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtR3O, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight2.ResumeLayout(False)
        Me.grBoxRight2.PerformLayout()
        Me.grBoxRight1.ResumeLayout(False)
        Me.grBoxRight1.PerformLayout()
        Me.grBoxLeft4.ResumeLayout(False)
        Me.grBoxLeft4.PerformLayout()
        CType(Me.txtL4E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtL4O, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxCenter.ResumeLayout(False)
        Me.grBoxCenter.PerformLayout()
        CType(Me.txtCLE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCLO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft2.ResumeLayout(False)
        Me.grBoxLeft2.PerformLayout()
        CType(Me.txtL2E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtL2O, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft3.ResumeLayout(False)
        Me.grBoxLeft3.PerformLayout()
        CType(Me.txtL3E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtL3O, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtL1E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtL1O, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft1.ResumeLayout(False)
        Me.grBoxLeft1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtR1L As System.Windows.Forms.ComboBox
    Friend WithEvents txtR2E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtR2O As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtR2L As System.Windows.Forms.ComboBox
    Friend WithEvents txtR1E As System.Windows.Forms.NumericUpDown
    Friend WithEvents grBoxRight4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtR4L As System.Windows.Forms.ComboBox
    Friend WithEvents txtR4E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtR4O As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkR4 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdMirror As System.Windows.Forms.Button
    Friend WithEvents chkR1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkR2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtR1O As System.Windows.Forms.NumericUpDown
    Friend WithEvents grBoxRight3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtR3L As System.Windows.Forms.ComboBox
    Friend WithEvents txtR3E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtR3O As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkR3 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxRight2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCLL As System.Windows.Forms.ComboBox
    Friend WithEvents grBoxRight1 As System.Windows.Forms.GroupBox
    Friend WithEvents grBoxLeft4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtL4L As System.Windows.Forms.ComboBox
    Friend WithEvents txtL4E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtL4O As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkL4 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxCenter As System.Windows.Forms.GroupBox
    Friend WithEvents txtCLE As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtCLO As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkCL As System.Windows.Forms.CheckBox
    Friend WithEvents txtL3L As System.Windows.Forms.ComboBox
    Friend WithEvents grBoxLeft2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtL2L As System.Windows.Forms.ComboBox
    Friend WithEvents txtL2E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtL2O As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkL2 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxLeft3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtL3E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtL3O As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkL3 As System.Windows.Forms.CheckBox
    Friend WithEvents txtL1L As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtL1E As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtL1O As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grBoxLeft1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkL1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkR4B As System.Windows.Forms.CheckBox
    Friend WithEvents chkR3B As System.Windows.Forms.CheckBox
    Friend WithEvents chkR2B As System.Windows.Forms.CheckBox
    Friend WithEvents chkR1B As System.Windows.Forms.CheckBox
    Friend WithEvents chkL4B As System.Windows.Forms.CheckBox
    Friend WithEvents chkL2B As System.Windows.Forms.CheckBox
    Friend WithEvents chkL3B As System.Windows.Forms.CheckBox
    Friend WithEvents chkL1B As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdAll As System.Windows.Forms.Button
    Friend WithEvents cmdUnAll As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents gbnPickR2 As System.Windows.Forms.Button
    Friend WithEvents gbnPickR As System.Windows.Forms.Button
    Friend WithEvents gbnPickL As System.Windows.Forms.Button
    Friend WithEvents gbnPickL2 As System.Windows.Forms.Button
End Class
