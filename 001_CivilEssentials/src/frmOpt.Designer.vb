<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpt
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
        Me.gbnSSP = New System.Windows.Forms.Button()
        Me.gbnESP = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtPVS = New System.Windows.Forms.NumericUpDown()
        Me.txtES = New System.Windows.Forms.NumericUpDown()
        Me.txtSS = New System.Windows.Forms.NumericUpDown()
        CType(Me.txtPVS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtES, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Start Station"
        '
        'gbnSSP
        '
        Me.gbnSSP.Location = New System.Drawing.Point(215, 4)
        Me.gbnSSP.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnSSP.Name = "gbnSSP"
        Me.gbnSSP.Size = New System.Drawing.Size(38, 20)
        Me.gbnSSP.TabIndex = 2
        Me.gbnSSP.Text = "Pick"
        Me.gbnSSP.UseVisualStyleBackColor = True
        '
        'gbnESP
        '
        Me.gbnESP.Location = New System.Drawing.Point(215, 34)
        Me.gbnESP.Margin = New System.Windows.Forms.Padding(2)
        Me.gbnESP.Name = "gbnESP"
        Me.gbnESP.Size = New System.Drawing.Size(38, 20)
        Me.gbnESP.TabIndex = 5
        Me.gbnESP.Text = "Pick"
        Me.gbnESP.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 37)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "End Station"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 65)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Polyline Vertice Spacing"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(11, 103)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 20)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(163, 103)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 20)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtPVS
        '
        Me.txtPVS.DecimalPlaces = 2
        Me.txtPVS.Location = New System.Drawing.Point(134, 65)
        Me.txtPVS.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPVS.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.txtPVS.Name = "txtPVS"
        Me.txtPVS.Size = New System.Drawing.Size(77, 20)
        Me.txtPVS.TabIndex = 10
        Me.txtPVS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPVS.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'txtES
        '
        Me.txtES.DecimalPlaces = 2
        Me.txtES.Location = New System.Drawing.Point(78, 35)
        Me.txtES.Margin = New System.Windows.Forms.Padding(2)
        Me.txtES.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.txtES.Name = "txtES"
        Me.txtES.Size = New System.Drawing.Size(133, 20)
        Me.txtES.TabIndex = 11
        Me.txtES.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSS
        '
        Me.txtSS.DecimalPlaces = 2
        Me.txtSS.Location = New System.Drawing.Point(78, 5)
        Me.txtSS.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSS.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.txtSS.Name = "txtSS"
        Me.txtSS.Size = New System.Drawing.Size(133, 20)
        Me.txtSS.TabIndex = 12
        Me.txtSS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmOpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 133)
        Me.Controls.Add(Me.txtSS)
        Me.Controls.Add(Me.txtES)
        Me.Controls.Add(Me.txtPVS)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gbnESP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.gbnSSP)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmOpt"
        Me.Text = "Options"
        CType(Me.txtPVS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtES, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents gbnSSP As Button
    Friend WithEvents gbnESP As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents txtPVS As NumericUpDown
    Friend WithEvents txtES As NumericUpDown
    Friend WithEvents txtSS As NumericUpDown
End Class
