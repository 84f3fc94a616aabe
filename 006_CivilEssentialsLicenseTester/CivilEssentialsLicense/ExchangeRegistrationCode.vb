Imports System.Net
Imports Microsoft.Win32

''' <summary>
''' The app-store registration of one product: the registration code the user entered in frmExchangeRegistration
''' (kept under LicenseChecker.SettingsKey\Exchange by product code) and what the store's entitlement service answers
''' for it. IsValid gives "OK" only when the service says "IsValid":true.
''' </summary>
Public Class ExchangeRegistrationCode

    Public Property ProductRequested As String = ""

    ''' <summary>The store's entitlement service; only the tests point it at their own listener.</summary>
    Friend Shared EntitlementService As String = "https://apps.autodesk.com/webservices/checkentitlement"

    Public Function IsValid() As String
        Dim code As String = CStr(Registry.GetValue(LicenseChecker.SettingsKey & "\Exchange", ProductRequested, ""))
        If code = "" Then Return "No registration code for " & ProductRequested
        Try
            Using client As New WebClient()
                Dim reply As String = client.DownloadString(String.Format("{0}?userid={1}&appid={2}", EntitlementService, Uri.EscapeDataString(code), Uri.EscapeDataString(ProductRequested)))
                If reply.Contains("""IsValid"":true") Then Return "OK"
                Return "Not entitled: " & reply
            End Using
        Catch ex As WebException
            Return ex.Message
        End Try
    End Function

End Class
