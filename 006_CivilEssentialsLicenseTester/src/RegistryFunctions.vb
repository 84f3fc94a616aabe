' Reads and writes string values under a registry root that callers name by text, such as
' "HKEY_CURRENT_USER", and picks which root to use from the running Windows version. Both registry
' routines map the root name to a Microsoft.Win32.Registry key the same way, then open the subkey
' path and close it when done. GetFlexLMRootLocation relies on the exact text that getVersion
' returns, so the two must change together.
Option Strict On
Option Explicit On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Module RegistryFunctions
    'http://www.vbforums.com/showthread.php?177989-Reading-a-Registry-Key-Value-in-VB-Net

    Private m_lngRetVal As Integer
    Private Const REG_NONE As Integer = (0)
    Private Const REG_SZ As Integer = (1)
    Private Const REG_EXPAND_SZ As Integer = (2)
    Private Const REG_BINARY As Integer = (3)
    Private Const REG_DWORD As Integer = (4)
    Private Const REG_DWORD_LITTLE_ENDIAN As Integer = (4)
    Private Const REG_DWORD_BIG_ENDIAN As Integer = (5)
    Private Const REG_LINK As Integer = (6)
    Private Const REG_MULTI_SZ As Integer = (7)
    Private Const REG_RESOURCE_LIST As Integer = (8)
    Private Const REG_FULL_RESOURCE_DESCRIPTOR As Integer = (9)
    Private Const REG_RESOURCE_REQUIREMENTS_LIST As Integer = (10)

    ''' <summary>
    ''' The root name is matched case-insensitively through ToUpper. An unknown root name leaves
    ''' objRootKey as Nothing, so the call inside the Try fails and the function returns Nothing, as
    ''' it does for a missing key, a denied read or a missing value.
    ''' </summary>
    Public Function GetRegistryString(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal ValueName As String) As String
        Dim objKey As RegistryKey 'instance of the registry base object object
        Dim objSubKey As RegistryKey = Nothing
        Dim objRootKey As RegistryKey 'base root key

        'set root key
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            objRootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            objRootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            objRootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            objRootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            objRootKey = Registry.CurrentConfig
        End If

        'try to open user registry key and return the datavalue
        Try
            ' Opens the key read-only, so reading needs no write access.
            objSubKey = objRootKey.OpenSubKey(strRegKeyPath) 'set the Root Key to look for an open the subkey 
            If Not objSubKey Is Nothing Then
                ' A missing value yields Nothing. A non-string value, such as a DWORD of 5, is
                ' converted by CType and comes back as "5".
                Return CType(objSubKey.GetValue(ValueName), String) 'If it was succesful we can return the value
            Else
                Return Nothing
            End If
        Catch ex As Exception 'UnauthorizedAccessException
            Return Nothing
        Finally
            ' Runs after either Return, so the subkey handle is released on every path.
            If Not objSubKey Is Nothing Then objSubKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' strRegSubKey is the name of the value written, not a key, and varRegData is not changed
    ''' despite ByRef. There is no Catch here, so an unknown root name or denied access raises to
    ''' the caller.
    ''' </summary>
    Public Sub WriteRegistryString(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal strRegSubKey As String, ByRef varRegData As String)
        Dim objKey As RegistryKey = Nothing
        Dim objRootKey As RegistryKey 'base root key

        'set root key
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            objRootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            objRootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            objRootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            objRootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            objRootKey = Registry.CurrentConfig
        End If

        ' Failures, including access denied, are passed on to the caller.
        Try
            ' Opens the key for writing and only creates it when it does not exist yet, so
            ' existing values under the key are kept.
            objKey = objRootKey.OpenSubKey(strRegKeyPath, True)
            If objKey Is Nothing Then
                ' CreateSubKey also creates any missing intermediate keys in the path.
                objKey = objRootKey.CreateSubKey(strRegKeyPath)
            End If
            If Not objKey Is Nothing Then
                objKey.SetValue(strRegSubKey, varRegData)
            Else
                'error
                Return
            End If
        Finally
            If Not objKey Is Nothing Then objKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The result is a root name in the exact form GetRegistryString and WriteRegistryString
    ''' accept.
    ''' </summary>
    Public Function GetFlexLMRootLocation() As String
        ' NT 6.1 reports "Windows 7", any other NT 6.x "Windows Vista" and NT 10 "Windows 10", so
        ' Vista, 7, 8, 8.1 and 10 give HKEY_CURRENT_USER; everything else gives HKEY_LOCAL_MACHINE.
        Dim version As String = getVersion()
        If version = "Windows Vista" Or version = "Windows 7" Or version = "Windows 10" Then
            Return "HKEY_CURRENT_USER"
        Else
            Return "HKEY_LOCAL_MACHINE"
        End If
    End Function

    ''' <summary>
    ''' Reads Environment.OSVersion. For example, NT version 6.1 gives "Windows 7" and 6.2 gives
    ''' "Windows Vista".
    ''' </summary>
    Public Function getVersion() As String
        Dim os As OperatingSystem = Environment.OSVersion

        With os
            Select Case .Platform
                Case PlatformID.Win32Windows
                    ' Any other Win32Windows minor version falls through to the empty string at
                    ' the end.
                    Select Case .Version.Minor
                        Case 0 : Return "Windows 95"
                        Case 10 : Return "Windows 98"
                        Case 90 : Return "Windows Millennium"
                    End Select
                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3 : Return "Windows NT 3.51"
                        Case 4 : Return "Windows NT 4.0"
                        Case 5
                            If .Version.Minor = 0 Then Return "Windows 2000"
                            If .Version.Minor = 1 Then Return "Windows XP"
                            Return "Windows Server 2003"
                        Case 6
                            If .Version.Minor = 1 Then Return "Windows 7"
                            Return "Windows Vista"
                        Case 7 : Return "Windows 7"
                        Case Is >= 10 : Return "Windows 10"
                    End Select
                ' Platforms other than Win32Windows and Win32NT, such as Unix, give "Failed".
                Case Else : Return "Failed"
            End Select
        End With

        ' Reached when a version matches no inner case, such as NT major 8 or 9, or a major below
        ' 3.
        Return ""
    End Function

End Module
