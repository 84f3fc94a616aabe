<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntPtOf2Stations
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
        Me.lblStation = New System.Windows.Forms.Label()
        Me.lblElevation = New System.Windows.Forms.Label()
        Me.lvlSlope = New System.Windows.Forms.Label()
        Me.lvlIntersection = New System.Windows.Forms.Label()
        Me.lvlBegin = New System.Windows.Forms.Label()
        Me.lvlEnd = New System.Windows.Forms.Label()
        Me.lblStBegin = New System.Windows.Forms.Label()
        Me.lblElevBegin = New System.Windows.Forms.Label()
        Me.lblStEnd = New System.Windows.Forms.Label()
        Me.lblElevEnd = New System.Windows.Forms.Label()
        Me.numCtrlStInt = New System.Windows.Forms.NumericUpDown()
        Me.numCtrlElevInt = New System.Windows.Forms.NumericUpDown()
        Me.numCtrSlope1 = New System.Windows.Forms.NumericUpDown()
        Me.numCtrSlope2 = New System.Windows.Forms.NumericUpDown()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        CType(Me.numCtrlStInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCtrlElevInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCtrSlope1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCtrSlope2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStation
        '
        Me.lblStation.AutoSize = True
        Me.lblStation.Location = New System.Drawing.Point(165, 11)
        Me.lblStation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStation.Name = "lblStation"
        Me.lblStation.Size = New System.Drawing.Size(52, 17)
        Me.lblStation.TabIndex = 0
        Me.lblStation.Text = "Station"
        '
        'lblElevation
        '
        Me.lblElevation.AutoSize = True
        Me.lblElevation.Location = New System.Drawing.Point(292, 11)
        Me.lblElevation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblElevation.Name = "lblElevation"
        Me.lblElevation.Size = New System.Drawing.Size(66, 17)
        Me.lblElevation.TabIndex = 1
        Me.lblElevation.Text = "Elevation"
        '
        'lvlSlope
        '
        Me.lvlSlope.AutoSize = True
        Me.lvlSlope.Location = New System.Drawing.Point(443, 11)
        Me.lvlSlope.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lvlSlope.Name = "lvlSlope"
        Me.lvlSlope.Size = New System.Drawing.Size(44, 17)
        Me.lvlSlope.TabIndex = 2
        Me.lvlSlope.Text = "Slope"
        '
        'lvlIntersection
        '
        Me.lvlIntersection.AutoSize = True
        Me.lvlIntersection.Location = New System.Drawing.Point(16, 71)
        Me.lvlIntersection.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lvlIntersection.Name = "lvlIntersection"
        Me.lvlIntersection.Size = New System.Drawing.Size(81, 17)
        Me.lvlIntersection.TabIndex = 3
        Me.lvlIntersection.Text = "Intersection"
        '
        'lvlBegin
        '
        Me.lvlBegin.AutoSize = True
        Me.lvlBegin.Location = New System.Drawing.Point(16, 39)
        Me.lvlBegin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lvlBegin.Name = "lvlBegin"
        Me.lvlBegin.Size = New System.Drawing.Size(44, 17)
        Me.lvlBegin.TabIndex = 4
        Me.lvlBegin.Text = "Begin"
        '
        'lvlEnd
        '
        Me.lvlEnd.AutoSize = True
        Me.lvlEnd.Location = New System.Drawing.Point(16, 103)
        Me.lvlEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lvlEnd.Name = "lvlEnd"
        Me.lvlEnd.Size = New System.Drawing.Size(33, 17)
        Me.lvlEnd.TabIndex = 6
        Me.lvlEnd.Text = "End"
        '
        'lblStBegin
        '
        Me.lblStBegin.AutoSize = True
        Me.lblStBegin.Location = New System.Drawing.Point(157, 39)
        Me.lblStBegin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStBegin.Name = "lblStBegin"
        Me.lblStBegin.Size = New System.Drawing.Size(60, 17)
        Me.lblStBegin.TabIndex = 7
        Me.lblStBegin.Text = "8888.88"
        Me.lblStBegin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblElevBegin
        '
        Me.lblElevBegin.AutoSize = True
        Me.lblElevBegin.Location = New System.Drawing.Point(299, 39)
        Me.lblElevBegin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblElevBegin.Name = "lblElevBegin"
        Me.lblElevBegin.Size = New System.Drawing.Size(60, 17)
        Me.lblElevBegin.TabIndex = 8
        Me.lblElevBegin.Text = "8888.88"
        Me.lblElevBegin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStEnd
        '
        Me.lblStEnd.AutoSize = True
        Me.lblStEnd.Location = New System.Drawing.Point(157, 103)
        Me.lblStEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStEnd.Name = "lblStEnd"
        Me.lblStEnd.Size = New System.Drawing.Size(60, 17)
        Me.lblStEnd.TabIndex = 9
        Me.lblStEnd.Text = "8888.88"
        Me.lblStEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblElevEnd
        '
        Me.lblElevEnd.AutoSize = True
        Me.lblElevEnd.Location = New System.Drawing.Point(299, 103)
        Me.lblElevEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblElevEnd.Name = "lblElevEnd"
        Me.lblElevEnd.Size = New System.Drawing.Size(60, 17)
        Me.lblElevEnd.TabIndex = 10
        Me.lblElevEnd.Text = "8888.88"
        Me.lblElevEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numCtrlStInt
        '
        Me.numCtrlStInt.DecimalPlaces = 3
        Me.numCtrlStInt.Location = New System.Drawing.Point(139, 69)
        Me.numCtrlStInt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numCtrlStInt.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numCtrlStInt.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.numCtrlStInt.Name = "numCtrlStInt"
        Me.numCtrlStInt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.numCtrlStInt.Size = New System.Drawing.Size(107, 22)
        Me.numCtrlStInt.TabIndex = 15
        Me.numCtrlStInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numCtrlStInt.Value = New Decimal(New Integer() {88888, 0, 0, 0})
        '
        'numCtrlElevInt
        '
        Me.numCtrlElevInt.DecimalPlaces = 3
        Me.numCtrlElevInt.Location = New System.Drawing.Point(279, 69)
        Me.numCtrlElevInt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numCtrlElevInt.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numCtrlElevInt.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.numCtrlElevInt.Name = "numCtrlElevInt"
        Me.numCtrlElevInt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.numCtrlElevInt.Size = New System.Drawing.Size(107, 22)
        Me.numCtrlElevInt.TabIndex = 16
        Me.numCtrlElevInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numCtrlElevInt.Value = New Decimal(New Integer() {88888, 0, 0, 0})
        '
        'numCtrSlope1
        '
        Me.numCtrSlope1.DecimalPlaces = 3
        Me.numCtrSlope1.Location = New System.Drawing.Point(421, 47)
        Me.numCtrSlope1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numCtrSlope1.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numCtrSlope1.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.numCtrSlope1.Name = "numCtrSlope1"
        Me.numCtrSlope1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.numCtrSlope1.Size = New System.Drawing.Size(107, 22)
        Me.numCtrSlope1.TabIndex = 17
        Me.numCtrSlope1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numCtrSlope1.Value = New Decimal(New Integer() {88888, 0, 0, 0})
        '
        'numCtrSlope2
        '
        Me.numCtrSlope2.DecimalPlaces = 3
        Me.numCtrSlope2.Location = New System.Drawing.Point(421, 90)
        Me.numCtrSlope2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.numCtrSlope2.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numCtrSlope2.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.numCtrSlope2.Name = "numCtrSlope2"
        Me.numCtrSlope2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.numCtrSlope2.Size = New System.Drawing.Size(107, 22)
        Me.numCtrSlope2.TabIndex = 18
        Me.numCtrSlope2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numCtrSlope2.Value = New Decimal(New Integer() {88888, 0, 0, 0})
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.AutoSize = True
        Me.lblErrorMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorMessage.ForeColor = System.Drawing.Color.Red
        Me.lblErrorMessage.Location = New System.Drawing.Point(16, 134)
        Me.lblErrorMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(0, 17)
        Me.lblErrorMessage.TabIndex = 19
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(19, 149)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(148, 26)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(381, 149)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(148, 26)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(200, 149)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(148, 26)
        Me.btnReset.TabIndex = 21
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'IntPtOf2Stations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(542, 188)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblErrorMessage)
        Me.Controls.Add(Me.numCtrSlope2)
        Me.Controls.Add(Me.numCtrSlope1)
        Me.Controls.Add(Me.numCtrlElevInt)
        Me.Controls.Add(Me.numCtrlStInt)
        Me.Controls.Add(Me.lblElevEnd)
        Me.Controls.Add(Me.lblStEnd)
        Me.Controls.Add(Me.lblElevBegin)
        Me.Controls.Add(Me.lblStBegin)
        Me.Controls.Add(Me.lvlEnd)
        Me.Controls.Add(Me.lvlBegin)
        Me.Controls.Add(Me.lvlIntersection)
        Me.Controls.Add(Me.lvlSlope)
        Me.Controls.Add(Me.lblElevation)
        Me.Controls.Add(Me.lblStation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IntPtOf2Stations"
        Me.ShowIcon = False
        Me.Text = "New Station"
        CType(Me.numCtrlStInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCtrlElevInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCtrSlope1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCtrSlope2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStation As Label
    Friend WithEvents lblElevation As Label
    Friend WithEvents lvlSlope As Label
    Friend WithEvents lvlIntersection As Label
    Friend WithEvents lvlBegin As Label
    Friend WithEvents lvlEnd As Label
    Friend WithEvents lblStBegin As Label
    Friend WithEvents lblElevBegin As Label
    Friend WithEvents lblStEnd As Label
    Friend WithEvents lblElevEnd As Label
    Friend WithEvents numCtrlStInt As NumericUpDown
    Friend WithEvents numCtrlElevInt As NumericUpDown
    Friend WithEvents numCtrSlope1 As NumericUpDown
    Friend WithEvents numCtrSlope2 As NumericUpDown
    Friend WithEvents lblErrorMessage As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnReset As Button
End Class
