' Exercises the licence checker against real registry settings, with each test setting values
' through RegistryValue scopes before building a checker or a registration form and then reading
' what it logs, shows or sends. The first test leaves only the machine-wide licence path, which
' the checker picks up, and has it write the server's refusal to a debug file named in the
' registry. The second removes both paths and closes the refusal prompt through WithDialogs. The
' third points the entitlement address at a local HTTP listener and clicks Register.
Imports System.Net
Imports CivilEssentialsLicense
Imports Microsoft.Win32

''' <summary>The licence checker's branches: where its settings come from, what it passes on of a refusal.</summary>
Public Class CheckerTests

    ''' <summary>
    ''' Registry key holding the checker's own switches used below (Debug, DebugFile,
    ''' AdditionalMessages) and the Exchange subkey of stored registration codes.
    ''' </summary>
    Private Const SettingsPath As String = "Software\Seldador Software\Civil Essentials License"

    <Fact>
    Public Sub SettingsComeFromTheRegistryAndTheRefusalTextIsLogged()
        ' GetTempFileName creates the file empty, so ReadAllText below succeeds even if nothing is
        ' logged, and the Contains assertions catch that case.
        Dim log As String = IO.Path.GetTempFileName()
        ' Deleting the per-user value leaves the machine-wide one as the only source of the path;
        ' the Using scopes put every value back when the block ends.
        Using r1 As New RegistryValue(Registry.CurrentUser, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", Nothing), _
              r2 As New RegistryValue(Registry.LocalMachine, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", "27000@machine-server"), _
              r3 As New RegistryValue(Registry.CurrentUser, SettingsPath, "Debug", 1), _
              r4 As New RegistryValue(Registry.CurrentUser, SettingsPath, "DebugFile", log)
            ' strLicFile is checked straight after construction with no other call, so the
            ' registry values have to be in place before this line.
            Dim c As New LicenseChecker
            Assert.Equal("27000@machine-server", c.strLicFile)
            Assert.Equal(CShort(LicensedToUse.NotRegistered), c.IsRegisteredNo30DayNoPrompt("Pipe Tools", "13.0"))
            Dim text As String = IO.File.ReadAllText(log)
            ' The log line shows the product name with its space removed, followed by the version
            ' that was passed in.
            Assert.Contains("PipeTools 13.0: -15 Cannot connect to license server system.", text)
            Assert.Contains("License path:  27000@machine-server", text)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutLicencePathTheRefusalPromptNamesTheMissingFileAndTheDealer()
        ' Both licence paths are removed so the checker has no location at all; AdditionalMessages
        ' set to 1 is what brings the contact lines into the prompt.
        Using r5 As New RegistryValue(Registry.CurrentUser, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", Nothing), _
              r6 As New RegistryValue(Registry.LocalMachine, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", Nothing), _
              r7 As New RegistryValue(Registry.CurrentUser, SettingsPath, "AdditionalMessages", 1)
            Dim c As New LicenseChecker With {.Company = "Dealer Ltd", .telephone1 = "555 0100"}
            Dim seen As New List(Of String)
            Dim result As Short
            ' CheckShareware blocks on a modal message box, so it runs inside WithDialogs, whose
            ' timer closes the box and records its text in seen.
            WithDialogs(Sub() result = c.CheckShareware("Site Express Tools", "13.0"), CloseBox(seen))
            Assert.Equal(0S, result)
            Assert.Contains("Cannot find license file.", seen(0))
            ' The message ends with the fixed line, then Company, then telephone1, joined by CR
            ' LF.
            Assert.EndsWith("To buy a licence, please contact:" & vbCrLf & "Dealer Ltd" & vbCrLf & "555 0100", seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub AppStoreRegistrationIsNotEntitled()
        ' Binding to port 0 lets the system choose a free port, and the probe is stopped at once
        ' so HttpListener can take that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim query As String = Nothing
        Using server As New HttpListener
            ' the store's stand-in: answers every entitlement question "not entitled"
            server.Prefixes.Add("http://localhost:" & port & "/")
            server.Start()
            ' Only one request is accepted; its query string is captured on the listener's thread
            ' and checked after the click.
            server.BeginGetContext(Sub(ar)
                                       Dim ctx = server.EndGetContext(ar)
                                       query = ctx.Request.Url.Query
                                       Dim body = Text.Encoding.UTF8.GetBytes("{""IsValid"":false}")
                                       ctx.Response.OutputStream.Write(body, 0, body.Length)
                                       ctx.Response.Close()
                                   End Sub, Nothing)
            ' EntitlementService is shared, so its old value is kept here and restored after the
            ' registration checks.
            Dim store As String = ExchangeRegistrationCode.EntitlementService
            ExchangeRegistrationCode.EntitlementService = "http://localhost:" & port & "/checkentitlement"
            Using r9 As New RegistryValue(Registry.CurrentUser, SettingsPath & "\Exchange", "CE-PIPE", Nothing)
                ' With the stored code deleted, IsValid returns a message naming the product code
                ' instead of throwing.
                Assert.Equal("No registration code for CE-PIPE", New ExchangeRegistrationCode With {.ProductRequested = "CE-PIPE"}.IsValid())
                Dim f As New frmExchangeRegistration With {.Product = "Pipe Tools", .ProductCode = "CE-PIPE"}
                f.Show()
                f.txtCode.Text = "user-1"
                ' The click sends the typed code as userid and the product code as appid; the
                ' reply body is shown after "Not entitled: " and DialogResult stays short of OK.
                f.cmdRegister.PerformClick()
                Assert.Equal("Not entitled: {""IsValid"":false}", f.lblStatus.Text)
                Assert.Equal("?userid=user-1&appid=CE-PIPE", query)
                Assert.NotEqual(DialogResult.OK, f.DialogResult)
                f.Dispose()
            End Using
            ExchangeRegistrationCode.EntitlementService = store
        End Using
    End Sub

End Class
