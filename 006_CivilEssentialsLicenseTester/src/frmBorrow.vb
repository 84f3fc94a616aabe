Imports CivilEssentialsLicense
Imports Microsoft.Win32

''' <summary>
''' This form borrows, returns and lists FLEXlm licenses by running lmutil1.bat from the assembly
''' folder. The raw tool output collects in txtDiagnostics.
''' </summary>
Public Class frmBorrow

    Dim LicChecker As LicenseChecker
    Private Function GetLMUtil(ByVal FileToLookFor As String) As String
        'This function looks in the directory of the assembly being called
        'for the specified file name.  If the file is found its full path
        'will be returned to the caller.

        Dim myAssembly As System.Reflection.AssemblyName
        Dim codebase As String
        Dim codebaseParts As String()

        'Get the directory of the assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly().GetName()
        codebase = myAssembly.CodeBase

        codebase = New Uri(codebase).LocalPath.Replace("\"c, "/"c)

        codebaseParts = codebase.Split("/"c)

        Dim i As Integer
        Dim Location As String
        Location = codebaseParts(0)
        ' This joins every part except the last, which is the assembly's file name. For example,
        ' ["C:","Apps","tool.exe"] gives "C:/Apps".
        For i = 1 To codebaseParts.Length - 2
            Location = Location & "/" & codebaseParts(i)
        Next

        Location = Location & "/" & FileToLookFor
        ' Callers treat "" as "not found". The message shown to the user is written here, not by
        ' the caller.
        If System.IO.File.Exists(Location) = False Then
            txtResult.Text = ("Could not locate the file:  " & FileToLookFor & vbCrLf & "Licenses cannot be borrowed.")
            Return ""
        End If

        Return Location
    End Function
    ''' <summary>
    ''' The order is: set the borrow date, check out each license, show the status, then clear the
    ''' borrow setting.
    ''' </summary>
    Private Sub BorrowLicences(ByVal ReturnDate As String)
        'This function demonstrates how to borrow licences for different features.
        Dim LMArgs As String
        Dim LMResult As String
        Dim LMUtil As String
        Dim psi As System.Diagnostics.ProcessStartInfo
        Dim p As System.Diagnostics.Process
        'Setup a separate sub routine to checkout each license that you are going to use.

        txtResult.Text = ""
        LMUtil = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub

        ' CDate is only attempted on strings that IsDate accepts.
        If IsDate(ReturnDate) = False Then
            txtResult.Text = (ReturnDate & " is not a valid date. Licenses cannot be borrowed.")
            Exit Sub
        End If

        Dim Retdate As Date
        Try
            Retdate = CDate(ReturnDate)

        Catch ex As Exception
            txtResult.Text = (ReturnDate & " could not be converted to a date. Licenses cannot be borrowed.")
            Exit Sub
        End Try

        'Convert the date back to a string.  As far as I know the date is to 
        'be past in dd-MMM-yyyy   or   dd-mm-yyyy format.   Notice that the month
        'is an uppercase M.
        ReturnDate = Retdate.ToString("dd-MMM-yyyy")
        psi = New ProcessStartInfo(LMUtil)
        ' This sets the borrow end date for the seldador vendor. It must run before the
        ' CheckOutLicense calls below, because only checkouts made after it are borrowed.
        LMArgs = " lmborrow seldador " & ReturnDate
        psi.Arguments() = LMArgs
        txtDiagnostics.Text = txtDiagnostics.Text & psi.Arguments & vbCrLf
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.UseShellExecute = False
        psi.ErrorDialog = True

        p = New Process()
        p = Process.Start(psi)

        'Easiest way to read the stream out of lmborrow.
        LMResult = p.StandardOutput.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & LMResult & vbCrLf
        LMResult = p.StandardError.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & LMResult & vbCrLf

        ' A failed checkout is logged to diagnostics and the list continues, so names with no
        ' license on the server only add a diagnostics line.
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
            Dim ToolList As frmBorrowSelect
            ToolList = New frmBorrowSelect()
            ' If the dialog is cancelled, nothing is checked out, but the status and clear steps
            ' below still run.
            If ToolList.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim SelectedTools As ArrayList = ToolList.SelectedLicenses
                Dim Str As String

                ' Each element of SelectedLicenses is converted to String by the loop variable's
                ' type.
                For Each Str In SelectedTools
                    CheckOutLicense(Str)
                Next
            End If

        End If

        'Check to see what if anything has been borrowed.  
        'Borrowing can be for different versions - and many people get confused on what they
        'have or havn't borrowed.   We are going to list the licenses that are currently
        'checked out and then clear the borrow list.
        LMUtil = GetLMUtil("lmutil1.bat")

        psi = New ProcessStartInfo(LMUtil)
        psi.Arguments = " lmborrow -status "
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.UseShellExecute = False
        psi.ErrorDialog = True

        p = Process.Start(psi)

        'Easiest way to read the stream out of lmborrow.
        LMResult = p.StandardOutput.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & LMResult & vbCrLf
        ' This replaces the per-license lines that CheckOutLicense wrote, so the user sees only
        ' the status output.
        txtResult.Text = LMResult
        ' This clears the borrow setting so that later checkouts on this machine are not borrowed
        ' too. It reuses the status psi with only the arguments changed.
        psi.Arguments = " lmborrow -clear"
        p = Process.Start(psi)
        LMResult = p.StandardOutput.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & LMResult & vbCrLf

    End Sub
    ''' <summary>
    ''' Success means the checker returned Registered. Only successes are reported in txtResult,
    ''' while failures go to diagnostics alone.
    ''' </summary>
    Private Sub CheckOutLicense(ByVal LicenseName As String)
        Dim result As Integer

        result = LicChecker.IsRegisteredNo30DayNoPrompt(LicenseName, 1)
        If result = LicensedToUse.Registered Then
            txtDiagnostics.Text &= ("License " & LicenseName & " has been borrowed" & vbCrLf)
            txtResult.Text &= ("License " & LicenseName & " has been borrowed" & vbCrLf)
        Else
            txtDiagnostics.Text &= ("Could not obtain a license for: " & LicenseName & ", NOT borrowed" & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' All features are returned whatever was borrowed; the only precondition checked is that
    ''' lmutil1.bat exists.
    ''' </summary>
    Private Sub ReturnLicenses()
        Dim LMResult As String
        Dim LMUtil As String
        Dim LMArgs As String
        txtResult.Text = ""

        ' If neither hive has this value, the -c argument becomes an empty quoted string.
        Dim LM_License_File As String = RegValue("SOFTWARE\FLEXlm License Manager", "SELDADOR_LICENSE_FILE")

        LMArgs = " lmborrow -return -c """ & LM_License_File & """ "
        LMUtil = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub
        'First Return all the Licenses, or at least start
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
    ''' Each feature is returned by its own lmutil run. Only standard output is captured.
    ''' </summary>
    Private Sub ReturnOneLicense(ByVal LMUtil As String, ByVal LMArgs As String, ByVal Feature As String)
        Dim LMResult As String
        Dim psi As New System.Diagnostics.ProcessStartInfo(LMUtil)
        Dim p As System.Diagnostics.Process

        psi.Arguments() = LMArgs & Feature
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.UseShellExecute = False

        p = System.Diagnostics.Process.Start(psi)

        'Easiest way to read the stream out of lmborrow.
        LMResult = p.StandardOutput.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & "---> Feature Return: " & Feature & vbCrLf & LMResult & vbCrLf
        ' This reads "attempted" because the output is not inspected for success.
        txtResult.Text += (Feature & " return attempted" & vbCrLf)

    End Sub
    ''' <summary>
    ''' This shows lmborrow -status output in both text boxes. txtResult is replaced, not appended
    ''' to.
    ''' </summary>
    Private Sub LicenseStatus()
        Dim LMResult As String
        Dim LMUtil As String

        txtResult.Text = ""
        LMUtil = GetLMUtil("lmutil1.bat")
        If LMUtil = "" Then Exit Sub
        Dim psi As New System.Diagnostics.ProcessStartInfo(LMUtil)
        psi.Arguments() = " lmborrow -status "
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.UseShellExecute = False

        Dim p As System.Diagnostics.Process
        p = System.Diagnostics.Process.Start(psi)

        'Easiest way to read the stream out of lmborrow.
        LMResult = p.StandardOutput.ReadToEnd()
        txtDiagnostics.Text = txtDiagnostics.Text & LMResult & vbCrLf
        txtResult.Text = LMResult
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' The form is hidden, not closed, so LicChecker and the diagnostics text survive until the
        ' form is disposed.
        Me.Hide()
    End Sub

    Private Sub cmdBorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrow.Click
        Dim DateString As String
        ' The picker value becomes a culture-formatted string here. BorrowLicences parses it back
        ' with IsDate and CDate in the same culture.
        DateString = Me.DateTimePicker1.Value.ToString()
        BorrowLicences(DateString)
    End Sub

    Private Sub frmBorrow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        LicChecker = Nothing
    End Sub

    Private Sub frmBorrow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' CheckOutLicense depends on this instance, so borrowing is only possible after Load.
        LicChecker = New LicenseChecker
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturn.Click
        ReturnLicenses()
    End Sub

    Private Sub cmdStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStatus.Click
        LicenseStatus()
    End Sub

    Public Function RegValue( _
    ByVal Key As String, _
    ByVal ValueName As String, _
    Optional ByRef ErrInfo As String = "") _
    As String

        ' Purpose   : Returns a value from the Windows Registry.
        '             Looks under HKEY_CURRENT_USER first, then under
        '             HKEY_LOCAL_MACHINE.
        '             Returns an empty string if the key or value are not found,
        '             or in case of error.
        ' Arguments :
        ' Key       : Registry path below the root hive (enclose in quotes).
        ' ValueName : Name of value to return (enclose in quotes). Omit
        '             or specify an empty string to return the default value
        '             (the system inserted "(Default)" value).
        ' ErrInfo   : If specified and passed by reference as a variable,
        '             will return with descriptive text if the key or value
        '             are not found. Optional.

        Dim RegKey As RegistryKey
        Dim SubKey As RegistryKey
        Dim RootString As String
        Dim SubKeyString As String
        Dim i As Long
        Dim ReturnString As String

        RegKey = Registry.CurrentUser
        Try
            SubKey = RegKey.OpenSubKey(Key)
            If (Not SubKey Is Nothing) Then
                ' A missing value gives Nothing, and in VB, Nothing = "" is True. So a missing
                ' value still falls through to the HKEY_LOCAL_MACHINE lookup.
                ReturnString = SubKey.GetValue(ValueName)

            End If

        Catch TryError As Exception
            ErrInfo = TryError.Message

        End Try

        ' HKEY_LOCAL_MACHINE is read only when the HKEY_CURRENT_USER read found nothing and raised
        ' no error.
        If ErrInfo = "" And ReturnString = "" Then
            RegKey = Registry.LocalMachine
            Try
                SubKey = RegKey.OpenSubKey(Key)
                If (Not SubKey Is Nothing) Then
                    ReturnString = SubKey.GetValue(ValueName)

                End If

            Catch TryError As Exception
                ErrInfo = TryError.Message

            Finally
                ' ErrInfo gets this text only when neither hive supplied a value and no exception
                ' was recorded.
                If ErrInfo = "" And ReturnString = "" Then
                    ErrInfo = "No value found for requested registry key"

                End If

            End Try

        End If

        ' The result can be Nothing. When it is concatenated into a string, it acts as "".
        RegValue = ReturnString

    End Function

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        System.Windows.Forms.Clipboard.SetText(txtDiagnostics.Text)
    End Sub
End Class
