' Lets a user borrow, return and list offline licenses by running the utility batch file
' lmutil1.bat as a hidden child process and collecting its output in txtDiagnostics, with a short
' summary in txtResult. Each action first calls GetLMUtil, and an empty path from it stops the
' action. Borrowing sets a borrow period, checks out the chosen features through LicChecker, then
' clears the period. Returning reads a server value from the registry and runs one return per
' feature. Option Compare Text makes every string = and <> test in this file case-insensitive.
Option Compare Text

Public Class frmBorrow
    ''' <summary>
    ''' Created in the Load handler and released on Disposed; CheckOutLicense calls it, so borrowing
    ''' relies on Load having run first.
    ''' </summary>
    Private LicChecker As CivilEssentialsLicense.LicenseChecker
    Private Function GetLMUtil(ByVal FileToLookFor As String) As String
        ' Locate the requested file
        '   - First look in the directory where we've been loaded
        '   - Then depend on the AutoCAD support file search protocol

        Dim UticPath() As String = Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase.Substring(8).Split("/"c)
        Dim PossUtilFile As String = UticPath(0)
        For i As Integer = 1 To UticPath.Length - 2
            PossUtilFile &= "/" & UticPath(i)
        Next
        PossUtilFile &= "/" & FileToLookFor
        If Not System.IO.File.Exists(PossUtilFile) Then
            ' Falls back to the host's support file search, scoped to the current drawing's
            ' database.
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
            PossUtilFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile(FileToLookFor, db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        End If
        ' Checked again because the fallback may also fail; the empty string returned is what
        ' every caller tests for, and the reason is already in txtResult.
        If Not System.IO.File.Exists(PossUtilFile) Then
            txtResult.Text = "Could not locate the file:  " & FileToLookFor & vbCrLf & "Licenses cannot be borrowed."
            PossUtilFile = ""
        End If

        GetLMUtil = PossUtilFile
    End Function
    Private Sub BorrowLicences(ByVal ReturnDate As String)
        txtResult.Text = ""
        Dim LMUTIL As String = GetLMUtil("lmutil1.bat")
        If LMUTIL <> "" Then  ' otherwise we did not find lmutil1
            ' The incoming text comes from the picker's default ToString under the current
            ' culture, so IsDate and CDate parse it with that same culture.
            If Not IsDate(ReturnDate) Then
                txtResult.Text = ReturnDate & " is not a valid date. Licenses cannot be borrowed."
                Exit Sub
            Else
                Dim PartnerDate As Date
                Try
                    PartnerDate = CDate(ReturnDate)
                Catch ex As Exception
                    txtResult.Text = ReturnDate & " could not be converted to a date. Licenses cannot be borrowed."
                    Exit Sub
                End Try
                ' Reformatted to a two-digit day, abbreviated month name and four-digit year; the
                ' month abbreviation follows the current culture.
                ReturnDate = PartnerDate.ToString("dd-MMM-yyyy")
            End If
            Dim LMStartInfo As New Diagnostics.ProcessStartInfo(LMUTIL)

            ' This sets a borrow period for the seldador vendor daemon. It must run before the
            ' checkouts below, because only checkouts made while it is set are borrowed until the
            ' return date.
            LMStartInfo.Arguments = " lmborrow seldador " & ReturnDate
            ' Output can only be redirected and read when UseShellExecute is False; input is
            ' redirected too, so the child does not read from the console.
            LMStartInfo.RedirectStandardInput = True
            LMStartInfo.RedirectStandardOutput = True
            LMStartInfo.UseShellExecute = False
            Dim theOutput As String
            ' ReadToEnd blocks the form until the utility closes its output, so each run finishes
            ' before the next step starts.
            theOutput = Diagnostics.Process.Start(LMStartInfo).StandardOutput.ReadToEnd
            txtDiagnostics.Text = txtDiagnostics.Text & theOutput & vbCrLf


            ' With the option on, a fixed list of feature names is checked out one after another;
            ' otherwise the user picks names in a modal dialog.
            If rbBorrowAll.Checked Then
                CheckOutLicense("Dynalot")
                CheckOutLicense("StreetTools")
                CheckOutLicense("ManyAreas")
                CheckOutLicense("SiteDraftingTools")
                CheckOutLicense("SiteExpressTools")
                CheckOutLicense("AlignmentTools")
                CheckOutLicense("ProfileTools")
                CheckOutLicense("RiverTools")
                CheckOutLicense("RailTools")
                CheckOutLicense("RoadPlanTools")
                CheckOutLicense("RoadDesignTools")
                CheckOutLicense("RoadExpressTools")
                CheckOutLicense("RoadSectionTools")
                CheckOutLicense("RoadGradeReports")
                CheckOutLicense("SurveytoPlan")
                CheckOutLicense("BreaklineDesigner")
                CheckOutLicense("PointGroups")
                CheckOutLicense("SurveryDraftingTools")
                CheckOutLicense("SurveyDraftingTools")
                CheckOutLicense("LayoutTools")
                CheckOutLicense("SurveryExpressTools")
                CheckOutLicense("SurveyExpressTools")
                CheckOutLicense("surv2plan4")
                CheckOutLicense("MappingTools")
                CheckOutLicense("PipeTools")
                CheckOutLicense("HydrocadTools")
                CheckOutLicense("HydraFlowTools")
                CheckOutLicense("PipeX")
                CheckOutLicense("LandPointTools")
                CheckOutLicense("DirtDemon")
            Else
                ' Cancelling the dialog checks nothing out, but the borrow period is still cleared
                ' below.
                Dim theFrom As New frmBorrowSelect
                If theFrom.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim ToBorrow As ArrayList = theFrom.SelectedLicenses
                    For Each F As String In ToBorrow
                        CheckOutLicense(F)
                    Next
                End If
            End If

            ' Clearing the borrow period afterwards stops later ordinary checkouts from being
            ' borrowed too; it runs on every path that reached the lmborrow step.
            LMStartInfo.Arguments = " lmborrow -clear"
            theOutput = Diagnostics.Process.Start(LMStartInfo).StandardOutput.ReadToEnd
            txtDiagnostics.Text = txtDiagnostics.Text & theOutput & vbCrLf

        End If
    End Sub
    Private Sub CheckOutLicense(ByVal LicenseName As String)
        ' Can return, 0,1, or 2 
        ' 0 = no license available
        ' 1 = Just the license Key
        ' 2 = full Activation, 
        ' Users with just the LIcense key will not be able to borrow
        Select Case LicChecker.IsRegisteredNo30DayNoPrompt(LicenseName, 1)
            ' Only a full activation counts as borrowed and is reported in both boxes; any other
            ' result, including a bare license key, is logged only to diagnostics.
            Case 2
                txtDiagnostics.Text = txtDiagnostics.Text & "License " & LicenseName & " has been borrowed" & vbCrLf
                txtResult.Text = txtResult.Text & "License " & LicenseName & " has been borrowed" & vbCrLf
            Case Else
                txtDiagnostics.Text = txtDiagnostics.Text & "Could not obtain a license for: " & LicenseName & ", NOT borrowed" & vbCrLf
        End Select
    End Sub
    Private Sub ReturnLicenses()
        txtResult.Text = ""
        ' This is called when the user clicks the "Return Borrowed Licenses" Button
        ' it uses lmutil to return any borrowed 
        ' This is the way it is done:  lmutil lmborrow -return -c port@server feature
        Const OurReg As String = "SOFTWARE\FLEXlm License Manager"
        Const OurVal As String = "SELDADOR_LICENSE_FILE"
        ' RegValue looks under the current user first, then the local machine; its result becomes
        ' the -c argument.
        Dim c As String = RegValue(OurReg, OurVal)
        ' The trailing space lets ReturnOneLicense append a feature name directly, giving lmborrow
        ' -return -c value Feature.
        Dim LMArgs As String = " lmborrow -return -c " & c & " "

        Dim LMUTIL As String = GetLMUtil("lmutil1.bat")
        ' Each feature is returned by its own blocking run of the utility, in the order listed.
        If LMUTIL <> "" Then
            ReturnOneLicense(LMUTIL, LMArgs, "Dynalot")
            ReturnOneLicense(LMUTIL, LMArgs, "StreetTools")
            ReturnOneLicense(LMUTIL, LMArgs, "ManyAreas")
            ReturnOneLicense(LMUTIL, LMArgs, "SiteDraftingTools")
            ReturnOneLicense(LMUTIL, LMArgs, "SiteExpressTools")
            ReturnOneLicense(LMUTIL, LMArgs, "AlignmentTools")
            ReturnOneLicense(LMUTIL, LMArgs, "ProfileTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RiverTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RailTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RoadPlanTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RoadDesignTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RoadExpressTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RoadSectionTools")
            ReturnOneLicense(LMUTIL, LMArgs, "RoadGradeReports")
            ReturnOneLicense(LMUTIL, LMArgs, "SurveytoPlan")
            ReturnOneLicense(LMUTIL, LMArgs, "BreaklineDesigner")
            ReturnOneLicense(LMUTIL, LMArgs, "PointGroups")
            ReturnOneLicense(LMUTIL, LMArgs, "SurveryDraftingTools")
            ReturnOneLicense(LMUTIL, LMArgs, "SurveyDraftingTools")
            ReturnOneLicense(LMUTIL, LMArgs, "LayoutTools")
            ReturnOneLicense(LMUTIL, LMArgs, "SurveryExpressTools")
            ReturnOneLicense(LMUTIL, LMArgs, "SurveyExpressTools")
            ReturnOneLicense(LMUTIL, LMArgs, "surv2plan4")
            ReturnOneLicense(LMUTIL, LMArgs, "MappingTools")
            ReturnOneLicense(LMUTIL, LMArgs, "PipeTools")
            ReturnOneLicense(LMUTIL, LMArgs, "HydrocadTools")
            ReturnOneLicense(LMUTIL, LMArgs, "HydraFlowTools")
        End If

    End Sub
    ''' <summary>
    ''' The utility's output is not parsed, so the result box only says a return was attempted; the
    ''' real outcome is in the diagnostics text.
    ''' </summary>
    Private Sub ReturnOneLicense(ByVal LMUtil As String, ByVal LMArgs As String, ByVal Feature As String)
        Dim TheArgs As String = LMArgs & Feature
        Dim LMStartInfo As New Diagnostics.ProcessStartInfo(LMUtil)

        LMStartInfo.Arguments = TheArgs
        LMStartInfo.RedirectStandardInput = True
        LMStartInfo.RedirectStandardOutput = True
        LMStartInfo.UseShellExecute = False

        Dim theOutput As String
        theOutput = Diagnostics.Process.Start(LMStartInfo).StandardOutput.ReadToEnd
        txtDiagnostics.Text = txtDiagnostics.Text & "---> Feature Return: " & Feature & vbCrLf
        txtDiagnostics.Text = txtDiagnostics.Text & theOutput & vbCrLf
        txtResult.Text = txtResult.Text & Feature & " return attempted" & vbCrLf
    End Sub
    Private Sub LicenseStatus()
        txtResult.Text = ""
        Dim LMUTIL As String = GetLMUtil("lmutil1.bat")
        If LMUTIL <> "" Then  ' otherwise we did not find lmutil1
            Dim LMStartInfo As New Diagnostics.ProcessStartInfo(LMUTIL)
            LMStartInfo.Arguments = " lmborrow -status "
            LMStartInfo.RedirectStandardInput = True
            LMStartInfo.RedirectStandardOutput = True
            LMStartInfo.UseShellExecute = False
            Dim theOutput As String
            theOutput = Diagnostics.Process.Start(LMStartInfo).StandardOutput.ReadToEnd
            txtDiagnostics.Text = txtDiagnostics.Text & theOutput & vbCrLf
            ' Unlike the other actions, the raw status output replaces the result box as well as
            ' being appended to diagnostics.
            txtResult.Text = theOutput
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Hiding keeps this instance, its text boxes and LicChecker, so it can be shown again
        ' without reloading.
        Me.Hide()
    End Sub
    Private Sub cmdBorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrow.Click
        ' Passed as a string so BorrowLicences can validate and reformat it for the utility's
        ' command line.
        Dim ReturnDate As String = DateTimePicker1.Value.ToString
        BorrowLicences(ReturnDate)
    End Sub
    Private Sub frmBorrow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        LicChecker = Nothing
    End Sub
    Private Sub frmBorrow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LicChecker = New CivilEssentialsLicense.LicenseChecker
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturn.Click
        ReturnLicenses()
    End Sub

    Private Sub cmdStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStatus.Click
        LicenseStatus()
    End Sub
    Public Function RegValue(ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        ' here is our Regvalue, it checks both HKEY_Current_User and HKEY_LocalMachine
        ' Will Always return a string, if any error occurs, it adds it to ErrInfo.
        Dim ReturnValue As String
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim TheKey As Microsoft.Win32.RegistryKey

        ' The machine hive is read only when the user hive gave neither an error nor a value; a
        ' missing key or value leaves ReturnValue as Nothing, which equals "" under these
        ' comparisons.
        RegKey = Microsoft.Win32.Registry.CurrentUser
        Try
            TheKey = RegKey.OpenSubKey(Key)
            If TheKey IsNot Nothing Then
                ReturnValue = CStr(TheKey.GetValue(ValueName))
            End If
        Catch ex As Exception
            ErrInfo = ex.Message
        End Try
        ' A non-empty ErrInfo passed in by the caller also skips the machine lookup, because the
        ' same variable is tested.
        If ErrInfo = "" And ReturnValue = "" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
            Try
                TheKey = RegKey.OpenSubKey(Key)
                If TheKey IsNot Nothing Then
                    ReturnValue = CStr(TheKey.GetValue(ValueName))
                End If
            Catch ex As Exception
                ErrInfo = ex.Message
            Finally
                ' Runs whether or not the lookup threw, so an empty result always leaves some
                ' explanation in ErrInfo.
                If ErrInfo = "" And ReturnValue = "" Then
                    ErrInfo = "No value found for requested registry key"
                End If
            End Try
        End If
        Return ReturnValue
    End Function

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' Lets the user copy the full utility output, which holds the details the result box
        ' leaves out.
        Windows.Forms.Clipboard.SetText(txtDiagnostics.Text)
    End Sub
End Class
