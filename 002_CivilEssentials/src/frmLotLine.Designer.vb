<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLotLine
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dginfo = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdPickFrontPoint = New System.Windows.Forms.Button()
        Me.cmdPickBackPoint = New System.Windows.Forms.Button()
        Me.cmdPrepFront = New System.Windows.Forms.Button()
        Me.cmdPrepBack = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFrontWidthalongSetback = New System.Windows.Forms.TextBox()
        Me.txtSetbackOSDistance = New System.Windows.Forms.TextBox()
        Me.txtBackWidth = New System.Windows.Forms.TextBox()
        Me.lblRearSetback = New System.Windows.Forms.Label()
        Me.lblChordWidth = New System.Windows.Forms.Label()
        Me.lblApproxArea = New System.Windows.Forms.Label()
        Me.lblTotalLotLengthLeft = New System.Windows.Forms.Label()
        Me.Setback = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RedOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RedWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Redlabel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.YellowOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YellowWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YellowLabel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CyanOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CyanWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CyanLabel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dginfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dginfo
        '
        Me.dginfo.AllowUserToAddRows = False
        Me.dginfo.AllowUserToDeleteRows = False
        Me.dginfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dginfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Setback, Me.RedOS, Me.RedWidth, Me.Redlabel, Me.YellowOS, Me.YellowWidth, Me.YellowLabel, Me.CyanOS, Me.CyanWidth, Me.CyanLabel})
        Me.dginfo.Location = New System.Drawing.Point(13, 122)
        Me.dginfo.Name = "dginfo"
        Me.dginfo.RowHeadersVisible = False
        Me.dginfo.Size = New System.Drawing.Size(432, 121)
        Me.dginfo.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Total lot Length left:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(132, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Front Width along setback"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "SetbackOS Distance"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 276)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Back Width"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 329)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "approx Area"
        '
        'cmdPickFrontPoint
        '
        Me.cmdPickFrontPoint.Location = New System.Drawing.Point(13, 31)
        Me.cmdPickFrontPoint.Name = "cmdPickFrontPoint"
        Me.cmdPickFrontPoint.Size = New System.Drawing.Size(414, 27)
        Me.cmdPickFrontPoint.TabIndex = 6
        Me.cmdPickFrontPoint.Text = "Pick Front Point"
        Me.cmdPickFrontPoint.UseVisualStyleBackColor = True
        '
        'cmdPickBackPoint
        '
        Me.cmdPickBackPoint.Location = New System.Drawing.Point(13, 300)
        Me.cmdPickBackPoint.Name = "cmdPickBackPoint"
        Me.cmdPickBackPoint.Size = New System.Drawing.Size(414, 23)
        Me.cmdPickBackPoint.TabIndex = 7
        Me.cmdPickBackPoint.Text = "Pick Back Point"
        Me.cmdPickBackPoint.UseVisualStyleBackColor = True
        '
        'cmdPrepFront
        '
        Me.cmdPrepFront.Location = New System.Drawing.Point(13, 349)
        Me.cmdPrepFront.Name = "cmdPrepFront"
        Me.cmdPrepFront.Size = New System.Drawing.Size(414, 25)
        Me.cmdPrepFront.TabIndex = 8
        Me.cmdPrepFront.Text = "Prep Front"
        Me.cmdPrepFront.UseVisualStyleBackColor = True
        '
        'cmdPrepBack
        '
        Me.cmdPrepBack.Location = New System.Drawing.Point(12, 379)
        Me.cmdPrepBack.Name = "cmdPrepBack"
        Me.cmdPrepBack.Size = New System.Drawing.Size(415, 25)
        Me.cmdPrepBack.TabIndex = 9
        Me.cmdPrepBack.Text = "Prep Back"
        Me.cmdPrepBack.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(109, 416)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(62, 26)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(207, 416)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 26)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(305, 416)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(62, 26)
        Me.cmdHelp.TabIndex = 12
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 247)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Rear Setback"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(184, 246)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Chord Width"
        '
        'txtFrontWidthalongSetback
        '
        Me.txtFrontWidthalongSetback.Location = New System.Drawing.Point(148, 65)
        Me.txtFrontWidthalongSetback.Name = "txtFrontWidthalongSetback"
        Me.txtFrontWidthalongSetback.Size = New System.Drawing.Size(102, 20)
        Me.txtFrontWidthalongSetback.TabIndex = 16
        '
        'txtSetbackOSDistance
        '
        Me.txtSetbackOSDistance.Location = New System.Drawing.Point(148, 87)
        Me.txtSetbackOSDistance.Name = "txtSetbackOSDistance"
        Me.txtSetbackOSDistance.Size = New System.Drawing.Size(102, 20)
        Me.txtSetbackOSDistance.TabIndex = 17
        '
        'txtBackWidth
        '
        Me.txtBackWidth.Location = New System.Drawing.Point(148, 273)
        Me.txtBackWidth.Name = "txtBackWidth"
        Me.txtBackWidth.Size = New System.Drawing.Size(102, 20)
        Me.txtBackWidth.TabIndex = 18
        '
        'lblRearSetback
        '
        Me.lblRearSetback.AutoSize = True
        Me.lblRearSetback.Location = New System.Drawing.Point(85, 247)
        Me.lblRearSetback.Name = "lblRearSetback"
        Me.lblRearSetback.Size = New System.Drawing.Size(16, 13)
        Me.lblRearSetback.TabIndex = 19
        Me.lblRearSetback.Text = "..."
        '
        'lblChordWidth
        '
        Me.lblChordWidth.AutoSize = True
        Me.lblChordWidth.Location = New System.Drawing.Point(256, 247)
        Me.lblChordWidth.Name = "lblChordWidth"
        Me.lblChordWidth.Size = New System.Drawing.Size(16, 13)
        Me.lblChordWidth.TabIndex = 20
        Me.lblChordWidth.Text = "..."
        '
        'lblApproxArea
        '
        Me.lblApproxArea.AutoSize = True
        Me.lblApproxArea.Location = New System.Drawing.Point(85, 329)
        Me.lblApproxArea.Name = "lblApproxArea"
        Me.lblApproxArea.Size = New System.Drawing.Size(16, 13)
        Me.lblApproxArea.TabIndex = 21
        Me.lblApproxArea.Text = "..."
        '
        'lblTotalLotLengthLeft
        '
        Me.lblTotalLotLengthLeft.AutoSize = True
        Me.lblTotalLotLengthLeft.Location = New System.Drawing.Point(117, 9)
        Me.lblTotalLotLengthLeft.Name = "lblTotalLotLengthLeft"
        Me.lblTotalLotLengthLeft.Size = New System.Drawing.Size(16, 13)
        Me.lblTotalLotLengthLeft.TabIndex = 22
        Me.lblTotalLotLengthLeft.Text = "..."
        '
        'Setback
        '
        Me.Setback.HeaderText = "Setback"
        Me.Setback.Name = "Setback"
        Me.Setback.Width = 50
        '
        'RedOS
        '
        Me.RedOS.HeaderText = "Red OS"
        Me.RedOS.Name = "RedOS"
        Me.RedOS.ReadOnly = True
        Me.RedOS.Width = 50
        '
        'RedWidth
        '
        Me.RedWidth.HeaderText = "Red Width"
        Me.RedWidth.Name = "RedWidth"
        Me.RedWidth.ReadOnly = True
        Me.RedWidth.Width = 50
        '
        'Redlabel
        '
        Me.Redlabel.HeaderText = "Lable"
        Me.Redlabel.Name = "Redlabel"
        Me.Redlabel.Width = 20
        '
        'YellowOS
        '
        Me.YellowOS.HeaderText = "Yellow OS"
        Me.YellowOS.Name = "YellowOS"
        Me.YellowOS.ReadOnly = True
        Me.YellowOS.Width = 50
        '
        'YellowWidth
        '
        Me.YellowWidth.HeaderText = "Yellow Width"
        Me.YellowWidth.Name = "YellowWidth"
        Me.YellowWidth.ReadOnly = True
        Me.YellowWidth.Width = 50
        '
        'YellowLabel
        '
        Me.YellowLabel.HeaderText = "Label"
        Me.YellowLabel.Name = "YellowLabel"
        Me.YellowLabel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YellowLabel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.YellowLabel.Width = 20
        '
        'CyanOS
        '
        Me.CyanOS.HeaderText = "Cyan OS"
        Me.CyanOS.Name = "CyanOS"
        Me.CyanOS.ReadOnly = True
        Me.CyanOS.Width = 50
        '
        'CyanWidth
        '
        Me.CyanWidth.HeaderText = "Cyan Width"
        Me.CyanWidth.Name = "CyanWidth"
        Me.CyanWidth.ReadOnly = True
        Me.CyanWidth.Width = 50
        '
        'CyanLabel
        '
        Me.CyanLabel.HeaderText = "Label"
        Me.CyanLabel.Name = "CyanLabel"
        Me.CyanLabel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CyanLabel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.CyanLabel.Width = 20
        '
        'frmLotLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 459)
        Me.Controls.Add(Me.lblTotalLotLengthLeft)
        Me.Controls.Add(Me.lblApproxArea)
        Me.Controls.Add(Me.lblChordWidth)
        Me.Controls.Add(Me.lblRearSetback)
        Me.Controls.Add(Me.txtBackWidth)
        Me.Controls.Add(Me.txtSetbackOSDistance)
        Me.Controls.Add(Me.txtFrontWidthalongSetback)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdPrepBack)
        Me.Controls.Add(Me.cmdPrepFront)
        Me.Controls.Add(Me.cmdPickBackPoint)
        Me.Controls.Add(Me.cmdPickFrontPoint)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dginfo)
        Me.Name = "frmLotLine"
        Me.Text = "Lot Line"
        CType(Me.dginfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dginfo As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmdPickFrontPoint As Button
    Friend WithEvents cmdPickBackPoint As Button
    Friend WithEvents cmdPrepFront As Button
    Friend WithEvents cmdPrepBack As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtFrontWidthalongSetback As TextBox
    Friend WithEvents txtSetbackOSDistance As TextBox
    Friend WithEvents txtBackWidth As TextBox
    Friend WithEvents lblRearSetback As Label
    Friend WithEvents lblChordWidth As Label
    Friend WithEvents lblApproxArea As Label
    Friend WithEvents lblTotalLotLengthLeft As Label
    Friend WithEvents Setback As DataGridViewTextBoxColumn
    Friend WithEvents RedOS As DataGridViewTextBoxColumn
    Friend WithEvents RedWidth As DataGridViewTextBoxColumn
    Friend WithEvents Redlabel As DataGridViewCheckBoxColumn
    Friend WithEvents YellowOS As DataGridViewTextBoxColumn
    Friend WithEvents YellowWidth As DataGridViewTextBoxColumn
    Friend WithEvents YellowLabel As DataGridViewCheckBoxColumn
    Friend WithEvents CyanOS As DataGridViewTextBoxColumn
    Friend WithEvents CyanWidth As DataGridViewTextBoxColumn
    Friend WithEvents CyanLabel As DataGridViewCheckBoxColumn
End Class
