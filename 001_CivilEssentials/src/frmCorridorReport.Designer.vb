<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorridorReport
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
        cboCorridor = New ComboBox()
        Label1 = New Label()
        lstFeatureLine = New ListBox()
        Label2 = New Label()
        cmdOk = New Button()
        cmdCancel = New Button()
        txtProgress = New TextBox()
        SuspendLayout()
        ' 
        ' cboCorridor
        ' 
        cboCorridor.FormattingEnabled = True
        cboCorridor.Location = New Point(15, 25)
        cboCorridor.Name = "cboCorridor"
        cboCorridor.Size = New Size(220, 21)
        cboCorridor.TabIndex = 0
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(43, 13)
        Label1.TabIndex = 1
        Label1.Text = "Corridor"
        ' 
        ' lstFeatureLine
        ' 
        lstFeatureLine.FormattingEnabled = True
        lstFeatureLine.Location = New Point(15, 77)
        lstFeatureLine.Name = "lstFeatureLine"
        lstFeatureLine.Size = New Size(220, 147)
        lstFeatureLine.TabIndex = 2
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(12, 61)
        Label2.Name = "Label2"
        Label2.Size = New Size(123, 13)
        Label2.TabIndex = 3
        Label2.Text = "Feature Line/Point Code"
        ' 
        ' cmdOk
        ' 
        cmdOk.Location = New Point(15, 230)
        cmdOk.Name = "cmdOk"
        cmdOk.Size = New Size(82, 29)
        cmdOk.TabIndex = 4
        cmdOk.Text = "Get Info"
        cmdOk.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        cmdCancel.Location = New Point(79, 521)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(87, 29)
        cmdCancel.TabIndex = 8
        cmdCancel.Text = "Close"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' txtProgress
        ' 
        txtProgress.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtProgress.Location = New Point(15, 275)
        txtProgress.Multiline = True
        txtProgress.Name = "txtProgress"
        txtProgress.ReadOnly = True
        txtProgress.ScrollBars = ScrollBars.Both
        txtProgress.Size = New Size(220, 231)
        txtProgress.TabIndex = 6
        txtProgress.WordWrap = False
        ' 
        ' frmCorridorReport
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(244, 567)
        Controls.Add(txtProgress)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOk)
        Controls.Add(Label2)
        Controls.Add(lstFeatureLine)
        Controls.Add(Label1)
        Controls.Add(cboCorridor)
        Name = "frmCorridorReport"
        Text = "frmCorridorReport"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents cboCorridor As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lstFeatureLine As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents txtProgress As TextBox
End Class
