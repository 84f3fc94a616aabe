Imports Microsoft.Win32

''' <summary>
''' Shown when a product has no valid app-store registration: the product, links to its page, its registration page
''' and a video, and a box for the registration code, which is kept for the product code and checked with the store.
''' </summary>
Public Class frmExchangeRegistration

    Public Property Product As String = ""
    Public Property ProductDescription As String = ""
    Public Property ProductURL As String = ""
    Public Property RegistrationURL As String = ""
    Public Property AVIURL As String = ""
    Public Property ProductCode As String = ""

    Private Sub frmExchangeRegistration_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lblProduct.Text = Product
        lblDescription.Text = ProductDescription
        lnkProduct.Enabled = ProductURL <> ""
        lnkRegister.Enabled = RegistrationURL <> ""
        lnkVideo.Enabled = AVIURL <> ""
        txtCode.Text = CStr(Registry.GetValue(LicenseChecker.SettingsKey & "\Exchange", ProductCode, ""))
    End Sub

    Private Sub lnk_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkProduct.LinkClicked, lnkRegister.LinkClicked, lnkVideo.LinkClicked
        Process.Start(If(sender Is lnkProduct, ProductURL, If(sender Is lnkRegister, RegistrationURL, AVIURL)))
    End Sub

    Private Sub cmdRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRegister.Click
        Registry.SetValue(LicenseChecker.SettingsKey & "\Exchange", ProductCode, Trim(txtCode.Text))
        Dim result As String = New ExchangeRegistrationCode With {.ProductRequested = ProductCode}.IsValid()
        lblStatus.Text = result
        If result = "OK" Then DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

End Class
