' A test form for the CivilEssentialsLicense LicenseChecker object, which is created when the form
' loads and shared by every button handler. A checkout passes the license name from cboLicense and
' the version from txtVersion to IsRegistered or IsRegisteredNo30Day, depending on rbRegular. It
' shows the return code in lblRetValue and logs it with a time in List1. The other buttons release
' all licenses, open diagnostics or settings, or dump the checker's settings to the list and its
' debug output.
Option Strict Off
Option Explicit On

Friend Class frmActiveXTest
    Inherits System.Windows.Forms.Form

    Dim objLicActivex As CivilEssentialsLicense.LicenseChecker

    Private Sub Checkin_Click()
        objLicActivex.ReleaseAllLicences()
    End Sub

    Private Sub Checkout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Checkout_1.Click
        Dim strLicense, strversion As String
        Dim intLicenseReturncode As Short
        ' The label is reset to a dash first, so a stale code from the previous checkout is not
        ' left showing.
        lblRetValue.Text = "-"
        strLicense = Trim(cboLicense.Text)
        strversion = txtVersion.Text
        ' rbRegular picks the plain IsRegistered check; any other radio choice uses
        ' IsRegisteredNo30Day.
        If rbRegular.Checked = True Then
            intLicenseReturncode = objLicActivex.IsRegistered(strLicense, strversion)
        Else
            intLicenseReturncode = objLicActivex.IsRegisteredNo30Day(strLicense, strversion)
        End If

        lblRetValue.Text = CStr(intLicenseReturncode)

        ' The "hh" format is a 12-hour clock with no AM/PM marker, so 14:05:09 shows as 02:05:09.
        lblDate.Text = "at " & Now.ToString("hh:mm:ss")

        List1.Items.Add(Now.ToString("hh:mm:ss") & " : Checkout " & strLicense & " (Ver: " & strversion.ToString & ")  Return Code : " & intLicenseReturncode.ToString)


    End Sub

    Private Sub cmdCheckinAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckinAll.Click

        List1.Items.Add(Now.ToString("hh:mm:ss") & " : Checkin All")

        objLicActivex.ReleaseAllLicences()

    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Hide keeps the form instance, and with it objLicActivex, alive rather than disposing it.
        Me.Hide()
    End Sub

    Private Sub cmdDiagnostics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDiagnostics.Click

        objLicActivex.ThirtyDayDiagnostics()

    End Sub

    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click

        objLicActivex.EditSettings()

    End Sub

    Private Sub cmdGetSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGetSettings.Click

        ' The list is cleared first so it shows only the current settings. Each value is then
        ' written twice: once to List1 and once through the checker's own Debug method.
        List1.Items.Clear()

        'Runtime Debug Messages

        List1.Items.Add("Settings INI File: " & objLicActivex.SettingsINIFile)
        List1.Items.Add("Additional Messages: " & objLicActivex.AdditionalMessages.ToString)
        List1.Items.Add("License File: " & objLicActivex.strLicFile)
        List1.Items.Add("Override API Status: " & objLicActivex.NON_Default_FLEXAPI.ToString)
        List1.Items.Add("Default Flex API: " & objLicActivex.DefaultFlexAPI)
        List1.Items.Add("Flex API used: " & objLicActivex.WhichFLEXAPItoUse)
        List1.Items.Add("Debug File: " & objLicActivex.DebugFile)
        List1.Items.Add("Debug Status: " & objLicActivex.DDEBUG.ToString)
        List1.Items.Add("Settings Location : " & objLicActivex.SettingsINIFile)

        'Runtime DEBUG Messages 
        objLicActivex.Debug("Settings INI File: " & objLicActivex.SettingsINIFile)
        objLicActivex.Debug("Additional Messages: " & objLicActivex.AdditionalMessages.ToString)
        objLicActivex.Debug("License File: " & objLicActivex.strLicFile)
        objLicActivex.Debug("Override API Status: " & objLicActivex.NON_Default_FLEXAPI.ToString)
        objLicActivex.Debug("Default Flex API: " & objLicActivex.DefaultFlexAPI)
        objLicActivex.Debug("Flex API used: " & objLicActivex.WhichFLEXAPItoUse)
        objLicActivex.Debug("Debug File: " & objLicActivex.DebugFile)
        objLicActivex.Debug("Debug Status: " & objLicActivex.DDEBUG.ToString)
        objLicActivex.Debug("Settings Location : " & objLicActivex.SettingsINIFile)

    End Sub

    ''' <summary>
    ''' The loops check each name in strLicApps from index 1 to intLicenses, and repeat each check
    ''' numCheckouts times. Index 0 is never used.
    ''' </summary>
    Private Sub cmdStressTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim strLicense As String
        Dim strversion As String
        Dim intLicenses As Int16 = 25
        Dim strLicApps(intLicenses) As String
        Dim intRows As Integer
        Dim numCheckouts As Int16
        Dim x As Integer

        strLicApps(1) = "Test"
        strLicApps(2) = "Pipe Tools"
        strLicApps(3) = "HydraFlow Tools"
        strLicApps(4) = "HydraCad Tools"
        strLicApps(5) = "Dynalot"
        strLicApps(6) = "Street Tools"
        strLicApps(7) = "Many Areas"
        strLicApps(8) = "Site Drafting Tools"
        strLicApps(9) = "Site Express Tools"
        strLicApps(10) = "Alignment Tools"
        strLicApps(11) = "Profile Tools"
        strLicApps(12) = "Road Section Tools"
        strLicApps(13) = "RiverTools"
        strLicApps(14) = "Rail Tools"
        strLicApps(15) = "Road Plan Tools"
        strLicApps(16) = "Road Design Tools"
        strLicApps(17) = "Road Express Tools"
        strLicApps(18) = "Road Grade Reports"
        strLicApps(19) = "Survey to Plan"
        strLicApps(20) = "Breakline Designer"
        strLicApps(21) = "Point Groups"
        strLicApps(22) = "SurveyDrafting"
        strLicApps(23) = "Layout Tools"
        strLicApps(24) = "Survey Express"
        strLicApps(25) = "MappingTools"

        numCheckouts = 1
        intLicenses = 1

        ' ReDim without Preserve throws away the 25 names set above and leaves slots 0 and 1 only.
        ' With intLicenses and numCheckouts both 1, the loops make exactly one check, on the
        ' current cboLicense text. Unlike the checkout button, that text is not trimmed.
        ReDim strLicApps(1)
        strLicApps(1) = cboLicense.Text
        Dim intLicenseReturncode As Int16
        numCheckouts = CShort(numCheckouts)
        strversion = txtVersion.Text
        List1.Items.Clear()

        For intRows = 1 To intLicenses
            strLicense = strLicApps(intRows)
            For x = 1 To numCheckouts

                ' DoEvents lets the form repaint and handle clicks between checks, so other
                ' handlers can run while the loop is still going.
                System.Windows.Forms.Application.DoEvents() 'allow windows event to occur

                If rbRegular.Checked = True Then
                    intLicenseReturncode = objLicActivex.IsRegistered(strLicense, strversion)
                Else
                    intLicenseReturncode = objLicActivex.IsRegisteredNo30Day(strLicense, strversion)
                End If

                ' Each entry records the license name, the pass number x and its return code, for
                ' example "Test 1 returned 0".
                List1.Items.Add(strLicense & " " & x & " returned " & intLicenseReturncode)

                lblRetValue.Text = CStr(intLicenseReturncode)

            Next


        Next


    End Sub

    Private Sub frmActiveXTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every handler goes through this instance, so it must be created here before any button
        ' uses it.
        objLicActivex = New CivilEssentialsLicense.LicenseChecker
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ' Only the return-code label is cleared; List1 keeps its entries.
        lblRetValue.Text = ""
    End Sub

End Class
