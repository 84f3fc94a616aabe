<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaper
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
        Me.ListBox1 = New System.Windows.Forms.ListView
        Me.Width = New System.Windows.Forms.ColumnHeader
        Me.txtStation = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtWidth = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.txtTaperIncrement2 = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblFileName = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdLoad = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Station = New System.Windows.Forms.ColumnHeader
        CType(Me.txtStation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTaperIncrement2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.AutoArrange = False
        Me.ListBox1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Station, Me.Width})
        Me.ListBox1.FullRowSelect = True
        Me.ListBox1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListBox1.HideSelection = False
        Me.ListBox1.Location = New System.Drawing.Point(9, 10)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.ListBox1.MultiSelect = False
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(250, 132)
        Me.ListBox1.TabIndex = 0
        Me.ListBox1.UseCompatibleStateImageBehavior = False
        Me.ListBox1.View = System.Windows.Forms.View.Details
        '
        'Width
        '
        Me.Width.Text = "Width"
        Me.Width.Width = 114
        '
        'txtStation
        '
        Me.txtStation.DecimalPlaces = 3
        Me.txtStation.Location = New System.Drawing.Point(9, 171)
        Me.txtStation.Margin = New System.Windows.Forms.Padding(2)
        Me.txtStation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtStation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtStation.Name = "txtStation"
        Me.txtStation.Size = New System.Drawing.Size(64, 20)
        Me.txtStation.TabIndex = 1
        Me.txtStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtStation.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 153)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Station"
        '
        'txtWidth
        '
        Me.txtWidth.DecimalPlaces = 3
        Me.txtWidth.Location = New System.Drawing.Point(78, 171)
        Me.txtWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.txtWidth.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtWidth.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtWidth.TabIndex = 3
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtWidth.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(76, 153)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Width"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(147, 169)
        Me.cmdAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(52, 21)
        Me.cmdAdd.TabIndex = 5
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(206, 169)
        Me.cmdUpdate.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(52, 21)
        Me.cmdUpdate.TabIndex = 6
        Me.cmdUpdate.Text = "Update"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(268, 28)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(52, 21)
        Me.cmdDelete.TabIndex = 7
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(9, 317)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(64, 21)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'txtTaperIncrement2
        '
        Me.txtTaperIncrement2.DecimalPlaces = 3
        Me.txtTaperIncrement2.Location = New System.Drawing.Point(78, 214)
        Me.txtTaperIncrement2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTaperIncrement2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtTaperIncrement2.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtTaperIncrement2.Name = "txtTaperIncrement2"
        Me.txtTaperIncrement2.Size = New System.Drawing.Size(64, 20)
        Me.txtTaperIncrement2.TabIndex = 11
        Me.txtTaperIncrement2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTaperIncrement2.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 209)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 28)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Taper Increment"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 258)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Options File:"
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(7, 275)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(238, 13)
        Me.lblFileName.TabIndex = 14
        Me.lblFileName.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"
        '
        'cmdSave
        '
        Me.cmdSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdSave.Location = New System.Drawing.Point(147, 251)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(52, 21)
        Me.cmdSave.TabIndex = 15
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdLoad.Location = New System.Drawing.Point(206, 251)
        Me.cmdLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(52, 21)
        Me.cmdLoad.TabIndex = 16
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(254, 317)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(64, 21)
        Me.cmdHelp.TabIndex = 17
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(131, 317)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 21)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Station
        '
        Me.Station.Text = "Station"
        Me.Station.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Station.Width = 114
        '
        'frmTaper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 348)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTaperIncrement2)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtStation)
        Me.Controls.Add(Me.ListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmTaper"
        Me.Text = "Taper"
        CType(Me.txtStation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTaperIncrement2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListView
    Friend WithEvents Width As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtStation As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents txtTaperIncrement2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Station As System.Windows.Forms.ColumnHeader
End Class
