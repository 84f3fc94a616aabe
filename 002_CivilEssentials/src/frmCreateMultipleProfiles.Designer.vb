<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateMultipleProfiles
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
        Me.lstAlignments = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboSurface = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDistanceBetween = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboProfileLayout = New System.Windows.Forms.ComboBox()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.chkSetDistanceInDrawing = New System.Windows.Forms.CheckBox()
        Me.cboProfileStyle = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboProfileViewStyle = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstAlignments
        '
        Me.lstAlignments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstAlignments.FormattingEnabled = True
        Me.lstAlignments.Location = New System.Drawing.Point(21, 22)
        Me.lstAlignments.Name = "lstAlignments"
        Me.lstAlignments.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstAlignments.Size = New System.Drawing.Size(307, 199)
        Me.lstAlignments.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Alignments"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 248)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Surface"
        '
        'cboSurface
        '
        Me.cboSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSurface.FormattingEnabled = True
        Me.cboSurface.Location = New System.Drawing.Point(21, 264)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.Size = New System.Drawing.Size(307, 21)
        Me.cboSurface.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 294)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Distance Between Profiles"
        '
        'txtDistanceBetween
        '
        Me.txtDistanceBetween.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDistanceBetween.Location = New System.Drawing.Point(21, 310)
        Me.txtDistanceBetween.Name = "txtDistanceBetween"
        Me.txtDistanceBetween.Size = New System.Drawing.Size(104, 20)
        Me.txtDistanceBetween.TabIndex = 3
        Me.txtDistanceBetween.Text = "50"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(41, 457)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 26)
        Me.cmdOk.TabIndex = 8
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(199, 459)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 26)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 333)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Profile Layout"
        '
        'cboProfileLayout
        '
        Me.cboProfileLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboProfileLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfileLayout.FormattingEnabled = True
        Me.cboProfileLayout.Items.AddRange(New Object() {"Place Profiles ABOVE one another (running up)", "Place Profiles BELOW one another (running down)", "Place Profiles RIGHT of one another (running right)", "Place Profiles LEFT of one another (running left)"})
        Me.cboProfileLayout.Location = New System.Drawing.Point(21, 349)
        Me.cboProfileLayout.Name = "cboProfileLayout"
        Me.cboProfileLayout.Size = New System.Drawing.Size(307, 21)
        Me.cboProfileLayout.TabIndex = 5
        Me.cboProfileLayout.Tag = ""
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(21, 227)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 1
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'chkSetDistanceInDrawing
        '
        Me.chkSetDistanceInDrawing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSetDistanceInDrawing.AutoSize = True
        Me.chkSetDistanceInDrawing.Location = New System.Drawing.Point(140, 313)
        Me.chkSetDistanceInDrawing.Name = "chkSetDistanceInDrawing"
        Me.chkSetDistanceInDrawing.Size = New System.Drawing.Size(128, 17)
        Me.chkSetDistanceInDrawing.TabIndex = 4
        Me.chkSetDistanceInDrawing.Text = "Pick Distance In Plan"
        Me.chkSetDistanceInDrawing.UseVisualStyleBackColor = True
        '
        'cboProfileStyle
        '
        Me.cboProfileStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboProfileStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfileStyle.FormattingEnabled = True
        Me.cboProfileStyle.Location = New System.Drawing.Point(21, 390)
        Me.cboProfileStyle.Name = "cboProfileStyle"
        Me.cboProfileStyle.Size = New System.Drawing.Size(307, 21)
        Me.cboProfileStyle.TabIndex = 6
        Me.cboProfileStyle.Tag = ""
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 374)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Profile Style"
        '
        'cboProfileViewStyle
        '
        Me.cboProfileViewStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboProfileViewStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfileViewStyle.FormattingEnabled = True
        Me.cboProfileViewStyle.Location = New System.Drawing.Point(21, 431)
        Me.cboProfileViewStyle.Name = "cboProfileViewStyle"
        Me.cboProfileViewStyle.Size = New System.Drawing.Size(307, 21)
        Me.cboProfileViewStyle.TabIndex = 7
        Me.cboProfileViewStyle.Tag = ""
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 415)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Profile View Style"
        '
        'frmCreateMultipleProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 497)
        Me.Controls.Add(Me.cboProfileViewStyle)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboProfileStyle)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkSetDistanceInDrawing)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.cboProfileLayout)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtDistanceBetween)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboSurface)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstAlignments)
        Me.Name = "frmCreateMultipleProfiles"
        Me.Text = "Create Multiple Profiles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAlignments As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDistanceBetween As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboProfileLayout As System.Windows.Forms.ComboBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetDistanceInDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents cboProfileStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboProfileViewStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
