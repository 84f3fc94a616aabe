<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelationshipDiagnose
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dvReference = New System.Windows.Forms.DataGridView()
        Me.RelationShipKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Relationship = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvUpdate = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblEntityName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdPick = New System.Windows.Forms.Button()
        Me.cmdDeleteReference = New System.Windows.Forms.Button()
        Me.cmdDeleteUpdate = New System.Windows.Forms.Button()
        Me.cmdMoreInfo1 = New System.Windows.Forms.Button()
        Me.MoreInfo2 = New System.Windows.Forms.Button()
        Me.txtMoreInfo = New System.Windows.Forms.TextBox()
        Me.cmdEdit2 = New System.Windows.Forms.Button()
        Me.cmdEdit1 = New System.Windows.Forms.Button()
        CType(Me.dvReference, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Selected Item"
        '
        'dvReference
        '
        Me.dvReference.AllowUserToAddRows = False
        Me.dvReference.AllowUserToDeleteRows = False
        Me.dvReference.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dvReference.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvReference.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RelationShipKey, Me.Type, Me.Relationship})
        Me.dvReference.Location = New System.Drawing.Point(12, 57)
        Me.dvReference.MultiSelect = False
        Me.dvReference.Name = "dvReference"
        Me.dvReference.ReadOnly = True
        Me.dvReference.Size = New System.Drawing.Size(517, 132)
        Me.dvReference.TabIndex = 1
        '
        'RelationShipKey
        '
        Me.RelationShipKey.HeaderText = "Key"
        Me.RelationShipKey.Name = "RelationShipKey"
        Me.RelationShipKey.ReadOnly = True
        Me.RelationShipKey.Width = 75
        '
        'Type
        '
        Me.Type.HeaderText = "Type"
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        Me.Type.Width = 40
        '
        'Relationship
        '
        Me.Relationship.HeaderText = "Relationship"
        Me.Relationship.Name = "Relationship"
        Me.Relationship.ReadOnly = True
        Me.Relationship.Width = 1500
        '
        'dvUpdate
        '
        Me.dvUpdate.AllowUserToAddRows = False
        Me.dvUpdate.AllowUserToDeleteRows = False
        Me.dvUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dvUpdate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvUpdate.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.dvUpdate.Location = New System.Drawing.Point(15, 226)
        Me.dvUpdate.Name = "dvUpdate"
        Me.dvUpdate.ReadOnly = True
        Me.dvUpdate.Size = New System.Drawing.Size(514, 132)
        Me.dvUpdate.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Key"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 75
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 40
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn3.HeaderText = "Relationship"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 1500
        '
        'lblEntityName
        '
        Me.lblEntityName.Location = New System.Drawing.Point(90, 9)
        Me.lblEntityName.Name = "lblEntityName"
        Me.lblEntityName.Size = New System.Drawing.Size(269, 20)
        Me.lblEntityName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(271, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "This is used as a reference in the following relationships:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 210)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(228, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "This is updated from the following relationships:"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(174, 370)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 36)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdPick
        '
        Me.cmdPick.Location = New System.Drawing.Point(261, 370)
        Me.cmdPick.Name = "cmdPick"
        Me.cmdPick.Size = New System.Drawing.Size(81, 36)
        Me.cmdPick.TabIndex = 7
        Me.cmdPick.Text = "Pick Another"
        Me.cmdPick.UseVisualStyleBackColor = True
        '
        'cmdDeleteReference
        '
        Me.cmdDeleteReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteReference.Location = New System.Drawing.Point(535, 82)
        Me.cmdDeleteReference.Name = "cmdDeleteReference"
        Me.cmdDeleteReference.Size = New System.Drawing.Size(53, 26)
        Me.cmdDeleteReference.TabIndex = 8
        Me.cmdDeleteReference.Text = "Delete"
        Me.cmdDeleteReference.UseVisualStyleBackColor = True
        '
        'cmdDeleteUpdate
        '
        Me.cmdDeleteUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteUpdate.Location = New System.Drawing.Point(535, 253)
        Me.cmdDeleteUpdate.Name = "cmdDeleteUpdate"
        Me.cmdDeleteUpdate.Size = New System.Drawing.Size(53, 26)
        Me.cmdDeleteUpdate.TabIndex = 9
        Me.cmdDeleteUpdate.Text = "Delete"
        Me.cmdDeleteUpdate.UseVisualStyleBackColor = True
        '
        'cmdMoreInfo1
        '
        Me.cmdMoreInfo1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdMoreInfo1.Location = New System.Drawing.Point(535, 114)
        Me.cmdMoreInfo1.Name = "cmdMoreInfo1"
        Me.cmdMoreInfo1.Size = New System.Drawing.Size(53, 26)
        Me.cmdMoreInfo1.TabIndex = 10
        Me.cmdMoreInfo1.Text = "More Info"
        Me.cmdMoreInfo1.UseVisualStyleBackColor = True
        '
        'MoreInfo2
        '
        Me.MoreInfo2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoreInfo2.Location = New System.Drawing.Point(535, 285)
        Me.MoreInfo2.Name = "MoreInfo2"
        Me.MoreInfo2.Size = New System.Drawing.Size(53, 26)
        Me.MoreInfo2.TabIndex = 11
        Me.MoreInfo2.Text = "More Info"
        Me.MoreInfo2.UseVisualStyleBackColor = True
        '
        'txtMoreInfo
        '
        Me.txtMoreInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMoreInfo.Location = New System.Drawing.Point(12, 25)
        Me.txtMoreInfo.Multiline = True
        Me.txtMoreInfo.Name = "txtMoreInfo"
        Me.txtMoreInfo.ReadOnly = True
        Me.txtMoreInfo.Size = New System.Drawing.Size(517, 339)
        Me.txtMoreInfo.TabIndex = 12
        Me.txtMoreInfo.Visible = False
        '
        'cmdEdit2
        '
        Me.cmdEdit2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit2.Location = New System.Drawing.Point(535, 317)
        Me.cmdEdit2.Name = "cmdEdit2"
        Me.cmdEdit2.Size = New System.Drawing.Size(53, 26)
        Me.cmdEdit2.TabIndex = 13
        Me.cmdEdit2.Text = "Edit"
        Me.cmdEdit2.UseVisualStyleBackColor = True
        '
        'cmdEdit1
        '
        Me.cmdEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit1.Location = New System.Drawing.Point(535, 146)
        Me.cmdEdit1.Name = "cmdEdit1"
        Me.cmdEdit1.Size = New System.Drawing.Size(53, 26)
        Me.cmdEdit1.TabIndex = 14
        Me.cmdEdit1.Text = "Edit"
        Me.cmdEdit1.UseVisualStyleBackColor = True
        '
        'frmRelationshipDiagnose
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 418)
        Me.Controls.Add(Me.cmdEdit1)
        Me.Controls.Add(Me.cmdEdit2)
        Me.Controls.Add(Me.txtMoreInfo)
        Me.Controls.Add(Me.MoreInfo2)
        Me.Controls.Add(Me.cmdMoreInfo1)
        Me.Controls.Add(Me.cmdDeleteUpdate)
        Me.Controls.Add(Me.cmdDeleteReference)
        Me.Controls.Add(Me.cmdPick)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblEntityName)
        Me.Controls.Add(Me.dvUpdate)
        Me.Controls.Add(Me.dvReference)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmRelationshipDiagnose"
        Me.Text = "Relationship Information"
        CType(Me.dvReference, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents dvReference As DataGridView
    Friend WithEvents dvUpdate As DataGridView
    Friend WithEvents lblEntityName As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdPick As Button
    Friend WithEvents cmdDeleteReference As Button
    Friend WithEvents cmdDeleteUpdate As Button
    Friend WithEvents RelationShipKey As DataGridViewTextBoxColumn
    Friend WithEvents Type As DataGridViewTextBoxColumn
    Friend WithEvents Relationship As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents cmdMoreInfo1 As Button
    Friend WithEvents MoreInfo2 As Button
    Friend WithEvents txtMoreInfo As TextBox
    Friend WithEvents cmdEdit2 As Button
    Friend WithEvents cmdEdit1 As Button
End Class
