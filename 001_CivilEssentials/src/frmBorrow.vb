' Drives license borrowing, returning and status queries for the Civil Essentials features by
' running an lmutil batch file with lmborrow arguments and showing its output on this form.
' GetLMUtil finds the batch file, first beside this assembly and then through the AutoCAD host's
' file search; each button handler calls it first and stops if it returns an empty string.
' Borrowing brackets a set of license checkouts between an lmborrow call with the return date and
' an lmborrow -clear call. Returning reads the license file path from the registry and runs one
' lmborrow -return per feature. Short results go to txtResult, while raw tool output accumulates
' in txtDiagnostics.
Imports System
Imports System.Reflection
Imports Microsoft.Win32

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry

Public Class frmBorrow

    ''' <summary>
    ''' Created in the Load handler and released on Dispose; CheckOutLicense relies on it, so
    ''' licenses can only be checked out after the form has loaded.
    ''' </summary>
    Dim LicChecker As CivilEssentialsLicense.LicenseChecker


    ''' <summary>
    ''' Returns the full path of the named file, or an empty string after writing a message to
    ''' txtResult when neither location has it.
    ''' </summary>
    Private Function GetLMUtil(ByVal FileToLookFor As String) As String


        'Default Location: Path where the assembly is located: using Reflection
        Dim CodeBaseStr() As String
        CodeBaseStr = System.Reflection.Assembly.GetExecutingAssembly().GetName.CodeBase.Substring(8).Split("/")
        Dim Default_Path As String
        Dim i As Integer

        Default_Path = CodeBaseStr(0)
        ' Rejoins every part except the last (the assembly's own file name), so the example gives
        ' "C:/a/b" before the file name is appended.
        For i = 1 To CodeBaseStr.Length - 2
            Default_Path = Default_Path & "/" & CodeBaseStr(i)
        Next i
        Default_Path = Default_Path & "/" & FileToLookFor

        If Not System.IO.File.Exists(Default_Path) Then
            ' Fallback: let the AutoCAD host search its support paths, with the current drawing's
            ' database as context.
            Dim ThisDWG As Database = ceDatabase.GetCurDwg()
            Default_Path = HostApplicationServices.Current.FindFile(FileToLookFor, ThisDWG, FindFileHint.Default)

        End If

        If Not System.IO.File.Exists(Default_Path) Then
            txtResult.Text = "Could not locate the file:  " & FileToLookFor & vbNewLine & "Licenses cannot be borrowed."
            Return ""
        End If

        Return Default_Path

    End Function

    ''' <summary>
    ''' Takes the date as text because the caller passes the picker value through ToString; it is
    ''' parsed again here in the current culture.
    ''' </summary>
    Private Sub BorrowLicences(ByVal ReturnDate As String)

        txtResult.Text = ""

        Dim LMUtil As String = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub


        If Not (IsDate(ReturnDate)) Then
            txtResult.Text = ReturnDate & " is not a valid date. Licenses cannot be borrowed."
            Exit Sub
        End If

        Dim NewRD As Date
        Try
            NewRD = CDate(ReturnDate)
        Catch ex As Exception
            txtResult.Text = ReturnDate & " could not be converted to a date. Licenses cannot be borrowed."
            Exit Sub
        End Try


        ' lmborrow expects the end date as day, abbreviated month and four-digit year separated by
        ' dashes; the month abbreviation comes from the current culture.
        ReturnDate = NewRD.ToString("dd-MMM-yyyy")

        Dim PSI As System.Diagnostics.ProcessStartInfo = New ProcessStartInfo(LMUtil)
        ' Setting the borrow period with the vendor name and end date must come before the
        ' checkouts below, so that FlexLM treats them as borrows.
        PSI.Arguments = " lmborrow seldador " & ReturnDate
        PSI.RedirectStandardInput = True
        PSI.RedirectStandardOutput = True
        ' Redirecting standard output requires UseShellExecute to be False; ReadToEnd then blocks
        ' until the batch file closes its output.
        PSI.UseShellExecute = False
        Dim output As System.IO.StreamReader = System.Diagnostics.Process.Start(PSI).StandardOutput
        Dim results As String = output.ReadToEnd()
        txtDiagnostics.Text &= results & vbNewLine
        ' "Borrow all" checks out a fixed list of feature names; otherwise the user picks names in
        ' frmBorrowSelect, and cancelling that dialog checks out nothing.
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
            Dim SelectForm As New frmBorrowSelect
            If SelectForm.ShowDialog() = DialogResult.OK Then
                Dim SelectedLicenses As ArrayList = SelectForm.SelectedLicenses()
                For Each lic As String In SelectedLicenses
                    CheckOutLicense(lic)
                Next
            End If
        End If

        ' Runs whether or not any checkout succeeded, so the borrow setting does not stay in
        ' effect for later checkouts.
        PSI.Arguments = " lmborrow -clear"
        results = System.Diagnostics.Process.Start(PSI).StandardOutput.ReadToEnd()
        txtDiagnostics.Text &= results & vbNewLine

    End Sub

    Private Sub CheckOutLicense(ByVal LicenseName As String)
        Dim ExpireString As String = 1
        ' Only a result of 2 is reported as borrowed; any other value is logged to the diagnostics
        ' box alone, so txtResult lists just the successes.
        Select Case LicChecker.IsRegisteredNo30DayNoPrompt(LicenseName, ExpireString)
            Case 2
                txtDiagnostics.Text &= "License " & LicenseName & " has been borrowed" & vbNewLine
                txtResult.Text &= "License " & LicenseName & " has been borrowed" & vbNewLine
            Case Else
                txtDiagnostics.Text &= "Could not obtain a license for: " & LicenseName & ", NOT borrowed" & vbNewLine
        End Select
    End Sub

    Private Sub ReturnLicenses()

        txtResult.Text = ""

        Dim RegistryPath As String = "SOFTWARE\FLEXlm License Manager"
        Dim ValueName As String = "SELDADOR_LICENSE_FILE"
        Dim LMLicenseFile As String = RegValue(RegistryPath, ValueName)
        ' Quotes are stripped from the registry value and the whole path is wrapped in one pair,
        ' so a path with spaces stays a single argument. The trailing space lets ReturnOneLicense
        ' append the feature name, giving for example  lmborrow -return -c "C:\x y\lic.dat"
        ' Dynalot.
        Dim LMArgs As String = " lmborrow -return -c """ & Replace(LMLicenseFile, """", "") & """ "

        Dim LMUtil As String = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub

        ReturnOneLicense(LMUtil, LMArgs, "Dynalot")
        ReturnOneLicense(LMUtil, LMArgs, "StreetTools")
        ReturnOneLicense(LMUtil, LMArgs, "ManyAreas")
        ReturnOneLicense(LMUtil, LMArgs, "SiteDraftingTools")
        ReturnOneLicense(LMUtil, LMArgs, "SiteExpressTools")
        ReturnOneLicense(LMUtil, LMArgs, "AlignmentTools")
        ReturnOneLicense(LMUtil, LMArgs, "ProfileTools")
        ReturnOneLicense(LMUtil, LMArgs, "RiverTools")
        ReturnOneLicense(LMUtil, LMArgs, "RailTools")
        ReturnOneLicense(LMUtil, LMArgs, "RoadPlanTools")
        ReturnOneLicense(LMUtil, LMArgs, "RoadDesignTools")
        ReturnOneLicense(LMUtil, LMArgs, "RoadExpressTools")
        ReturnOneLicense(LMUtil, LMArgs, "RoadSectionTools")
        ReturnOneLicense(LMUtil, LMArgs, "RoadGradeReports")
        ReturnOneLicense(LMUtil, LMArgs, "SurveytoPlan")
        ReturnOneLicense(LMUtil, LMArgs, "BreaklineDesigner")
        ReturnOneLicense(LMUtil, LMArgs, "PointGroups")
        ReturnOneLicense(LMUtil, LMArgs, "SurveryDraftingTools")
        ReturnOneLicense(LMUtil, LMArgs, "SurveyDraftingTools")
        ReturnOneLicense(LMUtil, LMArgs, "LayoutTools")
        ReturnOneLicense(LMUtil, LMArgs, "SurveryExpressTools")
        ReturnOneLicense(LMUtil, LMArgs, "SurveyExpressTools")
        ReturnOneLicense(LMUtil, LMArgs, "surv2plan4")
        ReturnOneLicense(LMUtil, LMArgs, "MappingTools")
        ReturnOneLicense(LMUtil, LMArgs, "PipeTools")
        ReturnOneLicense(LMUtil, LMArgs, "HydrocadTools")
        ReturnOneLicense(LMUtil, LMArgs, "HydraFlowTools")

    End Sub

    ''' <summary>
    ''' Starts a separate lmutil process for each feature and waits for its output before returning.
    ''' </summary>
    Private Sub ReturnOneLicense(ByVal LMUtil As String, ByVal LMArgs As String, ByVal Feature As String)

        Dim PSI As System.Diagnostics.ProcessStartInfo = New ProcessStartInfo(LMUtil)
        PSI.Arguments = LMArgs & Feature
        PSI.RedirectStandardInput = True
        PSI.RedirectStandardOutput = True
        PSI.UseShellExecute = False
        Dim output As System.IO.StreamReader = System.Diagnostics.Process.Start(PSI).StandardOutput
        Dim results As String = output.ReadToEnd()
        txtDiagnostics.Text &= "---> Feature Return: " & Feature & vbNewLine & results & vbNewLine
        ' Reports "attempted" whatever the tool printed; the actual outcome is only visible in the
        ' diagnostics text.
        txtResult.Text &= Feature & " return attempted" & vbNewLine

    End Sub

    Private Sub LicenseStatus()

        txtResult.Text = ""

        Dim LMUtil As String = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub

        Dim PSI As System.Diagnostics.ProcessStartInfo = New ProcessStartInfo(LMUtil)
        PSI.Arguments = " lmborrow -status "
        PSI.RedirectStandardInput = True
        PSI.RedirectStandardOutput = True
        PSI.UseShellExecute = False
        Dim output As System.IO.StreamReader = System.Diagnostics.Process.Start(PSI).StandardOutput
        Dim results As String = output.ReadToEnd()
        txtDiagnostics.Text &= results & vbNewLine
        ' The status output replaces txtResult and is also appended to the running diagnostics
        ' log.
        txtResult.Text = results
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Hides instead of closing, so the form and its LicChecker survive for the next time it is
        ' shown.
        Me.Hide()
    End Sub

    Private Sub cmdBorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrow.Click
        Dim returnDate As String = DateTimePicker1.Value.ToString
        BorrowLicences(returnDate)
    End Sub

    Private Sub frmBorrow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        LicChecker = Nothing
    End Sub

    Private Sub frmBorrow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LicChecker = New CivilEssentialsLicense.LicenseChecker()
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturn.Click
        ReturnLicenses()
    End Sub

    Private Sub cmdStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStatus.Click
        LicenseStatus()
    End Sub

    ''' <summary>
    ''' Reads a string value, trying HKEY_CURRENT_USER first and HKEY_LOCAL_MACHINE second; ErrInfo
    ''' receives an exception message, or a not-found note when both hives give nothing.
    ''' </summary>
    Public Function RegValue(ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String

        Dim RegHive As RegistryKey
        Dim RegKey As RegistryKey
        Dim KeyValue As String

        'See if it's in the HKCU
        RegHive = Registry.CurrentUser
        Try
            RegKey = RegHive.OpenSubKey(Key)
            If Not RegKey Is Nothing Then
                KeyValue = CStr(RegKey.GetValue(ValueName))
            End If
        Catch ex As Exception
            ErrInfo = ex.Message
        End Try

        'If we didn't get anything, look in the HKLM
        If ErrInfo = "" And KeyValue = "" Then
            RegHive = Registry.LocalMachine
            Try
                RegKey = RegHive.OpenSubKey(Key)
                If Not RegKey Is Nothing Then
                    KeyValue = CStr(RegKey.GetValue(ValueName))
                End If
            Catch ex As Exception
                ErrInfo = ex.Message
            Finally
                ' Runs in Finally so the not-found note is set even when the machine lookup found
                ' an empty value without throwing.
                If ErrInfo = "" And KeyValue = "" Then
                    ErrInfo = "No value found for requested registry key"
                End If
            End Try
        End If

        Return KeyValue

    End Function

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' Copies the whole accumulated log, including output from earlier borrow, return and
        ' status runs.
        Clipboard.SetText(txtDiagnostics.Text)
    End Sub
End Class
