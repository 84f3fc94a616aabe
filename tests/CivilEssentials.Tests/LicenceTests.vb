Imports CivilEssentials
Imports Xunit

''' <summary>The plug-in's licence jobs: they go through the licence checker, which the licence-server stand-in refuses.</summary>
Public Class LicenceTests

    <Fact>
    Public Sub BorrowLicenseBorrowsNothing()
        Dim host As New HostStart.Host
        Assert.True(host.Start(Nothing, GetType(frmBorrow).Assembly.Location))
        Dim f As New frmBorrow
        f.Show()
        f.cmdBorrow.PerformClick()
        Assert.Contains("Could not obtain a license for: PipeTools, NOT borrowed", f.txtDiagnostics.Text)
        Assert.DoesNotContain("has been borrowed", f.txtDiagnostics.Text)
        f.cmdStatus.PerformClick()
        Assert.Contains("No licenses are borrowed", f.txtResult.Text)
        f.Dispose()
        host.Stop()
    End Sub

End Class
