''' <summary>
''' Reads and writes string values under a named registry root, and picks that root from the running
''' Windows version. Both access routines map a root name such as "HKEY_CURRENT_USER" (matched after
''' ToUpper) to a .NET Registry hive, open the key path beneath it, and close the opened subkey in a
''' Finally block. GetFlexLMRootLocation turns getVersion's label into one of two root names, in the
''' form the other two routines take as strRootKey.
''' </summary>
Module RegistryFunctions

    Private m_lngRetVal As Int32
    ' The following constants are the type of Registry Value
    Const REG_NONE As Integer = (0)
    'Not defined by MS
    Const REG_SZ As Integer = (1)
    'Null-terminated String
    Const REG_EXPAND_SZ As Integer = (2)
    'Null-terminated String w/Env Var
    Const REG_BINARY As Integer = (3)
    'Free format Binary
    Const REG_DWORD As Integer = (4)
    'Bit Data (32 bit integer)
    Const REG_DWORD_LITTLE_ENDIAN As Integer = (4)
    'Bit Data (MSB is rightmost byte)
    Const REG_DWORD_BIG_ENDIAN As Integer = (5)
    'Bit Data (MSB is leftmost byte)
    Const REG_LINK As Integer = (6)
    'Symbolic Link
    Const REG_MULTI_SZ As Integer = (7)
    'Array of null-terminated strings
    Const REG_RESOURCE_LIST As Integer = (8)
    'Device-driver resource list
    Const REG_FULL_RESOURCE_DESCRIPTOR As Integer = (9)
    Const REG_RESOURCE_REQUIREMENTS_LIST As Integer = (10)

    Public Function GetRegistryString( _
    ByVal strRootKey As String, _
    ByVal strRegKeyPath As String, _
    ByVal ValueName As String _
    ) As String

        Dim moRegKey As Microsoft.Win32.RegistryKey
        Dim moSubKey As Microsoft.Win32.RegistryKey
        Dim strKeyData As String
        Dim ErrorDetails As Exception

        ' A name outside these five leaves moRegKey as Nothing, so the OpenSubKey call in the Try
        ' throws and the Catch makes the result Nothing.
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            moRegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            moRegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            moRegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            moRegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            moRegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        Try
            ' Opened read-only, and a missing path gives Nothing rather than an exception.
            moSubKey = moRegKey.OpenSubKey(strRegKeyPath)
            If Not moSubKey Is Nothing Then
                ' GetValue returns Nothing for an absent value name, and a non-string value is
                ' converted to String implicitly; if that conversion throws, the Catch yields
                ' Nothing.
                strKeyData = moSubKey.GetValue(ValueName)
            Else
                strKeyData = Nothing
            End If
        Catch ex As Exception
            ErrorDetails = ex
            strKeyData = Nothing
        Finally
            ' Only the subkey is closed, because the root comes from the static Registry fields
            ' and is shared.
            If Not moSubKey Is Nothing Then moSubKey.Close()
        End Try

        Return strKeyData

    End Function

    Public Sub WriteRegistryString( _
    ByVal strRootKey As String, _
    ByVal strRegKeyPath As String, _
    ByVal strRegSubKey As String, _
    ByRef varRegData As String _
    )

        Dim moRegKey As Microsoft.Win32.RegistryKey
        Dim moSubKey As Microsoft.Win32.RegistryKey
        Dim blnRecorded As Boolean
        Dim ErrorDetails As Exception

        ' Same root mapping as GetRegistryString, and an unmatched name sends the Try straight to
        ' the Catch without writing anything.
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            moRegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            moRegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            moRegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            moRegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            moRegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        Try
            ' Opened writable so SetValue is allowed; when the path is absent, CreateSubKey builds
            ' it along with any missing parent keys.
            moSubKey = moRegKey.OpenSubKey(strRegKeyPath, True)
            If moSubKey Is Nothing Then
                moSubKey = moRegKey.CreateSubKey(strRegKeyPath)
            End If
            If Not moSubKey Is Nothing Then
                ' A String argument is stored as REG_SZ, replacing any existing value of that
                ' name. Any exception, for example from lacking write access, is caught below and
                ' the sub returns normally.
                moSubKey.SetValue(strRegSubKey, varRegData)
            Else
                blnRecorded = False
            End If
        Catch ex As Exception
            ErrorDetails = ex
            blnRecorded = False
        Finally
            If Not moSubKey Is Nothing Then moSubKey.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Every result other than Vista, 7 or 10, including "Failed" and "", selects
    ''' HKEY_LOCAL_MACHINE.
    ''' </summary>
    Public Function GetFlexLMRootLocation() As String

        ' The exact label text decides the root; for example a 6.1 system yields "Windows 7" and
        ' so HKEY_CURRENT_USER, while 5.1 yields "Windows XP" and HKEY_LOCAL_MACHINE.
        Dim version As String = getVersion()
        If version = "Windows Vista" Or version = "Windows 7" Or version = "Windows 10" Then
            Return "HKEY_CURRENT_USER"
        Else
            Return "HKEY_LOCAL_MACHINE"
        End If

    End Function

    Public Function getVersion() As String
        Dim os As OperatingSystem = Environment.OSVersion
        ' Win32Windows systems are told apart by the minor number, NT systems by the major number
        ' first.
        Select Case os.Platform
            Case PlatformID.Win32Windows
                ' A minor number other than 0, 10 or 90 matches no case and falls through to the
                ' empty result at the end.
                Select Case os.Version.Minor
                    Case 0
                        Return "Windows 95"
                    Case 10
                        Return "Windows 98"
                    Case 90
                        Return "Windows Millennium"
                End Select

            Case PlatformID.Win32NT
                Select Case os.Version.Major
                    Case 3
                        Return "Windows NT 3.51"
                    Case 4
                        Return "Windows NT 4.0"
                    Case 5
                        If os.Version.Minor = 0 Then Return "Windows 2000"
                        If os.Version.Minor = 1 Then Return "Windows XP"
                        ' Any 5.x with a minor number of 2 or more lands here.
                        Return "Windows Server 2003"
                    ' Version 6.1 gives "Windows 7" and any other major version 6 gives
                    ' "Windows Vista", so every 6.x system uses HKEY_CURRENT_USER.
                    Case 6
                        If os.Version.Minor = 1 Then Return "Windows 7"
                        Return "Windows Vista"
                    Case 7
                        Return "Windows 7"
                    ' Major 10 and above gives "Windows 10"; majors 0 to 2, 8 and 9 match nothing
                    ' and reach the empty result.
                    Case Is >= 10
                        Return "Windows 10"
                End Select
            ' Other platforms, such as Unix, give "Failed".
            Case Else
                Return "Failed"
        End Select

        ' Reached only when an inner Select found no matching case.
        os = Nothing

        ' if all else fails, just return version
        Return ""

    End Function

End Module
