<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBRANORIOElement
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
        Me.components = New System.ComponentModel.Container()
        Me.LabelFileDest = New System.Windows.Forms.Label()
        Me.TextBoxFileName = New System.Windows.Forms.TextBox()
        Me.cmdSelectFile = New System.Windows.Forms.Button()
        Me.OpenFileDialogLocation = New System.Windows.Forms.OpenFileDialog()
        Me.ComboBoxEngineer = New System.Windows.Forms.ComboBox()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxUse100Year = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUse50Year = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUse10Year = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ButtonCreateFile = New System.Windows.Forms.Button()
        Me.ButtonRemoveEngineer = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.TextBoxPipeRunName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxShouldUseOne = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShouldUsePipeStationing = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBoxAddLastPipeQ = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUseWSPGWOutput = New System.Windows.Forms.CheckBox()
        Me.RadioButtonSOInvertElev = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSOZero = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSOUserValue = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSOHydraulicGradeLine = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBoxSOUserElev = New System.Windows.Forms.TextBox()
        Me.CheckBoxIncludeWEAndWXAtStructures = New System.Windows.Forms.CheckBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelFileDest
        '
        Me.LabelFileDest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelFileDest.AutoSize = True
        Me.LabelFileDest.Location = New System.Drawing.Point(118, 541)
        Me.LabelFileDest.Name = "LabelFileDest"
        Me.LabelFileDest.Size = New System.Drawing.Size(82, 13)
        Me.LabelFileDest.TabIndex = 2
        Me.LabelFileDest.Text = "Destination File:"
        '
        'TextBoxFileName
        '
        Me.TextBoxFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFileName.Location = New System.Drawing.Point(213, 538)
        Me.TextBoxFileName.Name = "TextBoxFileName"
        Me.TextBoxFileName.Size = New System.Drawing.Size(284, 20)
        Me.TextBoxFileName.TabIndex = 3
        '
        'cmdSelectFile
        '
        Me.cmdSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectFile.Location = New System.Drawing.Point(503, 538)
        Me.cmdSelectFile.Name = "cmdSelectFile"
        Me.cmdSelectFile.Size = New System.Drawing.Size(32, 20)
        Me.cmdSelectFile.TabIndex = 4
        Me.cmdSelectFile.Text = "..."
        Me.cmdSelectFile.UseVisualStyleBackColor = True
        '
        'OpenFileDialogLocation
        '
        Me.OpenFileDialogLocation.CheckFileExists = False
        Me.OpenFileDialogLocation.FileName = "OpenFileDialog1"
        '
        'ComboBoxEngineer
        '
        Me.ComboBoxEngineer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxEngineer.FormattingEnabled = True
        Me.ComboBoxEngineer.Location = New System.Drawing.Point(7, 24)
        Me.ComboBoxEngineer.Name = "ComboBoxEngineer"
        Me.ComboBoxEngineer.Size = New System.Drawing.Size(293, 21)
        Me.ComboBoxEngineer.TabIndex = 6
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdd.Location = New System.Drawing.Point(306, 22)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(47, 23)
        Me.ButtonAdd.TabIndex = 7
        Me.ButtonAdd.Text = "Add"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CheckBoxUse100Year)
        Me.GroupBox1.Controls.Add(Me.CheckBoxUse50Year)
        Me.GroupBox1.Controls.Add(Me.CheckBoxUse10Year)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 510)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(100, 103)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rain Intensity"
        '
        'CheckBoxUse100Year
        '
        Me.CheckBoxUse100Year.AutoSize = True
        Me.CheckBoxUse100Year.Location = New System.Drawing.Point(11, 79)
        Me.CheckBoxUse100Year.Name = "CheckBoxUse100Year"
        Me.CheckBoxUse100Year.Size = New System.Drawing.Size(69, 17)
        Me.CheckBoxUse100Year.TabIndex = 2
        Me.CheckBoxUse100Year.Text = "100 Year"
        Me.CheckBoxUse100Year.UseVisualStyleBackColor = True
        '
        'CheckBoxUse50Year
        '
        Me.CheckBoxUse50Year.AutoSize = True
        Me.CheckBoxUse50Year.Location = New System.Drawing.Point(11, 51)
        Me.CheckBoxUse50Year.Name = "CheckBoxUse50Year"
        Me.CheckBoxUse50Year.Size = New System.Drawing.Size(63, 17)
        Me.CheckBoxUse50Year.TabIndex = 1
        Me.CheckBoxUse50Year.Text = "50 Year"
        Me.CheckBoxUse50Year.UseVisualStyleBackColor = True
        '
        'CheckBoxUse10Year
        '
        Me.CheckBoxUse10Year.AutoSize = True
        Me.CheckBoxUse10Year.Location = New System.Drawing.Point(11, 24)
        Me.CheckBoxUse10Year.Name = "CheckBoxUse10Year"
        Me.CheckBoxUse10Year.Size = New System.Drawing.Size(63, 17)
        Me.CheckBoxUse10Year.TabIndex = 0
        Me.CheckBoxUse10Year.Text = "10 Year"
        Me.CheckBoxUse10Year.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(278, 680)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(112, 28)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(160, 680)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(112, 28)
        Me.cmdHelp.TabIndex = 14
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'ButtonCreateFile
        '
        Me.ButtonCreateFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCreateFile.Location = New System.Drawing.Point(396, 680)
        Me.ButtonCreateFile.Name = "ButtonCreateFile"
        Me.ButtonCreateFile.Size = New System.Drawing.Size(151, 28)
        Me.ButtonCreateFile.TabIndex = 15
        Me.ButtonCreateFile.Text = "Create Element Files"
        Me.ButtonCreateFile.UseVisualStyleBackColor = True
        '
        'ButtonRemoveEngineer
        '
        Me.ButtonRemoveEngineer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRemoveEngineer.Location = New System.Drawing.Point(359, 22)
        Me.ButtonRemoveEngineer.Name = "ButtonRemoveEngineer"
        Me.ButtonRemoveEngineer.Size = New System.Drawing.Size(58, 23)
        Me.ButtonRemoveEngineer.TabIndex = 17
        Me.ButtonRemoveEngineer.Text = "Remove"
        Me.ButtonRemoveEngineer.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ComboBoxEngineer)
        Me.GroupBox2.Controls.Add(Me.ButtonRemoveEngineer)
        Me.GroupBox2.Controls.Add(Me.ButtonAdd)
        Me.GroupBox2.Location = New System.Drawing.Point(118, 568)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(423, 62)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Engineer"
        '
        'lblProxy
        '
        Me.lblProxy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProxy.Location = New System.Drawing.Point(9, 9)
        Me.lblProxy.MinimumSize = New System.Drawing.Size(417, 462)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(532, 470)
        Me.lblProxy.TabIndex = 33
        Me.lblProxy.Text = "Pipe Select Proxy"
        '
        'TextBoxPipeRunName
        '
        Me.TextBoxPipeRunName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPipeRunName.Location = New System.Drawing.Point(235, 507)
        Me.TextBoxPipeRunName.Name = "TextBoxPipeRunName"
        Me.TextBoxPipeRunName.Size = New System.Drawing.Size(296, 20)
        Me.TextBoxPipeRunName.TabIndex = 35
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 510)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Pipe Run Name (T1):"
        '
        'CheckBoxShouldUseOne
        '
        Me.CheckBoxShouldUseOne.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxShouldUseOne.AutoSize = True
        Me.CheckBoxShouldUseOne.Location = New System.Drawing.Point(9, 482)
        Me.CheckBoxShouldUseOne.Name = "CheckBoxShouldUseOne"
        Me.CheckBoxShouldUseOne.Size = New System.Drawing.Size(114, 17)
        Me.CheckBoxShouldUseOne.TabIndex = 36
        Me.CheckBoxShouldUseOne.Text = "Use 1 on First Line"
        Me.CheckBoxShouldUseOne.UseVisualStyleBackColor = True
        '
        'CheckBoxShouldUsePipeStationing
        '
        Me.CheckBoxShouldUsePipeStationing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxShouldUsePipeStationing.AutoSize = True
        Me.CheckBoxShouldUsePipeStationing.Location = New System.Drawing.Point(125, 482)
        Me.CheckBoxShouldUsePipeStationing.Name = "CheckBoxShouldUsePipeStationing"
        Me.CheckBoxShouldUsePipeStationing.Size = New System.Drawing.Size(201, 17)
        Me.CheckBoxShouldUsePipeStationing.TabIndex = 37
        Me.CheckBoxShouldUsePipeStationing.Text = "Use Pipe Stations (Pipes at MH Wall)"
        Me.ToolTip1.SetToolTip(Me.CheckBoxShouldUsePipeStationing, "If checked the pipe stations are used, if unchecked the pipe is assumed to be con" &
        "nected to the center of the structure and adjusted to get the upstream and downs" &
        "tream stations.")
        Me.CheckBoxShouldUsePipeStationing.UseVisualStyleBackColor = True
        '
        'CheckBoxAddLastPipeQ
        '
        Me.CheckBoxAddLastPipeQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAddLastPipeQ.AutoSize = True
        Me.CheckBoxAddLastPipeQ.Location = New System.Drawing.Point(331, 482)
        Me.CheckBoxAddLastPipeQ.Name = "CheckBoxAddLastPipeQ"
        Me.CheckBoxAddLastPipeQ.Size = New System.Drawing.Size(103, 17)
        Me.CheckBoxAddLastPipeQ.TabIndex = 38
        Me.CheckBoxAddLastPipeQ.Text = "Add Last Pipe Q"
        Me.ToolTip1.SetToolTip(Me.CheckBoxAddLastPipeQ, "If checked the last Pipe's assigned Q is added.")
        Me.CheckBoxAddLastPipeQ.UseVisualStyleBackColor = True
        '
        'CheckBoxUseWSPGWOutput
        '
        Me.CheckBoxUseWSPGWOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseWSPGWOutput.AutoSize = True
        Me.CheckBoxUseWSPGWOutput.Location = New System.Drawing.Point(440, 482)
        Me.CheckBoxUseWSPGWOutput.Name = "CheckBoxUseWSPGWOutput"
        Me.CheckBoxUseWSPGWOutput.Size = New System.Drawing.Size(105, 17)
        Me.CheckBoxUseWSPGWOutput.TabIndex = 39
        Me.CheckBoxUseWSPGWOutput.Text = "WSPGW Output"
        Me.ToolTip1.SetToolTip(Me.CheckBoxUseWSPGWOutput, "If checked the WSPGW format is used, if unchecked the BRANORIO punch card format is u" &
        "sed.")
        Me.CheckBoxUseWSPGWOutput.UseVisualStyleBackColor = True
        '
        'RadioButtonSOInvertElev
        '
        Me.RadioButtonSOInvertElev.AutoSize = True
        Me.RadioButtonSOInvertElev.Location = New System.Drawing.Point(7, 18)
        Me.RadioButtonSOInvertElev.Name = "RadioButtonSOInvertElev"
        Me.RadioButtonSOInvertElev.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonSOInvertElev.TabIndex = 0
        Me.RadioButtonSOInvertElev.TabStop = True
        Me.RadioButtonSOInvertElev.Text = "Invert Elev"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSOInvertElev, "Uses the invert elevation of the pipe at the system outlet")
        Me.RadioButtonSOInvertElev.UseVisualStyleBackColor = True
        '
        'RadioButtonSOZero
        '
        Me.RadioButtonSOZero.AutoSize = True
        Me.RadioButtonSOZero.Location = New System.Drawing.Point(87, 18)
        Me.RadioButtonSOZero.Name = "RadioButtonSOZero"
        Me.RadioButtonSOZero.Size = New System.Drawing.Size(47, 17)
        Me.RadioButtonSOZero.TabIndex = 1
        Me.RadioButtonSOZero.TabStop = True
        Me.RadioButtonSOZero.Text = "Zero"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSOZero, "Assigns a value of 0.")
        Me.RadioButtonSOZero.UseVisualStyleBackColor = True
        '
        'RadioButtonSOUserValue
        '
        Me.RadioButtonSOUserValue.AutoSize = True
        Me.RadioButtonSOUserValue.Location = New System.Drawing.Point(269, 18)
        Me.RadioButtonSOUserValue.Name = "RadioButtonSOUserValue"
        Me.RadioButtonSOUserValue.Size = New System.Drawing.Size(77, 17)
        Me.RadioButtonSOUserValue.TabIndex = 2
        Me.RadioButtonSOUserValue.TabStop = True
        Me.RadioButtonSOUserValue.Text = "User Value"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSOUserValue, "Uses the user entered value.")
        Me.RadioButtonSOUserValue.UseVisualStyleBackColor = True
        '
        'RadioButtonSOHydraulicGradeLine
        '
        Me.RadioButtonSOHydraulicGradeLine.AutoSize = True
        Me.RadioButtonSOHydraulicGradeLine.Location = New System.Drawing.Point(139, 19)
        Me.RadioButtonSOHydraulicGradeLine.Name = "RadioButtonSOHydraulicGradeLine"
        Me.RadioButtonSOHydraulicGradeLine.Size = New System.Drawing.Size(124, 17)
        Me.RadioButtonSOHydraulicGradeLine.TabIndex = 42
        Me.RadioButtonSOHydraulicGradeLine.TabStop = True
        Me.RadioButtonSOHydraulicGradeLine.Text = "Hydraulic Grade Line"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSOHydraulicGradeLine, "Uses the Hydraulic Grade Line down value on the pipe.")
        Me.RadioButtonSOHydraulicGradeLine.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButtonSOHydraulicGradeLine)
        Me.GroupBox3.Controls.Add(Me.TextBoxSOUserElev)
        Me.GroupBox3.Controls.Add(Me.RadioButtonSOUserValue)
        Me.GroupBox3.Controls.Add(Me.RadioButtonSOZero)
        Me.GroupBox3.Controls.Add(Me.RadioButtonSOInvertElev)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 630)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(415, 44)
        Me.GroupBox3.TabIndex = 40
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "W.S. Elev at SO"
        '
        'TextBoxSOUserElev
        '
        Me.TextBoxSOUserElev.Enabled = False
        Me.TextBoxSOUserElev.Location = New System.Drawing.Point(352, 16)
        Me.TextBoxSOUserElev.Name = "TextBoxSOUserElev"
        Me.TextBoxSOUserElev.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxSOUserElev.TabIndex = 41
        Me.TextBoxSOUserElev.Text = "0.0"
        Me.TextBoxSOUserElev.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxIncludeWEAndWXAtStructures
        '
        Me.CheckBoxIncludeWEAndWXAtStructures.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxIncludeWEAndWXAtStructures.AutoSize = True
        Me.CheckBoxIncludeWEAndWXAtStructures.Location = New System.Drawing.Point(430, 641)
        Me.CheckBoxIncludeWEAndWXAtStructures.Name = "CheckBoxIncludeWEAndWXAtStructures"
        Me.CheckBoxIncludeWEAndWXAtStructures.Size = New System.Drawing.Size(107, 30)
        Me.CheckBoxIncludeWEAndWXAtStructures.TabIndex = 41
        Me.CheckBoxIncludeWEAndWXAtStructures.Text = "Include WE and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WX at Structures"
        Me.ToolTip1.SetToolTip(Me.CheckBoxIncludeWEAndWXAtStructures, "If checked the last Pipe's assigned Q is added.")
        Me.CheckBoxIncludeWEAndWXAtStructures.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(139, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(124, 17)
        Me.RadioButton1.TabIndex = 42
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Hydraulic Grade Line"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Visible = False
        '
        'frmBRANORIOElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(554, 722)
        Me.Controls.Add(Me.CheckBoxIncludeWEAndWXAtStructures)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.CheckBoxUseWSPGWOutput)
        Me.Controls.Add(Me.CheckBoxAddLastPipeQ)
        Me.Controls.Add(Me.CheckBoxShouldUsePipeStationing)
        Me.Controls.Add(Me.CheckBoxShouldUseOne)
        Me.Controls.Add(Me.TextBoxPipeRunName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblProxy)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ButtonCreateFile)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdSelectFile)
        Me.Controls.Add(Me.TextBoxFileName)
        Me.Controls.Add(Me.LabelFileDest)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(570, 760)
        Me.Name = "frmBRANORIOElement"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "BRANORIO - Element File Creator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelFileDest As Label
    Friend WithEvents TextBoxFileName As TextBox
    Friend WithEvents cmdSelectFile As Button
    Friend WithEvents OpenFileDialogLocation As OpenFileDialog
    Friend WithEvents ComboBoxEngineer As ComboBox
    Friend WithEvents ButtonAdd As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CheckBoxUse100Year As CheckBox
    Friend WithEvents CheckBoxUse50Year As CheckBox
    Friend WithEvents CheckBoxUse10Year As CheckBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents ButtonCreateFile As Button
    Friend WithEvents ButtonRemoveEngineer As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblProxy As Label
    Friend WithEvents TextBoxPipeRunName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CheckBoxShouldUseOne As CheckBox
    Friend WithEvents CheckBoxShouldUsePipeStationing As CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CheckBoxAddLastPipeQ As CheckBox
    Friend WithEvents CheckBoxUseWSPGWOutput As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TextBoxSOUserElev As TextBox
    Friend WithEvents RadioButtonSOUserValue As RadioButton
    Friend WithEvents RadioButtonSOZero As RadioButton
    Friend WithEvents RadioButtonSOInvertElev As RadioButton
    Friend WithEvents RadioButtonSOHydraulicGradeLine As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents CheckBoxIncludeWEAndWXAtStructures As CheckBox
End Class
