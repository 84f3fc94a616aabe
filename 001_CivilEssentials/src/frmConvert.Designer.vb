<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConvert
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
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.txtDirectory = New System.Windows.Forms.TextBox()
        Me.chkAutomaticallyImport = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtAppendLabelLayer = New System.Windows.Forms.TextBox()
        Me.txtPrefixLabelLayer = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtAppendMarkerWithSymbol = New System.Windows.Forms.TextBox()
        Me.txtPrefixMarkerWithSymbol = New System.Windows.Forms.TextBox()
        Me.txtAppendMarkerNoSymbol = New System.Windows.Forms.TextBox()
        Me.txtPrefixMarkerNoSymbol = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboPointLabelStyle = New System.Windows.Forms.ComboBox()
        Me.cmdBrowseDB = New System.Windows.Forms.Button()
        Me.cmdBrowseBlock = New System.Windows.Forms.Button()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtMessages = New System.Windows.Forms.TextBox()
        Me.rbByLayer = New System.Windows.Forms.RadioButton()
        Me.rbByBlock = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.lblDBName = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(36, 91)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(329, 20)
        Me.txtDatabase.TabIndex = 0
        '
        'txtDirectory
        '
        Me.txtDirectory.Location = New System.Drawing.Point(36, 151)
        Me.txtDirectory.Name = "txtDirectory"
        Me.txtDirectory.Size = New System.Drawing.Size(329, 20)
        Me.txtDirectory.TabIndex = 3
        '
        'chkAutomaticallyImport
        '
        Me.chkAutomaticallyImport.AutoSize = True
        Me.chkAutomaticallyImport.Location = New System.Drawing.Point(36, 177)
        Me.chkAutomaticallyImport.Name = "chkAutomaticallyImport"
        Me.chkAutomaticallyImport.Size = New System.Drawing.Size(266, 17)
        Me.chkAutomaticallyImport.TabIndex = 5
        Me.chkAutomaticallyImport.Text = "Automatically import all Style Blocks in this directory"
        Me.chkAutomaticallyImport.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.txtAppendLabelLayer)
        Me.GroupBox1.Controls.Add(Me.txtPrefixLabelLayer)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(36, 248)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(366, 86)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Point Label Layer"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(26, 49)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(44, 13)
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "Append"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(26, 27)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(35, 13)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "Preifix"
        '
        'txtAppendLabelLayer
        '
        Me.txtAppendLabelLayer.Location = New System.Drawing.Point(87, 46)
        Me.txtAppendLabelLayer.Name = "txtAppendLabelLayer"
        Me.txtAppendLabelLayer.Size = New System.Drawing.Size(242, 20)
        Me.txtAppendLabelLayer.TabIndex = 1
        '
        'txtPrefixLabelLayer
        '
        Me.txtPrefixLabelLayer.Location = New System.Drawing.Point(87, 24)
        Me.txtPrefixLabelLayer.Name = "txtPrefixLabelLayer"
        Me.txtPrefixLabelLayer.Size = New System.Drawing.Size(242, 20)
        Me.txtPrefixLabelLayer.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtAppendMarkerWithSymbol)
        Me.GroupBox2.Controls.Add(Me.txtPrefixMarkerWithSymbol)
        Me.GroupBox2.Controls.Add(Me.txtAppendMarkerNoSymbol)
        Me.GroupBox2.Controls.Add(Me.txtPrefixMarkerNoSymbol)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(36, 340)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(366, 188)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Marker Layer"
        '
        'txtAppendMarkerWithSymbol
        '
        Me.txtAppendMarkerWithSymbol.Location = New System.Drawing.Point(87, 159)
        Me.txtAppendMarkerWithSymbol.Name = "txtAppendMarkerWithSymbol"
        Me.txtAppendMarkerWithSymbol.Size = New System.Drawing.Size(242, 20)
        Me.txtAppendMarkerWithSymbol.TabIndex = 3
        '
        'txtPrefixMarkerWithSymbol
        '
        Me.txtPrefixMarkerWithSymbol.Location = New System.Drawing.Point(87, 133)
        Me.txtPrefixMarkerWithSymbol.Name = "txtPrefixMarkerWithSymbol"
        Me.txtPrefixMarkerWithSymbol.Size = New System.Drawing.Size(242, 20)
        Me.txtPrefixMarkerWithSymbol.TabIndex = 2
        '
        'txtAppendMarkerNoSymbol
        '
        Me.txtAppendMarkerNoSymbol.Location = New System.Drawing.Point(87, 94)
        Me.txtAppendMarkerNoSymbol.Name = "txtAppendMarkerNoSymbol"
        Me.txtAppendMarkerNoSymbol.Size = New System.Drawing.Size(242, 20)
        Me.txtAppendMarkerNoSymbol.TabIndex = 1
        '
        'txtPrefixMarkerNoSymbol
        '
        Me.txtPrefixMarkerNoSymbol.Location = New System.Drawing.Point(87, 70)
        Me.txtPrefixMarkerNoSymbol.Name = "txtPrefixMarkerNoSymbol"
        Me.txtPrefixMarkerNoSymbol.Size = New System.Drawing.Size(242, 20)
        Me.txtPrefixMarkerNoSymbol.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label16.Location = New System.Drawing.Point(12, 117)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(286, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "If a LandDesktop Symbol exists, then this is used"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label15.Location = New System.Drawing.Point(12, 54)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(294, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "If there is No LandDesktop Symbol the this is used"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(26, 162)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Append"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(26, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Preifix"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(26, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Append"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Preifix"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(348, 39)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "For each Description Key that is converted, the prefix/suffix that is used will d" & _
    "epend upon whether or not that Description Key has a symbol"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(33, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(214, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Landdesktop Description Key Set Database"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(33, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(174, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Directory that contains Style Blocks"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(48, 536)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Color and Line Type"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 632)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Messages"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label10.Location = New System.Drawing.Point(3, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 19)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "1."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label11.Location = New System.Drawing.Point(3, 137)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 19)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "2."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label12.Location = New System.Drawing.Point(3, 209)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 19)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "3."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label13.Location = New System.Drawing.Point(3, 248)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(24, 19)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "4."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label14.Location = New System.Drawing.Point(3, 575)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 19)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "5."
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(117, 575)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(285, 28)
        Me.ProgressBar1.TabIndex = 12
        '
        'lblProgress
        '
        Me.lblProgress.Location = New System.Drawing.Point(120, 606)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(269, 20)
        Me.lblProgress.TabIndex = 15
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(33, 214)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(86, 13)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Point Label Style"
        '
        'cboPointLabelStyle
        '
        Me.cboPointLabelStyle.FormattingEnabled = True
        Me.cboPointLabelStyle.Location = New System.Drawing.Point(123, 209)
        Me.cboPointLabelStyle.Name = "cboPointLabelStyle"
        Me.cboPointLabelStyle.Size = New System.Drawing.Size(242, 21)
        Me.cboPointLabelStyle.TabIndex = 6
        '
        'cmdBrowseDB
        '
        Me.cmdBrowseDB.Location = New System.Drawing.Point(371, 91)
        Me.cmdBrowseDB.Name = "cmdBrowseDB"
        Me.cmdBrowseDB.Size = New System.Drawing.Size(31, 20)
        Me.cmdBrowseDB.TabIndex = 2
        Me.cmdBrowseDB.Text = "..."
        Me.cmdBrowseDB.UseVisualStyleBackColor = True
        '
        'cmdBrowseBlock
        '
        Me.cmdBrowseBlock.Location = New System.Drawing.Point(371, 151)
        Me.cmdBrowseBlock.Name = "cmdBrowseBlock"
        Me.cmdBrowseBlock.Size = New System.Drawing.Size(31, 20)
        Me.cmdBrowseBlock.TabIndex = 4
        Me.cmdBrowseBlock.Text = "..."
        Me.cmdBrowseBlock.UseVisualStyleBackColor = True
        '
        'cmdConvert
        '
        Me.cmdConvert.Location = New System.Drawing.Point(36, 575)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(75, 28)
        Me.cmdConvert.TabIndex = 11
        Me.cmdConvert.Text = "Convert"
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(158, 775)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(103, 28)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtMessages
        '
        Me.txtMessages.Location = New System.Drawing.Point(65, 632)
        Me.txtMessages.Multiline = True
        Me.txtMessages.Name = "txtMessages"
        Me.txtMessages.ReadOnly = True
        Me.txtMessages.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMessages.Size = New System.Drawing.Size(337, 137)
        Me.txtMessages.TabIndex = 13
        '
        'rbByLayer
        '
        Me.rbByLayer.AutoSize = True
        Me.rbByLayer.Checked = True
        Me.rbByLayer.Location = New System.Drawing.Point(171, 532)
        Me.rbByLayer.Name = "rbByLayer"
        Me.rbByLayer.Size = New System.Drawing.Size(66, 17)
        Me.rbByLayer.TabIndex = 9
        Me.rbByLayer.TabStop = True
        Me.rbByLayer.Text = "By Layer"
        Me.rbByLayer.UseVisualStyleBackColor = True
        '
        'rbByBlock
        '
        Me.rbByBlock.AutoSize = True
        Me.rbByBlock.Location = New System.Drawing.Point(171, 552)
        Me.rbByBlock.Name = "rbByBlock"
        Me.rbByBlock.Size = New System.Drawing.Size(67, 17)
        Me.rbByBlock.TabIndex = 10
        Me.rbByBlock.Text = "By Block"
        Me.rbByBlock.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(33, 26)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(312, 13)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "Select where the current LDD Description Keys will be read from:"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Directly from an Land Desktop database", "From an Intermediate file created with the  ""Civil 3d Convert Preprocessor"" Tool"})
        Me.ComboBox1.Location = New System.Drawing.Point(36, 47)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(366, 21)
        Me.ComboBox1.TabIndex = 18
        '
        'lblDBName
        '
        Me.lblDBName.AutoSize = True
        Me.lblDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBName.Location = New System.Drawing.Point(33, 74)
        Me.lblDBName.Name = "lblDBName"
        Me.lblDBName.Size = New System.Drawing.Size(277, 13)
        Me.lblDBName.TabIndex = 19
        Me.lblDBName.Text = "Select the LDD Description Key Database File (MDB File)"
        '
        'frmConvert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(437, 814)
        Me.Controls.Add(Me.lblDBName)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.rbByBlock)
        Me.Controls.Add(Me.txtDirectory)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.rbByLayer)
        Me.Controls.Add(Me.txtMessages)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdConvert)
        Me.Controls.Add(Me.cmdBrowseBlock)
        Me.Controls.Add(Me.cmdBrowseDB)
        Me.Controls.Add(Me.cboPointLabelStyle)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkAutomaticallyImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmConvert"
        Me.Text = "Civil 3d Description Key Set Creator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtDirectory As System.Windows.Forms.TextBox
    Friend WithEvents chkAutomaticallyImport As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAppendLabelLayer As System.Windows.Forms.TextBox
    Friend WithEvents txtPrefixLabelLayer As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cboPointLabelStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmdBrowseDB As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseBlock As System.Windows.Forms.Button
    Friend WithEvents cmdConvert As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtMessages As System.Windows.Forms.TextBox
    Friend WithEvents rbByLayer As System.Windows.Forms.RadioButton
    Friend WithEvents rbByBlock As System.Windows.Forms.RadioButton
    Friend WithEvents txtPrefixMarkerWithSymbol As System.Windows.Forms.TextBox
    Friend WithEvents txtAppendMarkerNoSymbol As System.Windows.Forms.TextBox
    Friend WithEvents txtPrefixMarkerNoSymbol As System.Windows.Forms.TextBox
    Friend WithEvents txtAppendMarkerWithSymbol As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblDBName As Label
End Class
