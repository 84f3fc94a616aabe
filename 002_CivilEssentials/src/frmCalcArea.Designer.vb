<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalcArea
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStartingArea = New System.Windows.Forms.NumericUpDown()
        Me.lblPeople = New System.Windows.Forms.Label()
        Me.rbYes = New System.Windows.Forms.RadioButton()
        Me.rbNo = New System.Windows.Forms.RadioButton()
        Me.chkUpdateHydraFlow = New System.Windows.Forms.CheckBox()
        Me.txtHydraFlowFile = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        CType(Me.txtStartingArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Starting Area Number"
        '
        'txtStartingArea
        '
        Me.txtStartingArea.Location = New System.Drawing.Point(163, 7)
        Me.txtStartingArea.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtStartingArea.Name = "txtStartingArea"
        Me.txtStartingArea.Size = New System.Drawing.Size(85, 22)
        Me.txtStartingArea.TabIndex = 1
        Me.txtStartingArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtStartingArea.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblPeople
        '
        Me.lblPeople.Location = New System.Drawing.Point(12, 42)
        Me.lblPeople.Name = "lblPeople"
        Me.lblPeople.Size = New System.Drawing.Size(156, 39)
        Me.lblPeople.TabIndex = 2
        Me.lblPeople.Text = "Enter Number of People in an Area?"
        '
        'rbYes
        '
        Me.rbYes.AutoSize = True
        Me.rbYes.Location = New System.Drawing.Point(163, 40)
        Me.rbYes.Name = "rbYes"
        Me.rbYes.Size = New System.Drawing.Size(53, 21)
        Me.rbYes.TabIndex = 3
        Me.rbYes.TabStop = True
        Me.rbYes.Text = "Yes"
        Me.rbYes.UseVisualStyleBackColor = True
        '
        'rbNo
        '
        Me.rbNo.AutoSize = True
        Me.rbNo.Location = New System.Drawing.Point(163, 60)
        Me.rbNo.Name = "rbNo"
        Me.rbNo.Size = New System.Drawing.Size(47, 21)
        Me.rbNo.TabIndex = 4
        Me.rbNo.TabStop = True
        Me.rbNo.Text = "No"
        Me.rbNo.UseVisualStyleBackColor = True
        '
        'chkUpdateHydraFlow
        '
        Me.chkUpdateHydraFlow.AutoSize = True
        Me.chkUpdateHydraFlow.Location = New System.Drawing.Point(12, 87)
        Me.chkUpdateHydraFlow.Name = "chkUpdateHydraFlow"
        Me.chkUpdateHydraFlow.Size = New System.Drawing.Size(168, 21)
        Me.chkUpdateHydraFlow.TabIndex = 5
        Me.chkUpdateHydraFlow.Text = "Update Hydraflow File"
        Me.chkUpdateHydraFlow.UseVisualStyleBackColor = True
        '
        'txtHydraFlowFile
        '
        Me.txtHydraFlowFile.Enabled = False
        Me.txtHydraFlowFile.Location = New System.Drawing.Point(12, 114)
        Me.txtHydraFlowFile.Name = "txtHydraFlowFile"
        Me.txtHydraFlowFile.Size = New System.Drawing.Size(236, 22)
        Me.txtHydraFlowFile.TabIndex = 6
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Enabled = False
        Me.cmdBrowse.Location = New System.Drawing.Point(254, 113)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(90, 25)
        Me.cmdBrowse.TabIndex = 7
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(12, 152)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(90, 25)
        Me.cmdOk.TabIndex = 8
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(254, 152)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(133, 152)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(90, 25)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmCalcArea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 185)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtHydraFlowFile)
        Me.Controls.Add(Me.chkUpdateHydraFlow)
        Me.Controls.Add(Me.rbNo)
        Me.Controls.Add(Me.rbYes)
        Me.Controls.Add(Me.lblPeople)
        Me.Controls.Add(Me.txtStartingArea)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmCalcArea"
        Me.Text = "Calc Area"
        CType(Me.txtStartingArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStartingArea As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPeople As System.Windows.Forms.Label
    Friend WithEvents rbYes As System.Windows.Forms.RadioButton
    Friend WithEvents rbNo As System.Windows.Forms.RadioButton
    Friend WithEvents chkUpdateHydraFlow As System.Windows.Forms.CheckBox
    Friend WithEvents txtHydraFlowFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
