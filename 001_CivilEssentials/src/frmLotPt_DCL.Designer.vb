<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotPt_DCL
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbSelect = New System.Windows.Forms.RadioButton
        Me.rbLayer = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtDescriptor = New System.Windows.Forms.TextBox
        Me.rbNone = New System.Windows.Forms.RadioButton
        Me.rbAddDescriptor = New System.Windows.Forms.RadioButton
        Me.rbAddElevation = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtStart = New System.Windows.Forms.TextBox
        Me.txtLayer = New System.Windows.Forms.TextBox
        Me.txtDistance = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.gpbxPointGroup = New System.Windows.Forms.GroupBox
        Me.cboPointGroup = New System.Windows.Forms.ComboBox
        Me.lblPointGroup = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gpbxPointGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbSelect)
        Me.GroupBox1.Controls.Add(Me.rbLayer)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(269, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Entity Selection"
        '
        'rbSelect
        '
        Me.rbSelect.AutoSize = True
        Me.rbSelect.Location = New System.Drawing.Point(22, 41)
        Me.rbSelect.Name = "rbSelect"
        Me.rbSelect.Size = New System.Drawing.Size(55, 17)
        Me.rbSelect.TabIndex = 1
        Me.rbSelect.Text = "Select"
        Me.rbSelect.UseVisualStyleBackColor = True
        '
        'rbLayer
        '
        Me.rbLayer.AutoSize = True
        Me.rbLayer.Checked = True
        Me.rbLayer.Location = New System.Drawing.Point(22, 18)
        Me.rbLayer.Name = "rbLayer"
        Me.rbLayer.Size = New System.Drawing.Size(51, 17)
        Me.rbLayer.TabIndex = 0
        Me.rbLayer.TabStop = True
        Me.rbLayer.Text = "Layer"
        Me.rbLayer.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDescriptor)
        Me.GroupBox2.Controls.Add(Me.rbNone)
        Me.GroupBox2.Controls.Add(Me.rbAddDescriptor)
        Me.GroupBox2.Controls.Add(Me.rbAddElevation)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtDescription)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 82)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(268, 111)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Description Attribute"
        '
        'txtDescriptor
        '
        Me.txtDescriptor.Location = New System.Drawing.Point(123, 61)
        Me.txtDescriptor.Name = "txtDescriptor"
        Me.txtDescriptor.Size = New System.Drawing.Size(114, 20)
        Me.txtDescriptor.TabIndex = 5
        '
        'rbNone
        '
        Me.rbNone.AutoSize = True
        Me.rbNone.Location = New System.Drawing.Point(22, 85)
        Me.rbNone.Name = "rbNone"
        Me.rbNone.Size = New System.Drawing.Size(51, 17)
        Me.rbNone.TabIndex = 4
        Me.rbNone.TabStop = True
        Me.rbNone.Text = "None"
        Me.rbNone.UseVisualStyleBackColor = True
        '
        'rbAddDescriptor
        '
        Me.rbAddDescriptor.AutoSize = True
        Me.rbAddDescriptor.Location = New System.Drawing.Point(22, 62)
        Me.rbAddDescriptor.Name = "rbAddDescriptor"
        Me.rbAddDescriptor.Size = New System.Drawing.Size(95, 17)
        Me.rbAddDescriptor.TabIndex = 3
        Me.rbAddDescriptor.TabStop = True
        Me.rbAddDescriptor.Text = "Add Descriptor"
        Me.rbAddDescriptor.UseVisualStyleBackColor = True
        '
        'rbAddElevation
        '
        Me.rbAddElevation.AutoSize = True
        Me.rbAddElevation.Location = New System.Drawing.Point(22, 39)
        Me.rbAddElevation.Name = "rbAddElevation"
        Me.rbAddElevation.Size = New System.Drawing.Size(91, 17)
        Me.rbAddElevation.TabIndex = 2
        Me.rbAddElevation.TabStop = True
        Me.rbAddElevation.Text = "Add Elevation"
        Me.rbAddElevation.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Description Layer"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(123, 19)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(114, 20)
        Me.txtDescription.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtStart)
        Me.GroupBox3.Controls.Add(Me.txtLayer)
        Me.GroupBox3.Controls.Add(Me.txtDistance)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 199)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(269, 100)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(124, 65)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(75, 20)
        Me.txtStart.TabIndex = 5
        '
        'txtLayer
        '
        Me.txtLayer.Location = New System.Drawing.Point(124, 39)
        Me.txtLayer.Name = "txtLayer"
        Me.txtLayer.Size = New System.Drawing.Size(113, 20)
        Me.txtLayer.TabIndex = 4
        '
        'txtDistance
        '
        Me.txtDistance.Location = New System.Drawing.Point(124, 13)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(113, 20)
        Me.txtDistance.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Start Number"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Set To Layer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Closest Distance"
        '
        'gpbxPointGroup
        '
        Me.gpbxPointGroup.Controls.Add(Me.cboPointGroup)
        Me.gpbxPointGroup.Controls.Add(Me.lblPointGroup)
        Me.gpbxPointGroup.Location = New System.Drawing.Point(10, 305)
        Me.gpbxPointGroup.Name = "gpbxPointGroup"
        Me.gpbxPointGroup.Size = New System.Drawing.Size(269, 49)
        Me.gpbxPointGroup.TabIndex = 3
        Me.gpbxPointGroup.TabStop = False
        Me.gpbxPointGroup.Text = "Civil 3d Point Group"
        '
        'cboPointGroup
        '
        Me.cboPointGroup.FormattingEnabled = True
        Me.cboPointGroup.Location = New System.Drawing.Point(124, 19)
        Me.cboPointGroup.Name = "cboPointGroup"
        Me.cboPointGroup.Size = New System.Drawing.Size(132, 21)
        Me.cboPointGroup.TabIndex = 1
        '
        'lblPointGroup
        '
        Me.lblPointGroup.AutoSize = True
        Me.lblPointGroup.Location = New System.Drawing.Point(18, 25)
        Me.lblPointGroup.Name = "lblPointGroup"
        Me.lblPointGroup.Size = New System.Drawing.Size(63, 13)
        Me.lblPointGroup.TabIndex = 0
        Me.lblPointGroup.Text = "Point Group"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(50, 368)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(78, 29)
        Me.cmdOk.TabIndex = 4
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(152, 368)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 29)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmLotPt_DCL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 409)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.gpbxPointGroup)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmLotPt_DCL"
        Me.Text = "Place Blocks"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gpbxPointGroup.ResumeLayout(False)
        Me.gpbxPointGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSelect As System.Windows.Forms.RadioButton
    Friend WithEvents rbLayer As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents rbAddDescriptor As System.Windows.Forms.RadioButton
    Friend WithEvents rbAddElevation As System.Windows.Forms.RadioButton
    Friend WithEvents txtDescriptor As System.Windows.Forms.TextBox
    Friend WithEvents rbNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents txtLayer As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gpbxPointGroup As System.Windows.Forms.GroupBox
    Friend WithEvents lblPointGroup As System.Windows.Forms.Label
    Friend WithEvents cboPointGroup As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
