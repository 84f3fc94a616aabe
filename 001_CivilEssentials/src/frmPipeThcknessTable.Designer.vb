<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipeThcknessTable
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
        cmdOK = New Button()
        cmdCancel = New Button()
        cmdAdd = New Button()
        cmdDelete = New Button()
        dgvThickness = New DataGridView()
        fromthickness = New DataGridViewTextBoxColumn()
        tothickness = New DataGridViewTextBoxColumn()
        thickness = New DataGridViewTextBoxColumn()
        CType(dgvThickness, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' cmdOK
        ' 
        cmdOK.Location = New Point(94, 203)
        cmdOK.Name = "cmdOK"
        cmdOK.Size = New Size(77, 31)
        cmdOK.TabIndex = 1
        cmdOK.Text = "Ok"
        cmdOK.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Location = New Point(177, 203)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(74, 31)
        cmdCancel.TabIndex = 2
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdAdd
        ' 
        cmdAdd.Location = New Point(278, 49)
        cmdAdd.Name = "cmdAdd"
        cmdAdd.Size = New Size(62, 26)
        cmdAdd.TabIndex = 3
        cmdAdd.Text = "Add"
        cmdAdd.UseVisualStyleBackColor = True
        ' 
        ' cmdDelete
        ' 
        cmdDelete.Location = New Point(278, 81)
        cmdDelete.Name = "cmdDelete"
        cmdDelete.Size = New Size(62, 26)
        cmdDelete.TabIndex = 4
        cmdDelete.Text = "Delete"
        cmdDelete.UseVisualStyleBackColor = True
        ' 
        ' dgvThickness
        ' 
        dgvThickness.AllowUserToAddRows = False
        dgvThickness.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvThickness.Columns.AddRange(New DataGridViewColumn() {fromthickness, tothickness, thickness})
        dgvThickness.Location = New Point(9, 6)
        dgvThickness.MultiSelect = False
        dgvThickness.Name = "dgvThickness"
        dgvThickness.RowHeadersVisible = False
        dgvThickness.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvThickness.Size = New Size(260, 188)
        dgvThickness.TabIndex = 5
        ' 
        ' fromthickness
        ' 
        fromthickness.HeaderText = "From"
        fromthickness.Name = "fromthickness"
        fromthickness.Width = 75
        ' 
        ' tothickness
        ' 
        tothickness.HeaderText = "To"
        tothickness.Name = "tothickness"
        tothickness.Width = 75
        ' 
        ' thickness
        ' 
        thickness.HeaderText = "Thickness"
        thickness.Name = "thickness"
        thickness.Width = 75
        ' 
        ' frmPipeThcknessTable
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(349, 246)
        Controls.Add(dgvThickness)
        Controls.Add(cmdDelete)
        Controls.Add(cmdAdd)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOK)
        Name = "frmPipeThcknessTable"
        Text = "Pipe Thickness Table"
        CType(dgvThickness, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents dgvThickness As System.Windows.Forms.DataGridView
    Friend WithEvents fromthickness As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tothickness As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents thickness As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
