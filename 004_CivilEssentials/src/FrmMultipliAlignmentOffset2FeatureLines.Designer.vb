<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMultipliAlignmentOffset2FeatureLines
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
        Me.grBoxLeft4 = New System.Windows.Forms.GroupBox()
        Me.LayerLeft4 = New System.Windows.Forms.ComboBox()
        Me.DeltaLeft4 = New System.Windows.Forms.NumericUpDown()
        Me.GradeLeft4 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetLeft4 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxLeft4 = New System.Windows.Forms.CheckBox()
        Me.grBoxLeft3 = New System.Windows.Forms.GroupBox()
        Me.LayerLeft3 = New System.Windows.Forms.ComboBox()
        Me.DeltaLeft3 = New System.Windows.Forms.NumericUpDown()
        Me.GradeLeft3 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetLeft3 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxLeft3 = New System.Windows.Forms.CheckBox()
        Me.grBoxLeft2 = New System.Windows.Forms.GroupBox()
        Me.LayerLeft2 = New System.Windows.Forms.ComboBox()
        Me.DeltaLeft2 = New System.Windows.Forms.NumericUpDown()
        Me.GradeLeft2 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetLeft2 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxLeft2 = New System.Windows.Forms.CheckBox()
        Me.grBoxLeft1 = New System.Windows.Forms.GroupBox()
        Me.LayerLeft1 = New System.Windows.Forms.ComboBox()
        Me.DeltaLeft1 = New System.Windows.Forms.NumericUpDown()
        Me.GradeLeft1 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetLeft1 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxLeft1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grBoxCenter = New System.Windows.Forms.GroupBox()
        Me.LayerCenter = New System.Windows.Forms.ComboBox()
        Me.DeltaCenter = New System.Windows.Forms.NumericUpDown()
        Me.GradeCenter = New System.Windows.Forms.NumericUpDown()
        Me.OffsetCenter = New System.Windows.Forms.NumericUpDown()
        Me.chBoxCenter = New System.Windows.Forms.CheckBox()
        Me.grBoxRight1 = New System.Windows.Forms.GroupBox()
        Me.LayerRight1 = New System.Windows.Forms.ComboBox()
        Me.DeltaRight1 = New System.Windows.Forms.NumericUpDown()
        Me.GradeRight1 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetRight1 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxRight1 = New System.Windows.Forms.CheckBox()
        Me.grBoxRight2 = New System.Windows.Forms.GroupBox()
        Me.LayerRight2 = New System.Windows.Forms.ComboBox()
        Me.DeltaRight2 = New System.Windows.Forms.NumericUpDown()
        Me.GradeRight2 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetRight2 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxRight2 = New System.Windows.Forms.CheckBox()
        Me.grBoxRight3 = New System.Windows.Forms.GroupBox()
        Me.LayerRight3 = New System.Windows.Forms.ComboBox()
        Me.DeltaRight3 = New System.Windows.Forms.NumericUpDown()
        Me.GradeRight3 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetRight3 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxRight3 = New System.Windows.Forms.CheckBox()
        Me.grBoxRight4 = New System.Windows.Forms.GroupBox()
        Me.LayerRight4 = New System.Windows.Forms.ComboBox()
        Me.DeltaRight4 = New System.Windows.Forms.NumericUpDown()
        Me.GradeRight4 = New System.Windows.Forms.NumericUpDown()
        Me.OffsetRight4 = New System.Windows.Forms.NumericUpDown()
        Me.chBoxRight4 = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnMirror = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grBoxLeft4.SuspendLayout()
        CType(Me.DeltaLeft4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeLeft4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetLeft4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft3.SuspendLayout()
        CType(Me.DeltaLeft3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeLeft3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetLeft3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft2.SuspendLayout()
        CType(Me.DeltaLeft2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeLeft2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetLeft2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxLeft1.SuspendLayout()
        CType(Me.DeltaLeft1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeLeft1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetLeft1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxCenter.SuspendLayout()
        CType(Me.DeltaCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight1.SuspendLayout()
        CType(Me.DeltaRight1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeRight1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetRight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight2.SuspendLayout()
        CType(Me.DeltaRight2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeRight2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetRight2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight3.SuspendLayout()
        CType(Me.DeltaRight3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeRight3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetRight3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBoxRight4.SuspendLayout()
        CType(Me.DeltaRight4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradeRight4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetRight4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grBoxLeft4
        '
        Me.grBoxLeft4.Controls.Add(Me.LayerLeft4)
        Me.grBoxLeft4.Controls.Add(Me.DeltaLeft4)
        Me.grBoxLeft4.Controls.Add(Me.GradeLeft4)
        Me.grBoxLeft4.Controls.Add(Me.OffsetLeft4)
        Me.grBoxLeft4.Controls.Add(Me.chBoxLeft4)
        Me.grBoxLeft4.Location = New System.Drawing.Point(12, 27)
        Me.grBoxLeft4.Name = "grBoxLeft4"
        Me.grBoxLeft4.Size = New System.Drawing.Size(564, 38)
        Me.grBoxLeft4.TabIndex = 0
        Me.grBoxLeft4.TabStop = False
        Me.grBoxLeft4.Text = "Left 4"
        '
        'LayerLeft4
        '
        Me.LayerLeft4.FormattingEnabled = True
        Me.LayerLeft4.Location = New System.Drawing.Point(372, 11)
        Me.LayerLeft4.Name = "LayerLeft4"
        Me.LayerLeft4.Size = New System.Drawing.Size(186, 21)
        Me.LayerLeft4.TabIndex = 5
        '
        'DeltaLeft4
        '
        Me.DeltaLeft4.DecimalPlaces = 3
        Me.DeltaLeft4.Location = New System.Drawing.Point(267, 11)
        Me.DeltaLeft4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaLeft4.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaLeft4.Name = "DeltaLeft4"
        Me.DeltaLeft4.Size = New System.Drawing.Size(99, 20)
        Me.DeltaLeft4.TabIndex = 4
        Me.DeltaLeft4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeLeft4
        '
        Me.GradeLeft4.DecimalPlaces = 3
        Me.GradeLeft4.Location = New System.Drawing.Point(162, 11)
        Me.GradeLeft4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeLeft4.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeLeft4.Name = "GradeLeft4"
        Me.GradeLeft4.Size = New System.Drawing.Size(99, 20)
        Me.GradeLeft4.TabIndex = 2
        Me.GradeLeft4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetLeft4
        '
        Me.OffsetLeft4.DecimalPlaces = 3
        Me.OffsetLeft4.Location = New System.Drawing.Point(57, 11)
        Me.OffsetLeft4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetLeft4.Name = "OffsetLeft4"
        Me.OffsetLeft4.Size = New System.Drawing.Size(99, 20)
        Me.OffsetLeft4.TabIndex = 1
        Me.OffsetLeft4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxLeft4
        '
        Me.chBoxLeft4.AutoSize = True
        Me.chBoxLeft4.Location = New System.Drawing.Point(6, 19)
        Me.chBoxLeft4.Name = "chBoxLeft4"
        Me.chBoxLeft4.Size = New System.Drawing.Size(15, 14)
        Me.chBoxLeft4.TabIndex = 0
        Me.chBoxLeft4.UseVisualStyleBackColor = True
        '
        'grBoxLeft3
        '
        Me.grBoxLeft3.Controls.Add(Me.LayerLeft3)
        Me.grBoxLeft3.Controls.Add(Me.DeltaLeft3)
        Me.grBoxLeft3.Controls.Add(Me.GradeLeft3)
        Me.grBoxLeft3.Controls.Add(Me.OffsetLeft3)
        Me.grBoxLeft3.Controls.Add(Me.chBoxLeft3)
        Me.grBoxLeft3.Location = New System.Drawing.Point(12, 71)
        Me.grBoxLeft3.Name = "grBoxLeft3"
        Me.grBoxLeft3.Size = New System.Drawing.Size(564, 38)
        Me.grBoxLeft3.TabIndex = 6
        Me.grBoxLeft3.TabStop = False
        Me.grBoxLeft3.Text = "Left 3"
        '
        'LayerLeft3
        '
        Me.LayerLeft3.FormattingEnabled = True
        Me.LayerLeft3.Location = New System.Drawing.Point(372, 12)
        Me.LayerLeft3.Name = "LayerLeft3"
        Me.LayerLeft3.Size = New System.Drawing.Size(186, 21)
        Me.LayerLeft3.TabIndex = 5
        '
        'DeltaLeft3
        '
        Me.DeltaLeft3.DecimalPlaces = 3
        Me.DeltaLeft3.Location = New System.Drawing.Point(267, 12)
        Me.DeltaLeft3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaLeft3.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaLeft3.Name = "DeltaLeft3"
        Me.DeltaLeft3.Size = New System.Drawing.Size(99, 20)
        Me.DeltaLeft3.TabIndex = 4
        Me.DeltaLeft3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeLeft3
        '
        Me.GradeLeft3.DecimalPlaces = 3
        Me.GradeLeft3.Location = New System.Drawing.Point(162, 12)
        Me.GradeLeft3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeLeft3.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeLeft3.Name = "GradeLeft3"
        Me.GradeLeft3.Size = New System.Drawing.Size(99, 20)
        Me.GradeLeft3.TabIndex = 2
        Me.GradeLeft3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetLeft3
        '
        Me.OffsetLeft3.DecimalPlaces = 3
        Me.OffsetLeft3.Location = New System.Drawing.Point(57, 12)
        Me.OffsetLeft3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetLeft3.Name = "OffsetLeft3"
        Me.OffsetLeft3.Size = New System.Drawing.Size(99, 20)
        Me.OffsetLeft3.TabIndex = 1
        Me.OffsetLeft3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxLeft3
        '
        Me.chBoxLeft3.AutoSize = True
        Me.chBoxLeft3.Location = New System.Drawing.Point(6, 19)
        Me.chBoxLeft3.Name = "chBoxLeft3"
        Me.chBoxLeft3.Size = New System.Drawing.Size(15, 14)
        Me.chBoxLeft3.TabIndex = 0
        Me.chBoxLeft3.UseVisualStyleBackColor = True
        '
        'grBoxLeft2
        '
        Me.grBoxLeft2.Controls.Add(Me.LayerLeft2)
        Me.grBoxLeft2.Controls.Add(Me.DeltaLeft2)
        Me.grBoxLeft2.Controls.Add(Me.GradeLeft2)
        Me.grBoxLeft2.Controls.Add(Me.OffsetLeft2)
        Me.grBoxLeft2.Controls.Add(Me.chBoxLeft2)
        Me.grBoxLeft2.Location = New System.Drawing.Point(12, 115)
        Me.grBoxLeft2.Name = "grBoxLeft2"
        Me.grBoxLeft2.Size = New System.Drawing.Size(564, 38)
        Me.grBoxLeft2.TabIndex = 7
        Me.grBoxLeft2.TabStop = False
        Me.grBoxLeft2.Text = "Left 2"
        '
        'LayerLeft2
        '
        Me.LayerLeft2.FormattingEnabled = True
        Me.LayerLeft2.Location = New System.Drawing.Point(372, 12)
        Me.LayerLeft2.Name = "LayerLeft2"
        Me.LayerLeft2.Size = New System.Drawing.Size(186, 21)
        Me.LayerLeft2.TabIndex = 5
        '
        'DeltaLeft2
        '
        Me.DeltaLeft2.DecimalPlaces = 3
        Me.DeltaLeft2.Location = New System.Drawing.Point(267, 12)
        Me.DeltaLeft2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaLeft2.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaLeft2.Name = "DeltaLeft2"
        Me.DeltaLeft2.Size = New System.Drawing.Size(99, 20)
        Me.DeltaLeft2.TabIndex = 4
        Me.DeltaLeft2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeLeft2
        '
        Me.GradeLeft2.DecimalPlaces = 3
        Me.GradeLeft2.Location = New System.Drawing.Point(162, 12)
        Me.GradeLeft2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeLeft2.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeLeft2.Name = "GradeLeft2"
        Me.GradeLeft2.Size = New System.Drawing.Size(99, 20)
        Me.GradeLeft2.TabIndex = 2
        Me.GradeLeft2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetLeft2
        '
        Me.OffsetLeft2.DecimalPlaces = 3
        Me.OffsetLeft2.Location = New System.Drawing.Point(57, 12)
        Me.OffsetLeft2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetLeft2.Name = "OffsetLeft2"
        Me.OffsetLeft2.Size = New System.Drawing.Size(99, 20)
        Me.OffsetLeft2.TabIndex = 1
        Me.OffsetLeft2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxLeft2
        '
        Me.chBoxLeft2.AutoSize = True
        Me.chBoxLeft2.Location = New System.Drawing.Point(6, 19)
        Me.chBoxLeft2.Name = "chBoxLeft2"
        Me.chBoxLeft2.Size = New System.Drawing.Size(15, 14)
        Me.chBoxLeft2.TabIndex = 0
        Me.chBoxLeft2.UseVisualStyleBackColor = True
        '
        'grBoxLeft1
        '
        Me.grBoxLeft1.Controls.Add(Me.LayerLeft1)
        Me.grBoxLeft1.Controls.Add(Me.DeltaLeft1)
        Me.grBoxLeft1.Controls.Add(Me.GradeLeft1)
        Me.grBoxLeft1.Controls.Add(Me.OffsetLeft1)
        Me.grBoxLeft1.Controls.Add(Me.chBoxLeft1)
        Me.grBoxLeft1.Location = New System.Drawing.Point(12, 159)
        Me.grBoxLeft1.Name = "grBoxLeft1"
        Me.grBoxLeft1.Size = New System.Drawing.Size(564, 38)
        Me.grBoxLeft1.TabIndex = 8
        Me.grBoxLeft1.TabStop = False
        Me.grBoxLeft1.Text = "Left 1"
        '
        'LayerLeft1
        '
        Me.LayerLeft1.FormattingEnabled = True
        Me.LayerLeft1.Location = New System.Drawing.Point(372, 12)
        Me.LayerLeft1.Name = "LayerLeft1"
        Me.LayerLeft1.Size = New System.Drawing.Size(186, 21)
        Me.LayerLeft1.TabIndex = 5
        '
        'DeltaLeft1
        '
        Me.DeltaLeft1.DecimalPlaces = 3
        Me.DeltaLeft1.Location = New System.Drawing.Point(267, 12)
        Me.DeltaLeft1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaLeft1.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaLeft1.Name = "DeltaLeft1"
        Me.DeltaLeft1.Size = New System.Drawing.Size(99, 20)
        Me.DeltaLeft1.TabIndex = 4
        Me.DeltaLeft1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeLeft1
        '
        Me.GradeLeft1.DecimalPlaces = 3
        Me.GradeLeft1.Location = New System.Drawing.Point(162, 12)
        Me.GradeLeft1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeLeft1.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeLeft1.Name = "GradeLeft1"
        Me.GradeLeft1.Size = New System.Drawing.Size(99, 20)
        Me.GradeLeft1.TabIndex = 2
        Me.GradeLeft1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetLeft1
        '
        Me.OffsetLeft1.DecimalPlaces = 3
        Me.OffsetLeft1.Location = New System.Drawing.Point(57, 12)
        Me.OffsetLeft1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetLeft1.Name = "OffsetLeft1"
        Me.OffsetLeft1.Size = New System.Drawing.Size(99, 20)
        Me.OffsetLeft1.TabIndex = 1
        Me.OffsetLeft1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxLeft1
        '
        Me.chBoxLeft1.AutoSize = True
        Me.chBoxLeft1.Location = New System.Drawing.Point(6, 19)
        Me.chBoxLeft1.Name = "chBoxLeft1"
        Me.chBoxLeft1.Size = New System.Drawing.Size(15, 14)
        Me.chBoxLeft1.TabIndex = 0
        Me.chBoxLeft1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(102, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Offset"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(200, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Grade"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(306, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Delta"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(447, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Layer"
        '
        'grBoxCenter
        '
        Me.grBoxCenter.Controls.Add(Me.LayerCenter)
        Me.grBoxCenter.Controls.Add(Me.DeltaCenter)
        Me.grBoxCenter.Controls.Add(Me.GradeCenter)
        Me.grBoxCenter.Controls.Add(Me.OffsetCenter)
        Me.grBoxCenter.Controls.Add(Me.chBoxCenter)
        Me.grBoxCenter.Location = New System.Drawing.Point(12, 203)
        Me.grBoxCenter.Name = "grBoxCenter"
        Me.grBoxCenter.Size = New System.Drawing.Size(564, 38)
        Me.grBoxCenter.TabIndex = 9
        Me.grBoxCenter.TabStop = False
        Me.grBoxCenter.Text = "Center"
        '
        'LayerCenter
        '
        Me.LayerCenter.FormattingEnabled = True
        Me.LayerCenter.Location = New System.Drawing.Point(372, 12)
        Me.LayerCenter.Name = "LayerCenter"
        Me.LayerCenter.Size = New System.Drawing.Size(186, 21)
        Me.LayerCenter.TabIndex = 5
        '
        'DeltaCenter
        '
        Me.DeltaCenter.DecimalPlaces = 3
        Me.DeltaCenter.Location = New System.Drawing.Point(267, 12)
        Me.DeltaCenter.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaCenter.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaCenter.Name = "DeltaCenter"
        Me.DeltaCenter.Size = New System.Drawing.Size(99, 20)
        Me.DeltaCenter.TabIndex = 4
        Me.DeltaCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeCenter
        '
        Me.GradeCenter.DecimalPlaces = 3
        Me.GradeCenter.Location = New System.Drawing.Point(162, 12)
        Me.GradeCenter.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeCenter.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeCenter.Name = "GradeCenter"
        Me.GradeCenter.Size = New System.Drawing.Size(99, 20)
        Me.GradeCenter.TabIndex = 2
        Me.GradeCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetCenter
        '
        Me.OffsetCenter.DecimalPlaces = 3
        Me.OffsetCenter.Location = New System.Drawing.Point(57, 12)
        Me.OffsetCenter.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetCenter.Name = "OffsetCenter"
        Me.OffsetCenter.Size = New System.Drawing.Size(99, 20)
        Me.OffsetCenter.TabIndex = 1
        Me.OffsetCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxCenter
        '
        Me.chBoxCenter.AutoSize = True
        Me.chBoxCenter.Location = New System.Drawing.Point(6, 19)
        Me.chBoxCenter.Name = "chBoxCenter"
        Me.chBoxCenter.Size = New System.Drawing.Size(15, 14)
        Me.chBoxCenter.TabIndex = 0
        Me.chBoxCenter.UseVisualStyleBackColor = True
        '
        'grBoxRight1
        '
        Me.grBoxRight1.Controls.Add(Me.LayerRight1)
        Me.grBoxRight1.Controls.Add(Me.DeltaRight1)
        Me.grBoxRight1.Controls.Add(Me.GradeRight1)
        Me.grBoxRight1.Controls.Add(Me.OffsetRight1)
        Me.grBoxRight1.Controls.Add(Me.chBoxRight1)
        Me.grBoxRight1.Location = New System.Drawing.Point(12, 247)
        Me.grBoxRight1.Name = "grBoxRight1"
        Me.grBoxRight1.Size = New System.Drawing.Size(564, 38)
        Me.grBoxRight1.TabIndex = 9
        Me.grBoxRight1.TabStop = False
        Me.grBoxRight1.Text = "Right 1"
        '
        'LayerRight1
        '
        Me.LayerRight1.FormattingEnabled = True
        Me.LayerRight1.Location = New System.Drawing.Point(372, 12)
        Me.LayerRight1.Name = "LayerRight1"
        Me.LayerRight1.Size = New System.Drawing.Size(186, 21)
        Me.LayerRight1.TabIndex = 5
        '
        'DeltaRight1
        '
        Me.DeltaRight1.DecimalPlaces = 3
        Me.DeltaRight1.Location = New System.Drawing.Point(267, 12)
        Me.DeltaRight1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaRight1.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaRight1.Name = "DeltaRight1"
        Me.DeltaRight1.Size = New System.Drawing.Size(99, 20)
        Me.DeltaRight1.TabIndex = 4
        Me.DeltaRight1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeRight1
        '
        Me.GradeRight1.DecimalPlaces = 3
        Me.GradeRight1.Location = New System.Drawing.Point(162, 12)
        Me.GradeRight1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeRight1.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeRight1.Name = "GradeRight1"
        Me.GradeRight1.Size = New System.Drawing.Size(99, 20)
        Me.GradeRight1.TabIndex = 2
        Me.GradeRight1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetRight1
        '
        Me.OffsetRight1.DecimalPlaces = 3
        Me.OffsetRight1.Location = New System.Drawing.Point(57, 12)
        Me.OffsetRight1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetRight1.Name = "OffsetRight1"
        Me.OffsetRight1.Size = New System.Drawing.Size(99, 20)
        Me.OffsetRight1.TabIndex = 1
        Me.OffsetRight1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxRight1
        '
        Me.chBoxRight1.AutoSize = True
        Me.chBoxRight1.Location = New System.Drawing.Point(6, 19)
        Me.chBoxRight1.Name = "chBoxRight1"
        Me.chBoxRight1.Size = New System.Drawing.Size(15, 14)
        Me.chBoxRight1.TabIndex = 0
        Me.chBoxRight1.UseVisualStyleBackColor = True
        '
        'grBoxRight2
        '
        Me.grBoxRight2.Controls.Add(Me.LayerRight2)
        Me.grBoxRight2.Controls.Add(Me.DeltaRight2)
        Me.grBoxRight2.Controls.Add(Me.GradeRight2)
        Me.grBoxRight2.Controls.Add(Me.OffsetRight2)
        Me.grBoxRight2.Controls.Add(Me.chBoxRight2)
        Me.grBoxRight2.Location = New System.Drawing.Point(12, 291)
        Me.grBoxRight2.Name = "grBoxRight2"
        Me.grBoxRight2.Size = New System.Drawing.Size(564, 38)
        Me.grBoxRight2.TabIndex = 10
        Me.grBoxRight2.TabStop = False
        Me.grBoxRight2.Text = "Right 2"
        '
        'LayerRight2
        '
        Me.LayerRight2.FormattingEnabled = True
        Me.LayerRight2.Location = New System.Drawing.Point(372, 12)
        Me.LayerRight2.Name = "LayerRight2"
        Me.LayerRight2.Size = New System.Drawing.Size(186, 21)
        Me.LayerRight2.TabIndex = 5
        '
        'DeltaRight2
        '
        Me.DeltaRight2.DecimalPlaces = 3
        Me.DeltaRight2.Location = New System.Drawing.Point(267, 12)
        Me.DeltaRight2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaRight2.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaRight2.Name = "DeltaRight2"
        Me.DeltaRight2.Size = New System.Drawing.Size(99, 20)
        Me.DeltaRight2.TabIndex = 4
        Me.DeltaRight2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeRight2
        '
        Me.GradeRight2.DecimalPlaces = 3
        Me.GradeRight2.Location = New System.Drawing.Point(162, 12)
        Me.GradeRight2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeRight2.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeRight2.Name = "GradeRight2"
        Me.GradeRight2.Size = New System.Drawing.Size(99, 20)
        Me.GradeRight2.TabIndex = 2
        Me.GradeRight2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetRight2
        '
        Me.OffsetRight2.DecimalPlaces = 3
        Me.OffsetRight2.Location = New System.Drawing.Point(57, 12)
        Me.OffsetRight2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetRight2.Name = "OffsetRight2"
        Me.OffsetRight2.Size = New System.Drawing.Size(99, 20)
        Me.OffsetRight2.TabIndex = 1
        Me.OffsetRight2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxRight2
        '
        Me.chBoxRight2.AutoSize = True
        Me.chBoxRight2.Location = New System.Drawing.Point(6, 19)
        Me.chBoxRight2.Name = "chBoxRight2"
        Me.chBoxRight2.Size = New System.Drawing.Size(15, 14)
        Me.chBoxRight2.TabIndex = 0
        Me.chBoxRight2.UseVisualStyleBackColor = True
        '
        'grBoxRight3
        '
        Me.grBoxRight3.Controls.Add(Me.LayerRight3)
        Me.grBoxRight3.Controls.Add(Me.DeltaRight3)
        Me.grBoxRight3.Controls.Add(Me.GradeRight3)
        Me.grBoxRight3.Controls.Add(Me.OffsetRight3)
        Me.grBoxRight3.Controls.Add(Me.chBoxRight3)
        Me.grBoxRight3.Location = New System.Drawing.Point(12, 335)
        Me.grBoxRight3.Name = "grBoxRight3"
        Me.grBoxRight3.Size = New System.Drawing.Size(564, 38)
        Me.grBoxRight3.TabIndex = 10
        Me.grBoxRight3.TabStop = False
        Me.grBoxRight3.Text = "Right 3"
        '
        'LayerRight3
        '
        Me.LayerRight3.FormattingEnabled = True
        Me.LayerRight3.Location = New System.Drawing.Point(372, 12)
        Me.LayerRight3.Name = "LayerRight3"
        Me.LayerRight3.Size = New System.Drawing.Size(186, 21)
        Me.LayerRight3.TabIndex = 5
        '
        'DeltaRight3
        '
        Me.DeltaRight3.DecimalPlaces = 3
        Me.DeltaRight3.Location = New System.Drawing.Point(267, 12)
        Me.DeltaRight3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaRight3.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaRight3.Name = "DeltaRight3"
        Me.DeltaRight3.Size = New System.Drawing.Size(99, 20)
        Me.DeltaRight3.TabIndex = 4
        Me.DeltaRight3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeRight3
        '
        Me.GradeRight3.DecimalPlaces = 3
        Me.GradeRight3.Location = New System.Drawing.Point(162, 12)
        Me.GradeRight3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeRight3.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeRight3.Name = "GradeRight3"
        Me.GradeRight3.Size = New System.Drawing.Size(99, 20)
        Me.GradeRight3.TabIndex = 2
        Me.GradeRight3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetRight3
        '
        Me.OffsetRight3.DecimalPlaces = 3
        Me.OffsetRight3.Location = New System.Drawing.Point(57, 12)
        Me.OffsetRight3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetRight3.Name = "OffsetRight3"
        Me.OffsetRight3.Size = New System.Drawing.Size(99, 20)
        Me.OffsetRight3.TabIndex = 1
        Me.OffsetRight3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxRight3
        '
        Me.chBoxRight3.AutoSize = True
        Me.chBoxRight3.Location = New System.Drawing.Point(6, 19)
        Me.chBoxRight3.Name = "chBoxRight3"
        Me.chBoxRight3.Size = New System.Drawing.Size(15, 14)
        Me.chBoxRight3.TabIndex = 0
        Me.chBoxRight3.UseVisualStyleBackColor = True
        '
        'grBoxRight4
        '
        Me.grBoxRight4.Controls.Add(Me.LayerRight4)
        Me.grBoxRight4.Controls.Add(Me.DeltaRight4)
        Me.grBoxRight4.Controls.Add(Me.GradeRight4)
        Me.grBoxRight4.Controls.Add(Me.OffsetRight4)
        Me.grBoxRight4.Controls.Add(Me.chBoxRight4)
        Me.grBoxRight4.Location = New System.Drawing.Point(12, 379)
        Me.grBoxRight4.Name = "grBoxRight4"
        Me.grBoxRight4.Size = New System.Drawing.Size(564, 38)
        Me.grBoxRight4.TabIndex = 10
        Me.grBoxRight4.TabStop = False
        Me.grBoxRight4.Text = "Right 4"
        '
        'LayerRight4
        '
        Me.LayerRight4.FormattingEnabled = True
        Me.LayerRight4.Location = New System.Drawing.Point(372, 12)
        Me.LayerRight4.Name = "LayerRight4"
        Me.LayerRight4.Size = New System.Drawing.Size(186, 21)
        Me.LayerRight4.TabIndex = 5
        '
        'DeltaRight4
        '
        Me.DeltaRight4.DecimalPlaces = 3
        Me.DeltaRight4.Location = New System.Drawing.Point(267, 12)
        Me.DeltaRight4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaRight4.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.DeltaRight4.Name = "DeltaRight4"
        Me.DeltaRight4.Size = New System.Drawing.Size(99, 20)
        Me.DeltaRight4.TabIndex = 4
        Me.DeltaRight4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GradeRight4
        '
        Me.GradeRight4.DecimalPlaces = 3
        Me.GradeRight4.Location = New System.Drawing.Point(162, 12)
        Me.GradeRight4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.GradeRight4.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.GradeRight4.Name = "GradeRight4"
        Me.GradeRight4.Size = New System.Drawing.Size(99, 20)
        Me.GradeRight4.TabIndex = 2
        Me.GradeRight4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetRight4
        '
        Me.OffsetRight4.DecimalPlaces = 3
        Me.OffsetRight4.Location = New System.Drawing.Point(57, 12)
        Me.OffsetRight4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OffsetRight4.Name = "OffsetRight4"
        Me.OffsetRight4.Size = New System.Drawing.Size(99, 20)
        Me.OffsetRight4.TabIndex = 1
        Me.OffsetRight4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chBoxRight4
        '
        Me.chBoxRight4.AutoSize = True
        Me.chBoxRight4.Location = New System.Drawing.Point(6, 19)
        Me.chBoxRight4.Name = "chBoxRight4"
        Me.chBoxRight4.Size = New System.Drawing.Size(15, 14)
        Me.chBoxRight4.TabIndex = 0
        Me.chBoxRight4.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(582, 391)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 21)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnMirror
        '
        Me.btnMirror.Location = New System.Drawing.Point(582, 345)
        Me.btnMirror.Name = "btnMirror"
        Me.btnMirror.Size = New System.Drawing.Size(92, 21)
        Me.btnMirror.TabIndex = 14
        Me.btnMirror.Text = "Mirror"
        Me.btnMirror.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(680, 391)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 21)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FrmMultipliAlignmentOffset2FeatureLines
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 422)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnMirror)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grBoxRight4)
        Me.Controls.Add(Me.grBoxRight3)
        Me.Controls.Add(Me.grBoxRight2)
        Me.Controls.Add(Me.grBoxRight1)
        Me.Controls.Add(Me.grBoxCenter)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grBoxLeft1)
        Me.Controls.Add(Me.grBoxLeft2)
        Me.Controls.Add(Me.grBoxLeft3)
        Me.Controls.Add(Me.grBoxLeft4)
        Me.Name = "FrmMultipliAlignmentOffset2FeatureLines"
        Me.Text = "FrmMultipliAlignmentOffset2FeatureLines"
        Me.grBoxLeft4.ResumeLayout(False)
        Me.grBoxLeft4.PerformLayout()
        CType(Me.DeltaLeft4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeLeft4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetLeft4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft3.ResumeLayout(False)
        Me.grBoxLeft3.PerformLayout()
        CType(Me.DeltaLeft3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeLeft3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetLeft3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft2.ResumeLayout(False)
        Me.grBoxLeft2.PerformLayout()
        CType(Me.DeltaLeft2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeLeft2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetLeft2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxLeft1.ResumeLayout(False)
        Me.grBoxLeft1.PerformLayout()
        CType(Me.DeltaLeft1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeLeft1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetLeft1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxCenter.ResumeLayout(False)
        Me.grBoxCenter.PerformLayout()
        CType(Me.DeltaCenter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeCenter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetCenter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight1.ResumeLayout(False)
        Me.grBoxRight1.PerformLayout()
        CType(Me.DeltaRight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeRight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetRight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight2.ResumeLayout(False)
        Me.grBoxRight2.PerformLayout()
        CType(Me.DeltaRight2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeRight2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetRight2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight3.ResumeLayout(False)
        Me.grBoxRight3.PerformLayout()
        CType(Me.DeltaRight3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeRight3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetRight3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBoxRight4.ResumeLayout(False)
        Me.grBoxRight4.PerformLayout()
        CType(Me.DeltaRight4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradeRight4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetRight4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grBoxLeft4 As System.Windows.Forms.GroupBox
    Friend WithEvents OffsetLeft4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxLeft4 As System.Windows.Forms.CheckBox
    Friend WithEvents GradeLeft4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents LayerLeft4 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaLeft4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents grBoxLeft3 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerLeft3 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaLeft3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeLeft3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetLeft3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxLeft3 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxLeft2 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerLeft2 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaLeft2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeLeft2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetLeft2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxLeft2 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxLeft1 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerLeft1 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaLeft1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeLeft1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetLeft1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxLeft1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grBoxCenter As System.Windows.Forms.GroupBox
    Friend WithEvents LayerCenter As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaCenter As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeCenter As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetCenter As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxCenter As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxRight1 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerRight1 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaRight1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeRight1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetRight1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxRight1 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxRight2 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerRight2 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaRight2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeRight2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetRight2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxRight2 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxRight3 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerRight3 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaRight3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeRight3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetRight3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxRight3 As System.Windows.Forms.CheckBox
    Friend WithEvents grBoxRight4 As System.Windows.Forms.GroupBox
    Friend WithEvents LayerRight4 As System.Windows.Forms.ComboBox
    Friend WithEvents DeltaRight4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GradeRight4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetRight4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chBoxRight4 As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnMirror As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
