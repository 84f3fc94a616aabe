<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPipeSelection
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
        OpenFileDialogLocation = New OpenFileDialog()
        ButtonCancel = New Button()
        cmdHelp = New Button()
        ButtonOK = New Button()
        lblProxy = New Label()
        SuspendLayout()
        ' 
        ' OpenFileDialogLocation
        ' 
        OpenFileDialogLocation.CheckFileExists = False
        OpenFileDialogLocation.FileName = "OpenFileDialog1"
        ' 
        ' ButtonCancel
        ' 
        ButtonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ButtonCancel.DialogResult = DialogResult.Cancel
        ButtonCancel.Location = New Point(163, 645)
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Size = New Size(112, 28)
        ButtonCancel.TabIndex = 13
        ButtonCancel.Text = "Cancel"
        ButtonCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp
        ' 
        cmdHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdHelp.Location = New Point(45, 645)
        cmdHelp.Name = "cmdHelp"
        cmdHelp.Size = New Size(112, 28)
        cmdHelp.TabIndex = 14
        cmdHelp.Text = "Help"
        cmdHelp.UseVisualStyleBackColor = True
        ' 
        ' ButtonOK
        ' 
        ButtonOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ButtonOK.Location = New Point(281, 645)
        ButtonOK.Name = "ButtonOK"
        ButtonOK.Size = New Size(151, 28)
        ButtonOK.TabIndex = 15
        ButtonOK.Text = "OK"
        ButtonOK.UseVisualStyleBackColor = True
        ' 
        ' lblProxy
        ' 
        lblProxy.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblProxy.BorderStyle = BorderStyle.FixedSingle
        lblProxy.Location = New Point(9, 9)
        lblProxy.MinimumSize = New Size(417, 462)
        lblProxy.Name = "lblProxy"
        lblProxy.Size = New Size(417, 622)
        lblProxy.TabIndex = 33
        lblProxy.Text = "Pipe Select Proxy"
        ' 
        ' frmPipeSelection
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = ButtonCancel
        ClientSize = New Size(439, 687)
        Controls.Add(lblProxy)
        Controls.Add(ButtonOK)
        Controls.Add(cmdHelp)
        Controls.Add(ButtonCancel)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(455, 725)
        Name = "frmPipeSelection"
        ShowIcon = False
        ShowInTaskbar = False
        Text = "Select Pipes"
        ResumeLayout(False)
    End Sub
    Friend WithEvents OpenFileDialogLocation As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents lblProxy As System.Windows.Forms.Label
End Class
