<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipeEdit4SelectParts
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
        Me.cboPartsList = New System.Windows.Forms.ComboBox()
        Me.lstPartFamily = New System.Windows.Forms.ListBox()
        Me.lstSizeFilters = New System.Windows.Forms.ListBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cboPartsList
        '
        Me.cboPartsList.FormattingEnabled = True
        Me.cboPartsList.Location = New System.Drawing.Point(105, 7)
        Me.cboPartsList.Name = "cboPartsList"
        Me.cboPartsList.Size = New System.Drawing.Size(194, 21)
        Me.cboPartsList.TabIndex = 0
        '
        'lstPartFamily
        '
        Me.lstPartFamily.FormattingEnabled = True
        Me.lstPartFamily.Location = New System.Drawing.Point(105, 34)
        Me.lstPartFamily.Name = "lstPartFamily"
        Me.lstPartFamily.Size = New System.Drawing.Size(194, 212)
        Me.lstPartFamily.TabIndex = 1
        '
        'lstSizeFilters
        '
        Me.lstSizeFilters.BackColor = System.Drawing.SystemColors.Control
        Me.lstSizeFilters.FormattingEnabled = True
        Me.lstSizeFilters.Location = New System.Drawing.Point(305, 47)
        Me.lstSizeFilters.Name = "lstSizeFilters"
        Me.lstSizeFilters.Size = New System.Drawing.Size(150, 199)
        Me.lstSizeFilters.TabIndex = 2
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(154, 260)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(77, 39)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Parts List to Use"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Which Part to Use"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(309, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Available Sizes of that Part"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(245, 261)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 39)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmPipeEdit4SelectParts
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(478, 321)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lstSizeFilters)
        Me.Controls.Add(Me.lstPartFamily)
        Me.Controls.Add(Me.cboPartsList)
        Me.Name = "frmPipeEdit4SelectParts"
        Me.Text = "Select Which Parts to Use:"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboPartsList As System.Windows.Forms.ComboBox
    Friend WithEvents lstPartFamily As System.Windows.Forms.ListBox
    Friend WithEvents lstSizeFilters As System.Windows.Forms.ListBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

End Class
