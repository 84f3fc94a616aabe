<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParkingIslands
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
        Me.lstSurfs = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGutterOffset = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.txtFaceOffset = New System.Windows.Forms.TextBox()
        Me.txtBackOffset = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkAddFeatureLineToSurface = New System.Windows.Forms.CheckBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtGutterDelta = New System.Windows.Forms.TextBox()
        Me.txtFaceDelta = New System.Windows.Forms.TextBox()
        Me.txtBackDelta = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.chkElevFromSurface = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lstGutterLayers = New System.Windows.Forms.ComboBox()
        Me.lstFaceLayers = New System.Windows.Forms.ComboBox()
        Me.lstBackLayers = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lstSurfs
        '
        Me.lstSurfs.FormattingEnabled = True
        Me.lstSurfs.Location = New System.Drawing.Point(128, 68)
        Me.lstSurfs.Name = "lstSurfs"
        Me.lstSurfs.Size = New System.Drawing.Size(172, 21)
        Me.lstSurfs.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(78, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Surface"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 119)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Gutter"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Curb Face"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Back of Curb"
        '
        'txtGutterOffset
        '
        Me.txtGutterOffset.Location = New System.Drawing.Point(128, 119)
        Me.txtGutterOffset.Name = "txtGutterOffset"
        Me.txtGutterOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtGutterOffset.TabIndex = 7
        Me.txtGutterOffset.Text = "0.0"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(205, 119)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(52, 20)
        Me.TextBox2.TabIndex = 8
        '
        'txtFaceOffset
        '
        Me.txtFaceOffset.Location = New System.Drawing.Point(128, 143)
        Me.txtFaceOffset.Name = "txtFaceOffset"
        Me.txtFaceOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtFaceOffset.TabIndex = 9
        Me.txtFaceOffset.Text = "0.0"
        '
        'txtBackOffset
        '
        Me.txtBackOffset.Location = New System.Drawing.Point(128, 167)
        Me.txtBackOffset.Name = "txtBackOffset"
        Me.txtBackOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtBackOffset.TabIndex = 11
        Me.txtBackOffset.Text = "0.0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(128, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Offset"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(205, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Vertical Distance"
        '
        'chkAddFeatureLineToSurface
        '
        Me.chkAddFeatureLineToSurface.AutoSize = True
        Me.chkAddFeatureLineToSurface.Location = New System.Drawing.Point(24, 45)
        Me.chkAddFeatureLineToSurface.Name = "chkAddFeatureLineToSurface"
        Me.chkAddFeatureLineToSurface.Size = New System.Drawing.Size(186, 17)
        Me.chkAddFeatureLineToSurface.TabIndex = 15
        Me.chkAddFeatureLineToSurface.Text = "Add Curb FeatureLines to Surface"
        Me.chkAddFeatureLineToSurface.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(24, 252)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(77, 31)
        Me.cmdOk.TabIndex = 16
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(131, 252)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 31)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(238, 252)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(77, 31)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtGutterDelta
        '
        Me.txtGutterDelta.Location = New System.Drawing.Point(205, 119)
        Me.txtGutterDelta.Name = "txtGutterDelta"
        Me.txtGutterDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtGutterDelta.TabIndex = 8
        Me.txtGutterDelta.Text = "0.0"
        '
        'txtFaceDelta
        '
        Me.txtFaceDelta.Location = New System.Drawing.Point(205, 143)
        Me.txtFaceDelta.Name = "txtFaceDelta"
        Me.txtFaceDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtFaceDelta.TabIndex = 10
        Me.txtFaceDelta.Text = "0.0"
        '
        'txtBackDelta
        '
        Me.txtBackDelta.Location = New System.Drawing.Point(205, 167)
        Me.txtBackDelta.Name = "txtBackDelta"
        Me.txtBackDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtBackDelta.TabIndex = 12
        Me.txtBackDelta.Text = "0.0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(205, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Vertical Distance"
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(128, 206)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(80, 29)
        Me.cmdLoad.TabIndex = 19
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(220, 206)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(80, 29)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'chkElevFromSurface
        '
        Me.chkElevFromSurface.AutoSize = True
        Me.chkElevFromSurface.Checked = True
        Me.chkElevFromSurface.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkElevFromSurface.Location = New System.Drawing.Point(24, 22)
        Me.chkElevFromSurface.Name = "chkElevFromSurface"
        Me.chkElevFromSurface.Size = New System.Drawing.Size(268, 17)
        Me.chkElevFromSurface.TabIndex = 21
        Me.chkElevFromSurface.Text = "Edge of Pavement Elevations created from Surface"
        Me.chkElevFromSurface.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(314, 97)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Layer"
        '
        'lstGutterLayers
        '
        Me.lstGutterLayers.FormattingEnabled = True
        Me.lstGutterLayers.Location = New System.Drawing.Point(263, 119)
        Me.lstGutterLayers.Name = "lstGutterLayers"
        Me.lstGutterLayers.Size = New System.Drawing.Size(172, 21)
        Me.lstGutterLayers.TabIndex = 23
        '
        'lstFaceLayers
        '
        Me.lstFaceLayers.FormattingEnabled = True
        Me.lstFaceLayers.Location = New System.Drawing.Point(263, 143)
        Me.lstFaceLayers.Name = "lstFaceLayers"
        Me.lstFaceLayers.Size = New System.Drawing.Size(172, 21)
        Me.lstFaceLayers.TabIndex = 24
        '
        'lstBackLayers
        '
        Me.lstBackLayers.FormattingEnabled = True
        Me.lstBackLayers.Location = New System.Drawing.Point(263, 167)
        Me.lstBackLayers.Name = "lstBackLayers"
        Me.lstBackLayers.Size = New System.Drawing.Size(172, 21)
        Me.lstBackLayers.TabIndex = 25
        '
        'frmParkingIslands
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 306)
        Me.Controls.Add(Me.lstBackLayers)
        Me.Controls.Add(Me.lstFaceLayers)
        Me.Controls.Add(Me.lstGutterLayers)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.chkElevFromSurface)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.chkAddFeatureLineToSurface)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBackDelta)
        Me.Controls.Add(Me.txtBackOffset)
        Me.Controls.Add(Me.txtFaceDelta)
        Me.Controls.Add(Me.txtGutterDelta)
        Me.Controls.Add(Me.txtFaceOffset)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.txtGutterOffset)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstSurfs)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(459, 334)
        Me.Name = "frmParkingIslands"
        Me.Text = "Parking Islands"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstSurfs As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtGutterOffset As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFaceOffset As System.Windows.Forms.TextBox
    Friend WithEvents txtBackOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAddFeatureLineToSurface As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtGutterDelta As System.Windows.Forms.TextBox
    Friend WithEvents txtFaceDelta As System.Windows.Forms.TextBox
    Friend WithEvents txtBackDelta As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents chkElevFromSurface As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lstGutterLayers As System.Windows.Forms.ComboBox
    Friend WithEvents lstFaceLayers As System.Windows.Forms.ComboBox
    Friend WithEvents lstBackLayers As System.Windows.Forms.ComboBox
End Class
