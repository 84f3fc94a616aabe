<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectProfileDrawTangent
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
        Me.chk_delete_layer = New System.Windows.Forms.CheckBox()
        Me.chkAddToDatabase = New System.Windows.Forms.CheckBox()
        Me.rb_AddNew = New System.Windows.Forms.RadioButton()
        Me.rb_replace = New System.Windows.Forms.RadioButton()
        Me.txtProfileName = New System.Windows.Forms.TextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.chkAddVerticalCurves = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLayer = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chk_delete_layer
        '
        Me.chk_delete_layer.Location = New System.Drawing.Point(12, 12)
        Me.chk_delete_layer.Name = "chk_delete_layer"
        Me.chk_delete_layer.Size = New System.Drawing.Size(227, 24)
        Me.chk_delete_layer.TabIndex = 0
        Me.chk_delete_layer.Text = "Delete everything on layer:"
        Me.chk_delete_layer.UseVisualStyleBackColor = True
        '
        'chkAddToDatabase
        '
        Me.chkAddToDatabase.AutoSize = True
        Me.chkAddToDatabase.Checked = True
        Me.chkAddToDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddToDatabase.Location = New System.Drawing.Point(12, 42)
        Me.chkAddToDatabase.Name = "chkAddToDatabase"
        Me.chkAddToDatabase.Size = New System.Drawing.Size(174, 17)
        Me.chkAddToDatabase.TabIndex = 1
        Me.chkAddToDatabase.Text = "Add Design Profile to Database"
        Me.chkAddToDatabase.UseVisualStyleBackColor = True
        '
        'rb_AddNew
        '
        Me.rb_AddNew.AutoSize = True
        Me.rb_AddNew.Location = New System.Drawing.Point(35, 65)
        Me.rb_AddNew.Name = "rb_AddNew"
        Me.rb_AddNew.Size = New System.Drawing.Size(101, 17)
        Me.rb_AddNew.TabIndex = 2
        Me.rb_AddNew.TabStop = True
        Me.rb_AddNew.Text = "Add New Profile"
        Me.rb_AddNew.UseVisualStyleBackColor = True
        '
        'rb_replace
        '
        Me.rb_replace.AutoSize = True
        Me.rb_replace.Location = New System.Drawing.Point(35, 154)
        Me.rb_replace.Name = "rb_replace"
        Me.rb_replace.Size = New System.Drawing.Size(136, 17)
        Me.rb_replace.TabIndex = 3
        Me.rb_replace.TabStop = True
        Me.rb_replace.Text = "Replace Existing Profile"
        Me.rb_replace.UseVisualStyleBackColor = True
        '
        'txtProfileName
        '
        Me.txtProfileName.Location = New System.Drawing.Point(117, 88)
        Me.txtProfileName.Name = "txtProfileName"
        Me.txtProfileName.Size = New System.Drawing.Size(100, 20)
        Me.txtProfileName.TabIndex = 4
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(51, 177)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(262, 95)
        Me.ListBox1.TabIndex = 5
        '
        'chkAddVerticalCurves
        '
        Me.chkAddVerticalCurves.AutoSize = True
        Me.chkAddVerticalCurves.Location = New System.Drawing.Point(51, 278)
        Me.chkAddVerticalCurves.Name = "chkAddVerticalCurves"
        Me.chkAddVerticalCurves.Size = New System.Drawing.Size(119, 17)
        Me.chkAddVerticalCurves.TabIndex = 6
        Me.chkAddVerticalCurves.Text = "Add Vertical Curves"
        Me.chkAddVerticalCurves.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(46, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(267, 29)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "New Profile Name is the same as an Existing Profile. Please enter a name that doe" & _
    "s not already exist"
        Me.Label1.Visible = False
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(49, 313)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.TabIndex = 8
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(154, 313)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Profile Name"
        '
        'lblLayer
        '
        Me.lblLayer.Location = New System.Drawing.Point(163, 17)
        Me.lblLayer.Name = "lblLayer"
        Me.lblLayer.Size = New System.Drawing.Size(150, 23)
        Me.lblLayer.TabIndex = 11
        '
        'frmSelectProfileDrawTangent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(335, 378)
        Me.Controls.Add(Me.lblLayer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkAddVerticalCurves)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.txtProfileName)
        Me.Controls.Add(Me.rb_replace)
        Me.Controls.Add(Me.rb_AddNew)
        Me.Controls.Add(Me.chkAddToDatabase)
        Me.Controls.Add(Me.chk_delete_layer)
        Me.Name = "frmSelectProfileDrawTangent"
        Me.Text = "Select Profile"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chk_delete_layer As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddToDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents rb_AddNew As System.Windows.Forms.RadioButton
    Friend WithEvents rb_replace As System.Windows.Forms.RadioButton
    Friend WithEvents txtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents chkAddVerticalCurves As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLayer As System.Windows.Forms.Label
End Class
