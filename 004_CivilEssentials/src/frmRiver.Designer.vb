<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRiver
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
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmdInputF = New System.Windows.Forms.Button()
        Me.txtInputF = New System.Windows.Forms.TextBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.txtHG = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkAddHG = New System.Windows.Forms.CheckBox()
        Me.txtMaxSecRow = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkAddToDatabase = New System.Windows.Forms.CheckBox()
        Me.chkOutputF = New System.Windows.Forms.CheckBox()
        Me.cmdOutputF = New System.Windows.Forms.Button()
        Me.txtOutputF = New System.Windows.Forms.TextBox()
        Me.chkImpAln = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.cmdInputF)
        Me.Frame1.Controls.Add(Me.txtInputF)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(377, 49)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Input File"
        '
        'cmdInputF
        '
        Me.cmdInputF.Location = New System.Drawing.Point(291, 17)
        Me.cmdInputF.Name = "cmdInputF"
        Me.cmdInputF.Size = New System.Drawing.Size(80, 25)
        Me.cmdInputF.TabIndex = 1
        Me.cmdInputF.Text = "Browse"
        Me.cmdInputF.UseVisualStyleBackColor = True
        '
        'txtInputF
        '
        Me.txtInputF.Location = New System.Drawing.Point(6, 20)
        Me.txtInputF.Name = "txtInputF"
        Me.txtInputF.Size = New System.Drawing.Size(279, 22)
        Me.txtInputF.TabIndex = 0
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.txtHG)
        Me.Frame5.Controls.Add(Me.Label2)
        Me.Frame5.Controls.Add(Me.chkAddHG)
        Me.Frame5.Controls.Add(Me.txtMaxSecRow)
        Me.Frame5.Controls.Add(Me.Label1)
        Me.Frame5.Controls.Add(Me.chkAddToDatabase)
        Me.Frame5.Controls.Add(Me.chkOutputF)
        Me.Frame5.Controls.Add(Me.cmdOutputF)
        Me.Frame5.Controls.Add(Me.txtOutputF)
        Me.Frame5.Location = New System.Drawing.Point(12, 67)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(377, 190)
        Me.Frame5.TabIndex = 2
        Me.Frame5.TabStop = False
        '
        'txtHG
        '
        Me.txtHG.Location = New System.Drawing.Point(221, 161)
        Me.txtHG.Name = "txtHG"
        Me.txtHG.Size = New System.Drawing.Size(149, 22)
        Me.txtHG.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(155, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Spacing"
        '
        'chkAddHG
        '
        Me.chkAddHG.AutoSize = True
        Me.chkAddHG.Location = New System.Drawing.Point(9, 140)
        Me.chkAddHG.Name = "chkAddHG"
        Me.chkAddHG.Size = New System.Drawing.Size(150, 21)
        Me.chkAddHG.TabIndex = 6
        Me.chkAddHG.Text = "Add Horizonal Grid"
        Me.chkAddHG.UseVisualStyleBackColor = True
        '
        'txtMaxSecRow
        '
        Me.txtMaxSecRow.Location = New System.Drawing.Point(222, 110)
        Me.txtMaxSecRow.Name = "txtMaxSecRow"
        Me.txtMaxSecRow.Size = New System.Drawing.Size(149, 22)
        Me.txtMaxSecRow.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(126, 113)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Stack Height"
        '
        'chkAddToDatabase
        '
        Me.chkAddToDatabase.AutoSize = True
        Me.chkAddToDatabase.Checked = True
        Me.chkAddToDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddToDatabase.Location = New System.Drawing.Point(9, 83)
        Me.chkAddToDatabase.Name = "chkAddToDatabase"
        Me.chkAddToDatabase.Size = New System.Drawing.Size(361, 21)
        Me.chkAddToDatabase.TabIndex = 3
        Me.chkAddToDatabase.Text = "Add Stations and Elevations to LDD profile database"
        Me.chkAddToDatabase.UseVisualStyleBackColor = True
        '
        'chkOutputF
        '
        Me.chkOutputF.AutoSize = True
        Me.chkOutputF.Checked = True
        Me.chkOutputF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOutputF.Location = New System.Drawing.Point(6, 15)
        Me.chkOutputF.Name = "chkOutputF"
        Me.chkOutputF.Size = New System.Drawing.Size(115, 21)
        Me.chkOutputF.TabIndex = 2
        Me.chkOutputF.Text = "Output to File"
        Me.chkOutputF.UseVisualStyleBackColor = True
        '
        'cmdOutputF
        '
        Me.cmdOutputF.Location = New System.Drawing.Point(291, 39)
        Me.cmdOutputF.Name = "cmdOutputF"
        Me.cmdOutputF.Size = New System.Drawing.Size(80, 25)
        Me.cmdOutputF.TabIndex = 1
        Me.cmdOutputF.Text = "Browse"
        Me.cmdOutputF.UseVisualStyleBackColor = True
        '
        'txtOutputF
        '
        Me.txtOutputF.Location = New System.Drawing.Point(6, 42)
        Me.txtOutputF.Name = "txtOutputF"
        Me.txtOutputF.Size = New System.Drawing.Size(279, 22)
        Me.txtOutputF.TabIndex = 0
        '
        'chkImpAln
        '
        Me.chkImpAln.AutoSize = True
        Me.chkImpAln.Location = New System.Drawing.Point(21, 263)
        Me.chkImpAln.Name = "chkImpAln"
        Me.chkImpAln.Size = New System.Drawing.Size(142, 21)
        Me.chkImpAln.TabIndex = 3
        Me.chkImpAln.Text = "Import Alignments"
        Me.chkImpAln.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(15, 305)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 25)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(281, 305)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 25)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(148, 305)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 25)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmRiver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 343)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkImpAln)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame1)
        Me.Name = "frmRiver"
        Me.Text = "Profiles From Points"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Frame1 As GroupBox
    Friend WithEvents cmdInputF As Button
    Friend WithEvents txtInputF As TextBox
    Friend WithEvents Frame5 As GroupBox
    Friend WithEvents cmdOutputF As Button
    Friend WithEvents txtOutputF As TextBox
    Friend WithEvents chkOutputF As CheckBox
    Friend WithEvents chkAddToDatabase As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents chkAddHG As CheckBox
    Friend WithEvents txtMaxSecRow As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtHG As TextBox
    Friend WithEvents chkImpAln As CheckBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
End Class
