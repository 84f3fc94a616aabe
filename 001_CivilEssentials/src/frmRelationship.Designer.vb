<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelationship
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboControlled = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdSelectCogoPoint = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblRefPointNum = New System.Windows.Forms.Label()
        Me.gpbxRefCogo = New System.Windows.Forms.GroupBox()
        Me.gpbxRefBlock = New System.Windows.Forms.GroupBox()
        Me.lstRefAttributes = New System.Windows.Forms.ListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdSelectBlock = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.gpbxRefText = New System.Windows.Forms.GroupBox()
        Me.cmdSelectText = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cboReference = New System.Windows.Forms.ComboBox()
        Me.gpbxUpdateCogo = New System.Windows.Forms.GroupBox()
        Me.lblUpdatePointNum = New System.Windows.Forms.Label()
        Me.cmeSelectCogo2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gpbxUpdateBlock = New System.Windows.Forms.GroupBox()
        Me.lstUpdateAttributes = New System.Windows.Forms.ListBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdSelectBlock2 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gpbxUpdateText = New System.Windows.Forms.GroupBox()
        Me.cmdSelectText2 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.gpbxRefCogo.SuspendLayout()
        Me.gpbxRefBlock.SuspendLayout()
        Me.gpbxRefText.SuspendLayout()
        Me.gpbxUpdateCogo.SuspendLayout()
        Me.gpbxUpdateBlock.SuspendLayout()
        Me.gpbxUpdateText.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Reference Information"
        '
        'cboControlled
        '
        Me.cboControlled.FormattingEnabled = True
        Me.cboControlled.Items.AddRange(New Object() {"AECC Cogo Point Elevation", "Block Attribute", "Text"})
        Me.cboControlled.Location = New System.Drawing.Point(124, 248)
        Me.cboControlled.Name = "cboControlled"
        Me.cboControlled.Size = New System.Drawing.Size(289, 21)
        Me.cboControlled.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Reference Item"
        '
        'cmdSelectCogoPoint
        '
        Me.cmdSelectCogoPoint.Location = New System.Drawing.Point(155, 19)
        Me.cmdSelectCogoPoint.Name = "cmdSelectCogoPoint"
        Me.cmdSelectCogoPoint.Size = New System.Drawing.Size(30, 27)
        Me.cmdSelectCogoPoint.TabIndex = 2
        Me.cmdSelectCogoPoint.Text = "...."
        Me.cmdSelectCogoPoint.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Pick AECC Cogo Point"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Cogo Point Number"
        '
        'lblRefPointNum
        '
        Me.lblRefPointNum.AutoSize = True
        Me.lblRefPointNum.Location = New System.Drawing.Point(152, 62)
        Me.lblRefPointNum.Name = "lblRefPointNum"
        Me.lblRefPointNum.Size = New System.Drawing.Size(39, 13)
        Me.lblRefPointNum.TabIndex = 3
        Me.lblRefPointNum.Text = "Label9"
        '
        'gpbxRefCogo
        '
        Me.gpbxRefCogo.Controls.Add(Me.lblRefPointNum)
        Me.gpbxRefCogo.Controls.Add(Me.cmdSelectCogoPoint)
        Me.gpbxRefCogo.Controls.Add(Me.Label2)
        Me.gpbxRefCogo.Controls.Add(Me.Label3)
        Me.gpbxRefCogo.Location = New System.Drawing.Point(124, 81)
        Me.gpbxRefCogo.Name = "gpbxRefCogo"
        Me.gpbxRefCogo.Size = New System.Drawing.Size(289, 136)
        Me.gpbxRefCogo.TabIndex = 5
        Me.gpbxRefCogo.TabStop = False
        Me.gpbxRefCogo.Text = "Aecc Cogo Point"
        Me.gpbxRefCogo.Visible = False
        '
        'gpbxRefBlock
        '
        Me.gpbxRefBlock.Controls.Add(Me.lstRefAttributes)
        Me.gpbxRefBlock.Controls.Add(Me.Label11)
        Me.gpbxRefBlock.Controls.Add(Me.cmdSelectBlock)
        Me.gpbxRefBlock.Controls.Add(Me.Label10)
        Me.gpbxRefBlock.Location = New System.Drawing.Point(590, 9)
        Me.gpbxRefBlock.Name = "gpbxRefBlock"
        Me.gpbxRefBlock.Size = New System.Drawing.Size(557, 137)
        Me.gpbxRefBlock.TabIndex = 6
        Me.gpbxRefBlock.TabStop = False
        Me.gpbxRefBlock.Text = "Block Attributes"
        Me.gpbxRefBlock.Visible = False
        '
        'lstRefAttributes
        '
        Me.lstRefAttributes.FormattingEnabled = True
        Me.lstRefAttributes.Location = New System.Drawing.Point(135, 62)
        Me.lstRefAttributes.Name = "lstRefAttributes"
        Me.lstRefAttributes.Size = New System.Drawing.Size(95, 69)
        Me.lstRefAttributes.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(18, 62)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(111, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Attribute for Elevation:"
        '
        'cmdSelectBlock
        '
        Me.cmdSelectBlock.Location = New System.Drawing.Point(153, 19)
        Me.cmdSelectBlock.Name = "cmdSelectBlock"
        Me.cmdSelectBlock.Size = New System.Drawing.Size(30, 27)
        Me.cmdSelectBlock.TabIndex = 1
        Me.cmdSelectBlock.Text = "..."
        Me.cmdSelectBlock.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(58, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Pick Block"
        '
        'gpbxRefText
        '
        Me.gpbxRefText.Controls.Add(Me.cmdSelectText)
        Me.gpbxRefText.Controls.Add(Me.Label12)
        Me.gpbxRefText.Location = New System.Drawing.Point(613, 155)
        Me.gpbxRefText.Name = "gpbxRefText"
        Me.gpbxRefText.Size = New System.Drawing.Size(557, 136)
        Me.gpbxRefText.TabIndex = 6
        Me.gpbxRefText.TabStop = False
        Me.gpbxRefText.Text = "Text"
        Me.gpbxRefText.Visible = False
        '
        'cmdSelectText
        '
        Me.cmdSelectText.Location = New System.Drawing.Point(155, 19)
        Me.cmdSelectText.Name = "cmdSelectText"
        Me.cmdSelectText.Size = New System.Drawing.Size(30, 27)
        Me.cmdSelectText.TabIndex = 1
        Me.cmdSelectText.Text = "..."
        Me.cmdSelectText.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(19, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Pick Text"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(364, 533)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 37)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cboReference
        '
        Me.cboReference.FormattingEnabled = True
        Me.cboReference.Items.AddRange(New Object() {"AECC Cogo Point Elevation", "Block Attribute", "Text"})
        Me.cboReference.Location = New System.Drawing.Point(124, 45)
        Me.cboReference.Name = "cboReference"
        Me.cboReference.Size = New System.Drawing.Size(289, 21)
        Me.cboReference.TabIndex = 8
        '
        'gpbxUpdateCogo
        '
        Me.gpbxUpdateCogo.Controls.Add(Me.lblUpdatePointNum)
        Me.gpbxUpdateCogo.Controls.Add(Me.cmeSelectCogo2)
        Me.gpbxUpdateCogo.Controls.Add(Me.Label6)
        Me.gpbxUpdateCogo.Controls.Add(Me.Label7)
        Me.gpbxUpdateCogo.Location = New System.Drawing.Point(124, 288)
        Me.gpbxUpdateCogo.Name = "gpbxUpdateCogo"
        Me.gpbxUpdateCogo.Size = New System.Drawing.Size(289, 136)
        Me.gpbxUpdateCogo.TabIndex = 6
        Me.gpbxUpdateCogo.TabStop = False
        Me.gpbxUpdateCogo.Text = "Aecc Cogo Point"
        Me.gpbxUpdateCogo.Visible = False
        '
        'lblUpdatePointNum
        '
        Me.lblUpdatePointNum.AutoSize = True
        Me.lblUpdatePointNum.Location = New System.Drawing.Point(152, 62)
        Me.lblUpdatePointNum.Name = "lblUpdatePointNum"
        Me.lblUpdatePointNum.Size = New System.Drawing.Size(39, 13)
        Me.lblUpdatePointNum.TabIndex = 3
        Me.lblUpdatePointNum.Text = "Label4"
        '
        'cmeSelectCogo2
        '
        Me.cmeSelectCogo2.Location = New System.Drawing.Point(155, 19)
        Me.cmeSelectCogo2.Name = "cmeSelectCogo2"
        Me.cmeSelectCogo2.Size = New System.Drawing.Size(30, 27)
        Me.cmeSelectCogo2.TabIndex = 2
        Me.cmeSelectCogo2.Text = "...."
        Me.cmeSelectCogo2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Cogo Point Number"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Pick AECC Cogo Point"
        '
        'gpbxUpdateBlock
        '
        Me.gpbxUpdateBlock.Controls.Add(Me.lstUpdateAttributes)
        Me.gpbxUpdateBlock.Controls.Add(Me.Label8)
        Me.gpbxUpdateBlock.Controls.Add(Me.cmdSelectBlock2)
        Me.gpbxUpdateBlock.Controls.Add(Me.Label13)
        Me.gpbxUpdateBlock.Location = New System.Drawing.Point(27, 446)
        Me.gpbxUpdateBlock.Name = "gpbxUpdateBlock"
        Me.gpbxUpdateBlock.Size = New System.Drawing.Size(557, 137)
        Me.gpbxUpdateBlock.TabIndex = 7
        Me.gpbxUpdateBlock.TabStop = False
        Me.gpbxUpdateBlock.Text = "Block Attributes"
        Me.gpbxUpdateBlock.Visible = False
        '
        'lstUpdateAttributes
        '
        Me.lstUpdateAttributes.FormattingEnabled = True
        Me.lstUpdateAttributes.Location = New System.Drawing.Point(135, 62)
        Me.lstUpdateAttributes.Name = "lstUpdateAttributes"
        Me.lstUpdateAttributes.Size = New System.Drawing.Size(95, 69)
        Me.lstUpdateAttributes.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 62)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(111, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Attribute for Elevation:"
        '
        'cmdSelectBlock2
        '
        Me.cmdSelectBlock2.Location = New System.Drawing.Point(153, 19)
        Me.cmdSelectBlock2.Name = "cmdSelectBlock2"
        Me.cmdSelectBlock2.Size = New System.Drawing.Size(30, 27)
        Me.cmdSelectBlock2.TabIndex = 1
        Me.cmdSelectBlock2.Text = "..."
        Me.cmdSelectBlock2.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(18, 26)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Pick Block"
        '
        'gpbxUpdateText
        '
        Me.gpbxUpdateText.Controls.Add(Me.cmdSelectText2)
        Me.gpbxUpdateText.Controls.Add(Me.Label14)
        Me.gpbxUpdateText.Location = New System.Drawing.Point(613, 477)
        Me.gpbxUpdateText.Name = "gpbxUpdateText"
        Me.gpbxUpdateText.Size = New System.Drawing.Size(557, 136)
        Me.gpbxUpdateText.TabIndex = 7
        Me.gpbxUpdateText.TabStop = False
        Me.gpbxUpdateText.Text = "Text"
        Me.gpbxUpdateText.Visible = False
        '
        'cmdSelectText2
        '
        Me.cmdSelectText2.Location = New System.Drawing.Point(155, 19)
        Me.cmdSelectText2.Name = "cmdSelectText2"
        Me.cmdSelectText2.Size = New System.Drawing.Size(30, 27)
        Me.cmdSelectText2.TabIndex = 1
        Me.cmdSelectText2.Text = "..."
        Me.cmdSelectText2.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 26)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Pick Text"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 251)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Update Item"
        '
        'frmRelationship
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1223, 581)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.gpbxUpdateText)
        Me.Controls.Add(Me.gpbxUpdateBlock)
        Me.Controls.Add(Me.gpbxUpdateCogo)
        Me.Controls.Add(Me.cboReference)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.gpbxRefBlock)
        Me.Controls.Add(Me.gpbxRefText)
        Me.Controls.Add(Me.gpbxRefCogo)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboControlled)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmRelationship"
        Me.Text = "frmRelationship"
        Me.gpbxRefCogo.ResumeLayout(False)
        Me.gpbxRefCogo.PerformLayout()
        Me.gpbxRefBlock.ResumeLayout(False)
        Me.gpbxRefBlock.PerformLayout()
        Me.gpbxRefText.ResumeLayout(False)
        Me.gpbxRefText.PerformLayout()
        Me.gpbxUpdateCogo.ResumeLayout(False)
        Me.gpbxUpdateCogo.PerformLayout()
        Me.gpbxUpdateBlock.ResumeLayout(False)
        Me.gpbxUpdateBlock.PerformLayout()
        Me.gpbxUpdateText.ResumeLayout(False)
        Me.gpbxUpdateText.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cboControlled As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cmdSelectCogoPoint As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblRefPointNum As Label
    Friend WithEvents gpbxRefCogo As GroupBox
    Friend WithEvents gpbxRefBlock As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cmdSelectBlock As Button
    Friend WithEvents lstRefAttributes As ListBox
    Friend WithEvents Label11 As Label
    Friend WithEvents gpbxRefText As GroupBox
    Friend WithEvents cmdSelectText As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cboReference As ComboBox
    Friend WithEvents gpbxUpdateCogo As GroupBox
    Friend WithEvents lblUpdatePointNum As Label
    Friend WithEvents cmeSelectCogo2 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents gpbxUpdateBlock As GroupBox
    Friend WithEvents lstUpdateAttributes As ListBox
    Friend WithEvents Label8 As Label
    Friend WithEvents cmdSelectBlock2 As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents gpbxUpdateText As GroupBox
    Friend WithEvents cmdSelectText2 As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents Label4 As Label
End Class
