<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotRemainder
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
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.rbexistingexcel = New System.Windows.Forms.RadioButton
        Me.rbnewexcel = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtExcelFile = New System.Windows.Forms.TextBox
        Me.cmdFileSelect = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.frontage = New System.Windows.Forms.TextBox
        Me.cmdPickDistance = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.dglots = New System.Windows.Forms.DataGridView
        Me.LotFrontages = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OpenExcelFileDialog = New System.Windows.Forms.OpenFileDialog
        CType(Me.dglots, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(46, 246)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 27)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(162, 246)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(268, 246)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 27)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'rbexistingexcel
        '
        Me.rbexistingexcel.AutoSize = True
        Me.rbexistingexcel.Location = New System.Drawing.Point(15, 35)
        Me.rbexistingexcel.Name = "rbexistingexcel"
        Me.rbexistingexcel.Size = New System.Drawing.Size(216, 17)
        Me.rbexistingexcel.TabIndex = 3
        Me.rbexistingexcel.Text = "Save Results in an Existing Spreadsheet"
        Me.rbexistingexcel.UseVisualStyleBackColor = True
        '
        'rbnewexcel
        '
        Me.rbnewexcel.AutoSize = True
        Me.rbnewexcel.Checked = True
        Me.rbnewexcel.Location = New System.Drawing.Point(15, 12)
        Me.rbnewexcel.Name = "rbnewexcel"
        Me.rbnewexcel.Size = New System.Drawing.Size(215, 17)
        Me.rbnewexcel.TabIndex = 4
        Me.rbnewexcel.TabStop = True
        Me.rbnewexcel.Text = "Create a new spreadsheet for the results"
        Me.rbnewexcel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Excel File"
        '
        'txtExcelFile
        '
        Me.txtExcelFile.Location = New System.Drawing.Point(90, 52)
        Me.txtExcelFile.Name = "txtExcelFile"
        Me.txtExcelFile.Size = New System.Drawing.Size(234, 20)
        Me.txtExcelFile.TabIndex = 6
        '
        'cmdFileSelect
        '
        Me.cmdFileSelect.Location = New System.Drawing.Point(330, 51)
        Me.cmdFileSelect.Name = "cmdFileSelect"
        Me.cmdFileSelect.Size = New System.Drawing.Size(30, 21)
        Me.cmdFileSelect.TabIndex = 7
        Me.cmdFileSelect.Text = "...."
        Me.cmdFileSelect.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Frontage Distance To Process"
        '
        'frontage
        '
        Me.frontage.Location = New System.Drawing.Point(169, 90)
        Me.frontage.Name = "frontage"
        Me.frontage.Size = New System.Drawing.Size(60, 20)
        Me.frontage.TabIndex = 9
        '
        'cmdPickDistance
        '
        Me.cmdPickDistance.Location = New System.Drawing.Point(235, 89)
        Me.cmdPickDistance.Name = "cmdPickDistance"
        Me.cmdPickDistance.Size = New System.Drawing.Size(48, 21)
        Me.cmdPickDistance.TabIndex = 10
        Me.cmdPickDistance.Text = "Pick"
        Me.cmdPickDistance.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(183, 155)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(28, 22)
        Me.cmdAdd.TabIndex = 12
        Me.cmdAdd.Text = "+"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(183, 183)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(28, 22)
        Me.cmdRemove.TabIndex = 13
        Me.cmdRemove.Text = "-"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Lot Frontages"
        '
        'dglots
        '
        Me.dglots.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dglots.ColumnHeadersVisible = False
        Me.dglots.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LotFrontages})
        Me.dglots.Location = New System.Drawing.Point(46, 141)
        Me.dglots.Name = "dglots"
        Me.dglots.RowHeadersVisible = False
        Me.dglots.Size = New System.Drawing.Size(131, 82)
        Me.dglots.TabIndex = 15
        '
        'LotFrontages
        '
        Me.LotFrontages.HeaderText = "Lot Frontages"
        Me.LotFrontages.Name = "LotFrontages"
        '
        'OpenExcelFileDialog
        '
        Me.OpenExcelFileDialog.DefaultExt = "xls"
        Me.OpenExcelFileDialog.FileName = "OpenFileDialog1"
        Me.OpenExcelFileDialog.Filter = "Excel Files (*.xls)|*.xls*|All Files|*.*"
        '
        'frmLotRemainder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 294)
        Me.Controls.Add(Me.dglots)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdPickDistance)
        Me.Controls.Add(Me.frontage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdFileSelect)
        Me.Controls.Add(Me.txtExcelFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbnewexcel)
        Me.Controls.Add(Me.rbexistingexcel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Name = "frmLotRemainder"
        Me.Text = "Lot Remainder from Seldador Software Inc."
        CType(Me.dglots, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents rbexistingexcel As System.Windows.Forms.RadioButton
    Friend WithEvents rbnewexcel As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtExcelFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdFileSelect As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents frontage As System.Windows.Forms.TextBox
    Friend WithEvents cmdPickDistance As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dglots As System.Windows.Forms.DataGridView
    Friend WithEvents LotFrontages As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OpenExcelFileDialog As System.Windows.Forms.OpenFileDialog
End Class
