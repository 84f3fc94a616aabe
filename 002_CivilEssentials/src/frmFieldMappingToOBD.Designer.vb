<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldMappingToOBD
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
        Me.ComboBoxObjectData = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataGridViewObjectDataFields = New System.Windows.Forms.DataGridView()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBoxSaveAndReload = New System.Windows.Forms.GroupBox()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSaveSelection = New System.Windows.Forms.Button()
        Me.OpenFileDialogOBDMapping = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialogOBDMapping = New System.Windows.Forms.SaveFileDialog()
        CType(Me.DataGridViewObjectDataFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBoxSaveAndReload.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxObjectData
        '
        Me.ComboBoxObjectData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxObjectData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxObjectData.FormattingEnabled = True
        Me.ComboBoxObjectData.Location = New System.Drawing.Point(3, 34)
        Me.ComboBoxObjectData.Name = "ComboBoxObjectData"
        Me.ComboBoxObjectData.Size = New System.Drawing.Size(176, 21)
        Me.ComboBoxObjectData.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Object Data Table"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Object Data Fields"
        '
        'DataGridViewObjectDataFields
        '
        Me.DataGridViewObjectDataFields.AllowUserToAddRows = False
        Me.DataGridViewObjectDataFields.AllowUserToDeleteRows = False
        Me.DataGridViewObjectDataFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewObjectDataFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewObjectDataFields.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridViewObjectDataFields.Location = New System.Drawing.Point(3, 34)
        Me.DataGridViewObjectDataFields.Name = "DataGridViewObjectDataFields"
        Me.DataGridViewObjectDataFields.Size = New System.Drawing.Size(354, 227)
        Me.DataGridViewObjectDataFields.TabIndex = 3
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(461, 282)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 20
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(344, 282)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(228, 282)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(96, 28)
        Me.cmdOk.TabIndex = 18
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBoxSaveAndReload)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBoxObjectData)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridViewObjectDataFields)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(546, 264)
        Me.SplitContainer1.SplitterDistance = 182
        Me.SplitContainer1.TabIndex = 21
        '
        'GroupBoxSaveAndReload
        '
        Me.GroupBoxSaveAndReload.Controls.Add(Me.cmdLoad)
        Me.GroupBoxSaveAndReload.Controls.Add(Me.cmdSaveSelection)
        Me.GroupBoxSaveAndReload.Location = New System.Drawing.Point(6, 61)
        Me.GroupBoxSaveAndReload.Name = "GroupBoxSaveAndReload"
        Me.GroupBoxSaveAndReload.Size = New System.Drawing.Size(169, 90)
        Me.GroupBoxSaveAndReload.TabIndex = 2
        Me.GroupBoxSaveAndReload.TabStop = False
        Me.GroupBoxSaveAndReload.Text = "Save and Reload Mapping"
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(7, 53)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(156, 25)
        Me.cmdLoad.TabIndex = 32
        Me.cmdLoad.Text = "Load From File"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSaveSelection
        '
        Me.cmdSaveSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveSelection.Location = New System.Drawing.Point(7, 22)
        Me.cmdSaveSelection.Name = "cmdSaveSelection"
        Me.cmdSaveSelection.Size = New System.Drawing.Size(156, 25)
        Me.cmdSaveSelection.TabIndex = 31
        Me.cmdSaveSelection.Text = "Save Selection"
        Me.cmdSaveSelection.UseVisualStyleBackColor = True
        '
        'OpenFileDialogOBDMapping
        '
        Me.OpenFileDialogOBDMapping.FileName = "OpenFileDialog1"
        '
        'frmFieldMappingToOBD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 322)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(585, 360)
        Me.Name = "frmFieldMappingToOBD"
        Me.ShowIcon = False
        Me.Text = "Field Mapping to Object Data Tables"
        CType(Me.DataGridViewObjectDataFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBoxSaveAndReload.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxObjectData As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewObjectDataFields As System.Windows.Forms.DataGridView
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBoxSaveAndReload As System.Windows.Forms.GroupBox
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSaveSelection As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialogOBDMapping As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialogOBDMapping As System.Windows.Forms.SaveFileDialog
End Class
