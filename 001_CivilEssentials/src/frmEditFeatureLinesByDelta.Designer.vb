<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFeatureLinesByDelta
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
        Me.lstSurfs = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGutterOffset = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.txtFaceOffset = New System.Windows.Forms.TextBox()
        Me.txtBackOffset = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkAddFeatureLineToSurface = New System.Windows.Forms.CheckBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtGutterDelta = New System.Windows.Forms.TextBox()
        Me.txtFaceDelta = New System.Windows.Forms.TextBox()
        Me.txtBackDelta = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.chkAddSurfaceElevLabel = New System.Windows.Forms.CheckBox()
        Me.lstSurfs2 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstSurfs
        '
        Me.lstSurfs.FormattingEnabled = True
        Me.lstSurfs.Location = New System.Drawing.Point(165, 177)
        Me.lstSurfs.Name = "lstSurfs"
        Me.lstSurfs.Size = New System.Drawing.Size(134, 21)
        Me.lstSurfs.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(85, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Surface"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "First Point from Front"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Second Point from First Point"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "From Back of Lot"
        '
        'txtGutterOffset
        '
        Me.txtGutterOffset.Location = New System.Drawing.Point(166, 80)
        Me.txtGutterOffset.Name = "txtGutterOffset"
        Me.txtGutterOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtGutterOffset.TabIndex = 7
        Me.txtGutterOffset.Text = "0.0"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(243, 80)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(52, 20)
        Me.TextBox2.TabIndex = 8
        '
        'txtFaceOffset
        '
        Me.txtFaceOffset.Location = New System.Drawing.Point(166, 104)
        Me.txtFaceOffset.Name = "txtFaceOffset"
        Me.txtFaceOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtFaceOffset.TabIndex = 9
        Me.txtFaceOffset.Text = "0.0"
        '
        'txtBackOffset
        '
        Me.txtBackOffset.Location = New System.Drawing.Point(166, 128)
        Me.txtBackOffset.Name = "txtBackOffset"
        Me.txtBackOffset.Size = New System.Drawing.Size(52, 20)
        Me.txtBackOffset.TabIndex = 11
        Me.txtBackOffset.Text = "0.0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(166, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Offset"
        '
        'chkAddFeatureLineToSurface
        '
        Me.chkAddFeatureLineToSurface.AutoSize = True
        Me.chkAddFeatureLineToSurface.Checked = True
        Me.chkAddFeatureLineToSurface.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddFeatureLineToSurface.Location = New System.Drawing.Point(24, 154)
        Me.chkAddFeatureLineToSurface.Name = "chkAddFeatureLineToSurface"
        Me.chkAddFeatureLineToSurface.Size = New System.Drawing.Size(161, 17)
        Me.chkAddFeatureLineToSurface.TabIndex = 15
        Me.chkAddFeatureLineToSurface.Text = "Add FeatureLines to Surface"
        Me.chkAddFeatureLineToSurface.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(14, 252)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(77, 31)
        Me.cmdOk.TabIndex = 16
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(121, 252)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 31)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(228, 252)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(77, 31)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtGutterDelta
        '
        Me.txtGutterDelta.Location = New System.Drawing.Point(243, 80)
        Me.txtGutterDelta.Name = "txtGutterDelta"
        Me.txtGutterDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtGutterDelta.TabIndex = 8
        Me.txtGutterDelta.Text = "0.0"
        '
        'txtFaceDelta
        '
        Me.txtFaceDelta.Location = New System.Drawing.Point(243, 104)
        Me.txtFaceDelta.Name = "txtFaceDelta"
        Me.txtFaceDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtFaceDelta.TabIndex = 10
        Me.txtFaceDelta.Text = "0.0"
        '
        'txtBackDelta
        '
        Me.txtBackDelta.Location = New System.Drawing.Point(243, 128)
        Me.txtBackDelta.Name = "txtBackDelta"
        Me.txtBackDelta.Size = New System.Drawing.Size(52, 20)
        Me.txtBackDelta.TabIndex = 12
        Me.txtBackDelta.Text = "0.0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(240, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Delta"
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(118, 210)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(80, 29)
        Me.cmdLoad.TabIndex = 19
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(210, 210)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(80, 29)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'chkAddSurfaceElevLabel
        '
        Me.chkAddSurfaceElevLabel.AutoSize = True
        Me.chkAddSurfaceElevLabel.Checked = True
        Me.chkAddSurfaceElevLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddSurfaceElevLabel.Location = New System.Drawing.Point(23, 5)
        Me.chkAddSurfaceElevLabel.Name = "chkAddSurfaceElevLabel"
        Me.chkAddSurfaceElevLabel.Size = New System.Drawing.Size(207, 17)
        Me.chkAddSurfaceElevLabel.TabIndex = 21
        Me.chkAddSurfaceElevLabel.Text = "Add surface elev label to added points"
        Me.chkAddSurfaceElevLabel.UseVisualStyleBackColor = True
        '
        'lstSurfs2
        '
        Me.lstSurfs2.FormattingEnabled = True
        Me.lstSurfs2.Location = New System.Drawing.Point(165, 28)
        Me.lstSurfs2.Name = "lstSurfs2"
        Me.lstSurfs2.Size = New System.Drawing.Size(131, 21)
        Me.lstSurfs2.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 29)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Surface for front Property Line"
        '
        'frmEditFeatureLinesByDelta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(331, 301)
        Me.Controls.Add(Me.lstSurfs2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.chkAddSurfaceElevLabel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.chkAddFeatureLineToSurface)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBackDelta)
        Me.Controls.Add(Me.txtBackOffset)
        Me.Controls.Add(Me.txtFaceDelta)
        Me.Controls.Add(Me.txtGutterDelta)
        Me.Controls.Add(Me.txtFaceOffset)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.txtGutterOffset)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstSurfs)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmEditFeatureLinesByDelta"
        Me.Text = "www.ExampleSoftware.example  Feature Lines By Delta"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstSurfs As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtGutterOffset As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFaceOffset As System.Windows.Forms.TextBox
    Friend WithEvents txtBackOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkAddFeatureLineToSurface As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtGutterDelta As System.Windows.Forms.TextBox
    Friend WithEvents txtFaceDelta As System.Windows.Forms.TextBox
    Friend WithEvents txtBackDelta As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents chkAddSurfaceElevLabel As System.Windows.Forms.CheckBox
    Friend WithEvents lstSurfs2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
