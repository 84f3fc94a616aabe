<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmACADConvert
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkUseLayer = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLayer = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.chkDelete = New System.Windows.Forms.CheckBox()
        Me.lstAcadObjType = New System.Windows.Forms.ListBox()
        Me.lblLayerFilter = New System.Windows.Forms.Label()
        Me.lstLayers = New System.Windows.Forms.ComboBox()
        Me.chkUseLayerFilter = New System.Windows.Forms.CheckBox()
        Me.grpBlock = New System.Windows.Forms.GroupBox()
        Me.lstAtts = New System.Windows.Forms.ListBox()
        Me.cmdPickBlk = New System.Windows.Forms.Button()
        Me.lstBlocks = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.grpBlock.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.chkUseLayer)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.txtLayer)
        Me.Frame1.Controls.Add(Me.txtName)
        Me.Frame1.Controls.Add(Me.txtDesc)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(418, 100)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "AECC Point Default Properties:"
        '
        'chkUseLayer
        '
        Me.chkUseLayer.AutoSize = True
        Me.chkUseLayer.Location = New System.Drawing.Point(203, 23)
        Me.chkUseLayer.Name = "chkUseLayer"
        Me.chkUseLayer.Size = New System.Drawing.Size(139, 17)
        Me.chkUseLayer.TabIndex = 2
        Me.chkUseLayer.Text = "Use Object Layer Name"
        Me.chkUseLayer.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(200, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Layer:"
        '
        'txtLayer
        '
        Me.txtLayer.Location = New System.Drawing.Point(254, 56)
        Me.txtLayer.Name = "txtLayer"
        Me.txtLayer.Size = New System.Drawing.Size(158, 20)
        Me.txtLayer.TabIndex = 4
        Me.txtLayer.Text = "0"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(86, 56)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(95, 20)
        Me.txtName.TabIndex = 3
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(86, 20)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(95, 20)
        Me.txtDesc.TabIndex = 1
        Me.txtDesc.Text = "."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Name Prefix:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Description:"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.chkDelete)
        Me.Frame2.Controls.Add(Me.lstAcadObjType)
        Me.Frame2.Controls.Add(Me.lblLayerFilter)
        Me.Frame2.Controls.Add(Me.lstLayers)
        Me.Frame2.Controls.Add(Me.chkUseLayerFilter)
        Me.Frame2.Location = New System.Drawing.Point(12, 131)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(226, 246)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Convert from:"
        '
        'chkDelete
        '
        Me.chkDelete.AutoSize = True
        Me.chkDelete.Location = New System.Drawing.Point(9, 146)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(171, 17)
        Me.chkDelete.TabIndex = 2
        Me.chkDelete.Text = "Delete Object after Conversion"
        Me.chkDelete.UseVisualStyleBackColor = True
        '
        'lstAcadObjType
        '
        Me.lstAcadObjType.FormattingEnabled = True
        Me.lstAcadObjType.Location = New System.Drawing.Point(9, 19)
        Me.lstAcadObjType.Name = "lstAcadObjType"
        Me.lstAcadObjType.Size = New System.Drawing.Size(206, 121)
        Me.lstAcadObjType.TabIndex = 1
        '
        'lblLayerFilter
        '
        Me.lblLayerFilter.AutoSize = True
        Me.lblLayerFilter.Location = New System.Drawing.Point(6, 219)
        Me.lblLayerFilter.Name = "lblLayerFilter"
        Me.lblLayerFilter.Size = New System.Drawing.Size(61, 13)
        Me.lblLayerFilter.TabIndex = 5
        Me.lblLayerFilter.Text = "Layer Filter:"
        Me.lblLayerFilter.Visible = False
        '
        'lstLayers
        '
        Me.lstLayers.FormattingEnabled = True
        Me.lstLayers.Location = New System.Drawing.Point(73, 216)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.Size = New System.Drawing.Size(142, 21)
        Me.lstLayers.TabIndex = 4
        Me.lstLayers.Visible = False
        '
        'chkUseLayerFilter
        '
        Me.chkUseLayerFilter.AccessibleDescription = ""
        Me.chkUseLayerFilter.AutoSize = True
        Me.chkUseLayerFilter.Location = New System.Drawing.Point(9, 193)
        Me.chkUseLayerFilter.Name = "chkUseLayerFilter"
        Me.chkUseLayerFilter.Size = New System.Drawing.Size(99, 17)
        Me.chkUseLayerFilter.TabIndex = 3
        Me.chkUseLayerFilter.Text = "Use Layer Filter"
        Me.chkUseLayerFilter.UseVisualStyleBackColor = True
        '
        'grpBlock
        '
        Me.grpBlock.Controls.Add(Me.lstAtts)
        Me.grpBlock.Controls.Add(Me.cmdPickBlk)
        Me.grpBlock.Controls.Add(Me.lstBlocks)
        Me.grpBlock.Controls.Add(Me.Label2)
        Me.grpBlock.Location = New System.Drawing.Point(255, 131)
        Me.grpBlock.Name = "grpBlock"
        Me.grpBlock.Size = New System.Drawing.Size(169, 246)
        Me.grpBlock.TabIndex = 2
        Me.grpBlock.TabStop = False
        Me.grpBlock.Text = "Block w Attribute Option:"
        Me.grpBlock.Visible = False
        '
        'lstAtts
        '
        Me.lstAtts.FormattingEnabled = True
        Me.lstAtts.Location = New System.Drawing.Point(11, 84)
        Me.lstAtts.Name = "lstAtts"
        Me.lstAtts.Size = New System.Drawing.Size(151, 121)
        Me.lstAtts.TabIndex = 3
        Me.lstAtts.Visible = False
        '
        'cmdPickBlk
        '
        Me.cmdPickBlk.Location = New System.Drawing.Point(139, 57)
        Me.cmdPickBlk.Name = "cmdPickBlk"
        Me.cmdPickBlk.Size = New System.Drawing.Size(24, 19)
        Me.cmdPickBlk.TabIndex = 2
        Me.cmdPickBlk.Text = "..."
        Me.cmdPickBlk.UseVisualStyleBackColor = True
        Me.cmdPickBlk.Visible = False
        '
        'lstBlocks
        '
        Me.lstBlocks.FormattingEnabled = True
        Me.lstBlocks.Location = New System.Drawing.Point(11, 57)
        Me.lstBlocks.Name = "lstBlocks"
        Me.lstBlocks.Size = New System.Drawing.Size(122, 21)
        Me.lstBlocks.TabIndex = 1
        Me.lstBlocks.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Block Name:"
        '
        'cmdConvert
        '
        Me.cmdConvert.Location = New System.Drawing.Point(12, 394)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(125, 25)
        Me.cmdConvert.TabIndex = 4
        Me.cmdConvert.Text = "Convert"
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(299, 394)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(125, 25)
        Me.cmdQuit.TabIndex = 5
        Me.cmdQuit.Text = "Quit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'frmACADConvert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 428)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.cmdConvert)
        Me.Controls.Add(Me.grpBlock)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmACADConvert"
        Me.Text = "AECC Point Default Properties:"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.grpBlock.ResumeLayout(False)
        Me.grpBlock.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents chkUseLayer As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLayer As System.Windows.Forms.TextBox
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseLayerFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lstLayers As System.Windows.Forms.ComboBox
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents lstAcadObjType As System.Windows.Forms.ListBox
    Friend WithEvents lblLayerFilter As System.Windows.Forms.Label
    Friend WithEvents grpBlock As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPickBlk As System.Windows.Forms.Button
    Friend WithEvents lstBlocks As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstAtts As System.Windows.Forms.ListBox
    Friend WithEvents cmdConvert As System.Windows.Forms.Button
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
End Class
