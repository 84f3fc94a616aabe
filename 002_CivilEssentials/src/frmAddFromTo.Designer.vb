<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddFromTo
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAttribute = New System.Windows.Forms.TextBox()
        Me.chkUseAttributes = New System.Windows.Forms.CheckBox()
        Me.cmdSrcRemove = New System.Windows.Forms.Button()
        Me.cmdSrcAdd = New System.Windows.Forms.Button()
        Me.lstToSearch = New System.Windows.Forms.ListBox()
        Me.lstSrcColumns = New System.Windows.Forms.ListBox()
        Me.lstSrcTables = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cmdDestRemoveAll = New System.Windows.Forms.Button()
        Me.cmdDestSelectAll = New System.Windows.Forms.Button()
        Me.cmdDestRemove = New System.Windows.Forms.Button()
        Me.cmdDestAdd = New System.Windows.Forms.Button()
        Me.lstDestTablesSelected = New System.Windows.Forms.ListBox()
        Me.lstDestTablesAvail = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(7, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(517, 316)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtAttribute)
        Me.TabPage1.Controls.Add(Me.chkUseAttributes)
        Me.TabPage1.Controls.Add(Me.cmdSrcRemove)
        Me.TabPage1.Controls.Add(Me.cmdSrcAdd)
        Me.TabPage1.Controls.Add(Me.lstToSearch)
        Me.TabPage1.Controls.Add(Me.lstSrcColumns)
        Me.TabPage1.Controls.Add(Me.lstSrcTables)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(509, 290)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Block ID's Source"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(330, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(139, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Tables that will be searched"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(349, 260)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Attribute Name"
        '
        'txtAttribute
        '
        Me.txtAttribute.Location = New System.Drawing.Point(425, 257)
        Me.txtAttribute.Name = "txtAttribute"
        Me.txtAttribute.Size = New System.Drawing.Size(80, 20)
        Me.txtAttribute.TabIndex = 8
        '
        'chkUseAttributes
        '
        Me.chkUseAttributes.AutoSize = True
        Me.chkUseAttributes.Location = New System.Drawing.Point(333, 240)
        Me.chkUseAttributes.Name = "chkUseAttributes"
        Me.chkUseAttributes.Size = New System.Drawing.Size(130, 17)
        Me.chkUseAttributes.TabIndex = 7
        Me.chkUseAttributes.Text = "Also Search Attributes"
        Me.chkUseAttributes.UseVisualStyleBackColor = True
        '
        'cmdSrcRemove
        '
        Me.cmdSrcRemove.Location = New System.Drawing.Point(237, 114)
        Me.cmdSrcRemove.Name = "cmdSrcRemove"
        Me.cmdSrcRemove.Size = New System.Drawing.Size(87, 33)
        Me.cmdSrcRemove.TabIndex = 6
        Me.cmdSrcRemove.Text = "<< Remove"
        Me.cmdSrcRemove.UseVisualStyleBackColor = True
        '
        'cmdSrcAdd
        '
        Me.cmdSrcAdd.Location = New System.Drawing.Point(237, 80)
        Me.cmdSrcAdd.Name = "cmdSrcAdd"
        Me.cmdSrcAdd.Size = New System.Drawing.Size(87, 33)
        Me.cmdSrcAdd.TabIndex = 5
        Me.cmdSrcAdd.Text = "Add >>"
        Me.cmdSrcAdd.UseVisualStyleBackColor = True
        '
        'lstToSearch
        '
        Me.lstToSearch.FormattingEnabled = True
        Me.lstToSearch.Location = New System.Drawing.Point(333, 61)
        Me.lstToSearch.Name = "lstToSearch"
        Me.lstToSearch.Size = New System.Drawing.Size(170, 173)
        Me.lstToSearch.Sorted = True
        Me.lstToSearch.TabIndex = 4
        '
        'lstSrcColumns
        '
        Me.lstSrcColumns.FormattingEnabled = True
        Me.lstSrcColumns.Location = New System.Drawing.Point(123, 61)
        Me.lstSrcColumns.Name = "lstSrcColumns"
        Me.lstSrcColumns.Size = New System.Drawing.Size(108, 173)
        Me.lstSrcColumns.TabIndex = 3
        '
        'lstSrcTables
        '
        Me.lstSrcTables.FormattingEnabled = True
        Me.lstSrcTables.Location = New System.Drawing.Point(9, 61)
        Me.lstSrcTables.Name = "lstSrcTables"
        Me.lstSrcTables.Size = New System.Drawing.Size(108, 173)
        Me.lstSrcTables.Sorted = True
        Me.lstSrcTables.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(220, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Available Tables and Columns in the Drawing"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(398, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please select all the tables and columns that we can look into to fine the Block " & _
            "ID's"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdDestRemoveAll)
        Me.TabPage2.Controls.Add(Me.cmdDestSelectAll)
        Me.TabPage2.Controls.Add(Me.cmdDestRemove)
        Me.TabPage2.Controls.Add(Me.cmdDestAdd)
        Me.TabPage2.Controls.Add(Me.lstDestTablesSelected)
        Me.TabPage2.Controls.Add(Me.lstDestTablesAvail)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(509, 290)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tables to Receive Information"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdDestRemoveAll
        '
        Me.cmdDestRemoveAll.Location = New System.Drawing.Point(167, 184)
        Me.cmdDestRemoveAll.Name = "cmdDestRemoveAll"
        Me.cmdDestRemoveAll.Size = New System.Drawing.Size(125, 33)
        Me.cmdDestRemoveAll.TabIndex = 7
        Me.cmdDestRemoveAll.Text = "<< Remove All <<"
        Me.cmdDestRemoveAll.UseVisualStyleBackColor = True
        '
        'cmdDestSelectAll
        '
        Me.cmdDestSelectAll.Location = New System.Drawing.Point(167, 145)
        Me.cmdDestSelectAll.Name = "cmdDestSelectAll"
        Me.cmdDestSelectAll.Size = New System.Drawing.Size(125, 33)
        Me.cmdDestSelectAll.TabIndex = 6
        Me.cmdDestSelectAll.Text = ">> Select All >>"
        Me.cmdDestSelectAll.UseVisualStyleBackColor = True
        '
        'cmdDestRemove
        '
        Me.cmdDestRemove.Location = New System.Drawing.Point(167, 106)
        Me.cmdDestRemove.Name = "cmdDestRemove"
        Me.cmdDestRemove.Size = New System.Drawing.Size(125, 33)
        Me.cmdDestRemove.TabIndex = 5
        Me.cmdDestRemove.Text = "<< Remove"
        Me.cmdDestRemove.UseVisualStyleBackColor = True
        '
        'cmdDestAdd
        '
        Me.cmdDestAdd.Location = New System.Drawing.Point(167, 67)
        Me.cmdDestAdd.Name = "cmdDestAdd"
        Me.cmdDestAdd.Size = New System.Drawing.Size(125, 33)
        Me.cmdDestAdd.TabIndex = 4
        Me.cmdDestAdd.Text = "Add >>"
        Me.cmdDestAdd.UseVisualStyleBackColor = True
        '
        'lstDestTablesSelected
        '
        Me.lstDestTablesSelected.FormattingEnabled = True
        Me.lstDestTablesSelected.Location = New System.Drawing.Point(310, 28)
        Me.lstDestTablesSelected.Name = "lstDestTablesSelected"
        Me.lstDestTablesSelected.Size = New System.Drawing.Size(135, 238)
        Me.lstDestTablesSelected.TabIndex = 3
        '
        'lstDestTablesAvail
        '
        Me.lstDestTablesAvail.FormattingEnabled = True
        Me.lstDestTablesAvail.Location = New System.Drawing.Point(17, 22)
        Me.lstDestTablesAvail.Name = "lstDestTablesAvail"
        Me.lstDestTablesAvail.Size = New System.Drawing.Size(135, 238)
        Me.lstDestTablesAvail.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(261, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Please Select which tables will recieve the information"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(144, 332)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(71, 34)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(245, 332)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 34)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(344, 332)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(71, 34)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmAddFromTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(541, 383)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmAddFromTo"
        Me.Text = "Select Source and Destination of ID's"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdSrcRemove As System.Windows.Forms.Button
    Friend WithEvents cmdSrcAdd As System.Windows.Forms.Button
    Friend WithEvents lstToSearch As System.Windows.Forms.ListBox
    Friend WithEvents lstSrcColumns As System.Windows.Forms.ListBox
    Friend WithEvents lstSrcTables As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAttribute As System.Windows.Forms.TextBox
    Friend WithEvents chkUseAttributes As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDestRemoveAll As System.Windows.Forms.Button
    Friend WithEvents cmdDestSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdDestRemove As System.Windows.Forms.Button
    Friend WithEvents cmdDestAdd As System.Windows.Forms.Button
    Friend WithEvents lstDestTablesSelected As System.Windows.Forms.ListBox
    Friend WithEvents lstDestTablesAvail As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
