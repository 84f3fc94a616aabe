<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPurgeStyles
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
        Me.lblSelectLabel = New System.Windows.Forms.Label()
        Me.chkBox_SelectAll = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.txtProgress = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblSelectLabel
        '
        Me.lblSelectLabel.AutoSize = True
        Me.lblSelectLabel.Location = New System.Drawing.Point(12, 9)
        Me.lblSelectLabel.Name = "lblSelectLabel"
        Me.lblSelectLabel.Size = New System.Drawing.Size(106, 13)
        Me.lblSelectLabel.TabIndex = 1
        Me.lblSelectLabel.Text = "Select Style to Purge"
        '
        'chkBox_SelectAll
        '
        Me.chkBox_SelectAll.AutoSize = True
        Me.chkBox_SelectAll.Location = New System.Drawing.Point(167, 170)
        Me.chkBox_SelectAll.Name = "chkBox_SelectAll"
        Me.chkBox_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkBox_SelectAll.TabIndex = 2
        Me.chkBox_SelectAll.Text = "Select All"
        Me.chkBox_SelectAll.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(15, 182)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(104, 24)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Purge Styles"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(15, 354)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"Alignment Styles", "Parcel Styles", "Point Styles", "Surface Styles", "Pipe Styles", "Pipe Structure Styles"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(15, 25)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(222, 139)
        Me.CheckedListBox1.TabIndex = 5
        '
        'txtProgress
        '
        Me.txtProgress.Location = New System.Drawing.Point(15, 226)
        Me.txtProgress.Multiline = True
        Me.txtProgress.Name = "txtProgress"
        Me.txtProgress.ReadOnly = True
        Me.txtProgress.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtProgress.Size = New System.Drawing.Size(222, 117)
        Me.txtProgress.TabIndex = 6
        Me.txtProgress.WordWrap = False
        '
        'frmPurgeStyles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(256, 390)
        Me.Controls.Add(Me.txtProgress)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkBox_SelectAll)
        Me.Controls.Add(Me.lblSelectLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPurgeStyles"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Purge Styles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSelectLabel As System.Windows.Forms.Label
    Friend WithEvents chkBox_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtProgress As System.Windows.Forms.TextBox
End Class
