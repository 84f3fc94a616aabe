' Drives each tester window the way a user would, clicking its buttons and reading back labels,
' lists and message boxes, with every checkout ending in the licence server's refusal. Licence
' paths are set per test through RegistryValue, and modal windows are answered by WithDialogs in
' the order they appear, so the indexes into seen follow the order of the clicks. The utilities
' test swaps the command shell for a script that appends all output to a temp file, then polls
' that file. The last test opens each screen from the main form and closes it with its own button.
Imports Civil_Essentials_License_Tester
Imports Microsoft.Win32

''' <summary>The tester's screens, each doing its work up to the licence server's refusal.</summary>
Public Class ScreenTests

    <Fact>
    Public Sub StandardScreenChecksOutThroughTheChecker()
        ' A Using with no variable still restores the per-user licence path when the block ends.
        Using New RegistryValue(Registry.CurrentUser, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", "27000@licence-server")
            Dim f As New frmActiveXTest
            f.Show()
            f.cboLicense.Text = "Pipe Tools"
            Dim seen As New List(Of String)
            ' Checkout raises one refusal box, and the label and the log line both report return
            ' code 0 for version 1.
            WithDialogs(Sub() f._Checkout_1.PerformClick(), CloseBox(seen))
            Assert.Equal("0", f.lblRetValue.Text)
            Assert.EndsWith(" : Checkout Pipe Tools (Ver: 1)  Return Code : 0", f.List1.Items(0))
            Assert.StartsWith("No licence for Pipe Tools (version 1) could be obtained.", seen(0))
            ' Diagnostics adds a second box, so its text is seen(1); that text starts with a host
            ' id of 12 hex digits, followed by the path set above.
            WithDialogs(Sub() f.cmdDiagnostics.PerformClick(), CloseBox(seen))
            Assert.Contains("PipeTools: -15 Cannot connect to license server system.", seen(1))
            Assert.Matches("^Host id: [0-9a-f]{12}\r\nLicense path: 27000@licence-server", seen(1))
            ' An empty product name is still checked out, and the refusal keeps the gap where the
            ' name would go, hence the two spaces.
            f.cboLicense.Text = ""
            WithDialogs(Sub() f._Checkout_1.PerformClick(), CloseBox(seen))
            Assert.Equal("0", f.lblRetValue.Text)
            Assert.StartsWith("No licence for  (version 1) could be obtained.", seen(2))
            ' Edit opens an input box; the answer types a new path into its first text box and
            ' presses its accept button, and Get Settings then lists that path.
            WithDialogs(Sub() f.cmdEdit.PerformClick(), Sub(box)
                                                            box.Controls.OfType(Of TextBox).First().Text = "27001@other-server"
                                                            box.AcceptButton.PerformClick()
                                                        End Sub)
            f.cmdGetSettings.PerformClick()
            Assert.Contains("License File: 27001@other-server", f.List1.Items.Cast(Of String))
            f.cmdCheckinAll.PerformClick()
            ' Check In All appends its entry at the end of the log, so the last item is the one
            ' read.
            Assert.EndsWith(" : Checkin All", f.List1.Items(f.List1.Items.Count - 1))
            f.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub RawScreenIsRefusedByTheLicenceServer()
        ' No registry value is set here, because the raw screen takes the server location from
        ' txtLicenseLocation.
        Dim f As New frmRawFlexTest
        f.Show()
        ' Each button on this screen overwrites Text1 with its own status, so every assertion
        ' reads only the latest click.
        f._Init_0.PerformClick()
        Assert.Equal("Initialized", f.Text1.Text)
        f.cboLicense.Text = "Pipe Tools"
        f.txtLicenseLocation.Text = "27000@licence-server"
        f._Checkout_1.PerformClick()
        Assert.StartsWith("Error :-15 : Cannot connect to license server system.", f.Text1.Text)
        Assert.Contains("27000@licence-server", f.Text1.Text)
        f.Heartbeat.PerformClick()
        ' Heartbeat repeats the -15 status left by the failed checkout.
        Assert.Equal("status:-15 Reconn: 1 Minutes: 5", f.Text1.Text)
        f.Hostid.PerformClick()
        Assert.Equal("HOSTID Successful.", f.Text1.Text)
        f.Crypt.PerformClick()
        ' Crypt fails and leaves no license.dat in the working directory.
        Assert.Equal("Error :-43 : -43", f.Text1.Text)
        Assert.False(IO.File.Exists("license.dat"))
        f.List1.SelectedIndex = 0
        f.Checkin.PerformClick()
        Assert.Equal("Checked In a License", f.Text1.Text)
        ' Exit_Renamed checks in all licences; the main-form test also uses it to close this
        ' screen.
        f.Exit_Renamed.PerformClick()
        Assert.Equal("Checked In all Licenses", f.Text1.Text)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub UtilitiesScreenRunsIpconfigPingAndLmstat()
        Dim out As String = IO.Path.GetTempFileName()
        Dim cmd As String = out & ".cmd"
        ' The script runs the cmd program from the test output folder with the same arguments and
        ' appends both stdout and stderr to the temp file.
        IO.File.WriteAllText(cmd, "#!/bin/sh" & vbLf & "exec '" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cmd") & "' ""$@"" >> '" & out & "' 2>&1" & vbLf)
        ' The script needs the execute bit before it can be started in place of the shell.
        Process.Start("chmod", "+x " & cmd).WaitForExit()
        ' The screen starts its tools through comspec, so pointing comspec at the script captures
        ' their output; the variable stays set for the rest of the process.
        Environment.SetEnvironmentVariable("comspec", cmd)
        ' Only the machine-wide path is set, and the ping option's caption shows it.
        Using New RegistryValue(Registry.LocalMachine, RegistryValue.FlexKey, "SELDADOR_LICENSE_FILE", "@localhost")
            Dim f As New frmUtilities
            f.Show()
            Assert.Equal("FlexLM Server : @localhost", f.rbPingServer.Text)
            f.rbAll.Checked = True
            ' The three clicks start processes that run on their own, which is why the output is
            ' polled below rather than read once.
            f.cmdIpconfig.PerformClick()
            f.Command1.PerformClick()
            f.Command2.PerformClick()
            Dim text As String = ""
            ' Up to 100 polls of 100 ms give the tools about ten seconds; the asserts then check
            ' whatever text was read last.
            For i = 1 To 100
                Threading.Thread.Sleep(100)
                text = IO.File.ReadAllText(out)
                If text.Contains("Ping statistics") AndAlso text.Contains("DOWN") AndAlso text.Contains("Host Name") Then Exit For
            Next
            Assert.Contains("Host Name . . . . . . . . . . . . : " & Environment.MachineName, text)
            Assert.Contains("Pinging localhost [127.0.0.1] with 32 bytes of data:", text)
            Assert.Contains("localhost: license server DOWN or not responding", text)
            f.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub BorrowScreenBorrowsNothingAndReturnsNothing()
        Dim f As New frmBorrow
        f.Show()
        ' With the default selection, borrowing is refused for DirtDemon and the status reports
        ' nothing borrowed on this machine.
        f.cmdBorrow.PerformClick()
        Assert.Contains("Could not obtain a license for: DirtDemon, NOT borrowed", f.txtDiagnostics.Text)
        Assert.Contains("No licenses are borrowed on " & Environment.MachineName, f.txtResult.Text)
        ' With RadioButton1 checked, Borrow opens a selection dialog, where checking item 1 picks
        ' StreetTools, which is refused in the same way.
        f.RadioButton1.Checked = True
        WithDialogs(Sub() f.cmdBorrow.PerformClick(), Sub(sel)
                                                          DirectCast(sel, frmBorrowSelect).chklstLicense.SetItemChecked(1, True)
                                                          DirectCast(sel, frmBorrowSelect).cmdOk.PerformClick()
                                                      End Sub)
        Assert.Contains("Could not obtain a license for: StreetTools, NOT borrowed", f.txtDiagnostics.Text)
        ' One Return click attempts HydraFlowTools and also reports that Dynalot is not borrowed.
        f.cmdReturn.PerformClick()
        Assert.Contains("HydraFlowTools return attempted", f.txtResult.Text)
        Assert.Contains("Cannot return Dynalot: it is not borrowed", f.txtDiagnostics.Text)
        f.cmdStatus.PerformClick()
        Assert.Contains("No licenses are borrowed", f.txtResult.Text)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub EveryScreenOpensFromTheMainForm()
        Dim names As New List(Of String)
        ' Each screen is recorded by name and then closed with its own button: Exit_Renamed on the
        ' raw screen, cmdClose on all the others.
        Dim close As Action(Of Form) = Sub(d)
                                           names.Add(d.Name)
                                           DirectCast(d.Controls.Find(If(d.Name = "frmRawFlexTest", "Exit_Renamed", "cmdClose"), True)(0), Button).PerformClick()
                                       End Sub
        Dim f As New frmMain
        f.Show()
        WithDialogs(Sub() f.cmdStandard.PerformClick(), close)
        WithDialogs(Sub() f.cmdRaw.PerformClick(), close)
        WithDialogs(Sub() f.cmdOtherUtil.PerformClick(), close)
        ' Button1 shows a box first, which is accepted before the borrow screen opens, so two
        ' answers are given in that order.
        WithDialogs(Sub() f.Button1.PerformClick(), Sub(box) box.AcceptButton.PerformClick(), close)
        f.Dispose()
        ' The names must match the order of the clicks above.
        Assert.Equal({"frmActiveXTest", "frmRawFlexTest", "frmUtilities", "frmBorrow"}, names)
    End Sub

End Class
