<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfileEditAddStation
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
        Me.lbl_StationNumber = New System.Windows.Forms.Label()
        Me.GrBox = New System.Windows.Forms.GroupBox()
        Me.numB_Length2 = New System.Windows.Forms.NumericUpDown()
        Me.numB_Length1 = New System.Windows.Forms.NumericUpDown()
        Me.numB_Radius = New System.Windows.Forms.NumericUpDown()
        Me.numB_CurveLength = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Lenght2 = New System.Windows.Forms.Label()
        Me.lbl_Length1 = New System.Windows.Forms.Label()
        Me.lbl_Radius = New System.Windows.Forms.Label()
        Me.lbl_CurveLength = New System.Windows.Forms.Label()
        Me.rbtn_Parabolic = New System.Windows.Forms.RadioButton()
        Me.rbtn_Asymmetric = New System.Windows.Forms.RadioButton()
        Me.rbtn_Circular = New System.Windows.Forms.RadioButton()
        Me.rbtn_Line = New System.Windows.Forms.RadioButton()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.numB_StationNumber = New System.Windows.Forms.NumericUpDown()
        Me.GrBox.SuspendLayout()
        CType(Me.numB_Length2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numB_Length1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numB_Radius, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numB_CurveLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numB_StationNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_StationNumber
        '
        Me.lbl_StationNumber.AutoSize = True
        Me.lbl_StationNumber.Location = New System.Drawing.Point(85, 18)
        Me.lbl_StationNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_StationNumber.Name = "lbl_StationNumber"
        Me.lbl_StationNumber.Size = New System.Drawing.Size(169, 17)
        Me.lbl_StationNumber.TabIndex = 20
        Me.lbl_StationNumber.Text = "Please Add a New station"
        '
        'GrBox
        '
        Me.GrBox.Controls.Add(Me.numB_Length2)
        Me.GrBox.Controls.Add(Me.numB_Length1)
        Me.GrBox.Controls.Add(Me.numB_Radius)
        Me.GrBox.Controls.Add(Me.numB_CurveLength)
        Me.GrBox.Controls.Add(Me.lbl_Lenght2)
        Me.GrBox.Controls.Add(Me.lbl_Length1)
        Me.GrBox.Controls.Add(Me.lbl_Radius)
        Me.GrBox.Controls.Add(Me.lbl_CurveLength)
        Me.GrBox.Controls.Add(Me.rbtn_Parabolic)
        Me.GrBox.Controls.Add(Me.rbtn_Asymmetric)
        Me.GrBox.Controls.Add(Me.rbtn_Circular)
        Me.GrBox.Controls.Add(Me.rbtn_Line)
        Me.GrBox.Location = New System.Drawing.Point(16, 59)
        Me.GrBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GrBox.Name = "GrBox"
        Me.GrBox.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GrBox.Size = New System.Drawing.Size(341, 149)
        Me.GrBox.TabIndex = 1
        Me.GrBox.TabStop = False
        Me.GrBox.Text = "Vertical curve type"
        '
        'numB_Length2
        '
        Me.numB_Length2.DecimalPlaces = 2
        Me.numB_Length2.Location = New System.Drawing.Point(237, 112)
        Me.numB_Length2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numB_Length2.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.numB_Length2.Name = "numB_Length2"
        Me.numB_Length2.Size = New System.Drawing.Size(93, 22)
        Me.numB_Length2.TabIndex = 7
        Me.numB_Length2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'numB_Length1
        '
        Me.numB_Length1.DecimalPlaces = 2
        Me.numB_Length1.Location = New System.Drawing.Point(128, 112)
        Me.numB_Length1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numB_Length1.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.numB_Length1.Name = "numB_Length1"
        Me.numB_Length1.Size = New System.Drawing.Size(93, 22)
        Me.numB_Length1.TabIndex = 6
        Me.numB_Length1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'numB_Radius
        '
        Me.numB_Radius.DecimalPlaces = 2
        Me.numB_Radius.Location = New System.Drawing.Point(239, 43)
        Me.numB_Radius.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numB_Radius.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.numB_Radius.Name = "numB_Radius"
        Me.numB_Radius.Size = New System.Drawing.Size(93, 22)
        Me.numB_Radius.TabIndex = 5
        Me.numB_Radius.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'numB_CurveLength
        '
        Me.numB_CurveLength.DecimalPlaces = 2
        Me.numB_CurveLength.Location = New System.Drawing.Point(128, 43)
        Me.numB_CurveLength.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numB_CurveLength.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.numB_CurveLength.Name = "numB_CurveLength"
        Me.numB_CurveLength.Size = New System.Drawing.Size(93, 22)
        Me.numB_CurveLength.TabIndex = 4
        Me.numB_CurveLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Lenght2
        '
        Me.lbl_Lenght2.AutoSize = True
        Me.lbl_Lenght2.Location = New System.Drawing.Point(235, 92)
        Me.lbl_Lenght2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Lenght2.Name = "lbl_Lenght2"
        Me.lbl_Lenght2.Size = New System.Drawing.Size(60, 17)
        Me.lbl_Lenght2.TabIndex = 12
        Me.lbl_Lenght2.Text = "Length2"
        '
        'lbl_Length1
        '
        Me.lbl_Length1.AutoSize = True
        Me.lbl_Length1.Location = New System.Drawing.Point(124, 92)
        Me.lbl_Length1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Length1.Name = "lbl_Length1"
        Me.lbl_Length1.Size = New System.Drawing.Size(60, 17)
        Me.lbl_Length1.TabIndex = 9
        Me.lbl_Length1.Text = "Length1"
        '
        'lbl_Radius
        '
        Me.lbl_Radius.AutoSize = True
        Me.lbl_Radius.Location = New System.Drawing.Point(235, 21)
        Me.lbl_Radius.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Radius.Name = "lbl_Radius"
        Me.lbl_Radius.Size = New System.Drawing.Size(52, 17)
        Me.lbl_Radius.TabIndex = 7
        Me.lbl_Radius.Text = "Radius"
        '
        'lbl_CurveLength
        '
        Me.lbl_CurveLength.AutoSize = True
        Me.lbl_CurveLength.Location = New System.Drawing.Point(123, 21)
        Me.lbl_CurveLength.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_CurveLength.Name = "lbl_CurveLength"
        Me.lbl_CurveLength.Size = New System.Drawing.Size(93, 17)
        Me.lbl_CurveLength.TabIndex = 6
        Me.lbl_CurveLength.Text = "Curve Length"
        '
        'rbtn_Parabolic
        '
        Me.rbtn_Parabolic.AutoSize = True
        Me.rbtn_Parabolic.Location = New System.Drawing.Point(8, 59)
        Me.rbtn_Parabolic.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbtn_Parabolic.Name = "rbtn_Parabolic"
        Me.rbtn_Parabolic.Size = New System.Drawing.Size(88, 21)
        Me.rbtn_Parabolic.TabIndex = 1
        Me.rbtn_Parabolic.TabStop = True
        Me.rbtn_Parabolic.Text = "Parabolic"
        Me.rbtn_Parabolic.UseVisualStyleBackColor = True
        '
        'rbtn_Asymmetric
        '
        Me.rbtn_Asymmetric.AutoSize = True
        Me.rbtn_Asymmetric.Location = New System.Drawing.Point(8, 116)
        Me.rbtn_Asymmetric.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbtn_Asymmetric.Name = "rbtn_Asymmetric"
        Me.rbtn_Asymmetric.Size = New System.Drawing.Size(101, 21)
        Me.rbtn_Asymmetric.TabIndex = 3
        Me.rbtn_Asymmetric.TabStop = True
        Me.rbtn_Asymmetric.Text = "Asymmetric"
        Me.rbtn_Asymmetric.UseVisualStyleBackColor = True
        '
        'rbtn_Circular
        '
        Me.rbtn_Circular.AutoSize = True
        Me.rbtn_Circular.Location = New System.Drawing.Point(8, 87)
        Me.rbtn_Circular.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbtn_Circular.Name = "rbtn_Circular"
        Me.rbtn_Circular.Size = New System.Drawing.Size(77, 21)
        Me.rbtn_Circular.TabIndex = 2
        Me.rbtn_Circular.TabStop = True
        Me.rbtn_Circular.Text = "Circular"
        Me.rbtn_Circular.UseVisualStyleBackColor = True
        '
        'rbtn_Line
        '
        Me.rbtn_Line.AutoSize = True
        Me.rbtn_Line.Checked = True
        Me.rbtn_Line.Location = New System.Drawing.Point(8, 31)
        Me.rbtn_Line.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbtn_Line.Name = "rbtn_Line"
        Me.rbtn_Line.Size = New System.Drawing.Size(56, 21)
        Me.rbtn_Line.TabIndex = 0
        Me.rbtn_Line.TabStop = True
        Me.rbtn_Line.Text = "Line"
        Me.rbtn_Line.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(15, 215)
        Me.btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(100, 28)
        Me.btn_OK.TabIndex = 15
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(257, 215)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.btn_Cancel.TabIndex = 16
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'numB_StationNumber
        '
        Me.numB_StationNumber.Location = New System.Drawing.Point(15, 16)
        Me.numB_StationNumber.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numB_StationNumber.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numB_StationNumber.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numB_StationNumber.Name = "numB_StationNumber"
        Me.numB_StationNumber.Size = New System.Drawing.Size(63, 22)
        Me.numB_StationNumber.TabIndex = 0
        Me.numB_StationNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numB_StationNumber.ThousandsSeparator = True
        Me.numB_StationNumber.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'frmProfileEditAddStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(369, 252)
        Me.Controls.Add(Me.numB_StationNumber)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.GrBox)
        Me.Controls.Add(Me.lbl_StationNumber)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfileEditAddStation"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Add a New Station"
        Me.GrBox.ResumeLayout(False)
        Me.GrBox.PerformLayout()
        CType(Me.numB_Length2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numB_Length1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numB_Radius, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numB_CurveLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numB_StationNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_StationNumber As System.Windows.Forms.Label
    Friend WithEvents GrBox As System.Windows.Forms.GroupBox
    Friend WithEvents rbtn_Line As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_Asymmetric As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_Circular As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_Parabolic As System.Windows.Forms.RadioButton
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents lbl_CurveLength As System.Windows.Forms.Label
    Friend WithEvents lbl_Radius As System.Windows.Forms.Label
    Friend WithEvents lbl_Length1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Lenght2 As System.Windows.Forms.Label
    Friend WithEvents numB_StationNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents numB_CurveLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents numB_Radius As System.Windows.Forms.NumericUpDown
    Friend WithEvents numB_Length1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents numB_Length2 As System.Windows.Forms.NumericUpDown
End Class
