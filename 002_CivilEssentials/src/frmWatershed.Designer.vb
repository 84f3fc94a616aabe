<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWatershed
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
        Me.TreeViewWatersheds = New System.Windows.Forms.TreeView
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ListViewAttributeInformation = New System.Windows.Forms.ListView
        Me.ColumnHeaderAttribute = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderValue = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderUnits = New System.Windows.Forms.ColumnHeader
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ButtonSurfacePick = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ButtonSubWatershedAttributes = New System.Windows.Forms.Button
        Me.ButtonWatershedJoin = New System.Windows.Forms.Button
        Me.ButtonWatershedDigitize = New System.Windows.Forms.Button
        Me.ButtonWatershedSelectPolyline = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ButtonFlowPathAttributes = New System.Windows.Forms.Button
        Me.ButtonDigitizeFlowPath = New System.Windows.Forms.Button
        Me.ButtonFlowPathJoin = New System.Windows.Forms.Button
        Me.ButtonFlowPathSplit = New System.Windows.Forms.Button
        Me.ButtonFlowPathSelect = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBoxSurfaceList = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxWatersheds = New System.Windows.Forms.ComboBox
        Me.ButtonWatershedZoomTo = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.ButtonExportAttributes = New System.Windows.Forms.Button
        Me.ButtonImportAttributes = New System.Windows.Forms.Button
        Me.ButtonEraseWatershed = New System.Windows.Forms.Button
        Me.ButtonWatershedCreate = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewWatersheds
        '
        Me.TreeViewWatersheds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeViewWatersheds.FullRowSelect = True
        Me.TreeViewWatersheds.Location = New System.Drawing.Point(6, 19)
        Me.TreeViewWatersheds.Name = "TreeViewWatersheds"
        Me.TreeViewWatersheds.Size = New System.Drawing.Size(200, 257)
        Me.TreeViewWatersheds.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ListViewAttributeInformation)
        Me.GroupBox2.Location = New System.Drawing.Point(215, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(389, 218)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Watershed / Sub Watershed / Flow Path Data"
        '
        'ListViewAttributeInformation
        '
        Me.ListViewAttributeInformation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewAttributeInformation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderAttribute, Me.ColumnHeaderValue, Me.ColumnHeaderUnits})
        Me.ListViewAttributeInformation.Location = New System.Drawing.Point(6, 19)
        Me.ListViewAttributeInformation.Name = "ListViewAttributeInformation"
        Me.ListViewAttributeInformation.Size = New System.Drawing.Size(377, 193)
        Me.ListViewAttributeInformation.TabIndex = 1
        Me.ListViewAttributeInformation.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeaderAttribute
        '
        Me.ColumnHeaderAttribute.Tag = "Attribute"
        Me.ColumnHeaderAttribute.Text = "Attribute"
        '
        'ColumnHeaderValue
        '
        Me.ColumnHeaderValue.Tag = ""
        Me.ColumnHeaderValue.Text = "Value"
        Me.ColumnHeaderValue.Width = 120
        '
        'ColumnHeaderUnits
        '
        Me.ColumnHeaderUnits.Tag = ""
        Me.ColumnHeaderUnits.Text = "Units"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ButtonSurfacePick)
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.ComboBoxSurfaceList)
        Me.GroupBox3.Controls.Add(Me.TreeViewWatersheds)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 97)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(610, 406)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Watershed Information"
        '
        'ButtonSurfacePick
        '
        Me.ButtonSurfacePick.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSurfacePick.Location = New System.Drawing.Point(547, 35)
        Me.ButtonSurfacePick.Name = "ButtonSurfacePick"
        Me.ButtonSurfacePick.Size = New System.Drawing.Size(57, 23)
        Me.ButtonSurfacePick.TabIndex = 11
        Me.ButtonSurfacePick.Text = "Pick"
        Me.ButtonSurfacePick.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.ButtonSubWatershedAttributes)
        Me.GroupBox5.Controls.Add(Me.ButtonWatershedJoin)
        Me.GroupBox5.Controls.Add(Me.ButtonWatershedDigitize)
        Me.GroupBox5.Controls.Add(Me.ButtonWatershedSelectPolyline)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 288)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(372, 53)
        Me.GroupBox5.TabIndex = 8
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Sub Watershed Tools"
        '
        'ButtonSubWatershedAttributes
        '
        Me.ButtonSubWatershedAttributes.Location = New System.Drawing.Point(287, 19)
        Me.ButtonSubWatershedAttributes.Name = "ButtonSubWatershedAttributes"
        Me.ButtonSubWatershedAttributes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSubWatershedAttributes.TabIndex = 4
        Me.ButtonSubWatershedAttributes.Text = "Attributes"
        Me.ButtonSubWatershedAttributes.UseVisualStyleBackColor = True
        '
        'ButtonWatershedJoin
        '
        Me.ButtonWatershedJoin.Location = New System.Drawing.Point(206, 19)
        Me.ButtonWatershedJoin.Name = "ButtonWatershedJoin"
        Me.ButtonWatershedJoin.Size = New System.Drawing.Size(75, 23)
        Me.ButtonWatershedJoin.TabIndex = 3
        Me.ButtonWatershedJoin.Text = "Join"
        Me.ButtonWatershedJoin.UseVisualStyleBackColor = True
        '
        'ButtonWatershedDigitize
        '
        Me.ButtonWatershedDigitize.Location = New System.Drawing.Point(106, 19)
        Me.ButtonWatershedDigitize.Name = "ButtonWatershedDigitize"
        Me.ButtonWatershedDigitize.Size = New System.Drawing.Size(94, 23)
        Me.ButtonWatershedDigitize.TabIndex = 2
        Me.ButtonWatershedDigitize.Text = "Digitize"
        Me.ButtonWatershedDigitize.UseVisualStyleBackColor = True
        '
        'ButtonWatershedSelectPolyline
        '
        Me.ButtonWatershedSelectPolyline.Location = New System.Drawing.Point(6, 19)
        Me.ButtonWatershedSelectPolyline.Name = "ButtonWatershedSelectPolyline"
        Me.ButtonWatershedSelectPolyline.Size = New System.Drawing.Size(94, 23)
        Me.ButtonWatershedSelectPolyline.TabIndex = 1
        Me.ButtonWatershedSelectPolyline.Text = "Select Polyline"
        Me.ButtonWatershedSelectPolyline.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.ButtonFlowPathAttributes)
        Me.GroupBox4.Controls.Add(Me.ButtonDigitizeFlowPath)
        Me.GroupBox4.Controls.Add(Me.ButtonFlowPathJoin)
        Me.GroupBox4.Controls.Add(Me.ButtonFlowPathSplit)
        Me.GroupBox4.Controls.Add(Me.ButtonFlowPathSelect)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 347)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(453, 53)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Flow Path Tools"
        '
        'ButtonFlowPathAttributes
        '
        Me.ButtonFlowPathAttributes.Location = New System.Drawing.Point(368, 19)
        Me.ButtonFlowPathAttributes.Name = "ButtonFlowPathAttributes"
        Me.ButtonFlowPathAttributes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFlowPathAttributes.TabIndex = 5
        Me.ButtonFlowPathAttributes.Text = "Attributes"
        Me.ButtonFlowPathAttributes.UseVisualStyleBackColor = True
        '
        'ButtonDigitizeFlowPath
        '
        Me.ButtonDigitizeFlowPath.Location = New System.Drawing.Point(106, 19)
        Me.ButtonDigitizeFlowPath.Name = "ButtonDigitizeFlowPath"
        Me.ButtonDigitizeFlowPath.Size = New System.Drawing.Size(94, 23)
        Me.ButtonDigitizeFlowPath.TabIndex = 3
        Me.ButtonDigitizeFlowPath.Text = "Digitize"
        Me.ButtonDigitizeFlowPath.UseVisualStyleBackColor = True
        '
        'ButtonFlowPathJoin
        '
        Me.ButtonFlowPathJoin.Location = New System.Drawing.Point(206, 19)
        Me.ButtonFlowPathJoin.Name = "ButtonFlowPathJoin"
        Me.ButtonFlowPathJoin.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFlowPathJoin.TabIndex = 2
        Me.ButtonFlowPathJoin.Text = "Join"
        Me.ButtonFlowPathJoin.UseVisualStyleBackColor = True
        '
        'ButtonFlowPathSplit
        '
        Me.ButtonFlowPathSplit.Location = New System.Drawing.Point(287, 19)
        Me.ButtonFlowPathSplit.Name = "ButtonFlowPathSplit"
        Me.ButtonFlowPathSplit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFlowPathSplit.TabIndex = 1
        Me.ButtonFlowPathSplit.Text = "Split"
        Me.ButtonFlowPathSplit.UseVisualStyleBackColor = True
        '
        'ButtonFlowPathSelect
        '
        Me.ButtonFlowPathSelect.Location = New System.Drawing.Point(6, 19)
        Me.ButtonFlowPathSelect.Name = "ButtonFlowPathSelect"
        Me.ButtonFlowPathSelect.Size = New System.Drawing.Size(94, 23)
        Me.ButtonFlowPathSelect.TabIndex = 0
        Me.ButtonFlowPathSelect.Text = "Select Polyline"
        Me.ButtonFlowPathSelect.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(529, 377)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Export"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(212, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Surface:"
        '
        'ComboBoxSurfaceList
        '
        Me.ComboBoxSurfaceList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxSurfaceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSurfaceList.FormattingEnabled = True
        Me.ComboBoxSurfaceList.Location = New System.Drawing.Point(215, 37)
        Me.ComboBoxSurfaceList.Name = "ComboBoxSurfaceList"
        Me.ComboBoxSurfaceList.Size = New System.Drawing.Size(326, 21)
        Me.ComboBoxSurfaceList.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Current Watershed:"
        '
        'ComboBoxWatersheds
        '
        Me.ComboBoxWatersheds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxWatersheds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxWatersheds.FormattingEnabled = True
        Me.ComboBoxWatersheds.Location = New System.Drawing.Point(6, 42)
        Me.ComboBoxWatersheds.Name = "ComboBoxWatersheds"
        Me.ComboBoxWatersheds.Size = New System.Drawing.Size(355, 21)
        Me.ComboBoxWatersheds.TabIndex = 5
        '
        'ButtonWatershedZoomTo
        '
        Me.ButtonWatershedZoomTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWatershedZoomTo.Location = New System.Drawing.Point(367, 40)
        Me.ButtonWatershedZoomTo.Name = "ButtonWatershedZoomTo"
        Me.ButtonWatershedZoomTo.Size = New System.Drawing.Size(75, 23)
        Me.ButtonWatershedZoomTo.TabIndex = 9
        Me.ButtonWatershedZoomTo.Text = "Zoom To"
        Me.ButtonWatershedZoomTo.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.ButtonExportAttributes)
        Me.GroupBox6.Controls.Add(Me.ButtonImportAttributes)
        Me.GroupBox6.Controls.Add(Me.ButtonEraseWatershed)
        Me.GroupBox6.Controls.Add(Me.ButtonWatershedCreate)
        Me.GroupBox6.Controls.Add(Me.ComboBoxWatersheds)
        Me.GroupBox6.Controls.Add(Me.ButtonWatershedZoomTo)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(610, 79)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Watershed Tools"
        '
        'ButtonExportAttributes
        '
        Me.ButtonExportAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExportAttributes.Location = New System.Drawing.Point(494, 11)
        Me.ButtonExportAttributes.Name = "ButtonExportAttributes"
        Me.ButtonExportAttributes.Size = New System.Drawing.Size(110, 23)
        Me.ButtonExportAttributes.TabIndex = 12
        Me.ButtonExportAttributes.Text = "Export Attributes"
        Me.ButtonExportAttributes.UseVisualStyleBackColor = True
        '
        'ButtonImportAttributes
        '
        Me.ButtonImportAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonImportAttributes.Location = New System.Drawing.Point(367, 11)
        Me.ButtonImportAttributes.Name = "ButtonImportAttributes"
        Me.ButtonImportAttributes.Size = New System.Drawing.Size(110, 23)
        Me.ButtonImportAttributes.TabIndex = 11
        Me.ButtonImportAttributes.Text = "Import Attributes"
        Me.ButtonImportAttributes.UseVisualStyleBackColor = True
        '
        'ButtonEraseWatershed
        '
        Me.ButtonEraseWatershed.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEraseWatershed.Location = New System.Drawing.Point(529, 40)
        Me.ButtonEraseWatershed.Name = "ButtonEraseWatershed"
        Me.ButtonEraseWatershed.Size = New System.Drawing.Size(75, 23)
        Me.ButtonEraseWatershed.TabIndex = 11
        Me.ButtonEraseWatershed.Text = "Erase"
        Me.ButtonEraseWatershed.UseVisualStyleBackColor = True
        '
        'ButtonWatershedCreate
        '
        Me.ButtonWatershedCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWatershedCreate.Location = New System.Drawing.Point(448, 40)
        Me.ButtonWatershedCreate.Name = "ButtonWatershedCreate"
        Me.ButtonWatershedCreate.Size = New System.Drawing.Size(75, 23)
        Me.ButtonWatershedCreate.TabIndex = 10
        Me.ButtonWatershedCreate.Text = "Create"
        Me.ButtonWatershedCreate.UseVisualStyleBackColor = True
        '
        'frmWatershed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 582)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(650, 620)
        Me.Name = "frmWatershed"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Watershed Information"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewWatersheds As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSurfaceList As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonFlowPathJoin As System.Windows.Forms.Button
    Friend WithEvents ButtonFlowPathSplit As System.Windows.Forms.Button
    Friend WithEvents ButtonFlowPathSelect As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonWatershedJoin As System.Windows.Forms.Button
    Friend WithEvents ButtonWatershedDigitize As System.Windows.Forms.Button
    Friend WithEvents ButtonWatershedSelectPolyline As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxWatersheds As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonWatershedZoomTo As System.Windows.Forms.Button
    Friend WithEvents ButtonDigitizeFlowPath As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonWatershedCreate As System.Windows.Forms.Button
    Friend WithEvents ButtonEraseWatershed As System.Windows.Forms.Button
    Friend WithEvents ListViewAttributeInformation As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderAttribute As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderUnits As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonSubWatershedAttributes As System.Windows.Forms.Button
    Friend WithEvents ButtonFlowPathAttributes As System.Windows.Forms.Button
    Friend WithEvents ButtonImportAttributes As System.Windows.Forms.Button
    Friend WithEvents ButtonExportAttributes As System.Windows.Forms.Button
    Friend WithEvents ButtonSurfacePick As System.Windows.Forms.Button
End Class
