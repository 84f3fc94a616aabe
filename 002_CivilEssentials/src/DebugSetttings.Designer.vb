<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DebugSetttings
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
        Me.chkB_toFile = New System.Windows.Forms.CheckBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtB_PathAndFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkB_AppendToFile = New System.Windows.Forms.CheckBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.grB_SaveToFile = New System.Windows.Forms.GroupBox()
        Me.chkB_Immediate = New System.Windows.Forms.CheckBox()
        Me.chkB_CommndLine = New System.Windows.Forms.CheckBox()
        Me.cmbB_DebugLevel = New System.Windows.Forms.ComboBox()
        Me.lblDebugLevel = New System.Windows.Forms.Label()
        Me.grB_SaveToFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkB_toFile
        '
        Me.chkB_toFile.AutoSize = True
        Me.chkB_toFile.Location = New System.Drawing.Point(6, 15)
        Me.chkB_toFile.Name = "chkB_toFile"
        Me.chkB_toFile.Size = New System.Drawing.Size(201, 21)
        Me.chkB_toFile.TabIndex = 0
        Me.chkB_toFile.Text = "Save Informatin to Text File"
        Me.chkB_toFile.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(3, 49)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(71, 17)
        Me.lblFileName.TabIndex = 1
        Me.lblFileName.Text = "File Name"
        '
        'txtB_PathAndFileName
        '
        Me.txtB_PathAndFileName.Location = New System.Drawing.Point(6, 78)
        Me.txtB_PathAndFileName.Name = "txtB_PathAndFileName"
        Me.txtB_PathAndFileName.Size = New System.Drawing.Size(314, 22)
        Me.txtB_PathAndFileName.TabIndex = 2
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(214, 45)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(105, 24)
        Me.btnBrowse.TabIndex = 3
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'chkB_AppendToFile
        '
        Me.chkB_AppendToFile.AutoSize = True
        Me.chkB_AppendToFile.Checked = True
        Me.chkB_AppendToFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkB_AppendToFile.Location = New System.Drawing.Point(6, 119)
        Me.chkB_AppendToFile.Name = "chkB_AppendToFile"
        Me.chkB_AppendToFile.Size = New System.Drawing.Size(126, 21)
        Me.chkB_AppendToFile.TabIndex = 4
        Me.chkB_AppendToFile.Text = "Append To File"
        Me.chkB_AppendToFile.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(20, 280)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(105, 24)
        Me.btn_OK.TabIndex = 7
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(228, 280)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(105, 24)
        Me.btn_Cancel.TabIndex = 8
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'grB_SaveToFile
        '
        Me.grB_SaveToFile.Controls.Add(Me.chkB_AppendToFile)
        Me.grB_SaveToFile.Controls.Add(Me.btnBrowse)
        Me.grB_SaveToFile.Controls.Add(Me.txtB_PathAndFileName)
        Me.grB_SaveToFile.Controls.Add(Me.lblFileName)
        Me.grB_SaveToFile.Controls.Add(Me.chkB_toFile)
        Me.grB_SaveToFile.Location = New System.Drawing.Point(14, 40)
        Me.grB_SaveToFile.Name = "grB_SaveToFile"
        Me.grB_SaveToFile.Size = New System.Drawing.Size(326, 149)
        Me.grB_SaveToFile.TabIndex = 10
        Me.grB_SaveToFile.TabStop = False
        '
        'chkB_Immediate
        '
        Me.chkB_Immediate.AutoSize = True
        Me.chkB_Immediate.Location = New System.Drawing.Point(20, 236)
        Me.chkB_Immediate.Name = "chkB_Immediate"
        Me.chkB_Immediate.Size = New System.Drawing.Size(200, 21)
        Me.chkB_Immediate.TabIndex = 11
        Me.chkB_Immediate.Text = "Debug (Debug Mode Only)"
        Me.chkB_Immediate.UseVisualStyleBackColor = True
        '
        'chkB_CommndLine
        '
        Me.chkB_CommndLine.AutoSize = True
        Me.chkB_CommndLine.Location = New System.Drawing.Point(20, 209)
        Me.chkB_CommndLine.Name = "chkB_CommndLine"
        Me.chkB_CommndLine.Size = New System.Drawing.Size(145, 21)
        Me.chkB_CommndLine.TabIndex = 12
        Me.chkB_CommndLine.Text = "To Command Line"
        Me.chkB_CommndLine.UseVisualStyleBackColor = True
        '
        'cmbB_DebugLevel
        '
        Me.cmbB_DebugLevel.FormattingEnabled = True
        Me.cmbB_DebugLevel.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.cmbB_DebugLevel.Location = New System.Drawing.Point(19, 11)
        Me.cmbB_DebugLevel.Name = "cmbB_DebugLevel"
        Me.cmbB_DebugLevel.Size = New System.Drawing.Size(106, 24)
        Me.cmbB_DebugLevel.TabIndex = 13
        '
        'lblDebugLevel
        '
        Me.lblDebugLevel.AutoSize = True
        Me.lblDebugLevel.Location = New System.Drawing.Point(145, 14)
        Me.lblDebugLevel.Name = "lblDebugLevel"
        Me.lblDebugLevel.Size = New System.Drawing.Size(88, 17)
        Me.lblDebugLevel.TabIndex = 14
        Me.lblDebugLevel.Text = "Debug Level"
        '
        'DebugSetttings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 318)
        Me.Controls.Add(Me.lblDebugLevel)
        Me.Controls.Add(Me.cmbB_DebugLevel)
        Me.Controls.Add(Me.chkB_CommndLine)
        Me.Controls.Add(Me.chkB_Immediate)
        Me.Controls.Add(Me.grB_SaveToFile)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "DebugSetttings"
        Me.Text = "Debug Setttings"
        Me.grB_SaveToFile.ResumeLayout(False)
        Me.grB_SaveToFile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkB_toFile As CheckBox
    Friend WithEvents lblFileName As Label
    Friend WithEvents txtB_PathAndFileName As TextBox
    Friend WithEvents btnBrowse As Button
    Friend WithEvents chkB_AppendToFile As CheckBox
    Friend WithEvents btn_OK As Button
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents grB_SaveToFile As GroupBox
    Friend WithEvents chkB_Immediate As CheckBox
    Friend WithEvents chkB_CommndLine As CheckBox
    Friend WithEvents cmbB_DebugLevel As ComboBox
    Friend WithEvents lblDebugLevel As Label
End Class
