<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPts2Profile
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkOffset = New System.Windows.Forms.CheckBox()
        Me.cmdFile = New System.Windows.Forms.Button()
        Me.txtBlockName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkLTRT = New System.Windows.Forms.CheckBox()
        Me.chkOnPoint = New System.Windows.Forms.CheckBox()
        Me.chkDescriptor = New System.Windows.Forms.CheckBox()
        Me.chkElevation = New System.Windows.Forms.CheckBox()
        Me.chkStation = New System.Windows.Forms.CheckBox()
        Me.txtBlockScale = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOffsetSuffix = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTextHeight = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtProfileVertEx = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.CePointGroupListBox1 = New cePointGroupListBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkOffset)
        Me.GroupBox1.Controls.Add(Me.cmdFile)
        Me.GroupBox1.Controls.Add(Me.txtBlockName)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.chkLTRT)
        Me.GroupBox1.Controls.Add(Me.chkOnPoint)
        Me.GroupBox1.Controls.Add(Me.chkDescriptor)
        Me.GroupBox1.Controls.Add(Me.chkElevation)
        Me.GroupBox1.Controls.Add(Me.chkStation)
        Me.GroupBox1.Controls.Add(Me.txtBlockScale)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtOffsetSuffix)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtTextHeight)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtProfileVertEx)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 126)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 201)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Profile Labels"
        '
        'chkOffset
        '
        Me.chkOffset.AutoSize = True
        Me.chkOffset.Checked = True
        Me.chkOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOffset.Location = New System.Drawing.Point(259, 91)
        Me.chkOffset.Name = "chkOffset"
        Me.chkOffset.Size = New System.Drawing.Size(52, 17)
        Me.chkOffset.TabIndex = 8
        Me.chkOffset.Text = "offset"
        Me.chkOffset.UseVisualStyleBackColor = True
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(259, 165)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(75, 23)
        Me.cmdFile.TabIndex = 13
        Me.cmdFile.Text = "File..."
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'txtBlockName
        '
        Me.txtBlockName.Location = New System.Drawing.Point(87, 163)
        Me.txtBlockName.Name = "txtBlockName"
        Me.txtBlockName.Size = New System.Drawing.Size(156, 20)
        Me.txtBlockName.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 163)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Block"
        '
        'chkLTRT
        '
        Me.chkLTRT.AutoSize = True
        Me.chkLTRT.Checked = True
        Me.chkLTRT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLTRT.Location = New System.Drawing.Point(259, 139)
        Me.chkLTRT.Name = "chkLTRT"
        Me.chkLTRT.Size = New System.Drawing.Size(59, 17)
        Me.chkLTRT.TabIndex = 11
        Me.chkLTRT.Text = "LT/RT"
        Me.chkLTRT.UseVisualStyleBackColor = True
        '
        'chkOnPoint
        '
        Me.chkOnPoint.AutoSize = True
        Me.chkOnPoint.Location = New System.Drawing.Point(259, 115)
        Me.chkOnPoint.Name = "chkOnPoint"
        Me.chkOnPoint.Size = New System.Drawing.Size(67, 17)
        Me.chkOnPoint.TabIndex = 9
        Me.chkOnPoint.Text = "On Point"
        Me.chkOnPoint.UseVisualStyleBackColor = True
        '
        'chkDescriptor
        '
        Me.chkDescriptor.AutoSize = True
        Me.chkDescriptor.Checked = True
        Me.chkDescriptor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDescriptor.Location = New System.Drawing.Point(259, 67)
        Me.chkDescriptor.Name = "chkDescriptor"
        Me.chkDescriptor.Size = New System.Drawing.Size(72, 17)
        Me.chkDescriptor.TabIndex = 7
        Me.chkDescriptor.Text = "descriptor"
        Me.chkDescriptor.UseVisualStyleBackColor = True
        '
        'chkElevation
        '
        Me.chkElevation.AutoSize = True
        Me.chkElevation.Checked = True
        Me.chkElevation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkElevation.Location = New System.Drawing.Point(259, 43)
        Me.chkElevation.Name = "chkElevation"
        Me.chkElevation.Size = New System.Drawing.Size(70, 17)
        Me.chkElevation.TabIndex = 6
        Me.chkElevation.Text = "Elevation"
        Me.chkElevation.UseVisualStyleBackColor = True
        '
        'chkStation
        '
        Me.chkStation.AutoSize = True
        Me.chkStation.Checked = True
        Me.chkStation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStation.Location = New System.Drawing.Point(259, 19)
        Me.chkStation.Name = "chkStation"
        Me.chkStation.Size = New System.Drawing.Size(59, 17)
        Me.chkStation.TabIndex = 5
        Me.chkStation.Text = "Station"
        Me.chkStation.UseVisualStyleBackColor = True
        '
        'txtBlockScale
        '
        Me.txtBlockScale.Location = New System.Drawing.Point(143, 127)
        Me.txtBlockScale.Name = "txtBlockScale"
        Me.txtBlockScale.Size = New System.Drawing.Size(100, 20)
        Me.txtBlockScale.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Block Scale"
        '
        'txtOffsetSuffix
        '
        Me.txtOffsetSuffix.Location = New System.Drawing.Point(143, 91)
        Me.txtOffsetSuffix.Name = "txtOffsetSuffix"
        Me.txtOffsetSuffix.Size = New System.Drawing.Size(100, 20)
        Me.txtOffsetSuffix.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Offset Suffix"
        '
        'txtTextHeight
        '
        Me.txtTextHeight.Location = New System.Drawing.Point(143, 55)
        Me.txtTextHeight.Name = "txtTextHeight"
        Me.txtTextHeight.Size = New System.Drawing.Size(100, 20)
        Me.txtTextHeight.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Text Height"
        '
        'txtProfileVertEx
        '
        Me.txtProfileVertEx.Location = New System.Drawing.Point(143, 19)
        Me.txtProfileVertEx.Name = "txtProfileVertEx"
        Me.txtProfileVertEx.Size = New System.Drawing.Size(100, 20)
        Me.txtProfileVertEx.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Profile Vert Ex"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Point Groups"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(22, 333)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(145, 333)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(272, 333)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'CePointGroupListBox1
        '
        Me.CePointGroupListBox1.FormattingEnabled = True
        Me.CePointGroupListBox1.Location = New System.Drawing.Point(12, 25)
        Me.CePointGroupListBox1.Name = "CePointGroupListBox1"
        Me.CePointGroupListBox1.PointGroupCollection = Nothing
        Me.CePointGroupListBox1.PointGroups = Nothing
        Me.CePointGroupListBox1.Size = New System.Drawing.Size(352, 95)
        Me.CePointGroupListBox1.TabIndex = 0
        '
        'frmPts2Profile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 386)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CePointGroupListBox1)
        Me.Name = "frmPts2Profile"
        Me.Text = "frmPts2Profile"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CePointGroupListBox1 As cePointGroupListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents txtBlockName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkLTRT As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnPoint As System.Windows.Forms.CheckBox
    Friend WithEvents chkDescriptor As System.Windows.Forms.CheckBox
    Friend WithEvents chkElevation As System.Windows.Forms.CheckBox
    Friend WithEvents chkStation As System.Windows.Forms.CheckBox
    Friend WithEvents txtBlockScale As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOffsetSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTextHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtProfileVertEx As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents chkOffset As System.Windows.Forms.CheckBox
End Class
