<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRoadStakeOut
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
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdPickLotPts = New System.Windows.Forms.Button()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkForceCL = New System.Windows.Forms.CheckBox()
        Me.lstAECCObject = New System.Windows.Forms.ComboBox()
        Me.lstAligns = New System.Windows.Forms.ComboBox()
        Me.lstSites = New System.Windows.Forms.ComboBox()
        Me.lblAECCObject = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboPointStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAddOffset = New System.Windows.Forms.CheckBox()
        Me.chkAddStationDesc = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboPointLabelStyle = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPointNumber = New System.Windows.Forms.TextBox()
        Me.txtDescriptionPrefix = New System.Windows.Forms.TextBox()
        Me.txtDescriptionSuffix = New System.Windows.Forms.TextBox()
        Me.txtNamePrefix = New System.Windows.Forms.TextBox()
        Me.txtElevationAdjustment = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkEditRoadPoint = New System.Windows.Forms.CheckBox()
        Me.optRoadElev_None = New System.Windows.Forms.RadioButton()
        Me.optRoadElev_Surface = New System.Windows.Forms.RadioButton()
        Me.optRoadElev_Profile = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(184, 450)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(68, 41)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdPickLotPts
        '
        Me.cmdPickLotPts.Location = New System.Drawing.Point(6, 450)
        Me.cmdPickLotPts.Name = "cmdPickLotPts"
        Me.cmdPickLotPts.Size = New System.Drawing.Size(103, 41)
        Me.cmdPickLotPts.TabIndex = 6
        Me.cmdPickLotPts.Text = "Create Road Stakeout Points"
        Me.cmdPickLotPts.UseVisualStyleBackColor = True
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(112, 450)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(68, 41)
        Me.cmdQuit.TabIndex = 5
        Me.cmdQuit.Text = "Cancel"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkForceCL)
        Me.GroupBox1.Controls.Add(Me.lstAECCObject)
        Me.GroupBox1.Controls.Add(Me.lstAligns)
        Me.GroupBox1.Controls.Add(Me.lstSites)
        Me.GroupBox1.Controls.Add(Me.lblAECCObject)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cboPointStyle)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.chkEditRoadPoint)
        Me.GroupBox1.Controls.Add(Me.optRoadElev_None)
        Me.GroupBox1.Controls.Add(Me.optRoadElev_Surface)
        Me.GroupBox1.Controls.Add(Me.optRoadElev_Profile)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 439)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Road Stakout Options:"
        '
        'chkForceCL
        '
        Me.chkForceCL.AutoSize = True
        Me.chkForceCL.Location = New System.Drawing.Point(20, 161)
        Me.chkForceCL.Name = "chkForceCL"
        Me.chkForceCL.Size = New System.Drawing.Size(163, 17)
        Me.chkForceCL.TabIndex = 15
        Me.chkForceCL.Text = "Set Point on Road Centerline"
        Me.chkForceCL.UseVisualStyleBackColor = True
        '
        'lstAECCObject
        '
        Me.lstAECCObject.FormattingEnabled = True
        Me.lstAECCObject.Location = New System.Drawing.Point(76, 137)
        Me.lstAECCObject.Name = "lstAECCObject"
        Me.lstAECCObject.Size = New System.Drawing.Size(162, 21)
        Me.lstAECCObject.TabIndex = 14
        '
        'lstAligns
        '
        Me.lstAligns.FormattingEnabled = True
        Me.lstAligns.Location = New System.Drawing.Point(76, 113)
        Me.lstAligns.Name = "lstAligns"
        Me.lstAligns.Size = New System.Drawing.Size(162, 21)
        Me.lstAligns.TabIndex = 13
        '
        'lstSites
        '
        Me.lstSites.FormattingEnabled = True
        Me.lstSites.Location = New System.Drawing.Point(76, 89)
        Me.lstSites.Name = "lstSites"
        Me.lstSites.Size = New System.Drawing.Size(162, 21)
        Me.lstSites.TabIndex = 12
        '
        'lblAECCObject
        '
        Me.lblAECCObject.AutoSize = True
        Me.lblAECCObject.Location = New System.Drawing.Point(17, 140)
        Me.lblAECCObject.Name = "lblAECCObject"
        Me.lblAECCObject.Size = New System.Drawing.Size(36, 13)
        Me.lblAECCObject.TabIndex = 11
        Me.lblAECCObject.Text = "Profile"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(17, 117)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Alignment"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 92)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Site"
        '
        'cboPointStyle
        '
        Me.cboPointStyle.FormattingEnabled = True
        Me.cboPointStyle.Location = New System.Drawing.Point(125, 347)
        Me.cboPointStyle.Name = "cboPointStyle"
        Me.cboPointStyle.Size = New System.Drawing.Size(113, 21)
        Me.cboPointStyle.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSave)
        Me.GroupBox2.Controls.Add(Me.chkAddOffset)
        Me.GroupBox2.Controls.Add(Me.chkAddStationDesc)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cboPointLabelStyle)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtPointNumber)
        Me.GroupBox2.Controls.Add(Me.txtDescriptionPrefix)
        Me.GroupBox2.Controls.Add(Me.txtDescriptionSuffix)
        Me.GroupBox2.Controls.Add(Me.txtNamePrefix)
        Me.GroupBox2.Controls.Add(Me.txtElevationAdjustment)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 195)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(236, 236)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'chkAddOffset
        '
        Me.chkAddOffset.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddOffset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkAddOffset.Location = New System.Drawing.Point(3, 93)
        Me.chkAddOffset.Name = "chkAddOffset"
        Me.chkAddOffset.Size = New System.Drawing.Size(128, 18)
        Me.chkAddOffset.TabIndex = 13
        Me.chkAddOffset.Text = "Add Offset Desc"
        Me.chkAddOffset.UseVisualStyleBackColor = True
        '
        'chkAddStationDesc
        '
        Me.chkAddStationDesc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddStationDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkAddStationDesc.Location = New System.Drawing.Point(3, 73)
        Me.chkAddStationDesc.Name = "chkAddStationDesc"
        Me.chkAddStationDesc.Size = New System.Drawing.Size(128, 18)
        Me.chkAddStationDesc.TabIndex = 12
        Me.chkAddStationDesc.Text = "Add Station Desc"
        Me.chkAddStationDesc.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Label Style"
        '
        'cboPointLabelStyle
        '
        Me.cboPointLabelStyle.FormattingEnabled = True
        Me.cboPointLabelStyle.Location = New System.Drawing.Point(117, 173)
        Me.cboPointLabelStyle.Name = "cboPointLabelStyle"
        Me.cboPointLabelStyle.Size = New System.Drawing.Size(113, 21)
        Me.cboPointLabelStyle.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Point Style"
        '
        'txtPointNumber
        '
        Me.txtPointNumber.Location = New System.Drawing.Point(117, 11)
        Me.txtPointNumber.Name = "txtPointNumber"
        Me.txtPointNumber.Size = New System.Drawing.Size(96, 20)
        Me.txtPointNumber.TabIndex = 9
        '
        'txtDescriptionPrefix
        '
        Me.txtDescriptionPrefix.Location = New System.Drawing.Point(117, 31)
        Me.txtDescriptionPrefix.Name = "txtDescriptionPrefix"
        Me.txtDescriptionPrefix.Size = New System.Drawing.Size(96, 20)
        Me.txtDescriptionPrefix.TabIndex = 8
        '
        'txtDescriptionSuffix
        '
        Me.txtDescriptionSuffix.Location = New System.Drawing.Point(117, 51)
        Me.txtDescriptionSuffix.Name = "txtDescriptionSuffix"
        Me.txtDescriptionSuffix.Size = New System.Drawing.Size(96, 20)
        Me.txtDescriptionSuffix.TabIndex = 7
        '
        'txtNamePrefix
        '
        Me.txtNamePrefix.Location = New System.Drawing.Point(117, 112)
        Me.txtNamePrefix.Name = "txtNamePrefix"
        Me.txtNamePrefix.Size = New System.Drawing.Size(96, 20)
        Me.txtNamePrefix.TabIndex = 6
        '
        'txtElevationAdjustment
        '
        Me.txtElevationAdjustment.Location = New System.Drawing.Point(117, 132)
        Me.txtElevationAdjustment.Name = "txtElevationAdjustment"
        Me.txtElevationAdjustment.Size = New System.Drawing.Size(96, 20)
        Me.txtElevationAdjustment.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 135)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Elevation Adjustment"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 115)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Name Prefix"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Description Suffix"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Description Prefix"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Point Number"
        '
        'chkEditRoadPoint
        '
        Me.chkEditRoadPoint.AutoSize = True
        Me.chkEditRoadPoint.Location = New System.Drawing.Point(20, 181)
        Me.chkEditRoadPoint.Name = "chkEditRoadPoint"
        Me.chkEditRoadPoint.Size = New System.Drawing.Size(189, 17)
        Me.chkEditRoadPoint.TabIndex = 6
        Me.chkEditRoadPoint.Text = "Edit an Existing Lot Stakeout Point"
        Me.chkEditRoadPoint.UseVisualStyleBackColor = True
        '
        'optRoadElev_None
        '
        Me.optRoadElev_None.AutoSize = True
        Me.optRoadElev_None.Location = New System.Drawing.Point(24, 67)
        Me.optRoadElev_None.Name = "optRoadElev_None"
        Me.optRoadElev_None.Size = New System.Drawing.Size(86, 17)
        Me.optRoadElev_None.TabIndex = 3
        Me.optRoadElev_None.Text = "No Elevation"
        Me.optRoadElev_None.UseVisualStyleBackColor = True
        '
        'optRoadElev_Surface
        '
        Me.optRoadElev_Surface.AutoSize = True
        Me.optRoadElev_Surface.Location = New System.Drawing.Point(24, 49)
        Me.optRoadElev_Surface.Name = "optRoadElev_Surface"
        Me.optRoadElev_Surface.Size = New System.Drawing.Size(105, 17)
        Me.optRoadElev_Surface.TabIndex = 2
        Me.optRoadElev_Surface.Text = "Random Surface"
        Me.optRoadElev_Surface.UseVisualStyleBackColor = True
        '
        'optRoadElev_Profile
        '
        Me.optRoadElev_Profile.AutoSize = True
        Me.optRoadElev_Profile.Location = New System.Drawing.Point(24, 32)
        Me.optRoadElev_Profile.Name = "optRoadElev_Profile"
        Me.optRoadElev_Profile.Size = New System.Drawing.Size(83, 17)
        Me.optRoadElev_Profile.TabIndex = 1
        Me.optRoadElev_Profile.Text = "Road Profile"
        Me.optRoadElev_Profile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Set Elevation Using:"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(119, 202)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(69, 24)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'frmRoadStakeOut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(265, 501)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdPickLotPts)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmRoadStakeOut"
        Me.Text = "Road Stake Out"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdPickLotPts As System.Windows.Forms.Button
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboPointStyle As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboPointLabelStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPointNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtDescriptionPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtDescriptionSuffix As System.Windows.Forms.TextBox
    Friend WithEvents txtNamePrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtElevationAdjustment As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkEditRoadPoint As System.Windows.Forms.CheckBox
    Friend WithEvents optRoadElev_None As System.Windows.Forms.RadioButton
    Friend WithEvents optRoadElev_Surface As System.Windows.Forms.RadioButton
    Friend WithEvents optRoadElev_Profile As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAddOffset As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddStationDesc As System.Windows.Forms.CheckBox
    Friend WithEvents lstAligns As System.Windows.Forms.ComboBox
    Friend WithEvents lstSites As System.Windows.Forms.ComboBox
    Friend WithEvents lblAECCObject As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lstAECCObject As System.Windows.Forms.ComboBox
    Friend WithEvents chkForceCL As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
End Class
