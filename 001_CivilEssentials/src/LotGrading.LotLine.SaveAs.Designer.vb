<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLotLineDesignerSaveAs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Label1 = New Label()
        txtTemplateName = New TextBox()
        cmdSave = New Button()
        cmdCancel = New Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(82, 13)
        Label1.TabIndex = 0
        Label1.Text = "Template Name"
        ' 
        ' txtTemplateName
        ' 
        txtTemplateName.Location = New Point(100, 6)
        txtTemplateName.Name = "txtTemplateName"
        txtTemplateName.Size = New Size(314, 20)
        txtTemplateName.TabIndex = 1
        ' 
        ' cmdSave
        ' 
        cmdSave.Location = New Point(135, 41)
        cmdSave.Name = "cmdSave"
        cmdSave.Size = New Size(69, 29)
        cmdSave.TabIndex = 2
        cmdSave.Text = "Save"
        cmdSave.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Location = New Point(235, 41)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(72, 28)
        cmdCancel.TabIndex = 3
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' frmLotLineDesignerSaveAs
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New Size(431, 83)
        Controls.Add(cmdCancel)
        Controls.Add(cmdSave)
        Controls.Add(txtTemplateName)
        Controls.Add(Label1)
        Name = "frmLotLineDesignerSaveAs"
        Text = "Save As"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtTemplateName As TextBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdCancel As Button
End Class
