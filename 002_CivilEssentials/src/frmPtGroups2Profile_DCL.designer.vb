<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPtGroups2Profile_DCL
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
        Me.LstBoxPointGroups = New System.Windows.Forms.ListBox()
        Me.grBoxProfilelabels = New System.Windows.Forms.GroupBox()
        Me.chb_point_number_option = New System.Windows.Forms.CheckBox()
        Me.chb_general_note_option = New System.Windows.Forms.CheckBox()
        Me.btnGetDwgFile = New System.Windows.Forms.Button()
        Me.chb_lt_rt_option = New System.Windows.Forms.CheckBox()
        Me.chb_on_point_option = New System.Windows.Forms.CheckBox()
        Me.chb_offset_option = New System.Windows.Forms.CheckBox()
        Me.chb_descriptor_option = New System.Windows.Forms.CheckBox()
        Me.chb_elevation_option = New System.Windows.Forms.CheckBox()
        Me.chb_station_option = New System.Windows.Forms.CheckBox()
        Me.tb_block = New System.Windows.Forms.TextBox()
        Me.tb_block_scale = New System.Windows.Forms.TextBox()
        Me.tb_offset_suffix = New System.Windows.Forms.TextBox()
        Me.tb_text_height = New System.Windows.Forms.TextBox()
        Me.tb_profile_vert_ex = New System.Windows.Forms.TextBox()
        Me.lblBlock = New System.Windows.Forms.Label()
        Me.lblBlockScale = New System.Windows.Forms.Label()
        Me.lblOffsetSuffix = New System.Windows.Forms.Label()
        Me.lblTextHeight = New System.Windows.Forms.Label()
        Me.lblProfileVertEx = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grBoxProfilelabels.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstBoxPointGroups
        '
        Me.LstBoxPointGroups.FormattingEnabled = True
        Me.LstBoxPointGroups.Location = New System.Drawing.Point(9, 10)
        Me.LstBoxPointGroups.Name = "LstBoxPointGroups"
        Me.LstBoxPointGroups.ScrollAlwaysVisible = True
        Me.LstBoxPointGroups.Size = New System.Drawing.Size(323, 69)
        Me.LstBoxPointGroups.TabIndex = 0
        '
        'grBoxProfilelabels
        '
        Me.grBoxProfilelabels.Controls.Add(Me.chb_point_number_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_general_note_option)
        Me.grBoxProfilelabels.Controls.Add(Me.btnGetDwgFile)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_lt_rt_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_on_point_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_offset_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_descriptor_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_elevation_option)
        Me.grBoxProfilelabels.Controls.Add(Me.chb_station_option)
        Me.grBoxProfilelabels.Controls.Add(Me.tb_block)
        Me.grBoxProfilelabels.Controls.Add(Me.tb_block_scale)
        Me.grBoxProfilelabels.Controls.Add(Me.tb_offset_suffix)
        Me.grBoxProfilelabels.Controls.Add(Me.tb_text_height)
        Me.grBoxProfilelabels.Controls.Add(Me.tb_profile_vert_ex)
        Me.grBoxProfilelabels.Controls.Add(Me.lblBlock)
        Me.grBoxProfilelabels.Controls.Add(Me.lblBlockScale)
        Me.grBoxProfilelabels.Controls.Add(Me.lblOffsetSuffix)
        Me.grBoxProfilelabels.Controls.Add(Me.lblTextHeight)
        Me.grBoxProfilelabels.Controls.Add(Me.lblProfileVertEx)
        Me.grBoxProfilelabels.Location = New System.Drawing.Point(9, 85)
        Me.grBoxProfilelabels.Name = "grBoxProfilelabels"
        Me.grBoxProfilelabels.Size = New System.Drawing.Size(323, 231)
        Me.grBoxProfilelabels.TabIndex = 1
        Me.grBoxProfilelabels.TabStop = False
        Me.grBoxProfilelabels.Text = "Profile Labels"
        '
        'chb_point_number_option
        '
        Me.chb_point_number_option.AutoSize = True
        Me.chb_point_number_option.Location = New System.Drawing.Point(225, 88)
        Me.chb_point_number_option.Name = "chb_point_number_option"
        Me.chb_point_number_option.Size = New System.Drawing.Size(90, 17)
        Me.chb_point_number_option.TabIndex = 8
        Me.chb_point_number_option.Text = "Point Number"
        Me.chb_point_number_option.UseVisualStyleBackColor = True
        '
        'chb_general_note_option
        '
        Me.chb_general_note_option.AutoSize = True
        Me.chb_general_note_option.Location = New System.Drawing.Point(9, 206)
        Me.chb_general_note_option.Name = "chb_general_note_option"
        Me.chb_general_note_option.Size = New System.Drawing.Size(140, 17)
        Me.chb_general_note_option.TabIndex = 13
        Me.chb_general_note_option.Text = "Use General Note Label"
        Me.chb_general_note_option.UseVisualStyleBackColor = True
        '
        'btnGetDwgFile
        '
        Me.btnGetDwgFile.Location = New System.Drawing.Point(225, 180)
        Me.btnGetDwgFile.Name = "btnGetDwgFile"
        Me.btnGetDwgFile.Size = New System.Drawing.Size(74, 21)
        Me.btnGetDwgFile.TabIndex = 12
        Me.btnGetDwgFile.Text = "File"
        Me.btnGetDwgFile.UseVisualStyleBackColor = True
        '
        'chb_lt_rt_option
        '
        Me.chb_lt_rt_option.AutoSize = True
        Me.chb_lt_rt_option.Location = New System.Drawing.Point(225, 157)
        Me.chb_lt_rt_option.Name = "chb_lt_rt_option"
        Me.chb_lt_rt_option.Size = New System.Drawing.Size(59, 17)
        Me.chb_lt_rt_option.TabIndex = 11
        Me.chb_lt_rt_option.Text = "LT/RT"
        Me.chb_lt_rt_option.UseVisualStyleBackColor = True
        '
        'chb_on_point_option
        '
        Me.chb_on_point_option.AutoSize = True
        Me.chb_on_point_option.Location = New System.Drawing.Point(225, 134)
        Me.chb_on_point_option.Name = "chb_on_point_option"
        Me.chb_on_point_option.Size = New System.Drawing.Size(67, 17)
        Me.chb_on_point_option.TabIndex = 10
        Me.chb_on_point_option.Text = "On Point"
        Me.chb_on_point_option.UseVisualStyleBackColor = True
        '
        'chb_offset_option
        '
        Me.chb_offset_option.AutoSize = True
        Me.chb_offset_option.Location = New System.Drawing.Point(225, 111)
        Me.chb_offset_option.Name = "chb_offset_option"
        Me.chb_offset_option.Size = New System.Drawing.Size(54, 17)
        Me.chb_offset_option.TabIndex = 9
        Me.chb_offset_option.Text = "Offset"
        Me.chb_offset_option.UseVisualStyleBackColor = True
        '
        'chb_descriptor_option
        '
        Me.chb_descriptor_option.AutoSize = True
        Me.chb_descriptor_option.Location = New System.Drawing.Point(225, 65)
        Me.chb_descriptor_option.Name = "chb_descriptor_option"
        Me.chb_descriptor_option.Size = New System.Drawing.Size(74, 17)
        Me.chb_descriptor_option.TabIndex = 7
        Me.chb_descriptor_option.Text = "Descriptor"
        Me.chb_descriptor_option.UseVisualStyleBackColor = True
        '
        'chb_elevation_option
        '
        Me.chb_elevation_option.AutoSize = True
        Me.chb_elevation_option.Location = New System.Drawing.Point(225, 42)
        Me.chb_elevation_option.Name = "chb_elevation_option"
        Me.chb_elevation_option.Size = New System.Drawing.Size(70, 17)
        Me.chb_elevation_option.TabIndex = 6
        Me.chb_elevation_option.Text = "Elevation"
        Me.chb_elevation_option.UseVisualStyleBackColor = True
        '
        'chb_station_option
        '
        Me.chb_station_option.AutoSize = True
        Me.chb_station_option.Location = New System.Drawing.Point(225, 19)
        Me.chb_station_option.Name = "chb_station_option"
        Me.chb_station_option.Size = New System.Drawing.Size(59, 17)
        Me.chb_station_option.TabIndex = 5
        Me.chb_station_option.Text = "Station"
        Me.chb_station_option.UseVisualStyleBackColor = True
        '
        'tb_block
        '
        Me.tb_block.Location = New System.Drawing.Point(83, 180)
        Me.tb_block.Name = "tb_block"
        Me.tb_block.Size = New System.Drawing.Size(125, 20)
        Me.tb_block.TabIndex = 4
        Me.tb_block.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tb_block_scale
        '
        Me.tb_block_scale.Location = New System.Drawing.Point(83, 140)
        Me.tb_block_scale.Name = "tb_block_scale"
        Me.tb_block_scale.Size = New System.Drawing.Size(125, 20)
        Me.tb_block_scale.TabIndex = 3
        Me.tb_block_scale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tb_offset_suffix
        '
        Me.tb_offset_suffix.Location = New System.Drawing.Point(83, 100)
        Me.tb_offset_suffix.Name = "tb_offset_suffix"
        Me.tb_offset_suffix.Size = New System.Drawing.Size(125, 20)
        Me.tb_offset_suffix.TabIndex = 2
        Me.tb_offset_suffix.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tb_text_height
        '
        Me.tb_text_height.Location = New System.Drawing.Point(83, 60)
        Me.tb_text_height.Name = "tb_text_height"
        Me.tb_text_height.Size = New System.Drawing.Size(125, 20)
        Me.tb_text_height.TabIndex = 1
        Me.tb_text_height.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tb_profile_vert_ex
        '
        Me.tb_profile_vert_ex.Location = New System.Drawing.Point(83, 20)
        Me.tb_profile_vert_ex.Name = "tb_profile_vert_ex"
        Me.tb_profile_vert_ex.Size = New System.Drawing.Size(125, 20)
        Me.tb_profile_vert_ex.TabIndex = 0
        Me.tb_profile_vert_ex.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBlock
        '
        Me.lblBlock.AutoSize = True
        Me.lblBlock.Location = New System.Drawing.Point(6, 183)
        Me.lblBlock.Name = "lblBlock"
        Me.lblBlock.Size = New System.Drawing.Size(34, 13)
        Me.lblBlock.TabIndex = 24
        Me.lblBlock.Text = "Block"
        '
        'lblBlockScale
        '
        Me.lblBlockScale.AutoSize = True
        Me.lblBlockScale.Location = New System.Drawing.Point(6, 143)
        Me.lblBlockScale.Name = "lblBlockScale"
        Me.lblBlockScale.Size = New System.Drawing.Size(64, 13)
        Me.lblBlockScale.TabIndex = 24
        Me.lblBlockScale.Text = "Block Scale"
        '
        'lblOffsetSuffix
        '
        Me.lblOffsetSuffix.AutoSize = True
        Me.lblOffsetSuffix.Location = New System.Drawing.Point(6, 103)
        Me.lblOffsetSuffix.Name = "lblOffsetSuffix"
        Me.lblOffsetSuffix.Size = New System.Drawing.Size(64, 13)
        Me.lblOffsetSuffix.TabIndex = 23
        Me.lblOffsetSuffix.Text = "Offset Suffix"
        '
        'lblTextHeight
        '
        Me.lblTextHeight.AutoSize = True
        Me.lblTextHeight.Location = New System.Drawing.Point(6, 63)
        Me.lblTextHeight.Name = "lblTextHeight"
        Me.lblTextHeight.Size = New System.Drawing.Size(62, 13)
        Me.lblTextHeight.TabIndex = 22
        Me.lblTextHeight.Text = "Text Height"
        '
        'lblProfileVertEx
        '
        Me.lblProfileVertEx.AutoSize = True
        Me.lblProfileVertEx.Location = New System.Drawing.Point(6, 23)
        Me.lblProfileVertEx.Name = "lblProfileVertEx"
        Me.lblProfileVertEx.Size = New System.Drawing.Size(73, 13)
        Me.lblProfileVertEx.TabIndex = 21
        Me.lblProfileVertEx.Text = "Profile Vert Ex"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(7, 322)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(177, 322)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(262, 322)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(70, 23)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmPtGroups2Profile_DCL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 353)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grBoxProfilelabels)
        Me.Controls.Add(Me.LstBoxPointGroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPtGroups2Profile_DCL"
        Me.ShowIcon = False
        Me.Text = "Point Groups To Profile"
        Me.grBoxProfilelabels.ResumeLayout(False)
        Me.grBoxProfilelabels.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstBoxPointGroups As System.Windows.Forms.ListBox
    Friend WithEvents grBoxProfilelabels As System.Windows.Forms.GroupBox
    Friend WithEvents lblProfileVertEx As System.Windows.Forms.Label
    Friend WithEvents lblOffsetSuffix As System.Windows.Forms.Label
    Friend WithEvents lblTextHeight As System.Windows.Forms.Label
    Friend WithEvents lblBlockScale As System.Windows.Forms.Label
    Friend WithEvents lblBlock As System.Windows.Forms.Label
    Friend WithEvents chb_elevation_option As System.Windows.Forms.CheckBox
    Friend WithEvents chb_station_option As System.Windows.Forms.CheckBox
    Friend WithEvents tb_block As System.Windows.Forms.TextBox
    Friend WithEvents tb_block_scale As System.Windows.Forms.TextBox
    Friend WithEvents tb_offset_suffix As System.Windows.Forms.TextBox
    Friend WithEvents tb_text_height As System.Windows.Forms.TextBox
    Friend WithEvents tb_profile_vert_ex As System.Windows.Forms.TextBox
    Friend WithEvents chb_offset_option As System.Windows.Forms.CheckBox
    Friend WithEvents chb_descriptor_option As System.Windows.Forms.CheckBox
    Friend WithEvents chb_lt_rt_option As System.Windows.Forms.CheckBox
    Friend WithEvents chb_on_point_option As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetDwgFile As System.Windows.Forms.Button
    Friend WithEvents chb_general_note_option As System.Windows.Forms.CheckBox
    Friend WithEvents chb_point_number_option As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
