<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmP2L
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
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.optlOpt0 = New System.Windows.Forms.RadioButton()
        Me.optlOpt1 = New System.Windows.Forms.RadioButton()
        Me.optlOpt2 = New System.Windows.Forms.RadioButton()
        Me.txtPtNo = New System.Windows.Forms.TextBox()
        Me.lstPtGrp = New System.Windows.Forms.ListBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.optlDesc0 = New System.Windows.Forms.RadioButton()
        Me.optlDesc1 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.lstPtGrp)
        Me.Frame1.Controls.Add(Me.txtPtNo)
        Me.Frame1.Controls.Add(Me.optlOpt2)
        Me.Frame1.Controls.Add(Me.optlOpt1)
        Me.Frame1.Controls.Add(Me.optlOpt0)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(328, 232)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'optlOpt0
        '
        Me.optlOpt0.AutoSize = True
        Me.optlOpt0.Checked = True
        Me.optlOpt0.Location = New System.Drawing.Point(6, 21)
        Me.optlOpt0.Name = "optlOpt0"
        Me.optlOpt0.Size = New System.Drawing.Size(143, 21)
        Me.optlOpt0.TabIndex = 0
        Me.optlOpt0.TabStop = True
        Me.optlOpt0.Text = "Select AECC point"
        Me.optlOpt0.UseVisualStyleBackColor = True
        '
        'optlOpt1
        '
        Me.optlOpt1.AutoSize = True
        Me.optlOpt1.Location = New System.Drawing.Point(6, 48)
        Me.optlOpt1.Name = "optlOpt1"
        Me.optlOpt1.Size = New System.Drawing.Size(87, 21)
        Me.optlOpt1.TabIndex = 1
        Me.optlOpt1.Text = "Point No:"
        Me.optlOpt1.UseVisualStyleBackColor = True
        '
        'optlOpt2
        '
        Me.optlOpt2.AutoSize = True
        Me.optlOpt2.Location = New System.Drawing.Point(6, 75)
        Me.optlOpt2.Name = "optlOpt2"
        Me.optlOpt2.Size = New System.Drawing.Size(105, 21)
        Me.optlOpt2.TabIndex = 2
        Me.optlOpt2.Text = "Point Group"
        Me.optlOpt2.UseVisualStyleBackColor = True
        '
        'txtPtNo
        '
        Me.txtPtNo.Enabled = False
        Me.txtPtNo.Location = New System.Drawing.Point(161, 48)
        Me.txtPtNo.Name = "txtPtNo"
        Me.txtPtNo.Size = New System.Drawing.Size(159, 22)
        Me.txtPtNo.TabIndex = 3
        '
        'lstPtGrp
        '
        Me.lstPtGrp.Enabled = False
        Me.lstPtGrp.FormattingEnabled = True
        Me.lstPtGrp.ItemHeight = 16
        Me.lstPtGrp.Location = New System.Drawing.Point(161, 76)
        Me.lstPtGrp.Name = "lstPtGrp"
        Me.lstPtGrp.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPtGrp.Size = New System.Drawing.Size(159, 148)
        Me.lstPtGrp.TabIndex = 4
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.optlDesc1)
        Me.Frame2.Controls.Add(Me.optlDesc0)
        Me.Frame2.Location = New System.Drawing.Point(12, 250)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(328, 72)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Description"
        '
        'optlDesc0
        '
        Me.optlDesc0.AutoSize = True
        Me.optlDesc0.Checked = True
        Me.optlDesc0.Location = New System.Drawing.Point(6, 21)
        Me.optlDesc0.Name = "optlDesc0"
        Me.optlDesc0.Size = New System.Drawing.Size(61, 21)
        Me.optlDesc0.TabIndex = 0
        Me.optlDesc0.TabStop = True
        Me.optlDesc0.Text = "RAW"
        Me.optlDesc0.UseVisualStyleBackColor = True
        '
        'optlDesc1
        '
        Me.optlDesc1.AutoSize = True
        Me.optlDesc1.Location = New System.Drawing.Point(6, 48)
        Me.optlDesc1.Name = "optlDesc1"
        Me.optlDesc1.Size = New System.Drawing.Size(51, 21)
        Me.optlDesc1.TabIndex = 1
        Me.optlDesc1.TabStop = True
        Me.optlDesc1.Text = "Full"
        Me.optlDesc1.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 328)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(95, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(128, 328)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(244, 328)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(95, 25)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmP2L
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 362)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmP2L"
        Me.Text = "Point to Layout"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents optlOpt1 As System.Windows.Forms.RadioButton
    Friend WithEvents optlOpt0 As System.Windows.Forms.RadioButton
    Friend WithEvents optlOpt2 As System.Windows.Forms.RadioButton
    Friend WithEvents lstPtGrp As System.Windows.Forms.ListBox
    Friend WithEvents txtPtNo As System.Windows.Forms.TextBox
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents optlDesc1 As System.Windows.Forms.RadioButton
    Friend WithEvents optlDesc0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
