<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditUtilTable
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblMulti = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtWidth = New System.Windows.Forms.NumericUpDown()
        Me.txtRadii = New System.Windows.Forms.NumericUpDown()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRadii, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Description"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(58, 37)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Width"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 62)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Diameter/Height"
        '
        'lblMulti
        '
        Me.lblMulti.Location = New System.Drawing.Point(21, 134)
        Me.lblMulti.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMulti.Name = "lblMulti"
        Me.lblMulti.Size = New System.Drawing.Size(244, 33)
        Me.lblMulti.TabIndex = 3
        Me.lblMulti.Text = "Multiple Entites were selected for editing - existing table values are not shown." &
    ""
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(96, 10)
        Me.txtDescription.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(161, 20)
        Me.txtDescription.TabIndex = 4
        '
        'txtWidth
        '
        Me.txtWidth.DecimalPlaces = 2
        Me.txtWidth.Location = New System.Drawing.Point(96, 34)
        Me.txtWidth.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtWidth.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtWidth.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(106, 20)
        Me.txtWidth.TabIndex = 5
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtWidth.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtRadii
        '
        Me.txtRadii.DecimalPlaces = 2
        Me.txtRadii.Location = New System.Drawing.Point(96, 59)
        Me.txtRadii.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtRadii.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtRadii.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.txtRadii.Name = "txtRadii"
        Me.txtRadii.Size = New System.Drawing.Size(106, 20)
        Me.txtRadii.TabIndex = 6
        Me.txtRadii.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRadii.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(11, 89)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(60, 29)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(74, 89)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(60, 29)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(136, 89)
        Me.cmdSelect.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(101, 29)
        Me.cmdSelect.TabIndex = 9
        Me.cmdSelect.Text = "Select Another"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(241, 89)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(60, 29)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmEditUtilTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 177)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtRadii)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblMulti)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditUtilTable"
        Me.Text = "Edit Util Object Data Table"
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRadii, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMulti As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtRadii As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
