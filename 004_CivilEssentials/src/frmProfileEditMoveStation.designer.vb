<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfileEditMoveStation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_StationToMove = New System.Windows.Forms.Label()
        Me.lbl_qAddstr = New System.Windows.Forms.Label()
        Me.txtB_Station2Move = New System.Windows.Forms.TextBox()
        Me.grBox_Directions = New System.Windows.Forms.GroupBox()
        Me.lbl_Value = New System.Windows.Forms.Label()
        Me.rB_Down = New System.Windows.Forms.RadioButton()
        Me.rB_Left = New System.Windows.Forms.RadioButton()
        Me.nUD_ShiftValue = New System.Windows.Forms.NumericUpDown()
        Me.rB_Up = New System.Windows.Forms.RadioButton()
        Me.rB_Right = New System.Windows.Forms.RadioButton()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.grpB_CopyProfile = New System.Windows.Forms.GroupBox()
        Me.lblNameNewProfile = New System.Windows.Forms.Label()
        Me.txtBoxNameNewProfile = New System.Windows.Forms.TextBox()
        Me.chkB_CopyProfile = New System.Windows.Forms.CheckBox()
        Me.grBox_Directions.SuspendLayout()
        CType(Me.nUD_ShiftValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpB_CopyProfile.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_StationToMove
        '
        Me.lbl_StationToMove.AutoSize = True
        Me.lbl_StationToMove.Location = New System.Drawing.Point(12, 14)
        Me.lbl_StationToMove.Name = "lbl_StationToMove"
        Me.lbl_StationToMove.Size = New System.Drawing.Size(91, 13)
        Me.lbl_StationToMove.TabIndex = 0
        Me.lbl_StationToMove.Text = "Stations To Move"
        '
        'lbl_qAddstr
        '
        Me.lbl_qAddstr.AutoSize = True
        Me.lbl_qAddstr.Location = New System.Drawing.Point(107, 14)
        Me.lbl_qAddstr.Name = "lbl_qAddstr"
        Me.lbl_qAddstr.Size = New System.Drawing.Size(54, 13)
        Me.lbl_qAddstr.TabIndex = 1
        Me.lbl_qAddstr.Text = "(ex: 2,3,5)"
        '
        'txtB_Station2Move
        '
        Me.txtB_Station2Move.Location = New System.Drawing.Point(12, 30)
        Me.txtB_Station2Move.Name = "txtB_Station2Move"
        Me.txtB_Station2Move.Size = New System.Drawing.Size(149, 20)
        Me.txtB_Station2Move.TabIndex = 0
        '
        'grBox_Directions
        '
        Me.grBox_Directions.Controls.Add(Me.lbl_Value)
        Me.grBox_Directions.Controls.Add(Me.rB_Down)
        Me.grBox_Directions.Controls.Add(Me.rB_Left)
        Me.grBox_Directions.Controls.Add(Me.nUD_ShiftValue)
        Me.grBox_Directions.Controls.Add(Me.rB_Up)
        Me.grBox_Directions.Controls.Add(Me.rB_Right)
        Me.grBox_Directions.Location = New System.Drawing.Point(12, 56)
        Me.grBox_Directions.Name = "grBox_Directions"
        Me.grBox_Directions.Size = New System.Drawing.Size(228, 171)
        Me.grBox_Directions.TabIndex = 1
        Me.grBox_Directions.TabStop = False
        Me.grBox_Directions.Text = "Choose Direction"
        '
        'lbl_Value
        '
        Me.lbl_Value.AutoSize = True
        Me.lbl_Value.Location = New System.Drawing.Point(74, 63)
        Me.lbl_Value.Name = "lbl_Value"
        Me.lbl_Value.Size = New System.Drawing.Size(58, 13)
        Me.lbl_Value.TabIndex = 5
        Me.lbl_Value.Text = "Shift Value"
        '
        'rB_Down
        '
        Me.rB_Down.AutoSize = True
        Me.rB_Down.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.rB_Down.Location = New System.Drawing.Point(77, 125)
        Me.rB_Down.Name = "rB_Down"
        Me.rB_Down.Size = New System.Drawing.Size(46, 30)
        Me.rB_Down.TabIndex = 4
        Me.rB_Down.TabStop = True
        Me.rB_Down.Text = "DOWN"
        Me.rB_Down.UseVisualStyleBackColor = True
        '
        'rB_Left
        '
        Me.rB_Left.AutoSize = True
        Me.rB_Left.Location = New System.Drawing.Point(6, 83)
        Me.rB_Left.Name = "rB_Left"
        Me.rB_Left.Size = New System.Drawing.Size(51, 17)
        Me.rB_Left.TabIndex = 1
        Me.rB_Left.TabStop = True
        Me.rB_Left.Text = "LEFT"
        Me.rB_Left.UseVisualStyleBackColor = True
        '
        'nUD_ShiftValue
        '
        Me.nUD_ShiftValue.DecimalPlaces = 3
        Me.nUD_ShiftValue.Location = New System.Drawing.Point(63, 81)
        Me.nUD_ShiftValue.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nUD_ShiftValue.Minimum = New Decimal(New Integer() {100000000, 0, 0, -2147483648})
        Me.nUD_ShiftValue.Name = "nUD_ShiftValue"
        Me.nUD_ShiftValue.Size = New System.Drawing.Size(83, 20)
        Me.nUD_ShiftValue.TabIndex = 0
        Me.nUD_ShiftValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rB_Up
        '
        Me.rB_Up.AutoSize = True
        Me.rB_Up.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.rB_Up.Location = New System.Drawing.Point(87, 19)
        Me.rB_Up.Name = "rB_Up"
        Me.rB_Up.Size = New System.Drawing.Size(26, 30)
        Me.rB_Up.TabIndex = 2
        Me.rB_Up.TabStop = True
        Me.rB_Up.Text = "UP"
        Me.rB_Up.UseVisualStyleBackColor = True
        '
        'rB_Right
        '
        Me.rB_Right.AutoSize = True
        Me.rB_Right.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rB_Right.Location = New System.Drawing.Point(158, 83)
        Me.rB_Right.Name = "rB_Right"
        Me.rB_Right.Size = New System.Drawing.Size(59, 17)
        Me.rB_Right.TabIndex = 3
        Me.rB_Right.TabStop = True
        Me.rB_Right.Text = "RIGHT"
        Me.rB_Right.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(12, 336)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 4
        Me.btn_OK.Text = "Ok"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(165, 336)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'grpB_CopyProfile
        '
        Me.grpB_CopyProfile.Controls.Add(Me.lblNameNewProfile)
        Me.grpB_CopyProfile.Controls.Add(Me.txtBoxNameNewProfile)
        Me.grpB_CopyProfile.Controls.Add(Me.chkB_CopyProfile)
        Me.grpB_CopyProfile.Location = New System.Drawing.Point(12, 233)
        Me.grpB_CopyProfile.Name = "grpB_CopyProfile"
        Me.grpB_CopyProfile.Size = New System.Drawing.Size(227, 93)
        Me.grpB_CopyProfile.TabIndex = 3
        Me.grpB_CopyProfile.TabStop = False
        Me.grpB_CopyProfile.Text = "Copy Profile"
        '
        'lblNameNewProfile
        '
        Me.lblNameNewProfile.AutoSize = True
        Me.lblNameNewProfile.Location = New System.Drawing.Point(6, 48)
        Me.lblNameNewProfile.Name = "lblNameNewProfile"
        Me.lblNameNewProfile.Size = New System.Drawing.Size(106, 13)
        Me.lblNameNewProfile.TabIndex = 2
        Me.lblNameNewProfile.Text = "Name Of New Profile"
        '
        'txtBoxNameNewProfile
        '
        Me.txtBoxNameNewProfile.Enabled = False
        Me.txtBoxNameNewProfile.Location = New System.Drawing.Point(6, 67)
        Me.txtBoxNameNewProfile.Name = "txtBoxNameNewProfile"
        Me.txtBoxNameNewProfile.Size = New System.Drawing.Size(215, 20)
        Me.txtBoxNameNewProfile.TabIndex = 1
        '
        'chkB_CopyProfile
        '
        Me.chkB_CopyProfile.AutoSize = True
        Me.chkB_CopyProfile.Location = New System.Drawing.Point(6, 19)
        Me.chkB_CopyProfile.Name = "chkB_CopyProfile"
        Me.chkB_CopyProfile.Size = New System.Drawing.Size(82, 17)
        Me.chkB_CopyProfile.TabIndex = 0
        Me.chkB_CopyProfile.Text = "Copy Profile"
        Me.chkB_CopyProfile.UseVisualStyleBackColor = True
        '
        'frmProfileEditMoveStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(249, 365)
        Me.Controls.Add(Me.grpB_CopyProfile)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.grBox_Directions)
        Me.Controls.Add(Me.txtB_Station2Move)
        Me.Controls.Add(Me.lbl_qAddstr)
        Me.Controls.Add(Me.lbl_StationToMove)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfileEditMoveStation"
        Me.ShowIcon = False
        Me.Text = "Move Stanions"
        Me.grBox_Directions.ResumeLayout(False)
        Me.grBox_Directions.PerformLayout()
        CType(Me.nUD_ShiftValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpB_CopyProfile.ResumeLayout(False)
        Me.grpB_CopyProfile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_StationToMove As Label
    Friend WithEvents lbl_qAddstr As Label
    Friend WithEvents txtB_Station2Move As TextBox
    Friend WithEvents grBox_Directions As GroupBox
    Friend WithEvents rB_Left As RadioButton
    Friend WithEvents rB_Down As RadioButton
    Friend WithEvents rB_Up As RadioButton
    Friend WithEvents rB_Right As RadioButton
    Friend WithEvents lbl_Value As Label
    Friend WithEvents nUD_ShiftValue As NumericUpDown
    Friend WithEvents btn_OK As Button
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents grpB_CopyProfile As GroupBox
    Friend WithEvents lblNameNewProfile As Label
    Friend WithEvents txtBoxNameNewProfile As TextBox
    Friend WithEvents chkB_CopyProfile As CheckBox
End Class
