<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmExchangeRegistration
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lnkProduct As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkVideo As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lnkProduct = New System.Windows.Forms.LinkLabel()
        Me.lnkRegister = New System.Windows.Forms.LinkLabel()
        Me.lnkVideo = New System.Windows.Forms.LinkLabel()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.cmdRegister = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblProduct.Location = New System.Drawing.Point(12, 9)
        Me.lblProduct.Size = New System.Drawing.Size(400, 20)
        Me.lblProduct.Name = "lblProduct"
        Me.lblDescription.Location = New System.Drawing.Point(12, 34)
        Me.lblDescription.Size = New System.Drawing.Size(400, 48)
        Me.lblDescription.Name = "lblDescription"
        Me.lnkProduct.Location = New System.Drawing.Point(12, 88)
        Me.lnkProduct.Size = New System.Drawing.Size(130, 17)
        Me.lnkProduct.Text = "Product page"
        Me.lnkProduct.Name = "lnkProduct"
        Me.lnkRegister.Location = New System.Drawing.Point(148, 88)
        Me.lnkRegister.Size = New System.Drawing.Size(130, 17)
        Me.lnkRegister.Text = "Register"
        Me.lnkRegister.Name = "lnkRegister"
        Me.lnkVideo.Location = New System.Drawing.Point(284, 88)
        Me.lnkVideo.Size = New System.Drawing.Size(130, 17)
        Me.lnkVideo.Text = "How to register (video)"
        Me.lnkVideo.Name = "lnkVideo"
        Me.lblCode.Location = New System.Drawing.Point(12, 117)
        Me.lblCode.Size = New System.Drawing.Size(110, 17)
        Me.lblCode.Text = "Registration code:"
        Me.lblCode.Name = "lblCode"
        Me.txtCode.Location = New System.Drawing.Point(128, 114)
        Me.txtCode.Size = New System.Drawing.Size(284, 20)
        Me.txtCode.Name = "txtCode"
        Me.lblStatus.Location = New System.Drawing.Point(12, 142)
        Me.lblStatus.Size = New System.Drawing.Size(400, 34)
        Me.lblStatus.Name = "lblStatus"
        Me.cmdRegister.Location = New System.Drawing.Point(256, 182)
        Me.cmdRegister.Size = New System.Drawing.Size(75, 23)
        Me.cmdRegister.Text = "Register"
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(337, 182)
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.Text = "Close"
        Me.cmdClose.Name = "cmdClose"
        Me.AcceptButton = Me.cmdRegister
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(424, 217)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblProduct, Me.lblDescription, Me.lnkProduct, Me.lnkRegister, Me.lnkVideo, Me.lblCode, Me.txtCode, Me.lblStatus, Me.cmdRegister, Me.cmdClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Civil Essentials Registration"
        Me.Name = "frmExchangeRegistration"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
