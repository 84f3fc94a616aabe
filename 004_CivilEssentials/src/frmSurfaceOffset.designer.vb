<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurfaceOffset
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
        Me.lstSurface = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboSurfaceStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbBoundingBox = New System.Windows.Forms.RadioButton()
        Me.rbOriginalSurface = New System.Windows.Forms.RadioButton()
        Me.cboLayer = New System.Windows.Forms.ComboBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOffsetAmount = New System.Windows.Forms.TextBox()
        Me.txtSurfaceName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGridSize = New System.Windows.Forms.TextBox()
        Me.chkGrid = New System.Windows.Forms.CheckBox()
        Me.chkContours = New System.Windows.Forms.CheckBox()
        Me.chkTriangles = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstSurface
        '
        Me.lstSurface.FormattingEnabled = True
        Me.lstSurface.Location = New System.Drawing.Point(164, 9)
        Me.lstSurface.Name = "lstSurface"
        Me.lstSurface.Size = New System.Drawing.Size(205, 160)
        Me.lstSurface.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label1.Location = New System.Drawing.Point(28, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Surface To Offset"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(18, 518)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(105, 33)
        Me.cmdOk.TabIndex = 26
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(138, 519)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 31)
        Me.cmdCancel.TabIndex = 27
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(261, 519)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(107, 30)
        Me.cmdHelp.TabIndex = 28
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.cboSurfaceStyle)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.cboLayer)
        Me.GroupBox2.Controls.Add(Me.txtDescription)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtOffsetAmount)
        Me.GroupBox2.Controls.Add(Me.txtSurfaceName)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(19, 175)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(346, 188)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "New Offset Surface Properties"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 109)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Surface Style"
        '
        'cboSurfaceStyle
        '
        Me.cboSurfaceStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSurfaceStyle.FormattingEnabled = True
        Me.cboSurfaceStyle.Location = New System.Drawing.Point(147, 109)
        Me.cboSurfaceStyle.Name = "cboSurfaceStyle"
        Me.cboSurfaceStyle.Size = New System.Drawing.Size(142, 21)
        Me.cboSurfaceStyle.TabIndex = 35
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbBoundingBox)
        Me.GroupBox1.Controls.Add(Me.rbOriginalSurface)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(147, 126)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(166, 49)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        '
        'rbBoundingBox
        '
        Me.rbBoundingBox.AutoSize = True
        Me.rbBoundingBox.Location = New System.Drawing.Point(9, 26)
        Me.rbBoundingBox.Name = "rbBoundingBox"
        Me.rbBoundingBox.Size = New System.Drawing.Size(131, 17)
        Me.rbBoundingBox.TabIndex = 6
        Me.rbBoundingBox.Text = "Select a bounding box"
        Me.rbBoundingBox.UseVisualStyleBackColor = True
        '
        'rbOriginalSurface
        '
        Me.rbOriginalSurface.AutoSize = True
        Me.rbOriginalSurface.Checked = True
        Me.rbOriginalSurface.Location = New System.Drawing.Point(9, 9)
        Me.rbOriginalSurface.Name = "rbOriginalSurface"
        Me.rbOriginalSurface.Size = New System.Drawing.Size(144, 17)
        Me.rbOriginalSurface.TabIndex = 5
        Me.rbOriginalSurface.TabStop = True
        Me.rbOriginalSurface.Text = "Same as Original Surface"
        Me.rbOriginalSurface.UseVisualStyleBackColor = True
        '
        'cboLayer
        '
        Me.cboLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLayer.FormattingEnabled = True
        Me.cboLayer.Location = New System.Drawing.Point(147, 85)
        Me.cboLayer.Name = "cboLayer"
        Me.cboLayer.Size = New System.Drawing.Size(142, 21)
        Me.cboLayer.TabIndex = 34
        '
        'txtDescription
        '
        Me.txtDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Location = New System.Drawing.Point(147, 62)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(142, 20)
        Me.txtDescription.TabIndex = 33
        Me.txtDescription.Text = "Offset Surface"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Layer"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Description"
        '
        'txtOffsetAmount
        '
        Me.txtOffsetAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOffsetAmount.Location = New System.Drawing.Point(147, 39)
        Me.txtOffsetAmount.Name = "txtOffsetAmount"
        Me.txtOffsetAmount.Size = New System.Drawing.Size(142, 20)
        Me.txtOffsetAmount.TabIndex = 30
        Me.txtOffsetAmount.Text = "1"
        '
        'txtSurfaceName
        '
        Me.txtSurfaceName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurfaceName.Location = New System.Drawing.Point(147, 16)
        Me.txtSurfaceName.Name = "txtSurfaceName"
        Me.txtSurfaceName.Size = New System.Drawing.Size(142, 20)
        Me.txtSurfaceName.TabIndex = 29
        Me.txtSurfaceName.Text = "OffsetSurface"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 135)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "New Surface Boundaries"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Amount to Offset"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtGridSize)
        Me.GroupBox3.Controls.Add(Me.chkGrid)
        Me.GroupBox3.Controls.Add(Me.chkContours)
        Me.GroupBox3.Controls.Add(Me.chkTriangles)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(19, 369)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(346, 135)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Surface Creation Methods"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(29, 59)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(232, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Only contours that are showing will be procesed"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(30, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Grid Size"
        '
        'txtGridSize
        '
        Me.txtGridSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGridSize.Location = New System.Drawing.Point(94, 97)
        Me.txtGridSize.Name = "txtGridSize"
        Me.txtGridSize.Size = New System.Drawing.Size(66, 20)
        Me.txtGridSize.TabIndex = 3
        Me.txtGridSize.Text = "10"
        '
        'chkGrid
        '
        Me.chkGrid.AutoSize = True
        Me.chkGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGrid.Location = New System.Drawing.Point(12, 80)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(130, 17)
        Me.chkGrid.TabIndex = 2
        Me.chkGrid.Text = "Sample surface points"
        Me.chkGrid.UseVisualStyleBackColor = True
        '
        'chkContours
        '
        Me.chkContours.AutoSize = True
        Me.chkContours.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkContours.Location = New System.Drawing.Point(12, 42)
        Me.chkContours.Name = "chkContours"
        Me.chkContours.Size = New System.Drawing.Size(141, 17)
        Me.chkContours.TabIndex = 1
        Me.chkContours.Text = "Process visible Contours"
        Me.chkContours.UseVisualStyleBackColor = True
        '
        'chkTriangles
        '
        Me.chkTriangles.AutoSize = True
        Me.chkTriangles.Checked = True
        Me.chkTriangles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTriangles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTriangles.Location = New System.Drawing.Point(12, 19)
        Me.chkTriangles.Name = "chkTriangles"
        Me.chkTriangles.Size = New System.Drawing.Size(150, 17)
        Me.chkTriangles.TabIndex = 0
        Me.chkTriangles.Text = "Process Surface Triangles"
        Me.chkTriangles.UseVisualStyleBackColor = True
        '
        'frmSurfaceOffset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(387, 566)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstSurface)
        Me.Name = "frmSurfaceOffset"
        Me.Text = "Surface Offset"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstSurface As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cboSurfaceStyle As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbBoundingBox As RadioButton
    Friend WithEvents rbOriginalSurface As RadioButton
    Friend WithEvents cboLayer As ComboBox
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtOffsetAmount As TextBox
    Friend WithEvents txtSurfaceName As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtGridSize As TextBox
    Friend WithEvents chkGrid As CheckBox
    Friend WithEvents chkContours As CheckBox
    Friend WithEvents chkTriangles As CheckBox
    Friend WithEvents Label8 As Label
End Class
