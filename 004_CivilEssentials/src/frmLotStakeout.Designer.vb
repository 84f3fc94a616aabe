<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotStakeout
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboPointStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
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
        Me.chkEditLotPoint = New System.Windows.Forms.CheckBox()
        Me.lstSurfs = New System.Windows.Forms.ComboBox()
        Me.optLotElev_PickOther = New System.Windows.Forms.RadioButton()
        Me.optLotElev_None = New System.Windows.Forms.RadioButton()
        Me.optLotElev_Surface = New System.Windows.Forms.RadioButton()
        Me.optLotElev_AECCPoint = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.cmdPickLotPts = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSaveSettings = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboPointStyle)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.chkEditLotPoint)
        Me.GroupBox1.Controls.Add(Me.lstSurfs)
        Me.GroupBox1.Controls.Add(Me.optLotElev_PickOther)
        Me.GroupBox1.Controls.Add(Me.optLotElev_None)
        Me.GroupBox1.Controls.Add(Me.optLotElev_Surface)
        Me.GroupBox1.Controls.Add(Me.optLotElev_AECCPoint)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 398)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lot Stakout Options:"
        '
        'cboPointStyle
        '
        Me.cboPointStyle.FormattingEnabled = True
        Me.cboPointStyle.Location = New System.Drawing.Point(125, 306)
        Me.cboPointStyle.Name = "cboPointStyle"
        Me.cboPointStyle.Size = New System.Drawing.Size(113, 21)
        Me.cboPointStyle.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSaveSettings)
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
        Me.GroupBox2.Size = New System.Drawing.Size(236, 192)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 135)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Label Style"
        '
        'cboPointLabelStyle
        '
        Me.cboPointLabelStyle.FormattingEnabled = True
        Me.cboPointLabelStyle.Location = New System.Drawing.Point(117, 132)
        Me.cboPointLabelStyle.Name = "cboPointLabelStyle"
        Me.cboPointLabelStyle.Size = New System.Drawing.Size(113, 21)
        Me.cboPointLabelStyle.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 114)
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
        Me.txtNamePrefix.Location = New System.Drawing.Point(117, 71)
        Me.txtNamePrefix.Name = "txtNamePrefix"
        Me.txtNamePrefix.Size = New System.Drawing.Size(96, 20)
        Me.txtNamePrefix.TabIndex = 6
        '
        'txtElevationAdjustment
        '
        Me.txtElevationAdjustment.Location = New System.Drawing.Point(117, 91)
        Me.txtElevationAdjustment.Name = "txtElevationAdjustment"
        Me.txtElevationAdjustment.Size = New System.Drawing.Size(96, 20)
        Me.txtElevationAdjustment.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 94)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Elevation Adjustment"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 74)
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
        'chkEditLotPoint
        '
        Me.chkEditLotPoint.AutoSize = True
        Me.chkEditLotPoint.Location = New System.Drawing.Point(20, 172)
        Me.chkEditLotPoint.Name = "chkEditLotPoint"
        Me.chkEditLotPoint.Size = New System.Drawing.Size(189, 17)
        Me.chkEditLotPoint.TabIndex = 6
        Me.chkEditLotPoint.Text = "Edit an Existing Lot Stakeout Point"
        Me.chkEditLotPoint.UseVisualStyleBackColor = True
        '
        'lstSurfs
        '
        Me.lstSurfs.Enabled = False
        Me.lstSurfs.FormattingEnabled = True
        Me.lstSurfs.Location = New System.Drawing.Point(39, 88)
        Me.lstSurfs.Name = "lstSurfs"
        Me.lstSurfs.Size = New System.Drawing.Size(176, 21)
        Me.lstSurfs.TabIndex = 5
        '
        'optLotElev_PickOther
        '
        Me.optLotElev_PickOther.AutoSize = True
        Me.optLotElev_PickOther.Location = New System.Drawing.Point(20, 134)
        Me.optLotElev_PickOther.Name = "optLotElev_PickOther"
        Me.optLotElev_PickOther.Size = New System.Drawing.Size(75, 17)
        Me.optLotElev_PickOther.TabIndex = 4
        Me.optLotElev_PickOther.TabStop = True
        Me.optLotElev_PickOther.Text = "Pick Other"
        Me.optLotElev_PickOther.UseVisualStyleBackColor = True
        '
        'optLotElev_None
        '
        Me.optLotElev_None.AutoSize = True
        Me.optLotElev_None.Location = New System.Drawing.Point(20, 112)
        Me.optLotElev_None.Name = "optLotElev_None"
        Me.optLotElev_None.Size = New System.Drawing.Size(86, 17)
        Me.optLotElev_None.TabIndex = 3
        Me.optLotElev_None.TabStop = True
        Me.optLotElev_None.Text = "No Elevation"
        Me.optLotElev_None.UseVisualStyleBackColor = True
        '
        'optLotElev_Surface
        '
        Me.optLotElev_Surface.AutoSize = True
        Me.optLotElev_Surface.Location = New System.Drawing.Point(20, 68)
        Me.optLotElev_Surface.Name = "optLotElev_Surface"
        Me.optLotElev_Surface.Size = New System.Drawing.Size(105, 17)
        Me.optLotElev_Surface.TabIndex = 2
        Me.optLotElev_Surface.TabStop = True
        Me.optLotElev_Surface.Text = "Random Surface"
        Me.optLotElev_Surface.UseVisualStyleBackColor = True
        '
        'optLotElev_AECCPoint
        '
        Me.optLotElev_AECCPoint.AutoSize = True
        Me.optLotElev_AECCPoint.Location = New System.Drawing.Point(20, 46)
        Me.optLotElev_AECCPoint.Name = "optLotElev_AECCPoint"
        Me.optLotElev_AECCPoint.Size = New System.Drawing.Size(119, 17)
        Me.optLotElev_AECCPoint.TabIndex = 1
        Me.optLotElev_AECCPoint.TabStop = True
        Me.optLotElev_AECCPoint.Text = "Existing AECC Point"
        Me.optLotElev_AECCPoint.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Set Elevation Using:"
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(111, 417)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(68, 41)
        Me.cmdQuit.TabIndex = 1
        Me.cmdQuit.Text = "Cancel"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'cmdPickLotPts
        '
        Me.cmdPickLotPts.Location = New System.Drawing.Point(5, 417)
        Me.cmdPickLotPts.Name = "cmdPickLotPts"
        Me.cmdPickLotPts.Size = New System.Drawing.Size(103, 41)
        Me.cmdPickLotPts.TabIndex = 2
        Me.cmdPickLotPts.Text = "Set Stakeout Points"
        Me.cmdPickLotPts.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(183, 417)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(68, 41)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSaveSettings
        '
        Me.cmdSaveSettings.Location = New System.Drawing.Point(117, 159)
        Me.cmdSaveSettings.Name = "cmdSaveSettings"
        Me.cmdSaveSettings.Size = New System.Drawing.Size(52, 27)
        Me.cmdSaveSettings.TabIndex = 12
        Me.cmdSaveSettings.Text = "Save"
        Me.cmdSaveSettings.UseVisualStyleBackColor = True
        '
        'frmLotStakeout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 464)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdPickLotPts)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmLotStakeout"
        Me.Text = "Set Lot Stakeout Points"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstSurfs As System.Windows.Forms.ComboBox
    Friend WithEvents optLotElev_PickOther As System.Windows.Forms.RadioButton
    Friend WithEvents optLotElev_None As System.Windows.Forms.RadioButton
    Friend WithEvents optLotElev_Surface As System.Windows.Forms.RadioButton
    Friend WithEvents optLotElev_AECCPoint As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkEditLotPoint As System.Windows.Forms.CheckBox
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents cmdPickLotPts As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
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
    Friend WithEvents cboPointStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboPointLabelStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSettings As System.Windows.Forms.Button
End Class
