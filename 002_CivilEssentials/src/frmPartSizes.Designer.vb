<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartSizes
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
        Me.LabelMessageToUser = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxPartList = New System.Windows.Forms.ComboBox()
        Me.ComboBoxPipePartFamily = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxPipePartSize = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBoxPipeSize = New System.Windows.Forms.GroupBox()
        Me.GroupBoxStructureSize = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxStructurePartSize = New System.Windows.Forms.ComboBox()
        Me.ComboBoxStructurePartFamily = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBoxVertexElevationReference = New System.Windows.Forms.GroupBox()
        Me.rb_OutsideBottom = New System.Windows.Forms.RadioButton()
        Me.rb_Invert = New System.Windows.Forms.RadioButton()
        Me.rb_Centerline = New System.Windows.Forms.RadioButton()
        Me.rb_Crown = New System.Windows.Forms.RadioButton()
        Me.rb_OutsideTop = New System.Windows.Forms.RadioButton()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.CheckBoxUseForNextSize = New System.Windows.Forms.CheckBox()
        Me.GroupBoxPipeSize.SuspendLayout()
        Me.GroupBoxStructureSize.SuspendLayout()
        Me.GroupBoxVertexElevationReference.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelMessageToUser
        '
        Me.LabelMessageToUser.AutoSize = True
        Me.LabelMessageToUser.Location = New System.Drawing.Point(12, 15)
        Me.LabelMessageToUser.Name = "LabelMessageToUser"
        Me.LabelMessageToUser.Size = New System.Drawing.Size(120, 13)
        Me.LabelMessageToUser.TabIndex = 0
        Me.LabelMessageToUser.Text = "Label MessageTo  User"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 54)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Parts List"
        '
        'ComboBoxPartList
        '
        Me.ComboBoxPartList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPartList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPartList.FormattingEnabled = True
        Me.ComboBoxPartList.Location = New System.Drawing.Point(14, 71)
        Me.ComboBoxPartList.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPartList.Name = "ComboBoxPartList"
        Me.ComboBoxPartList.Size = New System.Drawing.Size(168, 21)
        Me.ComboBoxPartList.TabIndex = 2
        '
        'ComboBoxPipePartFamily
        '
        Me.ComboBoxPipePartFamily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPipePartFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPipePartFamily.FormattingEnabled = True
        Me.ComboBoxPipePartFamily.Location = New System.Drawing.Point(6, 35)
        Me.ComboBoxPipePartFamily.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPipePartFamily.Name = "ComboBoxPipePartFamily"
        Me.ComboBoxPipePartFamily.Size = New System.Drawing.Size(162, 23)
        Me.ComboBoxPipePartFamily.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Pipe Part Family"
        '
        'ComboBoxPipePartSize
        '
        Me.ComboBoxPipePartSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPipePartSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPipePartSize.FormattingEnabled = True
        Me.ComboBoxPipePartSize.Location = New System.Drawing.Point(6, 78)
        Me.ComboBoxPipePartSize.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPipePartSize.Name = "ComboBoxPipePartSize"
        Me.ComboBoxPipePartSize.Size = New System.Drawing.Size(162, 23)
        Me.ComboBoxPipePartSize.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 61)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Pipe Part Size"
        '
        'GroupBoxPipeSize
        '
        Me.GroupBoxPipeSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxPipeSize.Controls.Add(Me.Label2)
        Me.GroupBoxPipeSize.Controls.Add(Me.ComboBoxPipePartSize)
        Me.GroupBoxPipeSize.Controls.Add(Me.ComboBoxPipePartFamily)
        Me.GroupBoxPipeSize.Controls.Add(Me.Label3)
        Me.GroupBoxPipeSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxPipeSize.Location = New System.Drawing.Point(14, 95)
        Me.GroupBoxPipeSize.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPipeSize.Name = "GroupBoxPipeSize"
        Me.GroupBoxPipeSize.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPipeSize.Size = New System.Drawing.Size(172, 112)
        Me.GroupBoxPipeSize.TabIndex = 7
        Me.GroupBoxPipeSize.TabStop = False
        Me.GroupBoxPipeSize.Text = "Pipe Size"
        '
        'GroupBoxStructureSize
        '
        Me.GroupBoxStructureSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxStructureSize.Controls.Add(Me.Label4)
        Me.GroupBoxStructureSize.Controls.Add(Me.ComboBoxStructurePartSize)
        Me.GroupBoxStructureSize.Controls.Add(Me.ComboBoxStructurePartFamily)
        Me.GroupBoxStructureSize.Controls.Add(Me.Label5)
        Me.GroupBoxStructureSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxStructureSize.Location = New System.Drawing.Point(14, 212)
        Me.GroupBoxStructureSize.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxStructureSize.Name = "GroupBoxStructureSize"
        Me.GroupBoxStructureSize.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxStructureSize.Size = New System.Drawing.Size(172, 112)
        Me.GroupBoxStructureSize.TabIndex = 8
        Me.GroupBoxStructureSize.TabStop = False
        Me.GroupBoxStructureSize.Text = "Structure Size"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 18)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Structure Part Family"
        '
        'ComboBoxStructurePartSize
        '
        Me.ComboBoxStructurePartSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartSize.FormattingEnabled = True
        Me.ComboBoxStructurePartSize.Location = New System.Drawing.Point(6, 78)
        Me.ComboBoxStructurePartSize.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxStructurePartSize.Name = "ComboBoxStructurePartSize"
        Me.ComboBoxStructurePartSize.Size = New System.Drawing.Size(162, 23)
        Me.ComboBoxStructurePartSize.TabIndex = 6
        '
        'ComboBoxStructurePartFamily
        '
        Me.ComboBoxStructurePartFamily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxStructurePartFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStructurePartFamily.FormattingEnabled = True
        Me.ComboBoxStructurePartFamily.Location = New System.Drawing.Point(6, 35)
        Me.ComboBoxStructurePartFamily.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxStructurePartFamily.Name = "ComboBoxStructurePartFamily"
        Me.ComboBoxStructurePartFamily.Size = New System.Drawing.Size(162, 23)
        Me.ComboBoxStructurePartFamily.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 61)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Structure Part Size"
        '
        'GroupBoxVertexElevationReference
        '
        Me.GroupBoxVertexElevationReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxVertexElevationReference.Controls.Add(Me.rb_OutsideBottom)
        Me.GroupBoxVertexElevationReference.Controls.Add(Me.rb_Invert)
        Me.GroupBoxVertexElevationReference.Controls.Add(Me.rb_Centerline)
        Me.GroupBoxVertexElevationReference.Controls.Add(Me.rb_Crown)
        Me.GroupBoxVertexElevationReference.Controls.Add(Me.rb_OutsideTop)
        Me.GroupBoxVertexElevationReference.Location = New System.Drawing.Point(190, 71)
        Me.GroupBoxVertexElevationReference.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxVertexElevationReference.Name = "GroupBoxVertexElevationReference"
        Me.GroupBoxVertexElevationReference.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxVertexElevationReference.Size = New System.Drawing.Size(153, 172)
        Me.GroupBoxVertexElevationReference.TabIndex = 9
        Me.GroupBoxVertexElevationReference.TabStop = False
        Me.GroupBoxVertexElevationReference.Text = "Vertex Elevation Reference"
        '
        'rb_OutsideBottom
        '
        Me.rb_OutsideBottom.AutoSize = True
        Me.rb_OutsideBottom.Location = New System.Drawing.Point(10, 140)
        Me.rb_OutsideBottom.Name = "rb_OutsideBottom"
        Me.rb_OutsideBottom.Size = New System.Drawing.Size(97, 17)
        Me.rb_OutsideBottom.TabIndex = 4
        Me.rb_OutsideBottom.TabStop = True
        Me.rb_OutsideBottom.Text = "Outside Bottom"
        Me.rb_OutsideBottom.UseVisualStyleBackColor = True
        '
        'rb_Invert
        '
        Me.rb_Invert.AutoSize = True
        Me.rb_Invert.Location = New System.Drawing.Point(10, 112)
        Me.rb_Invert.Name = "rb_Invert"
        Me.rb_Invert.Size = New System.Drawing.Size(52, 17)
        Me.rb_Invert.TabIndex = 3
        Me.rb_Invert.TabStop = True
        Me.rb_Invert.Text = "Invert"
        Me.rb_Invert.UseVisualStyleBackColor = True
        '
        'rb_Centerline
        '
        Me.rb_Centerline.AutoSize = True
        Me.rb_Centerline.Location = New System.Drawing.Point(10, 84)
        Me.rb_Centerline.Name = "rb_Centerline"
        Me.rb_Centerline.Size = New System.Drawing.Size(72, 17)
        Me.rb_Centerline.TabIndex = 2
        Me.rb_Centerline.TabStop = True
        Me.rb_Centerline.Text = "Centerline"
        Me.rb_Centerline.UseVisualStyleBackColor = True
        '
        'rb_Crown
        '
        Me.rb_Crown.AutoSize = True
        Me.rb_Crown.Location = New System.Drawing.Point(10, 56)
        Me.rb_Crown.Name = "rb_Crown"
        Me.rb_Crown.Size = New System.Drawing.Size(55, 17)
        Me.rb_Crown.TabIndex = 1
        Me.rb_Crown.TabStop = True
        Me.rb_Crown.Text = "Crown"
        Me.rb_Crown.UseVisualStyleBackColor = True
        '
        'rb_OutsideTop
        '
        Me.rb_OutsideTop.AutoSize = True
        Me.rb_OutsideTop.Location = New System.Drawing.Point(10, 28)
        Me.rb_OutsideTop.Name = "rb_OutsideTop"
        Me.rb_OutsideTop.Size = New System.Drawing.Size(83, 17)
        Me.rb_OutsideTop.TabIndex = 0
        Me.rb_OutsideTop.TabStop = True
        Me.rb_OutsideTop.Text = "Outside Top"
        Me.rb_OutsideTop.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(244, 348)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(53, 22)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(79, 348)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(53, 22)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(165, 348)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(53, 22)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'CheckBoxUseForNextSize
        '
        Me.CheckBoxUseForNextSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseForNextSize.AutoSize = True
        Me.CheckBoxUseForNextSize.Checked = True
        Me.CheckBoxUseForNextSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUseForNextSize.Location = New System.Drawing.Point(205, 251)
        Me.CheckBoxUseForNextSize.Name = "CheckBoxUseForNextSize"
        Me.CheckBoxUseForNextSize.Size = New System.Drawing.Size(111, 17)
        Me.CheckBoxUseForNextSize.TabIndex = 19
        Me.CheckBoxUseForNextSize.Text = "Use For Next Size"
        Me.CheckBoxUseForNextSize.UseVisualStyleBackColor = True
        '
        'frmPartSizes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 382)
        Me.Controls.Add(Me.CheckBoxUseForNextSize)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBoxVertexElevationReference)
        Me.Controls.Add(Me.GroupBoxStructureSize)
        Me.Controls.Add(Me.GroupBoxPipeSize)
        Me.Controls.Add(Me.ComboBoxPartList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelMessageToUser)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(10000, 420)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(370, 420)
        Me.Name = "frmPartSizes"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Select Part Sizes"
        Me.GroupBoxPipeSize.ResumeLayout(False)
        Me.GroupBoxPipeSize.PerformLayout()
        Me.GroupBoxStructureSize.ResumeLayout(False)
        Me.GroupBoxStructureSize.PerformLayout()
        Me.GroupBoxVertexElevationReference.ResumeLayout(False)
        Me.GroupBoxVertexElevationReference.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelMessageToUser As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPartList As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxPipePartFamily As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPipePartSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxPipeSize As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxStructureSize As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStructurePartSize As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxStructurePartFamily As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxVertexElevationReference As System.Windows.Forms.GroupBox
    Friend WithEvents rb_OutsideBottom As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Invert As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Centerline As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Crown As System.Windows.Forms.RadioButton
    Friend WithEvents rb_OutsideTop As System.Windows.Forms.RadioButton
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxUseForNextSize As System.Windows.Forms.CheckBox
End Class
