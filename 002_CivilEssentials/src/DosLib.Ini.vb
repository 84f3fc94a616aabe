' Reads and writes INI settings files for callers that expect LISP-style results. Read_Ini parses
' a whole file into section and entry dictionaries, both compared case-insensitively. Dos_GetIni
' queries that map, while Dos_SetIni changes it and rewrites the file through Save_Ini. Because
' each write regenerates the file from the map, comment and blank lines are not kept.
Option Explicit On

Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class DosLib
    ''' <summary>
    ''' An empty section returns a ResultBuffer of section names, and an empty entry returns a
    ''' ResultBuffer of that section's entry names; otherwise the entry's value is returned. A
    ''' missing file gives Nothing without using defaultVal. A missing value gives defaultVal, or
    ''' Nothing when defaultVal is empty.
    ''' </summary>
    Public Shared Function Dos_GetIni(ByVal section As String, ByVal entry As String, ByVal filename As String, ByVal defaultVal As String)
        If Not File.Exists(filename) Then Return Nothing
        Dim ini As Dictionary(Of String, Dictionary(Of String, String)) = Read_Ini(filename)
        If section = "" Then
            Dim rb As New ResultBuffer
            For Each kvp As KeyValuePair(Of String, Dictionary(Of String, String)) In ini
                rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, kvp.Key.ToString))
            Next
            Return rb
        ElseIf entry = "" Then
            If ini.ContainsKey(section) Then ' looking for entries in this section
                Dim rb As New ResultBuffer
                For Each kvp As KeyValuePair(Of String, String) In ini(section)
                    rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, kvp.Key.ToString))
                Next
                Return rb
            Else
                Return Nothing ' NOT FOUND
            End If
        Else
            If ini.ContainsKey(section) AndAlso ini(section).ContainsKey(entry) Then
                Return ini(section)(entry).ToString
            Else
                If defaultVal <> "" Then Return defaultVal Else Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds the section or entry when absent, replaces an existing value, and removes an existing
    ''' entry when val is empty. It returns filename after adding or replacing and Nothing after
    ''' removing. A new entry is added even with an empty val.
    ''' </summary>
    Public Shared Function Dos_SetIni(ByVal section As String, ByVal entry As String, ByVal val As String, ByVal filename As String)
        Dim ini As Dictionary(Of String, Dictionary(Of String, String)) = Read_Ini(filename)
        If Not ini.ContainsKey(section) Then
            Dim d As New Dictionary(Of String, String)
            d.Add(entry, val)
            ini.Add(section, d)
            Save_Ini(filename, ini)
            Return filename
        Else
            If Not ini(section).ContainsKey(entry) Then
                ini(section).Add(entry, val)
                Save_Ini(filename, ini)
                Return filename
            Else
                ' VB treats an empty string as equal to Nothing, so this branch catches an
                ' existing entry with an empty name.
                If entry = Nothing And ini(section).ContainsKey(entry) Then
                    ini(section).Remove(entry)
                    Save_Ini(filename, ini)
                    Return Nothing ' DELETED
                Else
                    If val = Nothing Then
                        ini(section).Remove(entry)
                        Save_Ini(filename, ini)
                        Return Nothing
                    Else
                        ini(section)(entry) = val
                        Save_Ini(filename, ini)
                        Return filename
                    End If
                End If
            End If
        End If
    End Function

    Private Shared Function Read_Ini(ByVal filename As String) As Dictionary(Of String, Dictionary(Of String, String))
        ' Case-insensitive keys make [Paths] and [paths] the same section, and likewise for entry
        ' names.
        Dim ini As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.CurrentCultureIgnoreCase)
        If Not File.Exists(filename) Then
            Return ini
        End If
        Using fl As StreamReader = File.OpenText(filename)
            Dim curLine As String = ""
            Dim curSection1 As String = ""
            Dim curSectionD1 As Dictionary(Of String, String) = Nothing
            While fl.Peek >= 0
                curLine = fl.ReadLine.Trim
                ' Lines starting with ; are comments and are skipped.
                If curLine <> "" AndAlso Not curLine.Substring(0, 1) = ";" Then
                    If curLine.Substring(0, 1) = "[" And curLine.EndsWith("]") Then
                        ' New Section. A repeated header goes on filling the section read before.
                        curSection1 = curLine.Substring(1, curLine.Length - 2)
                        If Not ini.TryGetValue(curSection1, curSectionD1) Then
                            curSectionD1 = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
                            ' A header [] gets a dictionary that is never stored, so its entries
                            ' are read and then dropped.
                            If curSection1 <> "" Then ini.Add(curSection1, curSectionD1)
                        End If
                    Else
                        ' The = must follow at least one character, so a line like =value is
                        ' ignored.
                        If CInt(curLine.IndexOf("=")) > 0 Then
                            ' Split cuts at every =, and only the first two pieces are kept: a=b=c
                            ' stores b under a.
                            Dim thisline As String() = curLine.Split("=")
                            Try
                                ' A repeated key in a section, or an entry before any header while
                                ' curSectionD1 is still Nothing, throws here and shows the
                                ' message; for a repeated key the first value is kept.
                                curSectionD1.Add(thisline(0), thisline(1))
                            Catch ex As Exception
                                MsgBox("Error - your settings INI file has been corrupted. Please contact support for assistance" & vbCrLf & curLine)
                            End Try
                        End If
                    End If
                End If
            End While
        End Using

        Return ini
    End Function

    Private Shared Function Save_Ini(ByVal filename As String, ByVal ini As Dictionary(Of String, Dictionary(Of String, String)))
        ' FileMode.Create truncates an existing file, so the map must hold every section and entry
        ' that should remain.
        Dim fs As New FileStream(filename, FileMode.Create)
        Dim sw As New StreamWriter(fs)
        With sw
            For Each kvp As KeyValuePair(Of String, Dictionary(Of String, String)) In ini
                .WriteLine(String.Format("[{0}]", kvp.Key))
                For Each kvp2 As KeyValuePair(Of String, String) In kvp.Value
                    .WriteLine(String.Format("{0}={1}", kvp2.Key, kvp2.Value))
                Next
            Next
            ' Closing the writer flushes it and also closes fs.
            .Close()
        End With
        fs.Close()
    End Function

End Class
