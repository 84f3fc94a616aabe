Imports CivilEssentials
Namespace Global.JaldeTia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipeDepthReport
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ReportIncrement = New System.Windows.Forms.TextBox()
        Me.rbBottom = New System.Windows.Forms.RadioButton()
        Me.rbTop = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.chkOpenExcel = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBoxMinCoverLabel = New System.Windows.Forms.GroupBox()
        Me.CheckBoxUseMinCoverX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUseMinCoverGeneralNoteLabel = New System.Windows.Forms.CheckBox()
        Me.TextBoxMinCover = New System.Windows.Forms.TextBox()
        Me.ComboBoxGeneralNoteLabelsMinCover = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBoxShowMinCoverNotMet = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIgnoreNullStructures = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBoxGeneralNoteLabels = New System.Windows.Forms.ComboBox()
        Me.CheckBoxPlaceAvgDepthOnPlan = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lstSurface = New System.Windows.Forms.ComboBox()
        Me.SampleDistance = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBoxMinCoverLabel.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Output File"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(108, 11)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(242, 20)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(356, 13)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(28, 21)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 198)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Report Increment"
        '
        'ReportIncrement
        '
        Me.ReportIncrement.Location = New System.Drawing.Point(108, 193)
        Me.ReportIncrement.Name = "ReportIncrement"
        Me.ReportIncrement.Size = New System.Drawing.Size(50, 20)
        Me.ReportIncrement.TabIndex = 5
        Me.ReportIncrement.Text = "1"
        '
        'rbBottom
        '
        Me.rbBottom.AutoSize = True
        Me.rbBottom.Checked = True
        Me.rbBottom.Location = New System.Drawing.Point(6, 7)
        Me.rbBottom.Name = "rbBottom"
        Me.rbBottom.Size = New System.Drawing.Size(58, 17)
        Me.rbBottom.TabIndex = 1
        Me.rbBottom.TabStop = True
        Me.rbBottom.Text = "Bottom"
        Me.rbBottom.UseVisualStyleBackColor = True
        '
        'rbTop
        '
        Me.rbTop.AutoSize = True
        Me.rbTop.Location = New System.Drawing.Point(6, 30)
        Me.rbTop.Name = "rbTop"
        Me.rbTop.Size = New System.Drawing.Size(44, 17)
        Me.rbTop.TabIndex = 2
        Me.rbTop.TabStop = True
        Me.rbTop.Text = "Top"
        Me.rbTop.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbTop)
        Me.GroupBox1.Controls.Add(Me.rbBottom)
        Me.GroupBox1.Location = New System.Drawing.Point(108, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(125, 53)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(33, 550)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(96, 28)
        Me.cmdOk.TabIndex = 15
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(149, 550)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(266, 550)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 17
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkOpenExcel
        '
        Me.chkOpenExcel.AutoSize = True
        Me.chkOpenExcel.Checked = True
        Me.chkOpenExcel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOpenExcel.Location = New System.Drawing.Point(5, 100)
        Me.chkOpenExcel.Name = "chkOpenExcel"
        Me.chkOpenExcel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkOpenExcel.Size = New System.Drawing.Size(127, 17)
        Me.chkOpenExcel.TabIndex = 4
        Me.chkOpenExcel.Text = "Open Report in Excel"
        Me.chkOpenExcel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Calculation Options"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(435, 500)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBoxMinCoverLabel)
        Me.TabPage1.Controls.Add(Me.CheckBoxIgnoreNullStructures)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.ComboBoxGeneralNoteLabels)
        Me.TabPage1.Controls.Add(Me.CheckBoxPlaceAvgDepthOnPlan)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.lstSurface)
        Me.TabPage1.Controls.Add(Me.SampleDistance)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtFileName)
        Me.TabPage1.Controls.Add(Me.cmdBrowse)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.ReportIncrement)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.chkOpenExcel)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(427, 474)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Report Options"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBoxMinCoverLabel
        '
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.CheckBoxUseMinCoverX)
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.CheckBoxUseMinCoverGeneralNoteLabel)
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.TextBoxMinCover)
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.ComboBoxGeneralNoteLabelsMinCover)
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.Label7)
        Me.GroupBoxMinCoverLabel.Controls.Add(Me.CheckBoxShowMinCoverNotMet)
        Me.GroupBoxMinCoverLabel.Location = New System.Drawing.Point(3, 334)
        Me.GroupBoxMinCoverLabel.Name = "GroupBoxMinCoverLabel"
        Me.GroupBoxMinCoverLabel.Size = New System.Drawing.Size(418, 103)
        Me.GroupBoxMinCoverLabel.TabIndex = 89
        Me.GroupBoxMinCoverLabel.TabStop = False
        '
        'CheckBoxUseMinCoverX
        '
        Me.CheckBoxUseMinCoverX.AutoSize = True
        Me.CheckBoxUseMinCoverX.Checked = True
        Me.CheckBoxUseMinCoverX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUseMinCoverX.Enabled = False
        Me.CheckBoxUseMinCoverX.Location = New System.Drawing.Point(26, 50)
        Me.CheckBoxUseMinCoverX.Name = "CheckBoxUseMinCoverX"
        Me.CheckBoxUseMinCoverX.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxUseMinCoverX.TabIndex = 90
        Me.CheckBoxUseMinCoverX.Text = "Place ""X"""
        Me.CheckBoxUseMinCoverX.UseVisualStyleBackColor = True
        '
        'CheckBoxUseMinCoverGeneralNoteLabel
        '
        Me.CheckBoxUseMinCoverGeneralNoteLabel.AutoSize = True
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Enabled = False
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Location = New System.Drawing.Point(26, 76)
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Name = "CheckBoxUseMinCoverGeneralNoteLabel"
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Size = New System.Drawing.Size(118, 17)
        Me.CheckBoxUseMinCoverGeneralNoteLabel.TabIndex = 91
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Text = "General Note Label"
        Me.CheckBoxUseMinCoverGeneralNoteLabel.UseVisualStyleBackColor = True
        '
        'TextBoxMinCover
        '
        Me.TextBoxMinCover.Enabled = False
        Me.TextBoxMinCover.Location = New System.Drawing.Point(121, 22)
        Me.TextBoxMinCover.Name = "TextBoxMinCover"
        Me.TextBoxMinCover.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxMinCover.TabIndex = 31
        Me.TextBoxMinCover.Text = "2"
        '
        'ComboBoxGeneralNoteLabelsMinCover
        '
        Me.ComboBoxGeneralNoteLabelsMinCover.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGeneralNoteLabelsMinCover.Enabled = False
        Me.ComboBoxGeneralNoteLabelsMinCover.FormattingEnabled = True
        Me.ComboBoxGeneralNoteLabelsMinCover.Location = New System.Drawing.Point(158, 74)
        Me.ComboBoxGeneralNoteLabelsMinCover.Name = "ComboBoxGeneralNoteLabelsMinCover"
        Me.ComboBoxGeneralNoteLabelsMinCover.Size = New System.Drawing.Size(208, 21)
        Me.ComboBoxGeneralNoteLabelsMinCover.TabIndex = 33
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Minimum Cover"
        '
        'CheckBoxShowMinCoverNotMet
        '
        Me.CheckBoxShowMinCoverNotMet.AutoSize = True
        Me.CheckBoxShowMinCoverNotMet.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBoxShowMinCoverNotMet.Location = New System.Drawing.Point(2, 0)
        Me.CheckBoxShowMinCoverNotMet.Name = "CheckBoxShowMinCoverNotMet"
        Me.CheckBoxShowMinCoverNotMet.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckBoxShowMinCoverNotMet.Size = New System.Drawing.Size(214, 17)
        Me.CheckBoxShowMinCoverNotMet.TabIndex = 30
        Me.CheckBoxShowMinCoverNotMet.Text = "Show Where Minimum Cover is Not Met"
        Me.CheckBoxShowMinCoverNotMet.UseVisualStyleBackColor = False
        '
        'CheckBoxIgnoreNullStructures
        '
        Me.CheckBoxIgnoreNullStructures.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxIgnoreNullStructures.AutoSize = True
        Me.CheckBoxIgnoreNullStructures.Location = New System.Drawing.Point(9, 443)
        Me.CheckBoxIgnoreNullStructures.Name = "CheckBoxIgnoreNullStructures"
        Me.CheckBoxIgnoreNullStructures.Size = New System.Drawing.Size(124, 17)
        Me.CheckBoxIgnoreNullStructures.TabIndex = 86
        Me.CheckBoxIgnoreNullStructures.Text = "Ignore null structures"
        Me.CheckBoxIgnoreNullStructures.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 278)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "General Note Label"
        '
        'ComboBoxGeneralNoteLabels
        '
        Me.ComboBoxGeneralNoteLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGeneralNoteLabels.Enabled = False
        Me.ComboBoxGeneralNoteLabels.FormattingEnabled = True
        Me.ComboBoxGeneralNoteLabels.Location = New System.Drawing.Point(147, 275)
        Me.ComboBoxGeneralNoteLabels.Name = "ComboBoxGeneralNoteLabels"
        Me.ComboBoxGeneralNoteLabels.Size = New System.Drawing.Size(208, 21)
        Me.ComboBoxGeneralNoteLabels.TabIndex = 28
        '
        'CheckBoxPlaceAvgDepthOnPlan
        '
        Me.CheckBoxPlaceAvgDepthOnPlan.AutoSize = True
        Me.CheckBoxPlaceAvgDepthOnPlan.Location = New System.Drawing.Point(5, 253)
        Me.CheckBoxPlaceAvgDepthOnPlan.Name = "CheckBoxPlaceAvgDepthOnPlan"
        Me.CheckBoxPlaceAvgDepthOnPlan.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckBoxPlaceAvgDepthOnPlan.Size = New System.Drawing.Size(167, 17)
        Me.CheckBoxPlaceAvgDepthOnPlan.TabIndex = 27
        Me.CheckBoxPlaceAvgDepthOnPlan.Text = "Place Average Depth on Plan"
        Me.CheckBoxPlaceAvgDepthOnPlan.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Surface"
        '
        'lstSurface
        '
        Me.lstSurface.FormattingEnabled = True
        Me.lstSurface.Location = New System.Drawing.Point(108, 136)
        Me.lstSurface.Name = "lstSurface"
        Me.lstSurface.Size = New System.Drawing.Size(188, 21)
        Me.lstSurface.TabIndex = 25
        '
        'SampleDistance
        '
        Me.SampleDistance.Location = New System.Drawing.Point(108, 220)
        Me.SampleDistance.Name = "SampleDistance"
        Me.SampleDistance.Size = New System.Drawing.Size(50, 20)
        Me.SampleDistance.TabIndex = 6
        Me.SampleDistance.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 227)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Sample Distance"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblProxy)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(427, 474)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pipes Included"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblProxy
        '
        Me.lblProxy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProxy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProxy.Location = New System.Drawing.Point(6, 9)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(415, 462)
        Me.lblProxy.TabIndex = 32
        Me.lblProxy.Text = "Pipe Select Proxy"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.DarkRed
        Me.lblStatus.Location = New System.Drawing.Point(10, 518)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(412, 23)
        Me.lblStatus.TabIndex = 18
        '
        'frmPipeDepthReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 590)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "frmPipeDepthReport"
        Me.Text = " Pipe Depth Report"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBoxMinCoverLabel.ResumeLayout(False)
        Me.GroupBoxMinCoverLabel.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents txtFileName As TextBox
    Friend WithEvents cmdBrowse As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ReportIncrement As TextBox
    Friend WithEvents rbBottom As RadioButton
    Friend WithEvents rbTop As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents chkOpenExcel As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SampleDistance As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lstSurface As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblProxy As Label
    Friend WithEvents CheckBoxPlaceAvgDepthOnPlan As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGeneralNoteLabels As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxShowMinCoverNotMet As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxMinCover As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGeneralNoteLabelsMinCover As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxIgnoreNullStructures As CheckBox
    Friend WithEvents GroupBoxMinCoverLabel As GroupBox
    Friend WithEvents CheckBoxUseMinCoverX As CheckBox
    Friend WithEvents CheckBoxUseMinCoverGeneralNoteLabel As CheckBox
End Class
End Namespace
