<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstersectByGrade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstersectByGrade))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSlope1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSlope2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtStationMid = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtElevationMid = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkSlope1 = New System.Windows.Forms.CheckBox()
        Me.chkStation = New System.Windows.Forms.CheckBox()
        Me.chkElevation = New System.Windows.Forms.CheckBox()
        Me.chkSlope2 = New System.Windows.Forms.CheckBox()
        Me.lblLockFieldsError = New System.Windows.Forms.Label()
        Me.lblDoesNotExist = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblStationStart = New System.Windows.Forms.Label()
        Me.lblElevationStart = New System.Windows.Forms.Label()
        Me.lblStationEnd = New System.Windows.Forms.Label()
        Me.lblElevationEnd = New System.Windows.Forms.Label()
        Me.lblSlopePrecision = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Start Station:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(178, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Start Elevation"
        '
        'txtSlope1
        '
        Me.txtSlope1.Location = New System.Drawing.Point(130, 25)
        Me.txtSlope1.Name = "txtSlope1"
        Me.txtSlope1.Size = New System.Drawing.Size(81, 20)
        Me.txtSlope1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(72, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Slope"
        '
        'txtSlope2
        '
        Me.txtSlope2.Location = New System.Drawing.Point(130, 77)
        Me.txtSlope2.Name = "txtSlope2"
        Me.txtSlope2.Size = New System.Drawing.Size(81, 20)
        Me.txtSlope2.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(72, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Slope"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(38, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Station"
        '
        'txtStationMid
        '
        Me.txtStationMid.Enabled = False
        Me.txtStationMid.Location = New System.Drawing.Point(82, 51)
        Me.txtStationMid.Name = "txtStationMid"
        Me.txtStationMid.Size = New System.Drawing.Size(81, 20)
        Me.txtStationMid.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(203, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Elevation"
        '
        'txtElevationMid
        '
        Me.txtElevationMid.Enabled = False
        Me.txtElevationMid.Location = New System.Drawing.Point(260, 51)
        Me.txtElevationMid.Name = "txtElevationMid"
        Me.txtElevationMid.Size = New System.Drawing.Size(81, 20)
        Me.txtElevationMid.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 115)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "End Station"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(181, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "End Elevation"
        '
        'chkSlope1
        '
        Me.chkSlope1.AutoSize = True
        Me.chkSlope1.Checked = True
        Me.chkSlope1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSlope1.Location = New System.Drawing.Point(217, 28)
        Me.chkSlope1.Name = "chkSlope1"
        Me.chkSlope1.Size = New System.Drawing.Size(15, 14)
        Me.chkSlope1.TabIndex = 12
        Me.chkSlope1.UseVisualStyleBackColor = True
        '
        'chkStation
        '
        Me.chkStation.AutoSize = True
        Me.chkStation.Location = New System.Drawing.Point(168, 54)
        Me.chkStation.Name = "chkStation"
        Me.chkStation.Size = New System.Drawing.Size(15, 14)
        Me.chkStation.TabIndex = 13
        Me.chkStation.UseVisualStyleBackColor = True
        '
        'chkElevation
        '
        Me.chkElevation.AutoSize = True
        Me.chkElevation.Location = New System.Drawing.Point(344, 54)
        Me.chkElevation.Name = "chkElevation"
        Me.chkElevation.Size = New System.Drawing.Size(15, 14)
        Me.chkElevation.TabIndex = 14
        Me.chkElevation.UseVisualStyleBackColor = True
        '
        'chkSlope2
        '
        Me.chkSlope2.AutoSize = True
        Me.chkSlope2.Checked = True
        Me.chkSlope2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSlope2.Location = New System.Drawing.Point(217, 80)
        Me.chkSlope2.Name = "chkSlope2"
        Me.chkSlope2.Size = New System.Drawing.Size(15, 14)
        Me.chkSlope2.TabIndex = 15
        Me.chkSlope2.UseVisualStyleBackColor = True
        '
        'lblLockFieldsError
        '
        Me.lblLockFieldsError.ForeColor = System.Drawing.Color.Red
        Me.lblLockFieldsError.Location = New System.Drawing.Point(16, 144)
        Me.lblLockFieldsError.Name = "lblLockFieldsError"
        Me.lblLockFieldsError.Size = New System.Drawing.Size(347, 36)
        Me.lblLockFieldsError.TabIndex = 16
        Me.lblLockFieldsError.Text = "In order to calculte grades, two fields must be locked, and two fields must be en" & _
    "abled.  Fields will not be calculated until this is met."
        Me.lblLockFieldsError.Visible = False
        '
        'lblDoesNotExist
        '
        Me.lblDoesNotExist.ForeColor = System.Drawing.Color.Red
        Me.lblDoesNotExist.Location = New System.Drawing.Point(16, 180)
        Me.lblDoesNotExist.Name = "lblDoesNotExist"
        Me.lblDoesNotExist.Size = New System.Drawing.Size(301, 51)
        Me.lblDoesNotExist.TabIndex = 17
        Me.lblDoesNotExist.Text = resources.GetString("lblDoesNotExist.Text")
        Me.lblDoesNotExist.Visible = False
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(75, 234)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(81, 40)
        Me.cmdOk.TabIndex = 18
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(181, 237)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(97, 37)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblStationStart
        '
        Me.lblStationStart.Location = New System.Drawing.Point(91, 8)
        Me.lblStationStart.Name = "lblStationStart"
        Me.lblStationStart.Size = New System.Drawing.Size(86, 13)
        Me.lblStationStart.TabIndex = 21
        '
        'lblElevationStart
        '
        Me.lblElevationStart.Location = New System.Drawing.Point(257, 8)
        Me.lblElevationStart.Name = "lblElevationStart"
        Me.lblElevationStart.Size = New System.Drawing.Size(93, 13)
        Me.lblElevationStart.TabIndex = 22
        '
        'lblStationEnd
        '
        Me.lblStationEnd.Location = New System.Drawing.Point(79, 115)
        Me.lblStationEnd.Name = "lblStationEnd"
        Me.lblStationEnd.Size = New System.Drawing.Size(93, 13)
        Me.lblStationEnd.TabIndex = 23
        '
        'lblElevationEnd
        '
        Me.lblElevationEnd.Location = New System.Drawing.Point(257, 115)
        Me.lblElevationEnd.Name = "lblElevationEnd"
        Me.lblElevationEnd.Size = New System.Drawing.Size(93, 13)
        Me.lblElevationEnd.TabIndex = 24
        '
        'lblSlopePrecision
        '
        Me.lblSlopePrecision.ForeColor = System.Drawing.Color.Red
        Me.lblSlopePrecision.Location = New System.Drawing.Point(25, 277)
        Me.lblSlopePrecision.Name = "lblSlopePrecision"
        Me.lblSlopePrecision.Size = New System.Drawing.Size(301, 23)
        Me.lblSlopePrecision.TabIndex = 25
        Me.lblSlopePrecision.Text = "Slope Precision Has been Reduced on this dialog"
        Me.lblSlopePrecision.Visible = False
        '
        'frmInstersectByGrade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 295)
        Me.Controls.Add(Me.lblSlopePrecision)
        Me.Controls.Add(Me.lblElevationEnd)
        Me.Controls.Add(Me.lblStationEnd)
        Me.Controls.Add(Me.lblElevationStart)
        Me.Controls.Add(Me.lblStationStart)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblDoesNotExist)
        Me.Controls.Add(Me.lblLockFieldsError)
        Me.Controls.Add(Me.chkSlope2)
        Me.Controls.Add(Me.chkElevation)
        Me.Controls.Add(Me.chkStation)
        Me.Controls.Add(Me.chkSlope1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtElevationMid)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtStationMid)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSlope2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSlope1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmInstersectByGrade"
        Me.Text = "Intersect by Grade"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSlope1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtSlope2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtStationMid As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtElevationMid As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents chkSlope1 As CheckBox
    Friend WithEvents chkStation As CheckBox
    Friend WithEvents chkElevation As CheckBox
    Friend WithEvents chkSlope2 As CheckBox
    Friend WithEvents lblLockFieldsError As Label
    Friend WithEvents lblDoesNotExist As Label
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents lblStationStart As Label
    Friend WithEvents lblElevationStart As Label
    Friend WithEvents lblStationEnd As Label
    Friend WithEvents lblElevationEnd As Label
    Friend WithEvents lblSlopePrecision As Label
End Class
