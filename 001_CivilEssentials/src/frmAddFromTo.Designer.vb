<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAddFromTo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        Label5 = New Label()
        Label3 = New Label()
        txtAttribute = New TextBox()
        chkUseAttributes = New CheckBox()
        cmdSrcRemove = New Button()
        cmdSrcAdd = New Button()
        lstToSearch = New ListBox()
        lstSrcColumns = New ListBox()
        lstSrcTables = New ListBox()
        Label2 = New Label()
        Label1 = New Label()
        TabPage2 = New TabPage()
        cmdDestRemoveAll = New Button()
        cmdDestSelectAll = New Button()
        cmdDestRemove = New Button()
        cmdDestAdd = New Button()
        lstDestTablesSelected = New ListBox()
        lstDestTablesAvail = New ListBox()
        Label4 = New Label()
        cmdOK = New Button()
        cmdCancel = New Button()
        cmdHelp = New Button()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        TabPage2.SuspendLayout()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(7, 6)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(517, 316)
        TabControl1.TabIndex = 0
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(Label5)
        TabPage1.Controls.Add(Label3)
        TabPage1.Controls.Add(txtAttribute)
        TabPage1.Controls.Add(chkUseAttributes)
        TabPage1.Controls.Add(cmdSrcRemove)
        TabPage1.Controls.Add(cmdSrcAdd)
        TabPage1.Controls.Add(lstToSearch)
        TabPage1.Controls.Add(lstSrcColumns)
        TabPage1.Controls.Add(lstSrcTables)
        TabPage1.Controls.Add(Label2)
        TabPage1.Controls.Add(Label1)
        TabPage1.Location = New Point(4, 22)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(509, 290)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Block ID's Source"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(330, 43)
        Label5.Name = "Label5"
        Label5.Size = New Size(139, 13)
        Label5.TabIndex = 10
        Label5.Text = "Tables that will be searched"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(349, 260)
        Label3.Name = "Label3"
        Label3.Size = New Size(77, 13)
        Label3.TabIndex = 9
        Label3.Text = "Attribute Name"
        ' 
        ' txtAttribute
        ' 
        txtAttribute.Location = New Point(425, 257)
        txtAttribute.Name = "txtAttribute"
        txtAttribute.Size = New Size(80, 20)
        txtAttribute.TabIndex = 8
        ' 
        ' chkUseAttributes
        ' 
        chkUseAttributes.AutoSize = True
        chkUseAttributes.Location = New Point(333, 240)
        chkUseAttributes.Name = "chkUseAttributes"
        chkUseAttributes.Size = New Size(130, 17)
        chkUseAttributes.TabIndex = 7
        chkUseAttributes.Text = "Also Search Attributes"
        chkUseAttributes.UseVisualStyleBackColor = True
        ' 
        ' cmdSrcRemove
        ' 
        cmdSrcRemove.Location = New Point(237, 114)
        cmdSrcRemove.Name = "cmdSrcRemove"
        cmdSrcRemove.Size = New Size(87, 33)
        cmdSrcRemove.TabIndex = 6
        cmdSrcRemove.Text = "<< Remove"
        cmdSrcRemove.UseVisualStyleBackColor = True
        ' 
        ' cmdSrcAdd
        ' 
        cmdSrcAdd.Location = New Point(237, 80)
        cmdSrcAdd.Name = "cmdSrcAdd"
        cmdSrcAdd.Size = New Size(87, 33)
        cmdSrcAdd.TabIndex = 5
        cmdSrcAdd.Text = "Add >>"
        cmdSrcAdd.UseVisualStyleBackColor = True
        ' 
        ' lstToSearch
        ' 
        lstToSearch.FormattingEnabled = True
        lstToSearch.Location = New Point(333, 61)
        lstToSearch.Name = "lstToSearch"
        lstToSearch.Size = New Size(170, 173)
        lstToSearch.Sorted = True
        lstToSearch.TabIndex = 4
        ' 
        ' lstSrcColumns
        ' 
        lstSrcColumns.FormattingEnabled = True
        lstSrcColumns.Location = New Point(123, 61)
        lstSrcColumns.Name = "lstSrcColumns"
        lstSrcColumns.Size = New Size(108, 173)
        lstSrcColumns.TabIndex = 3
        ' 
        ' lstSrcTables
        ' 
        lstSrcTables.FormattingEnabled = True
        lstSrcTables.Location = New Point(9, 61)
        lstSrcTables.Name = "lstSrcTables"
        lstSrcTables.Size = New Size(108, 173)
        lstSrcTables.Sorted = True
        lstSrcTables.TabIndex = 2
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(6, 43)
        Label2.Name = "Label2"
        Label2.Size = New Size(220, 13)
        Label2.TabIndex = 1
        Label2.Text = "Available Tables and Columns in the Drawing"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(7, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(398, 13)
        Label1.TabIndex = 0
        Label1.Text = "Please select all the tables and columns that we can look into to fine the Block ID's"
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(cmdDestRemoveAll)
        TabPage2.Controls.Add(cmdDestSelectAll)
        TabPage2.Controls.Add(cmdDestRemove)
        TabPage2.Controls.Add(cmdDestAdd)
        TabPage2.Controls.Add(lstDestTablesSelected)
        TabPage2.Controls.Add(lstDestTablesAvail)
        TabPage2.Controls.Add(Label4)
        TabPage2.Location = New Point(4, 22)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(509, 290)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Tables to Receive Information"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' cmdDestRemoveAll
        ' 
        cmdDestRemoveAll.Location = New Point(167, 184)
        cmdDestRemoveAll.Name = "cmdDestRemoveAll"
        cmdDestRemoveAll.Size = New Size(125, 33)
        cmdDestRemoveAll.TabIndex = 7
        cmdDestRemoveAll.Text = "<< Remove All <<"
        cmdDestRemoveAll.UseVisualStyleBackColor = True
        ' 
        ' cmdDestSelectAll
        ' 
        cmdDestSelectAll.Location = New Point(167, 145)
        cmdDestSelectAll.Name = "cmdDestSelectAll"
        cmdDestSelectAll.Size = New Size(125, 33)
        cmdDestSelectAll.TabIndex = 6
        cmdDestSelectAll.Text = ">> Select All >>"
        cmdDestSelectAll.UseVisualStyleBackColor = True
        ' 
        ' cmdDestRemove
        ' 
        cmdDestRemove.Location = New Point(167, 106)
        cmdDestRemove.Name = "cmdDestRemove"
        cmdDestRemove.Size = New Size(125, 33)
        cmdDestRemove.TabIndex = 5
        cmdDestRemove.Text = "<< Remove"
        cmdDestRemove.UseVisualStyleBackColor = True
        ' 
        ' cmdDestAdd
        ' 
        cmdDestAdd.Location = New Point(167, 67)
        cmdDestAdd.Name = "cmdDestAdd"
        cmdDestAdd.Size = New Size(125, 33)
        cmdDestAdd.TabIndex = 4
        cmdDestAdd.Text = "Add >>"
        cmdDestAdd.UseVisualStyleBackColor = True
        ' 
        ' lstDestTablesSelected
        ' 
        lstDestTablesSelected.FormattingEnabled = True
        lstDestTablesSelected.Location = New Point(310, 28)
        lstDestTablesSelected.Name = "lstDestTablesSelected"
        lstDestTablesSelected.Size = New Size(135, 238)
        lstDestTablesSelected.TabIndex = 3
        ' 
        ' lstDestTablesAvail
        ' 
        lstDestTablesAvail.FormattingEnabled = True
        lstDestTablesAvail.Location = New Point(17, 22)
        lstDestTablesAvail.Name = "lstDestTablesAvail"
        lstDestTablesAvail.Size = New Size(135, 238)
        lstDestTablesAvail.TabIndex = 2
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(17, 3)
        Label4.Name = "Label4"
        Label4.Size = New Size(261, 13)
        Label4.TabIndex = 1
        Label4.Text = "Please Select which tables will recieve the information"
        ' 
        ' cmdOK
        ' 
        cmdOK.Location = New Point(144, 332)
        cmdOK.Name = "cmdOK"
        cmdOK.Size = New Size(71, 34)
        cmdOK.TabIndex = 1
        cmdOK.Text = "Ok"
        cmdOK.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Location = New Point(245, 332)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(71, 34)
        cmdCancel.TabIndex = 2
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp
        ' 
        cmdHelp.Location = New Point(344, 332)
        cmdHelp.Name = "cmdHelp"
        cmdHelp.Size = New Size(71, 34)
        cmdHelp.TabIndex = 3
        cmdHelp.Text = "Help"
        cmdHelp.UseVisualStyleBackColor = True
        ' 
        ' frmAddFromTo
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(541, 383)
        Controls.Add(cmdHelp)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOK)
        Controls.Add(TabControl1)
        Name = "frmAddFromTo"
        Text = "Select Source and Destination of ID's"
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabPage2.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents cmdSrcRemove As Button
    Friend WithEvents cmdSrcAdd As Button
    Friend WithEvents lstToSearch As ListBox
    Friend WithEvents lstSrcColumns As ListBox
    Friend WithEvents lstSrcTables As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label3 As Label
    Friend WithEvents txtAttribute As TextBox
    Friend WithEvents chkUseAttributes As CheckBox
    Friend WithEvents cmdDestRemoveAll As Button
    Friend WithEvents cmdDestSelectAll As Button
    Friend WithEvents cmdDestRemove As Button
    Friend WithEvents cmdDestAdd As Button
    Friend WithEvents lstDestTablesSelected As ListBox
    Friend WithEvents lstDestTablesAvail As ListBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents Label5 As Label
End Class
