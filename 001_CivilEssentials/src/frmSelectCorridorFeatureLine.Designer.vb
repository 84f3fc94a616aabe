<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectCorridorFeatureLine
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
        Label1 = New System.Windows.Forms.Label()
        cboCorridor = New System.Windows.Forms.ComboBox()
        Label2 = New System.Windows.Forms.Label()
        lstFeatureline = New System.Windows.Forms.ListBox()
        cmdCancel = New System.Windows.Forms.Button()
        cmdOk = New System.Windows.Forms.Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(43, 13)
        Label1.TabIndex = 0
        Label1.Text = "Corridor"
        ' 
        ' cboCorridor
        ' 
        cboCorridor.FormattingEnabled = True
        cboCorridor.Location = New System.Drawing.Point(70, 6)
        cboCorridor.Name = "cboCorridor"
        cboCorridor.Size = New System.Drawing.Size(185, 21)
        cboCorridor.TabIndex = 1
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(12, 40)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(59, 13)
        Label2.TabIndex = 2
        Label2.Text = "Featureline"
        ' 
        ' lstFeatureline
        ' 
        lstFeatureline.FormattingEnabled = True
        lstFeatureline.Location = New System.Drawing.Point(15, 56)
        lstFeatureline.Name = "lstFeatureline"
        lstFeatureline.Size = New System.Drawing.Size(240, 95)
        lstFeatureline.TabIndex = 3
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Location = New System.Drawing.Point(153, 168)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New System.Drawing.Size(75, 27)
        cmdCancel.TabIndex = 4
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdOk
        ' 
        cmdOk.Location = New System.Drawing.Point(38, 168)
        cmdOk.Name = "cmdOk"
        cmdOk.Size = New System.Drawing.Size(75, 27)
        cmdOk.TabIndex = 5
        cmdOk.Text = "Ok"
        cmdOk.UseVisualStyleBackColor = True
        ' 
        ' frmSelectCorridorFeatureLine
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(292, 225)
        Controls.Add(cmdOk)
        Controls.Add(cmdCancel)
        Controls.Add(lstFeatureline)
        Controls.Add(Label2)
        Controls.Add(cboCorridor)
        Controls.Add(Label1)
        Name = "frmSelectCorridorFeatureLine"
        Text = "Select Corridor Feature Line"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cboCorridor As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lstFeatureline As ListBox
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
End Class
