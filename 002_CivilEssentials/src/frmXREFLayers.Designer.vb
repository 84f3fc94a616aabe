<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXREFLayers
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
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_Linetype = New System.Windows.Forms.RadioButton()
        Me.rb_Color = New System.Windows.Forms.RadioButton()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.ListViewLayers = New System.Windows.Forms.ListView()
        Me.ColumnHeaderLayerName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderPropertyValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderPropertyValueXref = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(310, 316)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 34)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_Linetype)
        Me.GroupBox1.Controls.Add(Me.rb_Color)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 54)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "XREF Layer Property to Compare"
        '
        'rb_Linetype
        '
        Me.rb_Linetype.AutoSize = True
        Me.rb_Linetype.Location = New System.Drawing.Point(80, 24)
        Me.rb_Linetype.Name = "rb_Linetype"
        Me.rb_Linetype.Size = New System.Drawing.Size(65, 17)
        Me.rb_Linetype.TabIndex = 1
        Me.rb_Linetype.Text = "Linetype"
        Me.rb_Linetype.UseVisualStyleBackColor = True
        '
        'rb_Color
        '
        Me.rb_Color.AutoSize = True
        Me.rb_Color.Checked = True
        Me.rb_Color.Location = New System.Drawing.Point(15, 24)
        Me.rb_Color.Name = "rb_Color"
        Me.rb_Color.Size = New System.Drawing.Size(49, 17)
        Me.rb_Color.TabIndex = 0
        Me.rb_Color.TabStop = True
        Me.rb_Color.Text = "Color"
        Me.rb_Color.UseVisualStyleBackColor = True
        '
        'ButtonReset
        '
        Me.ButtonReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonReset.Location = New System.Drawing.Point(222, 316)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(72, 34)
        Me.ButtonReset.TabIndex = 7
        Me.ButtonReset.Text = "Reset Selected"
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'ListViewLayers
        '
        Me.ListViewLayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderLayerName, Me.ColumnHeaderPropertyValue, Me.ColumnHeaderPropertyValueXref})
        Me.ListViewLayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewLayers.Location = New System.Drawing.Point(13, 76)
        Me.ListViewLayers.Name = "ListViewLayers"
        Me.ListViewLayers.Size = New System.Drawing.Size(369, 234)
        Me.ListViewLayers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewLayers.TabIndex = 8
        Me.ListViewLayers.UseCompatibleStateImageBehavior = False
        Me.ListViewLayers.View = System.Windows.Forms.View.List
        '
        'ColumnHeaderLayerName
        '
        Me.ColumnHeaderLayerName.Text = "Layer Name"
        Me.ColumnHeaderLayerName.Width = 120
        '
        'ColumnHeaderPropertyValue
        '
        Me.ColumnHeaderPropertyValue.Text = "Drawing Value"
        Me.ColumnHeaderPropertyValue.Width = 120
        '
        'ColumnHeaderPropertyValueXref
        '
        Me.ColumnHeaderPropertyValueXref.Text = "XREF Value"
        Me.ColumnHeaderPropertyValueXref.Width = 120
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdHelp.Location = New System.Drawing.Point(134, 316)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 34)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmXREFLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 362)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.ListViewLayers)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(410, 400)
        Me.Name = "frmXREFLayers"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Reset XREF Layers"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_Linetype As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Color As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents ListViewLayers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderLayerName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderPropertyValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderPropertyValueXref As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
