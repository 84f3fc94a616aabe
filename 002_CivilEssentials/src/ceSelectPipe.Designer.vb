<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ceSelectPipe
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboNetworks = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.SelectFromList = New System.Windows.Forms.TabPage()
        Me.cmdSelectFromPlan2 = New System.Windows.Forms.Button()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.lstPipes = New System.Windows.Forms.ListBox()
        Me.ProximityToAlign = New System.Windows.Forms.TabPage()
        Me.lstAlignment = New System.Windows.Forms.ListBox()
        Me.txtOffsetDistance = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AssignedToAlign = New System.Windows.Forms.TabPage()
        Me.lstAlignment2 = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ByRunName = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lstRun = New System.Windows.Forms.ListBox()
        Me.SelectFromDrawing = New System.Windows.Forms.TabPage()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.cmdSelectFromPlan = New System.Windows.Forms.Button()
        Me.ByProfileView = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdPickProfileView = New System.Windows.Forms.Button()
        Me.cmbPV_ProfileV = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbPV_Aign = New System.Windows.Forms.ComboBox()
        Me.BySavedSelection = New System.Windows.Forms.TabPage()
        Me.lstSavedSelection = New System.Windows.Forms.ListBox()
        Me.cboSelectionMethod = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.topborder = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.SelectFromList.SuspendLayout()
        Me.ProximityToAlign.SuspendLayout()
        Me.AssignedToAlign.SuspendLayout()
        Me.ByRunName.SuspendLayout()
        Me.SelectFromDrawing.SuspendLayout()
        Me.ByProfileView.SuspendLayout()
        Me.BySavedSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Network:"
        '
        'cboNetworks
        '
        Me.cboNetworks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboNetworks.FormattingEnabled = True
        Me.cboNetworks.Location = New System.Drawing.Point(68, 4)
        Me.cboNetworks.Name = "cboNetworks"
        Me.cboNetworks.Size = New System.Drawing.Size(178, 21)
        Me.cboNetworks.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.SelectFromList)
        Me.TabControl1.Controls.Add(Me.ProximityToAlign)
        Me.TabControl1.Controls.Add(Me.AssignedToAlign)
        Me.TabControl1.Controls.Add(Me.ByRunName)
        Me.TabControl1.Controls.Add(Me.SelectFromDrawing)
        Me.TabControl1.Controls.Add(Me.ByProfileView)
        Me.TabControl1.Controls.Add(Me.BySavedSelection)
        Me.TabControl1.Location = New System.Drawing.Point(15, 34)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(231, 307)
        Me.TabControl1.TabIndex = 4
        '
        'SelectFromList
        '
        Me.SelectFromList.Controls.Add(Me.cmdSelectFromPlan2)
        Me.SelectFromList.Controls.Add(Me.chkSelectAll)
        Me.SelectFromList.Controls.Add(Me.lstPipes)
        Me.SelectFromList.Location = New System.Drawing.Point(4, 22)
        Me.SelectFromList.Name = "SelectFromList"
        Me.SelectFromList.Padding = New System.Windows.Forms.Padding(3)
        Me.SelectFromList.Size = New System.Drawing.Size(223, 281)
        Me.SelectFromList.TabIndex = 0
        Me.SelectFromList.Text = "Select From List"
        Me.SelectFromList.UseVisualStyleBackColor = True
        '
        'cmdSelectFromPlan2
        '
        Me.cmdSelectFromPlan2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectFromPlan2.Location = New System.Drawing.Point(121, 245)
        Me.cmdSelectFromPlan2.Name = "cmdSelectFromPlan2"
        Me.cmdSelectFromPlan2.Size = New System.Drawing.Size(70, 26)
        Me.cmdSelectFromPlan2.TabIndex = 3
        Me.cmdSelectFromPlan2.Text = "Select..."
        Me.cmdSelectFromPlan2.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(121, 223)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 1
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'lstPipes
        '
        Me.lstPipes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstPipes.FormattingEnabled = True
        Me.lstPipes.Location = New System.Drawing.Point(-1, 25)
        Me.lstPipes.Name = "lstPipes"
        Me.lstPipes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPipes.Size = New System.Drawing.Size(226, 186)
        Me.lstPipes.TabIndex = 0
        '
        'ProximityToAlign
        '
        Me.ProximityToAlign.Controls.Add(Me.lstAlignment)
        Me.ProximityToAlign.Controls.Add(Me.txtOffsetDistance)
        Me.ProximityToAlign.Controls.Add(Me.Label3)
        Me.ProximityToAlign.Controls.Add(Me.Label4)
        Me.ProximityToAlign.Location = New System.Drawing.Point(4, 22)
        Me.ProximityToAlign.Name = "ProximityToAlign"
        Me.ProximityToAlign.Padding = New System.Windows.Forms.Padding(3)
        Me.ProximityToAlign.Size = New System.Drawing.Size(223, 281)
        Me.ProximityToAlign.TabIndex = 1
        Me.ProximityToAlign.Text = "Proximity to Alignment"
        Me.ProximityToAlign.UseVisualStyleBackColor = True
        '
        'lstAlignment
        '
        Me.lstAlignment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAlignment.FormattingEnabled = True
        Me.lstAlignment.Location = New System.Drawing.Point(-1, 25)
        Me.lstAlignment.Name = "lstAlignment"
        Me.lstAlignment.Size = New System.Drawing.Size(226, 199)
        Me.lstAlignment.TabIndex = 4
        '
        'txtOffsetDistance
        '
        Me.txtOffsetDistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtOffsetDistance.Location = New System.Drawing.Point(132, 247)
        Me.txtOffsetDistance.Name = "txtOffsetDistance"
        Me.txtOffsetDistance.Size = New System.Drawing.Size(66, 20)
        Me.txtOffsetDistance.TabIndex = 3
        Me.txtOffsetDistance.Text = "2.0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Alignment"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(6, 244)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 32)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Pipe Endpoints must be within this distance:"
        '
        'AssignedToAlign
        '
        Me.AssignedToAlign.Controls.Add(Me.lstAlignment2)
        Me.AssignedToAlign.Controls.Add(Me.Label5)
        Me.AssignedToAlign.Location = New System.Drawing.Point(4, 22)
        Me.AssignedToAlign.Name = "AssignedToAlign"
        Me.AssignedToAlign.Padding = New System.Windows.Forms.Padding(3)
        Me.AssignedToAlign.Size = New System.Drawing.Size(223, 281)
        Me.AssignedToAlign.TabIndex = 2
        Me.AssignedToAlign.Text = "Assigned to Alignment"
        Me.AssignedToAlign.UseVisualStyleBackColor = True
        '
        'lstAlignment2
        '
        Me.lstAlignment2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAlignment2.FormattingEnabled = True
        Me.lstAlignment2.Location = New System.Drawing.Point(-1, 25)
        Me.lstAlignment2.Name = "lstAlignment2"
        Me.lstAlignment2.Size = New System.Drawing.Size(226, 251)
        Me.lstAlignment2.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(-1, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Alignment"
        '
        'ByRunName
        '
        Me.ByRunName.Controls.Add(Me.Label6)
        Me.ByRunName.Controls.Add(Me.lstRun)
        Me.ByRunName.Location = New System.Drawing.Point(4, 22)
        Me.ByRunName.Name = "ByRunName"
        Me.ByRunName.Padding = New System.Windows.Forms.Padding(3)
        Me.ByRunName.Size = New System.Drawing.Size(223, 281)
        Me.ByRunName.TabIndex = 3
        Me.ByRunName.Text = "By Run Name"
        Me.ByRunName.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(0, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Run Name"
        '
        'lstRun
        '
        Me.lstRun.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstRun.FormattingEnabled = True
        Me.lstRun.Location = New System.Drawing.Point(-1, 25)
        Me.lstRun.Name = "lstRun"
        Me.lstRun.Size = New System.Drawing.Size(225, 251)
        Me.lstRun.TabIndex = 0
        '
        'SelectFromDrawing
        '
        Me.SelectFromDrawing.Controls.Add(Me.LblCount)
        Me.SelectFromDrawing.Controls.Add(Me.cmdSelectFromPlan)
        Me.SelectFromDrawing.Location = New System.Drawing.Point(4, 22)
        Me.SelectFromDrawing.Name = "SelectFromDrawing"
        Me.SelectFromDrawing.Padding = New System.Windows.Forms.Padding(3)
        Me.SelectFromDrawing.Size = New System.Drawing.Size(223, 281)
        Me.SelectFromDrawing.TabIndex = 4
        Me.SelectFromDrawing.Text = "Select from Drawing"
        Me.SelectFromDrawing.UseVisualStyleBackColor = True
        '
        'LblCount
        '
        Me.LblCount.Location = New System.Drawing.Point(33, 108)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(148, 26)
        Me.LblCount.TabIndex = 1
        '
        'cmdSelectFromPlan
        '
        Me.cmdSelectFromPlan.Location = New System.Drawing.Point(37, 20)
        Me.cmdSelectFromPlan.Name = "cmdSelectFromPlan"
        Me.cmdSelectFromPlan.Size = New System.Drawing.Size(145, 45)
        Me.cmdSelectFromPlan.TabIndex = 0
        Me.cmdSelectFromPlan.Text = "Select Pipes From Plan"
        Me.cmdSelectFromPlan.UseVisualStyleBackColor = True
        '
        'ByProfileView
        '
        Me.ByProfileView.Controls.Add(Me.Label9)
        Me.ByProfileView.Controls.Add(Me.cmdPickProfileView)
        Me.ByProfileView.Controls.Add(Me.cmbPV_ProfileV)
        Me.ByProfileView.Controls.Add(Me.Label8)
        Me.ByProfileView.Controls.Add(Me.Label7)
        Me.ByProfileView.Controls.Add(Me.cmbPV_Aign)
        Me.ByProfileView.Location = New System.Drawing.Point(4, 22)
        Me.ByProfileView.Name = "ByProfileView"
        Me.ByProfileView.Padding = New System.Windows.Forms.Padding(3)
        Me.ByProfileView.Size = New System.Drawing.Size(223, 281)
        Me.ByProfileView.TabIndex = 5
        Me.ByProfileView.Text = "By Profile View"
        Me.ByProfileView.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(92, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "or"
        '
        'cmdPickProfileView
        '
        Me.cmdPickProfileView.Location = New System.Drawing.Point(28, 145)
        Me.cmdPickProfileView.Name = "cmdPickProfileView"
        Me.cmdPickProfileView.Size = New System.Drawing.Size(148, 32)
        Me.cmdPickProfileView.TabIndex = 4
        Me.cmdPickProfileView.Text = "Pick Profile View from Plan"
        Me.cmdPickProfileView.UseVisualStyleBackColor = True
        '
        'cmbPV_ProfileV
        '
        Me.cmbPV_ProfileV.FormattingEnabled = True
        Me.cmbPV_ProfileV.Location = New System.Drawing.Point(28, 74)
        Me.cmbPV_ProfileV.Name = "cmbPV_ProfileV"
        Me.cmbPV_ProfileV.Size = New System.Drawing.Size(158, 21)
        Me.cmbPV_ProfileV.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 58)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Profile View"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Alignment"
        '
        'cmbPV_Aign
        '
        Me.cmbPV_Aign.FormattingEnabled = True
        Me.cmbPV_Aign.Location = New System.Drawing.Point(26, 34)
        Me.cmbPV_Aign.Name = "cmbPV_Aign"
        Me.cmbPV_Aign.Size = New System.Drawing.Size(160, 21)
        Me.cmbPV_Aign.TabIndex = 0
        '
        'BySavedSelection
        '
        Me.BySavedSelection.Controls.Add(Me.lstSavedSelection)
        Me.BySavedSelection.Location = New System.Drawing.Point(4, 22)
        Me.BySavedSelection.Name = "BySavedSelection"
        Me.BySavedSelection.Size = New System.Drawing.Size(223, 281)
        Me.BySavedSelection.TabIndex = 6
        Me.BySavedSelection.Text = "BySavedSelection"
        Me.BySavedSelection.UseVisualStyleBackColor = True
        '
        'lstSavedSelection
        '
        Me.lstSavedSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSavedSelection.FormattingEnabled = True
        Me.lstSavedSelection.Location = New System.Drawing.Point(-1, 25)
        Me.lstSavedSelection.Name = "lstSavedSelection"
        Me.lstSavedSelection.Size = New System.Drawing.Size(226, 251)
        Me.lstSavedSelection.TabIndex = 0
        '
        'cboSelectionMethod
        '
        Me.cboSelectionMethod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectionMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectionMethod.FormattingEnabled = True
        Me.cboSelectionMethod.Items.AddRange(New Object() {"Select From List", "Proximity to Alignment", "Assigned to Alignment", "By Run Name", "Select From Drawing", "By Profile View", "By Saved Selection"})
        Me.cboSelectionMethod.Location = New System.Drawing.Point(68, 29)
        Me.cboSelectionMethod.Name = "cboSelectionMethod"
        Me.cboSelectionMethod.Size = New System.Drawing.Size(178, 21)
        Me.cboSelectionMethod.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(12, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(231, 30)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Selection " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Method"
        '
        'topborder
        '
        Me.topborder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.topborder.Location = New System.Drawing.Point(16, 54)
        Me.topborder.Name = "topborder"
        Me.topborder.Size = New System.Drawing.Size(225, 2)
        Me.topborder.TabIndex = 8
        '
        'ceSelectPipe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.topborder)
        Me.Controls.Add(Me.cboSelectionMethod)
        Me.Controls.Add(Me.cboNetworks)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ceSelectPipe"
        Me.Size = New System.Drawing.Size(246, 344)
        Me.TabControl1.ResumeLayout(False)
        Me.SelectFromList.ResumeLayout(False)
        Me.SelectFromList.PerformLayout()
        Me.ProximityToAlign.ResumeLayout(False)
        Me.ProximityToAlign.PerformLayout()
        Me.AssignedToAlign.ResumeLayout(False)
        Me.AssignedToAlign.PerformLayout()
        Me.ByRunName.ResumeLayout(False)
        Me.ByRunName.PerformLayout()
        Me.SelectFromDrawing.ResumeLayout(False)
        Me.ByProfileView.ResumeLayout(False)
        Me.ByProfileView.PerformLayout()
        Me.BySavedSelection.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboNetworks As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents SelectFromList As System.Windows.Forms.TabPage
    Friend WithEvents ProximityToAlign As System.Windows.Forms.TabPage
    Friend WithEvents txtOffsetDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AssignedToAlign As System.Windows.Forms.TabPage
    Friend WithEvents ByRunName As System.Windows.Forms.TabPage
    Friend WithEvents lstPipes As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lstAlignment As System.Windows.Forms.ListBox
    Friend WithEvents lstAlignment2 As System.Windows.Forms.ListBox
    Friend WithEvents lstRun As System.Windows.Forms.ListBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SelectFromDrawing As System.Windows.Forms.TabPage
    Friend WithEvents ByProfileView As System.Windows.Forms.TabPage
    Friend WithEvents cmdPickProfileView As System.Windows.Forms.Button
    Friend WithEvents cmbPV_ProfileV As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbPV_Aign As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSelectFromPlan As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LblCount As System.Windows.Forms.Label
    Friend WithEvents cboSelectionMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmdSelectFromPlan2 As System.Windows.Forms.Button
    Friend WithEvents BySavedSelection As System.Windows.Forms.TabPage
    Friend WithEvents lstSavedSelection As System.Windows.Forms.ListBox
    Friend WithEvents topborder As System.Windows.Forms.Label

End Class
