<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlocksAtLotEndpoints_Parcels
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
        Me.lstParcels = New System.Windows.Forms.ListBox()
        Me.cboSurface = New System.Windows.Forms.ComboBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAddElevation = New System.Windows.Forms.CheckBox()
        Me.txtDescLayer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtStartNumber = New System.Windows.Forms.TextBox()
        Me.txtSetToLayer = New System.Windows.Forms.TextBox()
        Me.txtClosestDistance = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstParcels
        '
        Me.lstParcels.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstParcels.FormattingEnabled = True
        Me.lstParcels.HorizontalScrollbar = True
        Me.lstParcels.ItemHeight = 16
        Me.lstParcels.Location = New System.Drawing.Point(12, 17)
        Me.lstParcels.Name = "lstParcels"
        Me.lstParcels.ScrollAlwaysVisible = True
        Me.lstParcels.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstParcels.Size = New System.Drawing.Size(315, 164)
        Me.lstParcels.TabIndex = 0
        '
        'cboSurface
        '
        Me.cboSurface.FormattingEnabled = True
        Me.cboSurface.Location = New System.Drawing.Point(111, 370)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.Size = New System.Drawing.Size(218, 21)
        Me.cboSurface.TabIndex = 6
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(50, 403)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(89, 35)
        Me.cmdOk.TabIndex = 7
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmCancel
        '
        Me.cmCancel.Location = New System.Drawing.Point(188, 402)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(87, 35)
        Me.cmCancel.TabIndex = 8
        Me.cmCancel.Text = "Cancel"
        Me.cmCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 376)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Surface"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAddElevation)
        Me.GroupBox1.Controls.Add(Me.txtDescLayer)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 217)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 57)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Description Attribute"
        '
        'chkAddElevation
        '
        Me.chkAddElevation.AutoSize = True
        Me.chkAddElevation.Checked = True
        Me.chkAddElevation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddElevation.Location = New System.Drawing.Point(11, 34)
        Me.chkAddElevation.Name = "chkAddElevation"
        Me.chkAddElevation.Size = New System.Drawing.Size(92, 17)
        Me.chkAddElevation.TabIndex = 0
        Me.chkAddElevation.Text = "Add Elevation"
        Me.chkAddElevation.UseVisualStyleBackColor = True
        '
        'txtDescLayer
        '
        Me.txtDescLayer.Location = New System.Drawing.Point(215, 16)
        Me.txtDescLayer.Name = "txtDescLayer"
        Me.txtDescLayer.Size = New System.Drawing.Size(84, 20)
        Me.txtDescLayer.TabIndex = 1
        Me.txtDescLayer.Text = "xelev"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Description Layer"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtStartNumber)
        Me.GroupBox2.Controls.Add(Me.txtSetToLayer)
        Me.GroupBox2.Controls.Add(Me.txtClosestDistance)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 278)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(315, 82)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'txtStartNumber
        '
        Me.txtStartNumber.Location = New System.Drawing.Point(215, 57)
        Me.txtStartNumber.Name = "txtStartNumber"
        Me.txtStartNumber.Size = New System.Drawing.Size(84, 20)
        Me.txtStartNumber.TabIndex = 2
        '
        'txtSetToLayer
        '
        Me.txtSetToLayer.Location = New System.Drawing.Point(215, 35)
        Me.txtSetToLayer.Name = "txtSetToLayer"
        Me.txtSetToLayer.Size = New System.Drawing.Size(84, 20)
        Me.txtSetToLayer.TabIndex = 1
        '
        'txtClosestDistance
        '
        Me.txtClosestDistance.Location = New System.Drawing.Point(215, 11)
        Me.txtClosestDistance.Name = "txtClosestDistance"
        Me.txtClosestDistance.Size = New System.Drawing.Size(84, 20)
        Me.txtClosestDistance.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Start Number"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Set to Layer"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Closest Distance"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(209, 189)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 1
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'frmBlocksAtLotEndpoints_Parcels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 445)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cboSurface)
        Me.Controls.Add(Me.lstParcels)
        Me.Name = "frmBlocksAtLotEndpoints_Parcels"
        Me.Text = "Place Blocks on Parcels © Example Surveying Inc."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstParcels As System.Windows.Forms.ListBox
    Friend WithEvents cboSurface As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAddElevation As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescLayer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStartNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtSetToLayer As System.Windows.Forms.TextBox
    Friend WithEvents txtClosestDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
End Class
