<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSDR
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
        Me.cmdFile = New System.Windows.Forms.Button()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.cmdOutFile = New System.Windows.Forms.Button()
        Me.txtOutFile = New System.Windows.Forms.TextBox()
        Me.txtPtNo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkZ = New System.Windows.Forms.CheckBox()
        Me.chkMetric = New System.Windows.Forms.CheckBox()
        Me.chkUSFeet = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(12, 12)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(130, 25)
        Me.cmdFile.TabIndex = 0
        Me.cmdFile.Text = "PTNO Desc File"
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(13, 46)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(326, 22)
        Me.txtFile.TabIndex = 1
        '
        'cmdOutFile
        '
        Me.cmdOutFile.Location = New System.Drawing.Point(12, 74)
        Me.cmdOutFile.Name = "cmdOutFile"
        Me.cmdOutFile.Size = New System.Drawing.Size(130, 25)
        Me.cmdOutFile.TabIndex = 2
        Me.cmdOutFile.Text = "Output File"
        Me.cmdOutFile.UseVisualStyleBackColor = True
        '
        'txtOutFile
        '
        Me.txtOutFile.Location = New System.Drawing.Point(12, 105)
        Me.txtOutFile.Name = "txtOutFile"
        Me.txtOutFile.Size = New System.Drawing.Size(327, 22)
        Me.txtOutFile.TabIndex = 3
        '
        'txtPtNo
        '
        Me.txtPtNo.Location = New System.Drawing.Point(116, 133)
        Me.txtPtNo.Name = "txtPtNo"
        Me.txtPtNo.Size = New System.Drawing.Size(223, 22)
        Me.txtPtNo.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Point Number:"
        '
        'chkZ
        '
        Me.chkZ.AutoSize = True
        Me.chkZ.Location = New System.Drawing.Point(12, 173)
        Me.chkZ.Name = "chkZ"
        Me.chkZ.Size = New System.Drawing.Size(96, 21)
        Me.chkZ.TabIndex = 6
        Me.chkZ.Text = "Strip out Z"
        Me.chkZ.UseVisualStyleBackColor = True
        '
        'chkMetric
        '
        Me.chkMetric.AutoSize = True
        Me.chkMetric.Location = New System.Drawing.Point(13, 200)
        Me.chkMetric.Name = "chkMetric"
        Me.chkMetric.Size = New System.Drawing.Size(103, 21)
        Me.chkMetric.TabIndex = 7
        Me.chkMetric.Text = "Metric Job?"
        Me.chkMetric.UseVisualStyleBackColor = True
        '
        'chkUSFeet
        '
        Me.chkUSFeet.AutoSize = True
        Me.chkUSFeet.Location = New System.Drawing.Point(27, 227)
        Me.chkUSFeet.Name = "chkUSFeet"
        Me.chkUSFeet.Size = New System.Drawing.Size(89, 21)
        Me.chkUSFeet.TabIndex = 8
        Me.chkUSFeet.Text = "US Feet?"
        Me.chkUSFeet.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(12, 264)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(135, 264)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(258, 264)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 25)
        Me.cmdHelp.TabIndex = 11
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmSDR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 301)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkUSFeet)
        Me.Controls.Add(Me.chkMetric)
        Me.Controls.Add(Me.chkZ)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPtNo)
        Me.Controls.Add(Me.txtOutFile)
        Me.Controls.Add(Me.cmdOutFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cmdFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSDR"
        Me.Text = "Translate File to SDR Format"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdOutFile As System.Windows.Forms.Button
    Friend WithEvents txtOutFile As System.Windows.Forms.TextBox
    Friend WithEvents txtPtNo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkMetric As System.Windows.Forms.CheckBox
    Friend WithEvents chkUSFeet As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
