<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBorrowSelect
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chklstLicense = New System.Windows.Forms.CheckedListBox
        Me.chkOther = New System.Windows.Forms.CheckBox
        Me.txtOther = New System.Windows.Forms.TextBox
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.cmdDeSelectAll = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Red
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(-93, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(547, 9)
        Me.Label2.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.GrayText
        Me.GroupBox1.Controls.Add(Me.cmdDeSelectAll)
        Me.GroupBox1.Controls.Add(Me.cmdSelectAll)
        Me.GroupBox1.Location = New System.Drawing.Point(-12, -8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 43)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'chklstLicense
        '
        Me.chklstLicense.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chklstLicense.CheckOnClick = True
        Me.chklstLicense.FormattingEnabled = True
        Me.chklstLicense.HorizontalScrollbar = True
        Me.chklstLicense.Items.AddRange(New Object() {"Dynalot", "StreetTools", "ManyAreas", "SiteDraftingTools", "AlignmentTools", "ProfileTools", "RailTools", "RoadPlanTools", "RoadDesignTools", "RoadExpressTools", "RoadSectionTools", "RoadGradeReports", "SurveytoPlan", "BreaklineDesigner", "PointGroups", "SurveryDraftingTools", "SurveyDraftingTools", "LayoutTools", "SurveryExpressTools", "SurveyExpressTools", "surv2plan4", "ManyAreas", "MappingTools", "PipeTools", "HydrocadTools", "HydraFlowTools", "Civil3dConversion", "DirtDemon", "PipeX", "LandPointTools"})
        Me.chklstLicense.Location = New System.Drawing.Point(18, 48)
        Me.chklstLicense.Name = "chklstLicense"
        Me.chklstLicense.Size = New System.Drawing.Size(278, 304)
        Me.chklstLicense.TabIndex = 9
        Me.chklstLicense.ThreeDCheckBoxes = True
        '
        'chkOther
        '
        Me.chkOther.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOther.AutoSize = True
        Me.chkOther.Location = New System.Drawing.Point(21, 365)
        Me.chkOther.Name = "chkOther"
        Me.chkOther.Size = New System.Drawing.Size(52, 17)
        Me.chkOther.TabIndex = 10
        Me.chkOther.Text = "Other"
        Me.chkOther.UseVisualStyleBackColor = True
        '
        'txtOther
        '
        Me.txtOther.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtOther.Enabled = False
        Me.txtOther.Location = New System.Drawing.Point(79, 360)
        Me.txtOther.Name = "txtOther"
        Me.txtOther.Size = New System.Drawing.Size(215, 20)
        Me.txtOther.TabIndex = 11
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdSelectAll.Location = New System.Drawing.Point(32, 16)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(91, 24)
        Me.cmdSelectAll.TabIndex = 0
        Me.cmdSelectAll.Text = "Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'cmdDeSelectAll
        '
        Me.cmdDeSelectAll.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdDeSelectAll.Location = New System.Drawing.Point(144, 16)
        Me.cmdDeSelectAll.Name = "cmdDeSelectAll"
        Me.cmdDeSelectAll.Size = New System.Drawing.Size(91, 24)
        Me.cmdDeSelectAll.TabIndex = 1
        Me.cmdDeSelectAll.Text = "Deselect All"
        Me.cmdDeSelectAll.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(42, 397)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 12
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(171, 397)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmBorrowSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 427)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtOther)
        Me.Controls.Add(Me.chkOther)
        Me.Controls.Add(Me.chklstLicense)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "frmBorrowSelect"
        Me.Text = "Which Licences To Borrow"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chklstLicense As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkOther As System.Windows.Forms.CheckBox
    Friend WithEvents txtOther As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdDeSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
