<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDynamicVolumes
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
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.rbSubsites = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbParcels = New System.Windows.Forms.RadioButton()
        Me.gbSubsites = New System.Windows.Forms.GroupBox()
        Me.cmdSelectAscFile = New System.Windows.Forms.Button()
        Me.txtFileToProcess = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbParcels = New System.Windows.Forms.GroupBox()
        Me.cboFinishedGroundSurface = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.cboDepth = New System.Windows.Forms.ComboBox()
        Me.cboTopsoil = New System.Windows.Forms.ComboBox()
        Me.cmdRemoveFromSelected = New System.Windows.Forms.Button()
        Me.cmdAddToSelected = New System.Windows.Forms.Button()
        Me.lstSelected = New System.Windows.Forms.ListBox()
        Me.lstNotSelected = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.gbSubsites.SuspendLayout()
        Me.gbParcels.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(43, 356)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(71, 26)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(142, 356)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 26)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(249, 356)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(71, 26)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'rbSubsites
        '
        Me.rbSubsites.AutoSize = True
        Me.rbSubsites.Location = New System.Drawing.Point(59, 23)
        Me.rbSubsites.Name = "rbSubsites"
        Me.rbSubsites.Size = New System.Drawing.Size(168, 17)
        Me.rbSubsites.TabIndex = 3
        Me.rbSubsites.Text = "Use Subsites from an ASC File"
        Me.rbSubsites.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(227, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "How will the Area to be processed be defined?"
        '
        'rbParcels
        '
        Me.rbParcels.AutoSize = True
        Me.rbParcels.Checked = True
        Me.rbParcels.Location = New System.Drawing.Point(59, 46)
        Me.rbParcels.Name = "rbParcels"
        Me.rbParcels.Size = New System.Drawing.Size(154, 17)
        Me.rbParcels.TabIndex = 5
        Me.rbParcels.TabStop = True
        Me.rbParcels.Text = "Use Parcels with UDP data"
        Me.rbParcels.UseVisualStyleBackColor = True
        '
        'gbSubsites
        '
        Me.gbSubsites.Controls.Add(Me.cmdSelectAscFile)
        Me.gbSubsites.Controls.Add(Me.txtFileToProcess)
        Me.gbSubsites.Controls.Add(Me.Label2)
        Me.gbSubsites.Location = New System.Drawing.Point(4, 69)
        Me.gbSubsites.Name = "gbSubsites"
        Me.gbSubsites.Size = New System.Drawing.Size(405, 90)
        Me.gbSubsites.TabIndex = 6
        Me.gbSubsites.TabStop = False
        Me.gbSubsites.Text = "Subsites from an ASC File"
        Me.gbSubsites.Visible = False
        '
        'cmdSelectAscFile
        '
        Me.cmdSelectAscFile.Location = New System.Drawing.Point(359, 41)
        Me.cmdSelectAscFile.Name = "cmdSelectAscFile"
        Me.cmdSelectAscFile.Size = New System.Drawing.Size(28, 19)
        Me.cmdSelectAscFile.TabIndex = 2
        Me.cmdSelectAscFile.Text = "..."
        Me.cmdSelectAscFile.UseVisualStyleBackColor = True
        '
        'txtFileToProcess
        '
        Me.txtFileToProcess.Location = New System.Drawing.Point(15, 41)
        Me.txtFileToProcess.Name = "txtFileToProcess"
        Me.txtFileToProcess.Size = New System.Drawing.Size(338, 20)
        Me.txtFileToProcess.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "File to Process:"
        '
        'gbParcels
        '
        Me.gbParcels.Controls.Add(Me.cboFinishedGroundSurface)
        Me.gbParcels.Controls.Add(Me.Label6)
        Me.gbParcels.Controls.Add(Me.Label5)
        Me.gbParcels.Controls.Add(Me.cmdSelect)
        Me.gbParcels.Controls.Add(Me.cboDepth)
        Me.gbParcels.Controls.Add(Me.cboTopsoil)
        Me.gbParcels.Controls.Add(Me.cmdRemoveFromSelected)
        Me.gbParcels.Controls.Add(Me.cmdAddToSelected)
        Me.gbParcels.Controls.Add(Me.lstSelected)
        Me.gbParcels.Controls.Add(Me.lstNotSelected)
        Me.gbParcels.Controls.Add(Me.Label4)
        Me.gbParcels.Controls.Add(Me.Label3)
        Me.gbParcels.Location = New System.Drawing.Point(4, 69)
        Me.gbParcels.Name = "gbParcels"
        Me.gbParcels.Size = New System.Drawing.Size(405, 262)
        Me.gbParcels.TabIndex = 7
        Me.gbParcels.TabStop = False
        Me.gbParcels.Text = "Parcels with UDP Data"
        '
        'cboFinishedGroundSurface
        '
        Me.cboFinishedGroundSurface.FormattingEnabled = True
        Me.cboFinishedGroundSurface.Location = New System.Drawing.Point(138, 64)
        Me.cboFinishedGroundSurface.Name = "cboFinishedGroundSurface"
        Me.cboFinishedGroundSurface.Size = New System.Drawing.Size(121, 21)
        Me.cboFinishedGroundSurface.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Finished Ground Surface"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(191, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(122, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Parcels to be Processed"
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(192, 217)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(136, 26)
        Me.cmdSelect.TabIndex = 8
        Me.cmdSelect.Text = "Select From Drawing"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cboDepth
        '
        Me.cboDepth.FormattingEnabled = True
        Me.cboDepth.Location = New System.Drawing.Point(138, 42)
        Me.cboDepth.Name = "cboDepth"
        Me.cboDepth.Size = New System.Drawing.Size(121, 21)
        Me.cboDepth.TabIndex = 7
        '
        'cboTopsoil
        '
        Me.cboTopsoil.FormattingEnabled = True
        Me.cboTopsoil.Location = New System.Drawing.Point(138, 18)
        Me.cboTopsoil.Name = "cboTopsoil"
        Me.cboTopsoil.Size = New System.Drawing.Size(121, 21)
        Me.cboTopsoil.TabIndex = 6
        '
        'cmdRemoveFromSelected
        '
        Me.cmdRemoveFromSelected.Location = New System.Drawing.Point(158, 188)
        Me.cmdRemoveFromSelected.Name = "cmdRemoveFromSelected"
        Me.cmdRemoveFromSelected.Size = New System.Drawing.Size(27, 25)
        Me.cmdRemoveFromSelected.TabIndex = 5
        Me.cmdRemoveFromSelected.Text = "<<"
        Me.cmdRemoveFromSelected.UseVisualStyleBackColor = True
        '
        'cmdAddToSelected
        '
        Me.cmdAddToSelected.Location = New System.Drawing.Point(157, 142)
        Me.cmdAddToSelected.Name = "cmdAddToSelected"
        Me.cmdAddToSelected.Size = New System.Drawing.Size(29, 27)
        Me.cmdAddToSelected.TabIndex = 4
        Me.cmdAddToSelected.Text = ">>"
        Me.cmdAddToSelected.UseVisualStyleBackColor = True
        '
        'lstSelected
        '
        Me.lstSelected.FormattingEnabled = True
        Me.lstSelected.Location = New System.Drawing.Point(192, 109)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstSelected.Size = New System.Drawing.Size(136, 95)
        Me.lstSelected.Sorted = True
        Me.lstSelected.TabIndex = 3
        '
        'lstNotSelected
        '
        Me.lstNotSelected.FormattingEnabled = True
        Me.lstNotSelected.Location = New System.Drawing.Point(15, 109)
        Me.lstNotSelected.Name = "lstNotSelected"
        Me.lstNotSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstNotSelected.Size = New System.Drawing.Size(136, 134)
        Me.lstNotSelected.Sorted = True
        Me.lstNotSelected.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Topsoil Depth Tag"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Pregrade Depth Tag"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmDynamicVolumes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 401)
        Me.Controls.Add(Me.gbSubsites)
        Me.Controls.Add(Me.rbParcels)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbSubsites)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.gbParcels)
        Me.Name = "frmDynamicVolumes"
        Me.Text = "www.SeldadorSoftware.com  Dynamic Volumes"
        Me.gbSubsites.ResumeLayout(False)
        Me.gbSubsites.PerformLayout()
        Me.gbParcels.ResumeLayout(False)
        Me.gbParcels.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents rbSubsites As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbParcels As System.Windows.Forms.RadioButton
    Friend WithEvents gbSubsites As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectAscFile As System.Windows.Forms.Button
    Friend WithEvents txtFileToProcess As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbParcels As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstNotSelected As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddToSelected As System.Windows.Forms.Button
    Friend WithEvents lstSelected As System.Windows.Forms.ListBox
    Friend WithEvents cmdRemoveFromSelected As System.Windows.Forms.Button
    Friend WithEvents cboDepth As System.Windows.Forms.ComboBox
    Friend WithEvents cboTopsoil As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboFinishedGroundSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
