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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.dgvThickness = New System.Windows.Forms.DataGridView()
        Me.fromthickness = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tothickness = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.thickness = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(94, 203)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(77, 31)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(177, 203)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 31)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(278, 49)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(62, 26)
        Me.cmdAdd.TabIndex = 3
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(278, 81)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(62, 26)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'dgvThickness
        '
        Me.dgvThickness.AllowUserToAddRows = False
        Me.dgvThickness.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvThickness.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fromthickness, Me.tothickness, Me.thickness})
        Me.dgvThickness.Location = New System.Drawing.Point(9, 6)
        Me.dgvThickness.MultiSelect = False
        Me.dgvThickness.Name = "dgvThickness"
        Me.dgvThickness.RowHeadersVisible = False
        Me.dgvThickness.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvThickness.Size = New System.Drawing.Size(260, 188)
        Me.dgvThickness.TabIndex = 5
        '
        'fromthickness
        '
        Me.fromthickness.HeaderText = "From"
        Me.fromthickness.Name = "fromthickness"
        Me.fromthickness.Width = 75
        '
        'tothickness
        '
        Me.tothickness.HeaderText = "To"
        Me.tothickness.Name = "tothickness"
        Me.tothickness.Width = 75
        '
        'thickness
        '
        Me.thickness.HeaderText = "Thickness"
        Me.thickness.Name = "thickness"
        Me.thickness.Width = 75
        '
        'frmPipeThcknessTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 246)
        Me.Controls.Add(Me.dgvThickness)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmPipeThcknessTable"
        Me.Text = "Pipe Thickness Table"
        CType(Me.dgvThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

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
