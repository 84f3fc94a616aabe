<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetworkPartValues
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
        cmdCancel = New Button()
        cmdOk = New Button()
        GroupBox1 = New GroupBox()
        ComboBoxStructurePartSize = New ComboBox()
        Label4 = New Label()
        ComboBoxStructurePartFamily = New ComboBox()
        Label3 = New Label()
        ComboBoxStructurePartsList = New ComboBox()
        Label1 = New Label()
        Label2 = New Label()
        SplitContainer1 = New SplitContainer()
        GroupBox2 = New GroupBox()
        ComboBoxPipePartSize = New ComboBox()
        Label5 = New Label()
        ComboBoxPipePartFamily = New ComboBox()
        Label6 = New Label()
        ComboBoxPipePartList = New ComboBox()
        Label7 = New Label()
        CheckBoxDontAddStructure = New CheckBox()
        GroupBox1.SuspendLayout()
        CType(SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.Location = New Point(535, 191)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(72, 34)
        cmdCancel.TabIndex = 4
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdOk
        ' 
        cmdOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdOk.DialogResult = DialogResult.OK
        cmdOk.Location = New Point(425, 191)
        cmdOk.Name = "cmdOk"
        cmdOk.Size = New Size(72, 34)
        cmdOk.TabIndex = 3
        cmdOk.Text = "Ok"
        cmdOk.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(CheckBoxDontAddStructure)
        GroupBox1.Controls.Add(ComboBoxStructurePartSize)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(ComboBoxStructurePartFamily)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(ComboBoxStructurePartsList)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Location = New Point(3, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(291, 138)
        GroupBox1.TabIndex = 5
        GroupBox1.TabStop = False
        GroupBox1.Text = "Default Structure Type and Size"
        ' 
        ' ComboBoxStructurePartSize
        ' 
        ComboBoxStructurePartSize.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxStructurePartSize.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxStructurePartSize.FormattingEnabled = True
        ComboBoxStructurePartSize.Location = New Point(81, 82)
        ComboBoxStructurePartSize.Name = "ComboBoxStructurePartSize"
        ComboBoxStructurePartSize.Size = New Size(204, 21)
        ComboBoxStructurePartSize.TabIndex = 5
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(10, 85)
        Label4.Name = "Label4"
        Label4.Size = New Size(49, 13)
        Label4.TabIndex = 4
        Label4.Text = "Part Size"
        ' 
        ' ComboBoxStructurePartFamily
        ' 
        ComboBoxStructurePartFamily.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxStructurePartFamily.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxStructurePartFamily.FormattingEnabled = True
        ComboBoxStructurePartFamily.Location = New Point(81, 50)
        ComboBoxStructurePartFamily.Name = "ComboBoxStructurePartFamily"
        ComboBoxStructurePartFamily.Size = New Size(204, 21)
        ComboBoxStructurePartFamily.TabIndex = 3
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(10, 53)
        Label3.Name = "Label3"
        Label3.Size = New Size(58, 13)
        Label3.TabIndex = 2
        Label3.Text = "Part Family"
        ' 
        ' ComboBoxStructurePartsList
        ' 
        ComboBoxStructurePartsList.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxStructurePartsList.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxStructurePartsList.FormattingEnabled = True
        ComboBoxStructurePartsList.Location = New Point(82, 18)
        ComboBoxStructurePartsList.Name = "ComboBoxStructurePartsList"
        ComboBoxStructurePartsList.Size = New Size(203, 21)
        ComboBoxStructurePartsList.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(11, 21)
        Label1.Name = "Label1"
        Label1.Size = New Size(50, 13)
        Label1.TabIndex = 0
        Label1.Text = "Parts List"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(12, 9)
        Label2.Name = "Label2"
        Label2.Size = New Size(211, 13)
        Label2.TabIndex = 7
        Label2.Text = "Select a default structure size and pipe size"
        ' 
        ' SplitContainer1
        ' 
        SplitContainer1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainer1.Location = New Point(12, 41)
        SplitContainer1.Name = "SplitContainer1"
        ' 
        ' SplitContainer1.Panel1
        ' 
        SplitContainer1.Panel1.Controls.Add(GroupBox1)
        ' 
        ' SplitContainer1.Panel2
        ' 
        SplitContainer1.Panel2.Controls.Add(GroupBox2)
        SplitContainer1.Size = New Size(595, 144)
        SplitContainer1.SplitterDistance = 297
        SplitContainer1.TabIndex = 6
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox2.Controls.Add(ComboBoxPipePartSize)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(ComboBoxPipePartFamily)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(ComboBoxPipePartList)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Location = New Point(2, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(291, 138)
        GroupBox2.TabIndex = 6
        GroupBox2.TabStop = False
        GroupBox2.Text = "Default Pipe Type and Size"
        ' 
        ' ComboBoxPipePartSize
        ' 
        ComboBoxPipePartSize.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxPipePartSize.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxPipePartSize.FormattingEnabled = True
        ComboBoxPipePartSize.Location = New Point(81, 82)
        ComboBoxPipePartSize.Name = "ComboBoxPipePartSize"
        ComboBoxPipePartSize.Size = New Size(204, 21)
        ComboBoxPipePartSize.TabIndex = 5
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(10, 85)
        Label5.Name = "Label5"
        Label5.Size = New Size(49, 13)
        Label5.TabIndex = 4
        Label5.Text = "Part Size"
        ' 
        ' ComboBoxPipePartFamily
        ' 
        ComboBoxPipePartFamily.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxPipePartFamily.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxPipePartFamily.FormattingEnabled = True
        ComboBoxPipePartFamily.Location = New Point(81, 50)
        ComboBoxPipePartFamily.Name = "ComboBoxPipePartFamily"
        ComboBoxPipePartFamily.Size = New Size(204, 21)
        ComboBoxPipePartFamily.TabIndex = 3
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(10, 53)
        Label6.Name = "Label6"
        Label6.Size = New Size(58, 13)
        Label6.TabIndex = 2
        Label6.Text = "Part Family"
        ' 
        ' ComboBoxPipePartList
        ' 
        ComboBoxPipePartList.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ComboBoxPipePartList.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxPipePartList.FormattingEnabled = True
        ComboBoxPipePartList.Location = New Point(82, 18)
        ComboBoxPipePartList.Name = "ComboBoxPipePartList"
        ComboBoxPipePartList.Size = New Size(203, 21)
        ComboBoxPipePartList.TabIndex = 1
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(11, 21)
        Label7.Name = "Label7"
        Label7.Size = New Size(50, 13)
        Label7.TabIndex = 0
        Label7.Text = "Parts List"
        ' 
        ' CheckBoxDontAddStructure
        ' 
        CheckBoxDontAddStructure.AutoSize = True
        CheckBoxDontAddStructure.Location = New Point(35, 115)
        CheckBoxDontAddStructure.Name = "CheckBoxDontAddStructure"
        CheckBoxDontAddStructure.RightToLeft = RightToLeft.Yes
        CheckBoxDontAddStructure.Size = New Size(250, 17)
        CheckBoxDontAddStructure.TabIndex = 14
        CheckBoxDontAddStructure.Text = "Don't Add Structures in Catch Basin Commands"
        CheckBoxDontAddStructure.UseVisualStyleBackColor = True
        ' 
        ' frmNetworkPartValues
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(619, 237)
        Controls.Add(Label2)
        Controls.Add(SplitContainer1)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOk)
        MaximizeBox = False
        MaximumSize = New Size(6350, 275)
        MinimizeBox = False
        MinimumSize = New Size(635, 275)
        Name = "frmNetworkPartValues"
        ShowIcon = False
        Text = "Default Parts"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ComboBoxStructurePartSize As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBoxStructurePartFamily As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBoxStructurePartsList As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ComboBoxPipePartSize As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ComboBoxPipePartFamily As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents ComboBoxPipePartList As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents CheckBoxDontAddStructure As CheckBox
End Class
