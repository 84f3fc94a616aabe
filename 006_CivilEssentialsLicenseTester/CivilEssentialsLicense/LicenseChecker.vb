Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' What a licence check returns; the plug-in goes on only with Registered.
''' </summary>
Public Enum LicensedToUse As Short
    NotRegistered = 0
    Registered = 2
End Enum

''' <summary>
''' The licence checker of the plug-in and of the licence tester. A product is licensed while this checker holds a
''' FLEXlm checkout (LM_CLIEN) of its feature, the product name without spaces; a refused checkout returns
''' NotRegistered and, unless the check is silent, tells the user why with the dealer's contact details. A 30-day
''' trial is a time-limited licence that the licence server hands out like any other, so this side grants nothing by
''' itself. Settings are read from the registry when the checker is made: SettingsINIFile (AdditionalMessages, Debug,
''' DebugFile) and SELDADOR_LICENSE_FILE under Software\FLEXlm License Manager (the user's first, then the machine's).
''' </summary>
Public Class LicenseChecker

    Public Const SettingsKey As String = "HKEY_CURRENT_USER\Software\Seldador Software\Civil Essentials License"
    Private Const FlexKey As String = "Software\FLEXlm License Manager"
    ''' <summary>LM_RETRY_RESTRICTIVE Or LM_MANUAL_HEARTBEAT Or LM_RESTRICTIVE, as the raw tester checks out.</summary>
    Private Const Policy As Integer = &H301

    Public Property Company As String = ""
    Public Property telephone1 As String = ""
    Public Property telephone2 As String = ""
    Public Property WebSite As String = ""
    Public Property Email As String = ""
    Public Property Fax As String = ""

    Public ReadOnly Property SettingsINIFile As String = SettingsKey
    Public ReadOnly Property AdditionalMessages As Boolean
    Public ReadOnly Property DDEBUG As Boolean
    Public ReadOnly Property DebugFile As String
    Public ReadOnly Property strLicFile As String
    ''' <summary>LM_CLIEN binds one client library; no other FLEX API can be chosen.</summary>
    Public ReadOnly Property DefaultFlexAPI As String = "LMGR11.DLL"
    Public ReadOnly Property NON_Default_FLEXAPI As Boolean = False
    Public ReadOnly Property WhichFLEXAPItoUse As String = DefaultFlexAPI

    ''' <summary>Checkout handles by feature, and the last refusal (code and FLEXlm text) by feature.</summary>
    Private ReadOnly Held As New Dictionary(Of String, Integer)
    Private ReadOnly Refusals As New Dictionary(Of String, String)

    Public Sub New()
        AdditionalMessages = CInt(If(Registry.GetValue(SettingsKey, "AdditionalMessages", 0), 0)) <> 0
        DDEBUG = CInt(If(Registry.GetValue(SettingsKey, "Debug", 0), 0)) <> 0
        DebugFile = CStr(If(Registry.GetValue(SettingsKey, "DebugFile", Nothing), Path.Combine(Path.GetTempPath(), "CivilEssentialsLicense.log")))
        strLicFile = CStr(If(Registry.CurrentUser.OpenSubKey(FlexKey)?.GetValue("SELDADOR_LICENSE_FILE"), ""))
        If strLicFile = "" Then strLicFile = CStr(If(Registry.LocalMachine.OpenSubKey(FlexKey)?.GetValue("SELDADOR_LICENSE_FILE"), ""))
    End Sub

    Public Function IsRegistered(ByVal Product As String, ByVal Version As String) As Short
        Return Checkout(Product, Version, True)
    End Function

    Public Function IsRegisteredNo30Day(ByVal Product As String, ByVal Version As String) As Short
        Return Checkout(Product, Version, True)
    End Function

    Public Function IsRegisteredNo30DayNoPrompt(ByVal Product As String, ByVal Version As String) As Short
        Return Checkout(Product, Version, False)
    End Function

    Public Function CheckShareware(ByVal Product As String, ByVal Version As String) As Short
        Return Checkout(Product, Version, True)
    End Function

    Private Function Checkout(ByVal Product As String, ByVal Version As String, ByVal Prompt As Boolean) As Short
        Dim feature As String = Trim(Product).Replace(" ", "")
        If Held.ContainsKey(feature) Then Return LicensedToUse.Registered
        Dim lpH As Integer
        Dim rc As Short = LM_CLIEN.LP_CHECKOUT(Policy, feature, CStr(Version), 1, strLicFile, lpH)
        If rc = 0 Then
            Held(feature) = lpH
            Debug(feature & " " & Version & ": checked out")
            Return LicensedToUse.Registered
        End If
        Dim text As String = Space(1024)
        Dim length As Short = 1024
        LM_CLIEN.LP_ERRSTRING(lpH, text, length)
        LM_CLIEN.LP_CHECKIN(lpH)
        text = Left(text, length)
        Refusals(feature) = rc & " " & text
        Debug(feature & " " & Version & ": " & rc & " " & text)
        If Prompt Then
            MsgBox("No licence for " & Product & " (version " & Version & ") could be obtained." & vbCrLf &
                   If(AdditionalMessages, vbCrLf & text & vbCrLf, "") & Contact(), MsgBoxStyle.Exclamation, "Civil Essentials License")
        End If
        Return LicensedToUse.NotRegistered
    End Function

    Private Function Contact() As String
        Dim s As String = ""
        For Each line In {Company, telephone1, telephone2, Fax, Email, WebSite}
            If line <> "" Then s &= vbCrLf & line
        Next
        Return If(s = "", "", vbCrLf & "To buy a licence, please contact:" & s)
    End Function

    ''' <summary>Shows the host id, the licence path, the held licences and the last refusal of each product.</summary>
    Public Sub ThirtyDayDiagnostics()
        Dim hostid As String = Space(12)
        Dim length As Short = 12
        Dim rc As Short = LM_CLIEN.lc_hostid(LM_CLIEN.HOSTID_ETHER, hostid, length)
        Dim s As String = "Host id: " & If(rc = 0, Left(hostid, length), "none (" & rc & ")") & vbCrLf &
            "License path: " & strLicFile & vbCrLf & "Licences held: " & String.Join(", ", Held.Keys) & vbCrLf
        For Each r In Refusals
            s &= vbCrLf & r.Key & ": " & r.Value & vbCrLf
        Next
        Debug(s)
        MsgBox(s, MsgBoxStyle.Information, "Civil Essentials License Diagnostics")
    End Sub

    Public Sub ReleaseAllLicences()
        For Each lpH In Held.Values
            LM_CLIEN.LP_CHECKIN(lpH)
        Next
        Held.Clear()
    End Sub

    ''' <summary>Asks for the licence server (port@host) or licence file and keeps it for the user.</summary>
    Public Sub EditSettings()
        Dim value As String = InputBox("Licence server (port@host) or licence file:", "Civil Essentials License Settings", strLicFile)
        If value = "" Then Exit Sub
        Registry.CurrentUser.CreateSubKey(FlexKey).SetValue("SELDADOR_LICENSE_FILE", value)
        _strLicFile = value
    End Sub

    Public Sub Debug(ByVal message As String)
        If DDEBUG Then File.AppendAllText(DebugFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & vbCrLf)
    End Sub

End Class
