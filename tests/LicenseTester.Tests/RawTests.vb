Imports Civil_Essentials_License_Tester

Public Class RawTests

    <Fact>
    Public Sub RawScreenIsRefusedByTheLicenceServer()
        Dim f As New frmRawFlexTest
        f.Show()
        f._Init_0.PerformClick()
        Assert.Equal("Initialized", f.Text1.Text)
        f.cboLicense.Text = "Pipe Tools"
        f.txtLicenseLocation.Text = "27000@licence-server"
        f._Checkout_1.PerformClick()
        Assert.StartsWith("Error :-15 : Cannot connect to license server system.", f.Text1.Text)
        Assert.Contains("27000@licence-server", f.Text1.Text)
        f.Heartbeat.PerformClick()
        Assert.Equal("status:-15 Reconn: 1 Minutes: 5", f.Text1.Text)
        f.Hostid.PerformClick()
        Assert.Equal("HOSTID Successful.", f.Text1.Text)
        f.Crypt.PerformClick()
        Assert.Equal("Error :-43 : -43", f.Text1.Text)
        Assert.False(IO.File.Exists("license.dat"))
        f.Exit_Renamed.PerformClick()
        Assert.Equal("Checked In all Licenses", f.Text1.Text)
        f.Dispose()
    End Sub

End Class
