<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStationOffset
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbOffsetFromObject = New System.Windows.Forms.RadioButton()
        Me.rbOffsetFromCL = New System.Windows.Forms.RadioButton()
        Me.txtDist = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbPlaceTypeAECCPoint = New System.Windows.Forms.RadioButton()
        Me.rbPlacetypeMtext = New System.Windows.Forms.RadioButton()
        Me.rbPlacetypeSoftdesk = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbPlaceWayParallel = New System.Windows.Forms.RadioButton()
        Me.rbPlaceWayPerp = New System.Windows.Forms.RadioButton()
        Me.chkReadable = New System.Windows.Forms.CheckBox()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkOffset = New System.Windows.Forms.CheckBox()
        Me.chkStation = New System.Windows.Forms.CheckBox()
        Me.chkBlk = New System.Windows.Forms.CheckBox()
        Me.txtOSPref = New System.Windows.Forms.TextBox()
        Me.txtStaPref = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtStaFile = New System.Windows.Forms.TextBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbOffsetFromObject)
        Me.GroupBox1.Controls.Add(Me.rbOffsetFromCL)
        Me.GroupBox1.Controls.Add(Me.txtDist)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 90)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Offset"
        '
        'rbOffsetFromObject
        '
        Me.rbOffsetFromObject.AutoSize = True
        Me.rbOffsetFromObject.Location = New System.Drawing.Point(67, 60)
        Me.rbOffsetFromObject.Name = "rbOffsetFromObject"
        Me.rbOffsetFromObject.Size = New System.Drawing.Size(56, 17)
        Me.rbOffsetFromObject.TabIndex = 7
        Me.rbOffsetFromObject.TabStop = True
        Me.rbOffsetFromObject.Text = "Object"
        Me.rbOffsetFromObject.UseVisualStyleBackColor = True
        '
        'rbOffsetFromCL
        '
        Me.rbOffsetFromCL.AutoSize = True
        Me.rbOffsetFromCL.Location = New System.Drawing.Point(67, 43)
        Me.rbOffsetFromCL.Name = "rbOffsetFromCL"
        Me.rbOffsetFromCL.Size = New System.Drawing.Size(38, 17)
        Me.rbOffsetFromCL.TabIndex = 5
        Me.rbOffsetFromCL.TabStop = True
        Me.rbOffsetFromCL.Text = "CL"
        Me.rbOffsetFromCL.UseVisualStyleBackColor = True
        '
        'txtDist
        '
        Me.txtDist.Location = New System.Drawing.Point(67, 17)
        Me.txtDist.Name = "txtDist"
        Me.txtDist.Size = New System.Drawing.Size(109, 20)
        Me.txtDist.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "from"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Distance"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.chkReadable)
        Me.GroupBox2.Controls.Add(Me.txtHeight)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(219, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 218)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Place"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbPlaceTypeAECCPoint)
        Me.GroupBox5.Controls.Add(Me.rbPlacetypeMtext)
        Me.GroupBox5.Controls.Add(Me.rbPlacetypeSoftdesk)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(178, 79)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        '
        'rbPlaceTypeAECCPoint
        '
        Me.rbPlaceTypeAECCPoint.AutoSize = True
        Me.rbPlaceTypeAECCPoint.Location = New System.Drawing.Point(13, 56)
        Me.rbPlaceTypeAECCPoint.Name = "rbPlaceTypeAECCPoint"
        Me.rbPlaceTypeAECCPoint.Size = New System.Drawing.Size(77, 17)
        Me.rbPlaceTypeAECCPoint.TabIndex = 4
        Me.rbPlaceTypeAECCPoint.TabStop = True
        Me.rbPlaceTypeAECCPoint.Text = "Aecc Point"
        Me.rbPlaceTypeAECCPoint.UseVisualStyleBackColor = True
        '
        'rbPlacetypeMtext
        '
        Me.rbPlacetypeMtext.AutoSize = True
        Me.rbPlacetypeMtext.Location = New System.Drawing.Point(13, 35)
        Me.rbPlacetypeMtext.Name = "rbPlacetypeMtext"
        Me.rbPlacetypeMtext.Size = New System.Drawing.Size(55, 17)
        Me.rbPlacetypeMtext.TabIndex = 3
        Me.rbPlacetypeMtext.TabStop = True
        Me.rbPlacetypeMtext.Text = "MText"
        Me.rbPlacetypeMtext.UseVisualStyleBackColor = True
        '
        'rbPlacetypeSoftdesk
        '
        Me.rbPlacetypeSoftdesk.AutoSize = True
        Me.rbPlacetypeSoftdesk.Location = New System.Drawing.Point(13, 14)
        Me.rbPlacetypeSoftdesk.Name = "rbPlacetypeSoftdesk"
        Me.rbPlacetypeSoftdesk.Size = New System.Drawing.Size(94, 17)
        Me.rbPlacetypeSoftdesk.TabIndex = 2
        Me.rbPlacetypeSoftdesk.TabStop = True
        Me.rbPlacetypeSoftdesk.Text = "Softdesk Point"
        Me.rbPlacetypeSoftdesk.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbPlaceWayParallel)
        Me.GroupBox4.Controls.Add(Me.rbPlaceWayPerp)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(178, 59)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        '
        'rbPlaceWayParallel
        '
        Me.rbPlaceWayParallel.AutoSize = True
        Me.rbPlaceWayParallel.Location = New System.Drawing.Point(13, 34)
        Me.rbPlaceWayParallel.Name = "rbPlaceWayParallel"
        Me.rbPlaceWayParallel.Size = New System.Drawing.Size(59, 17)
        Me.rbPlaceWayParallel.TabIndex = 1
        Me.rbPlaceWayParallel.TabStop = True
        Me.rbPlaceWayParallel.Text = "Parallel"
        Me.rbPlaceWayParallel.UseVisualStyleBackColor = True
        '
        'rbPlaceWayPerp
        '
        Me.rbPlaceWayPerp.AutoSize = True
        Me.rbPlaceWayPerp.Location = New System.Drawing.Point(13, 15)
        Me.rbPlaceWayPerp.Name = "rbPlaceWayPerp"
        Me.rbPlaceWayPerp.Size = New System.Drawing.Size(90, 17)
        Me.rbPlaceWayPerp.TabIndex = 0
        Me.rbPlaceWayPerp.TabStop = True
        Me.rbPlaceWayPerp.Text = "Perpendicular"
        Me.rbPlaceWayPerp.UseVisualStyleBackColor = True
        '
        'chkReadable
        '
        Me.chkReadable.AutoSize = True
        Me.chkReadable.Location = New System.Drawing.Point(25, 153)
        Me.chkReadable.Name = "chkReadable"
        Me.chkReadable.Size = New System.Drawing.Size(96, 17)
        Me.chkReadable.TabIndex = 11
        Me.chkReadable.Text = "Plan Readable"
        Me.chkReadable.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(67, 176)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(123, 20)
        Me.txtHeight.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Text"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkOffset)
        Me.GroupBox3.Controls.Add(Me.chkStation)
        Me.GroupBox3.Controls.Add(Me.chkBlk)
        Me.GroupBox3.Controls.Add(Me.txtOSPref)
        Me.GroupBox3.Controls.Add(Me.txtStaPref)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 101)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 130)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Include"
        '
        'chkOffset
        '
        Me.chkOffset.AutoSize = True
        Me.chkOffset.Location = New System.Drawing.Point(22, 55)
        Me.chkOffset.Name = "chkOffset"
        Me.chkOffset.Size = New System.Drawing.Size(54, 17)
        Me.chkOffset.TabIndex = 10
        Me.chkOffset.Text = "Offset"
        Me.chkOffset.UseVisualStyleBackColor = True
        '
        'chkStation
        '
        Me.chkStation.AutoSize = True
        Me.chkStation.Location = New System.Drawing.Point(22, 36)
        Me.chkStation.Name = "chkStation"
        Me.chkStation.Size = New System.Drawing.Size(59, 17)
        Me.chkStation.TabIndex = 9
        Me.chkStation.Text = "Station"
        Me.chkStation.UseVisualStyleBackColor = True
        '
        'chkBlk
        '
        Me.chkBlk.AutoSize = True
        Me.chkBlk.Location = New System.Drawing.Point(22, 19)
        Me.chkBlk.Name = "chkBlk"
        Me.chkBlk.Size = New System.Drawing.Size(84, 17)
        Me.chkBlk.TabIndex = 8
        Me.chkBlk.Text = "Block Name"
        Me.chkBlk.UseVisualStyleBackColor = True
        '
        'txtOSPref
        '
        Me.txtOSPref.Location = New System.Drawing.Point(67, 102)
        Me.txtOSPref.Name = "txtOSPref"
        Me.txtOSPref.Size = New System.Drawing.Size(100, 20)
        Me.txtOSPref.TabIndex = 7
        '
        'txtStaPref
        '
        Me.txtStaPref.Location = New System.Drawing.Point(67, 76)
        Me.txtStaPref.Name = "txtStaPref"
        Me.txtStaPref.Size = New System.Drawing.Size(100, 20)
        Me.txtStaPref.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Offset"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Station"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 242)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Comments"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 298)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Save Station"
        '
        'txtStaFile
        '
        Me.txtStaFile.Location = New System.Drawing.Point(101, 298)
        Me.txtStaFile.Name = "txtStaFile"
        Me.txtStaFile.Size = New System.Drawing.Size(237, 20)
        Me.txtStaFile.TabIndex = 7
        '
        'txtComment
        '
        Me.txtComment.Enabled = False
        Me.txtComment.Location = New System.Drawing.Point(101, 242)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(288, 39)
        Me.txtComment.TabIndex = 8
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(352, 295)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(56, 22)
        Me.cmdBrowse.TabIndex = 9
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(105, 336)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 30)
        Me.cmdOk.TabIndex = 10
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(186, 336)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 30)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(267, 336)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 30)
        Me.cmdHelp.TabIndex = 12
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmStationOffset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 382)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.txtStaFile)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmStationOffset"
        Me.Text = "Station Offset Blocks Copyright© www.alrotor.com"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDist As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtStaFile As System.Windows.Forms.TextBox
    Friend WithEvents chkReadable As System.Windows.Forms.CheckBox
    Friend WithEvents chkOffset As System.Windows.Forms.CheckBox
    Friend WithEvents chkStation As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlk As System.Windows.Forms.CheckBox
    Friend WithEvents txtOSPref As System.Windows.Forms.TextBox
    Friend WithEvents txtStaPref As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents rbOffsetFromObject As System.Windows.Forms.RadioButton
    Friend WithEvents rbOffsetFromCL As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPlaceTypeAECCPoint As System.Windows.Forms.RadioButton
    Friend WithEvents rbPlacetypeMtext As System.Windows.Forms.RadioButton
    Friend WithEvents rbPlacetypeSoftdesk As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPlaceWayParallel As System.Windows.Forms.RadioButton
    Friend WithEvents rbPlaceWayPerp As System.Windows.Forms.RadioButton
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button

End Class
