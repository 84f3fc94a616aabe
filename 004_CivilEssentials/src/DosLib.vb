' Offers INI file access and simple folder, copy and delete helpers that mostly report results
' through return values rather than exceptions. Read_Ini parses a whole file into case-insensitive
' section and entry dictionaries. Dos_GetIni queries that result and returns names as a
' ResultBuffer of text values, while Dos_SetIni changes it and rewrites the whole file through
' Save_Ini. Option Compare Text makes the = and <> string tests case-insensitive, and in those
' tests an empty string equals Nothing.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class DosLib
    ''' <summary>
    ''' A missing file returns Nothing even when a default is given. An empty section lists all
    ''' section names, and an empty entry lists the entry names of that section, or Nothing if the
    ''' section is absent. Otherwise the result is the value, then a non-empty default, then
    ''' Nothing.
    ''' </summary>
    Public Shared Function Dos_GetIni(ByVal [section] As String, ByVal entry As String, ByVal filename As String, ByVal defaultVal As String) As Object
        If Not System.IO.File.Exists(filename) Then
            Return Nothing
        Else
            Dim ini As Dictionary(Of String, Dictionary(Of String, String)) = Read_Ini(filename)
            If [section] = "" Then
                'Return all the section
                Dim sections As New ResultBuffer
                For Each s As KeyValuePair(Of String, Dictionary(Of String, String)) In ini
                    sections.Add(New TypedValue(LispDataType.Text, s.Key.ToString))
                Next
                Return sections
            Else
                If entry = "" Then
                    'Return all the section
                    If ini.ContainsKey([section]) Then
                        Dim sections As New ResultBuffer
                        For Each s As KeyValuePair(Of String, String) In ini([section])
                            sections.Add(New TypedValue(LispDataType.Text, s.Key.ToString))
                        Next
                        Return sections
                    Else
                        Return Nothing
                    End If
                Else
                    If ini.ContainsKey([section]) AndAlso ini([section]).ContainsKey(entry) Then
                        Return ini([section])(entry).ToString
                    ElseIf defaultVal <> "" Then
                        Return defaultVal
                    Else
                        Return Nothing
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Works on a missing file too, since Read_Ini then yields no sections and Save_Ini creates the
    ''' file. A new section or entry is added even with an empty value, while an existing entry is
    ''' removed when val is empty and overwritten otherwise. Returns the file name, or Nothing after
    ''' a removal.
    ''' </summary>
    Public Shared Function Dos_SetIni(ByVal [section] As String, ByVal entry As String, ByVal val As String, ByVal filename As String)
        Dim ini As Dictionary(Of String, Dictionary(Of String, String)) = Read_Ini(filename)
        If Not ini.ContainsKey([section]) Then
            Dim default_value As New Dictionary(Of String, String)
            default_value.Add(entry, val)
            ini.Add([section], default_value)
            Save_Ini(filename, ini)
            Return filename
        Else
            If Not ini([section]).ContainsKey(entry) Then
                ini([section]).Add(entry, val)
                Save_Ini(filename, ini)
                Return filename
            Else
                ' ContainsKey is already true here, so this only tests for an empty entry name.
                If entry = Nothing And ini([section]).ContainsKey(entry) Then
                    ini([section]).Remove(entry)
                    Save_Ini(filename, ini)
                    Return Nothing
                ElseIf val = Nothing Then
                    ini([section]).Remove(entry)
                    Save_Ini(filename, ini)
                    Return Nothing
                Else
                    ini([section])(entry) = val
                    Save_Ini(filename, ini)
                    Return filename
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Lines are trimmed, and blank lines and lines starting with ; are skipped, so comments are
    ''' lost on the next save.
    ''' </summary>
    Private Shared Function Read_Ini(ByVal filename As String) As Dictionary(Of String, Dictionary(Of String, String))
        'Read and file and return it as dictionary
        Dim result As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.CurrentCultureIgnoreCase)
        If Not System.IO.File.Exists(filename) Then
            Return result
        End If
        Using reader As IO.StreamReader = System.IO.File.OpenText(filename)
            Dim line As String = ""
            Dim secName As String = ""
            Dim subDic As Dictionary(Of String, String) = Nothing
            While reader.Peek >= 0
                line = reader.ReadLine.Trim
                If line = "" OrElse line.Substring(0, 1) = ";" Then
                    'comment.. Igrnore
                Else
                    If line.Substring(0, 1) = "[" And line.EndsWith("]") Then
                        'Section name
                        ' A repeated section header goes on filling the section read before.
                        secName = line.Substring(1, line.Length - 2)
                        If Not result.TryGetValue(secName, subDic) Then
                            subDic = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
                            ' A [] header gets a dictionary that is never stored, so entries under
                            ' it are read but dropped.
                            If secName <> "" Then result.Add(secName, subDic)
                        End If
                    Else
                        ' An = at position 0 fails this test, so a line like =x is ignored.
                        If line.IndexOf("=") > 0 Then
                            ' Only the first two parts are kept and neither is trimmed: a = b
                            ' gives key "a " and value " b", and a=b=c gives value b.
                            Dim line_info As String() = line.Split("=")
                            Try
                                ' A repeated key, or an entry before any header where subDic is
                                ' still Nothing, throws here; the message box shows the line and
                                ' reading continues.
                                subDic.Add(line_info(0), line_info(1))
                            Catch ex As Exception
                                MsgBox("Error - your settings INI file has been corrupted. Please contact support for assistance" & vbNewLine & line)
                            End Try
                        Else
                            'Do nothing
                        End If
                    End If
                End If
            End While
        End Using
        Return result
    End Function
    Private Shared Function Save_Ini(ByVal filename As String, ByVal ini As Dictionary(Of String, Dictionary(Of String, String)))
        'Save an INI to file
        'Delete File if it exist
        Dim fs As New System.IO.FileStream(filename, IO.FileMode.Create)
        Dim writer As New IO.StreamWriter(fs)
        For Each sec As KeyValuePair(Of String, Dictionary(Of String, String)) In ini
            writer.WriteLine(String.Format("[{0}]", sec.Key))
            For Each entry As KeyValuePair(Of String, String) In sec.Value
                writer.WriteLine(String.Format("{0}={1}", entry.Key, entry.Value))
            Next
        Next
        writer.Close()
        writer = Nothing
        fs.Close()

    End Function
    ''' <summary>
    ''' Returns Nothing when the folder already exists and the path when it was created;
    ''' CreateDirectory also creates missing parent folders.
    ''' </summary>
    Public Shared Function Dos_MkDir(ByVal path As String)
        If System.IO.Directory.Exists(path) Then
            Return Nothing
        Else
            System.IO.Directory.CreateDirectory(path)
            Return path
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing for a wildcard destination, a missing destination folder or a missing single
    ''' source file, and True otherwise, even when no wildcard match was copied.
    ''' </summary>
    Public Shared Function Dos_Copy(ByVal source As String, ByVal destination As String)
        'File(*.*) copy multiple file to 1 destination folder not to individual filename.
        If Not destination.IndexOf("*") = -1 Or Not destination.IndexOf("?") = -1 Then
            'Destination should not have wild card
            Return Nothing
        End If
        Dim destination_folder As String = destination
        Dim copy_multiple_file_to_folder As Boolean = False
        ' A destination with no dot anywhere is taken as a folder, so C:\out means copy into
        ' C:\out\ under each source file name, while C:\my.dir\out is taken as a file name.
        If destination.LastIndexOf(".") = -1 Then
            If Not destination_folder.EndsWith("\") Then
                destination_folder &= "\"
            End If
            copy_multiple_file_to_folder = True
            If Not System.IO.Directory.Exists(destination_folder) Then
                Return Nothing
            End If
        End If
        If Not source.IndexOf("*") = -1 Or Not source.IndexOf("?") = -1 Then
            'Do the copy file(s)
            Dim lastBackSlash As Integer = source.LastIndexOf("\")
            ' The text up to the last backslash is the folder and the rest is the filter, e.g.
            ' C:\a\*.dwg gives C:\a\ and *.dwg.
            Dim cpFolder As String = source.Substring(0, lastBackSlash + 1)
            Dim cpFileFilter As String = source.Substring(lastBackSlash + 1)
            Dim files() As String = System.IO.Directory.GetFiles(cpFolder, cpFileFilter)
            If files.Length > 0 Then
                For i As Integer = 0 To files.Length - 1
                    Try
                        Dim targetFileName As String = destination_folder
                        If copy_multiple_file_to_folder Then
                            targetFileName = destination_folder & System.IO.Path.GetFileName(files(i))
                        End If
                        ' File.Copy does not overwrite, so an existing target throws and that file
                        ' is skipped; with a file destination only the first match can be copied.
                        System.IO.File.Copy(files(i), targetFileName)
                    Catch ex As Exception
                    End Try

                Next i
            End If
        Else
            If System.IO.File.Exists(source) Then
                If copy_multiple_file_to_folder Then
                    destination_folder &= System.IO.Path.GetFileName(source)
                End If
                ' Unlike the wildcard branch, a failure here is not caught and reaches the caller.
                System.IO.File.Copy(source, destination_folder)
            Else
                Return Nothing
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes one file, or all files matching a wildcard in the last path segment. Per-file errors
    ''' are swallowed, so True does not mean anything was removed, and Nothing means the single file
    ''' did not exist.
    ''' </summary>
    Public Shared Function Dos_Delete(ByVal fullPath As String)
        If Not fullPath.IndexOf("*") = -1 Or Not fullPath.IndexOf("?") = -1 Then
            Dim lastBackSlash As Integer = fullPath.LastIndexOf("\")
            Dim delFolder As String = fullPath.Substring(0, lastBackSlash + 1)
            Dim delFileFilter As String = fullPath.Substring(lastBackSlash + 1)
            Dim files() As String = System.IO.Directory.GetFiles(delFolder, delFileFilter)
            If files.Length > 0 Then
                For i As Integer = 0 To files.Length - 1
                    Try
                        System.IO.File.Delete(files(i))
                    Catch ex As Exception
                    End Try

                Next i
            End If
        Else
            If System.IO.File.Exists(fullPath) Then
                Try
                    System.IO.File.Delete(fullPath)
                Catch ex As Exception
                End Try
            Else
                Return Nothing
            End If
        End If
        Return True
    End Function
End Class
