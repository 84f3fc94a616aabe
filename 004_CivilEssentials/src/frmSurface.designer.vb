<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurface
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.objclsLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtOverallDepth = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboOverallParcel = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboOverallSite = New System.Windows.Forms.ComboBox()
        Me.chkProcessOverallParcel = New System.Windows.Forms.CheckBox()
        Me.fraParcel = New System.Windows.Forms.GroupBox()
        Me.objcls = New System.Windows.Forms.ProgressBar()
        Me.txtDepth = New System.Windows.Forms.NumericUpDown()
        Me.chkKeepPL = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboParcel = New System.Windows.Forms.ComboBox()
        Me.lstParcel = New System.Windows.Forms.ListBox()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdAppend = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.cmdSort = New System.Windows.Forms.Button()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.cmdFile = New System.Windows.Forms.Button()
        Me.cboSite = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboSurfaceStyle = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtOutputSurf = New System.Windows.Forms.TextBox()
        Me.cboSurf = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbCreateAeccPoints = New System.Windows.Forms.RadioButton()
        Me.rbCreatePointFile = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkUseExistingSurfaceTriangle = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtGridFactor = New System.Windows.Forms.TextBox()
        Me.chkSampleGrid = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkSampleObjects = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.fraParcel.SuspendLayout()
        CType(Me.txtDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(1, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(321, 526)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.objclsLabel)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.fraParcel)
        Me.TabPage1.Controls.Add(Me.cboSurfaceStyle)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtOutputSurf)
        Me.TabPage1.Controls.Add(Me.cboSurf)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(313, 500)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Parcel Information"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'objclsLabel
        '
        Me.objclsLabel.Location = New System.Drawing.Point(7, 188)
        Me.objclsLabel.Name = "objclsLabel"
        Me.objclsLabel.Size = New System.Drawing.Size(295, 20)
        Me.objclsLabel.TabIndex = 8
        Me.objclsLabel.Text = "Working...."
        Me.objclsLabel.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtOverallDepth)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cboOverallParcel)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cboOverallSite)
        Me.GroupBox1.Controls.Add(Me.chkProcessOverallParcel)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 378)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(291, 112)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Overall Parcel"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(132, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Depth"
        '
        'txtOverallDepth
        '
        Me.txtOverallDepth.Enabled = False
        Me.txtOverallDepth.Location = New System.Drawing.Point(135, 86)
        Me.txtOverallDepth.Name = "txtOverallDepth"
        Me.txtOverallDepth.Size = New System.Drawing.Size(108, 20)
        Me.txtOverallDepth.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Parcel"
        '
        'cboOverallParcel
        '
        Me.cboOverallParcel.Enabled = False
        Me.cboOverallParcel.FormattingEnabled = True
        Me.cboOverallParcel.Location = New System.Drawing.Point(12, 85)
        Me.cboOverallParcel.Name = "cboOverallParcel"
        Me.cboOverallParcel.Size = New System.Drawing.Size(107, 21)
        Me.cboOverallParcel.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Site"
        '
        'cboOverallSite
        '
        Me.cboOverallSite.Enabled = False
        Me.cboOverallSite.FormattingEnabled = True
        Me.cboOverallSite.Location = New System.Drawing.Point(37, 42)
        Me.cboOverallSite.Name = "cboOverallSite"
        Me.cboOverallSite.Size = New System.Drawing.Size(248, 21)
        Me.cboOverallSite.TabIndex = 1
        '
        'chkProcessOverallParcel
        '
        Me.chkProcessOverallParcel.AutoSize = True
        Me.chkProcessOverallParcel.Location = New System.Drawing.Point(12, 19)
        Me.chkProcessOverallParcel.Name = "chkProcessOverallParcel"
        Me.chkProcessOverallParcel.Size = New System.Drawing.Size(133, 17)
        Me.chkProcessOverallParcel.TabIndex = 0
        Me.chkProcessOverallParcel.Text = "Process Overall Parcel"
        Me.chkProcessOverallParcel.UseVisualStyleBackColor = True
        '
        'fraParcel
        '
        Me.fraParcel.Controls.Add(Me.objcls)
        Me.fraParcel.Controls.Add(Me.txtDepth)
        Me.fraParcel.Controls.Add(Me.chkKeepPL)
        Me.fraParcel.Controls.Add(Me.Label6)
        Me.fraParcel.Controls.Add(Me.Label5)
        Me.fraParcel.Controls.Add(Me.cboParcel)
        Me.fraParcel.Controls.Add(Me.lstParcel)
        Me.fraParcel.Controls.Add(Me.cmdDel)
        Me.fraParcel.Controls.Add(Me.cmdAppend)
        Me.fraParcel.Controls.Add(Me.cmdChange)
        Me.fraParcel.Controls.Add(Me.cmdSort)
        Me.fraParcel.Controls.Add(Me.cmdSaveAs)
        Me.fraParcel.Controls.Add(Me.cmdFile)
        Me.fraParcel.Controls.Add(Me.cboSite)
        Me.fraParcel.Controls.Add(Me.Label4)
        Me.fraParcel.Location = New System.Drawing.Point(12, 92)
        Me.fraParcel.Name = "fraParcel"
        Me.fraParcel.Size = New System.Drawing.Size(291, 280)
        Me.fraParcel.TabIndex = 6
        Me.fraParcel.TabStop = False
        Me.fraParcel.Text = "Parcel"
        '
        'objcls
        '
        Me.objcls.Location = New System.Drawing.Point(-5, 116)
        Me.objcls.Name = "objcls"
        Me.objcls.Size = New System.Drawing.Size(290, 28)
        Me.objcls.TabIndex = 4
        Me.objcls.Visible = False
        '
        'txtDepth
        '
        Me.txtDepth.DecimalPlaces = 2
        Me.txtDepth.Location = New System.Drawing.Point(135, 231)
        Me.txtDepth.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.txtDepth.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.txtDepth.Name = "txtDepth"
        Me.txtDepth.Size = New System.Drawing.Size(99, 20)
        Me.txtDepth.TabIndex = 15
        Me.txtDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkKeepPL
        '
        Me.chkKeepPL.AutoSize = True
        Me.chkKeepPL.Location = New System.Drawing.Point(12, 257)
        Me.chkKeepPL.Name = "chkKeepPL"
        Me.chkKeepPL.Size = New System.Drawing.Size(148, 17)
        Me.chkKeepPL.TabIndex = 13
        Me.chkKeepPL.Text = "Keep Offset Parcel border"
        Me.chkKeepPL.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(132, 211)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Depth"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Parcel"
        '
        'cboParcel
        '
        Me.cboParcel.FormattingEnabled = True
        Me.cboParcel.Location = New System.Drawing.Point(12, 231)
        Me.cboParcel.Name = "cboParcel"
        Me.cboParcel.Size = New System.Drawing.Size(107, 21)
        Me.cboParcel.TabIndex = 9
        '
        'lstParcel
        '
        Me.lstParcel.FormattingEnabled = True
        Me.lstParcel.Location = New System.Drawing.Point(12, 48)
        Me.lstParcel.Name = "lstParcel"
        Me.lstParcel.Size = New System.Drawing.Size(186, 160)
        Me.lstParcel.TabIndex = 8
        '
        'cmdDel
        '
        Me.cmdDel.Location = New System.Drawing.Point(205, 189)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(80, 23)
        Me.cmdDel.TabIndex = 7
        Me.cmdDel.Text = "Delete"
        Me.cmdDel.UseVisualStyleBackColor = True
        '
        'cmdAppend
        '
        Me.cmdAppend.Location = New System.Drawing.Point(205, 160)
        Me.cmdAppend.Name = "cmdAppend"
        Me.cmdAppend.Size = New System.Drawing.Size(80, 23)
        Me.cmdAppend.TabIndex = 6
        Me.cmdAppend.Text = "Append"
        Me.cmdAppend.UseVisualStyleBackColor = True
        '
        'cmdChange
        '
        Me.cmdChange.Location = New System.Drawing.Point(205, 131)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(80, 23)
        Me.cmdChange.TabIndex = 5
        Me.cmdChange.Text = "Change"
        Me.cmdChange.UseVisualStyleBackColor = True
        '
        'cmdSort
        '
        Me.cmdSort.Location = New System.Drawing.Point(205, 102)
        Me.cmdSort.Name = "cmdSort"
        Me.cmdSort.Size = New System.Drawing.Size(80, 23)
        Me.cmdSort.TabIndex = 4
        Me.cmdSort.Text = "Sort"
        Me.cmdSort.UseVisualStyleBackColor = True
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Location = New System.Drawing.Point(205, 73)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(80, 23)
        Me.cmdSaveAs.TabIndex = 3
        Me.cmdSaveAs.Text = "SaveAs"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(205, 44)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(80, 23)
        Me.cmdFile.TabIndex = 2
        Me.cmdFile.Text = "File"
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'cboSite
        '
        Me.cboSite.FormattingEnabled = True
        Me.cboSite.Location = New System.Drawing.Point(53, 17)
        Me.cboSite.Name = "cboSite"
        Me.cboSite.Size = New System.Drawing.Size(167, 21)
        Me.cboSite.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Site"
        '
        'cboSurfaceStyle
        '
        Me.cboSurfaceStyle.FormattingEnabled = True
        Me.cboSurfaceStyle.Location = New System.Drawing.Point(133, 65)
        Me.cboSurfaceStyle.Name = "cboSurfaceStyle"
        Me.cboSurfaceStyle.Size = New System.Drawing.Size(172, 21)
        Me.cboSurfaceStyle.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Output Surface Style"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Output Surface"
        '
        'txtOutputSurf
        '
        Me.txtOutputSurf.Location = New System.Drawing.Point(133, 39)
        Me.txtOutputSurf.Name = "txtOutputSurf"
        Me.txtOutputSurf.Size = New System.Drawing.Size(172, 20)
        Me.txtOutputSurf.TabIndex = 2
        '
        'cboSurf
        '
        Me.cboSurf.FormattingEnabled = True
        Me.cboSurf.Location = New System.Drawing.Point(133, 12)
        Me.cboSurf.Name = "cboSurf"
        Me.cboSurf.Size = New System.Drawing.Size(172, 21)
        Me.cboSurf.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input Surface"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(313, 500)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Advanced"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbCreateAeccPoints)
        Me.GroupBox3.Controls.Add(Me.rbCreatePointFile)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 162)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(296, 86)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Method to Create Target Surface"
        '
        'rbCreateAeccPoints
        '
        Me.rbCreateAeccPoints.AutoSize = True
        Me.rbCreateAeccPoints.Location = New System.Drawing.Point(11, 56)
        Me.rbCreateAeccPoints.Name = "rbCreateAeccPoints"
        Me.rbCreateAeccPoints.Size = New System.Drawing.Size(196, 17)
        Me.rbCreateAeccPoints.TabIndex = 1
        Me.rbCreateAeccPoints.TabStop = True
        Me.rbCreateAeccPoints.Text = "Create AeccPoints and AeccGroups"
        Me.rbCreateAeccPoints.UseVisualStyleBackColor = True
        '
        'rbCreatePointFile
        '
        Me.rbCreatePointFile.AutoSize = True
        Me.rbCreatePointFile.Checked = True
        Me.rbCreatePointFile.Location = New System.Drawing.Point(11, 23)
        Me.rbCreatePointFile.Name = "rbCreatePointFile"
        Me.rbCreatePointFile.Size = New System.Drawing.Size(102, 17)
        Me.rbCreatePointFile.TabIndex = 0
        Me.rbCreatePointFile.TabStop = True
        Me.rbCreatePointFile.Text = "Create Point File"
        Me.rbCreatePointFile.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkUseExistingSurfaceTriangle)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtGridFactor)
        Me.GroupBox2.Controls.Add(Me.chkSampleGrid)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.chkSampleObjects)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(298, 146)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Method to Sample Input Surface"
        '
        'chkUseExistingSurfaceTriangle
        '
        Me.chkUseExistingSurfaceTriangle.AutoSize = True
        Me.chkUseExistingSurfaceTriangle.Location = New System.Drawing.Point(12, 118)
        Me.chkUseExistingSurfaceTriangle.Name = "chkUseExistingSurfaceTriangle"
        Me.chkUseExistingSurfaceTriangle.Size = New System.Drawing.Size(163, 17)
        Me.chkUseExistingSurfaceTriangle.TabIndex = 5
        Me.chkUseExistingSurfaceTriangle.Text = "Use existing surface triangles"
        Me.chkUseExistingSurfaceTriangle.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(55, 86)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Grid Factor"
        '
        'txtGridFactor
        '
        Me.txtGridFactor.Location = New System.Drawing.Point(12, 83)
        Me.txtGridFactor.Name = "txtGridFactor"
        Me.txtGridFactor.Size = New System.Drawing.Size(37, 20)
        Me.txtGridFactor.TabIndex = 3
        Me.txtGridFactor.Text = "5"
        Me.txtGridFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkSampleGrid
        '
        Me.chkSampleGrid.AutoSize = True
        Me.chkSampleGrid.Checked = True
        Me.chkSampleGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSampleGrid.Location = New System.Drawing.Point(12, 60)
        Me.chkSampleGrid.Name = "chkSampleGrid"
        Me.chkSampleGrid.Size = New System.Drawing.Size(228, 17)
        Me.chkSampleGrid.TabIndex = 2
        Me.chkSampleGrid.Text = "Perform a Grid Sample of the Input Surface"
        Me.chkSampleGrid.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(171, 26)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Sample Surface Definition Objects " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Countours, Breaklines etc.." & _
            ")" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'chkSampleObjects
        '
        Me.chkSampleObjects.AutoSize = True
        Me.chkSampleObjects.Location = New System.Drawing.Point(12, 19)
        Me.chkSampleObjects.Name = "chkSampleObjects"
        Me.chkSampleObjects.Size = New System.Drawing.Size(15, 14)
        Me.chkSampleObjects.TabIndex = 0
        Me.chkSampleObjects.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(1, 531)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(228, 531)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(90, 25)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(114, 531)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmSurface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(319, 556)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmSurface"
        Me.Text = " Surface"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.fraParcel.ResumeLayout(False)
        Me.fraParcel.PerformLayout()
        CType(Me.txtDepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtOutputSurf As System.Windows.Forms.TextBox
    Friend WithEvents cboSurf As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSurfaceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents fraParcel As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents cboSite As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents cmdAppend As System.Windows.Forms.Button
    Friend WithEvents cmdChange As System.Windows.Forms.Button
    Friend WithEvents cmdSort As System.Windows.Forms.Button
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboParcel As System.Windows.Forms.ComboBox
    Friend WithEvents lstParcel As System.Windows.Forms.ListBox
    Friend WithEvents chkKeepPL As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboOverallSite As System.Windows.Forms.ComboBox
    Friend WithEvents chkProcessOverallParcel As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboOverallParcel As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtOverallDepth As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSampleObjects As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseExistingSurfaceTriangle As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtGridFactor As System.Windows.Forms.TextBox
    Friend WithEvents chkSampleGrid As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCreateAeccPoints As System.Windows.Forms.RadioButton
    Friend WithEvents rbCreatePointFile As System.Windows.Forms.RadioButton
    Friend WithEvents txtDepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents objcls As System.Windows.Forms.ProgressBar
    Friend WithEvents objclsLabel As System.Windows.Forms.Label
End Class
