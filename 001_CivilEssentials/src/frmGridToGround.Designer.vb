<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGridToGround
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
        GroupBox3 = New GroupBox()
        Label8 = New Label()
        Label3 = New Label()
        txtGridSize = New TextBox()
        chkGrid = New CheckBox()
        chkContours = New CheckBox()
        chkTriangles = New CheckBox()
        GroupBox2 = New GroupBox()
        Label10 = New Label()
        cboSurfaceStyle = New ComboBox()
        cboLayer = New ComboBox()
        txtDescription = New TextBox()
        Label7 = New Label()
        Label6 = New Label()
        txtOffsetAmount = New TextBox()
        txtSurfaceName = New TextBox()
        Label5 = New Label()
        Label2 = New Label()
        cmdHelp = New Button()
        cmdCancel = New Button()
        cmdOk = New Button()
        Label1 = New Label()
        lstSurface = New ListBox()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(Label8)
        GroupBox3.Controls.Add(Label3)
        GroupBox3.Controls.Add(txtGridSize)
        GroupBox3.Controls.Add(chkGrid)
        GroupBox3.Controls.Add(chkContours)
        GroupBox3.Controls.Add(chkTriangles)
        GroupBox3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox3.Location = New Point(5, 331)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(346, 135)
        GroupBox3.TabIndex = 38
        GroupBox3.TabStop = False
        GroupBox3.Text = "Surface Creation Methods"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label8.Location = New Point(29, 59)
        Label8.Name = "Label8"
        Label8.Size = New Size(232, 13)
        Label8.TabIndex = 5
        Label8.Text = "Only contours that are showing will be procesed"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(30, 100)
        Label3.Name = "Label3"
        Label3.Size = New Size(49, 13)
        Label3.TabIndex = 4
        Label3.Text = "Grid Size"
        ' 
        ' txtGridSize
        ' 
        txtGridSize.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtGridSize.Location = New Point(94, 97)
        txtGridSize.Name = "txtGridSize"
        txtGridSize.Size = New Size(66, 20)
        txtGridSize.TabIndex = 3
        txtGridSize.Text = "10"
        ' 
        ' chkGrid
        ' 
        chkGrid.AutoSize = True
        chkGrid.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkGrid.Location = New Point(12, 80)
        chkGrid.Name = "chkGrid"
        chkGrid.Size = New Size(130, 17)
        chkGrid.TabIndex = 2
        chkGrid.Text = "Sample surface points"
        chkGrid.UseVisualStyleBackColor = True
        ' 
        ' chkContours
        ' 
        chkContours.AutoSize = True
        chkContours.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkContours.Location = New Point(12, 42)
        chkContours.Name = "chkContours"
        chkContours.Size = New Size(141, 17)
        chkContours.TabIndex = 1
        chkContours.Text = "Process visible Contours"
        chkContours.UseVisualStyleBackColor = True
        ' 
        ' chkTriangles
        ' 
        chkTriangles.AutoSize = True
        chkTriangles.Checked = True
        chkTriangles.CheckState = CheckState.Checked
        chkTriangles.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkTriangles.Location = New Point(12, 19)
        chkTriangles.Name = "chkTriangles"
        chkTriangles.Size = New Size(150, 17)
        chkTriangles.TabIndex = 0
        chkTriangles.Text = "Process Surface Triangles"
        chkTriangles.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(Label10)
        GroupBox2.Controls.Add(cboSurfaceStyle)
        GroupBox2.Controls.Add(cboLayer)
        GroupBox2.Controls.Add(txtDescription)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(txtOffsetAmount)
        GroupBox2.Controls.Add(txtSurfaceName)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(5, 178)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(346, 144)
        GroupBox2.TabIndex = 37
        GroupBox2.TabStop = False
        GroupBox2.Text = "New Offset Surface Properties"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label10.Location = New Point(16, 109)
        Label10.Name = "Label10"
        Label10.Size = New Size(70, 13)
        Label10.TabIndex = 36
        Label10.Text = "Surface Style"
        ' 
        ' cboSurfaceStyle
        ' 
        cboSurfaceStyle.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboSurfaceStyle.FormattingEnabled = True
        cboSurfaceStyle.Location = New Point(147, 109)
        cboSurfaceStyle.Name = "cboSurfaceStyle"
        cboSurfaceStyle.Size = New Size(142, 21)
        cboSurfaceStyle.TabIndex = 35
        ' 
        ' cboLayer
        ' 
        cboLayer.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboLayer.FormattingEnabled = True
        cboLayer.Location = New Point(147, 85)
        cboLayer.Name = "cboLayer"
        cboLayer.Size = New Size(142, 21)
        cboLayer.TabIndex = 34
        ' 
        ' txtDescription
        ' 
        txtDescription.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtDescription.Location = New Point(147, 62)
        txtDescription.Name = "txtDescription"
        txtDescription.Size = New Size(142, 20)
        txtDescription.TabIndex = 33
        txtDescription.Text = "Transformation Surface"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label7.Location = New Point(16, 85)
        Label7.Name = "Label7"
        Label7.Size = New Size(33, 13)
        Label7.TabIndex = 32
        Label7.Text = "Layer"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label6.Location = New Point(16, 62)
        Label6.Name = "Label6"
        Label6.Size = New Size(60, 13)
        Label6.TabIndex = 31
        Label6.Text = "Description"
        ' 
        ' txtOffsetAmount
        ' 
        txtOffsetAmount.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtOffsetAmount.Location = New Point(147, 39)
        txtOffsetAmount.Name = "txtOffsetAmount"
        txtOffsetAmount.Size = New Size(142, 20)
        txtOffsetAmount.TabIndex = 30
        txtOffsetAmount.Text = "1"
        ' 
        ' txtSurfaceName
        ' 
        txtSurfaceName.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtSurfaceName.Location = New Point(147, 16)
        txtSurfaceName.Name = "txtSurfaceName"
        txtSurfaceName.Size = New Size(142, 20)
        txtSurfaceName.TabIndex = 29
        txtSurfaceName.Text = "TransformSurface"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label5.Location = New Point(16, 16)
        Label5.Name = "Label5"
        Label5.Size = New Size(35, 13)
        Label5.TabIndex = 28
        Label5.Text = "Name"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.Location = New Point(16, 39)
        Label2.Name = "Label2"
        Label2.Size = New Size(110, 13)
        Label2.TabIndex = 26
        Label2.Text = "Transformation Factor"
        ' 
        ' cmdHelp
        ' 
        cmdHelp.Location = New Point(247, 481)
        cmdHelp.Name = "cmdHelp"
        cmdHelp.Size = New Size(107, 30)
        cmdHelp.TabIndex = 36
        cmdHelp.Text = "Help"
        cmdHelp.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Location = New Point(124, 481)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(105, 31)
        cmdCancel.TabIndex = 35
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdOk
        ' 
        cmdOk.Location = New Point(4, 480)
        cmdOk.Name = "cmdOk"
        cmdOk.Size = New Size(105, 33)
        cmdOk.TabIndex = 34
        cmdOk.Text = "Ok"
        cmdOk.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = SystemColors.Desktop
        Label1.Location = New Point(14, 12)
        Label1.Name = "Label1"
        Label1.Size = New Size(108, 13)
        Label1.TabIndex = 33
        Label1.Text = "Surface To Offset"
        ' 
        ' lstSurface
        ' 
        lstSurface.FormattingEnabled = True
        lstSurface.Location = New Point(150, 12)
        lstSurface.Name = "lstSurface"
        lstSurface.Size = New Size(205, 160)
        lstSurface.TabIndex = 32
        ' 
        ' frmGridToGround
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(374, 531)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(cmdHelp)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOk)
        Controls.Add(Label1)
        Controls.Add(lstSurface)
        Name = "frmGridToGround"
        Text = "Grid To Ground"
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtGridSize As TextBox
    Friend WithEvents chkGrid As CheckBox
    Friend WithEvents chkContours As CheckBox
    Friend WithEvents chkTriangles As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cboSurfaceStyle As ComboBox
    Friend WithEvents cboLayer As ComboBox
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtOffsetAmount As TextBox
    Friend WithEvents txtSurfaceName As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents lstSurface As ListBox
End Class
