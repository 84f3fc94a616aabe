' Copies and deletes files in the manner of DOS commands, accepting * and ? wildcards in the last
' path segment. For a wildcard path, both functions split at the last backslash into a folder and
' a pattern for Directory.GetFiles. They then act on each match, ignoring per-file errors. They
' return True once they have run, and Nothing when the input is refused or a single named file is
' missing.
Option Explicit On

Imports System.IO

Partial Public Class DosLib
#Region "Copy Group"
    Public Shared Function Dos_Copy(source As String, destination As String)
        If destination.IndexOf("*") <> -1 Or destination.IndexOf("?") <> -1 Then Return Nothing

        Dim dest As String = destination
        Dim appendFile As Boolean = False
        ' A destination with no dot is treated as a folder: a trailing backslash is added, the
        ' folder must already exist, and each source file name is appended, e.g. C:\out plus a.txt
        ' gives C:\out\a.txt.
        If destination.LastIndexOf(".") = -1 Then
            If Not dest.EndsWith("\") Then dest += "\"
            appendFile = True
            If Not Directory.Exists(dest) Then Return Nothing
        End If

        If source.IndexOf("*") <> -1 Or source.IndexOf("?") <> -1 Then ' wildcard
            ' get folder name
            Dim index As Integer = source.LastIndexOf("\")
            ' For C:\data\*.dwg, folder is C:\data\ and wild is *.dwg.
            Dim folder As String = source.Substring(0, index + 1)
            Dim wild As String = source.Substring(index + 1)
            Dim files() As String = Directory.GetFiles(folder, wild)
            If files.Length > 0 Then
                For i = 0 To files.Length - 1
                    ' File.Copy does not overwrite, so a match whose target exists throws here and
                    ' is skipped while the rest are still copied.
                    Try
                        Dim dest2 As String = dest
                        If appendFile Then
                            dest2 = dest + Path.GetFileName(files(i))
                        End If
                        File.Copy(files(i), dest2)
                    Catch ex As Exception

                    End Try
                Next
            End If
        Else
            If File.Exists(source) Then
                If appendFile Then
                    dest += Path.GetFileName(source)
                End If
                ' Unlike the wildcard branch, an error here is not caught and reaches the caller.
                File.Copy(source, dest)
            Else
                ' file not found
                Return Nothing
            End If
        End If

        ' True also when no wildcard file matched or some copies failed.
        Return True
    End Function
#End Region

#Region "Del Group"
    Public Shared Function Dos_Delete(fullPath As String)
        If fullPath.IndexOf("*") <> -1 Or fullPath.IndexOf("?") <> -1 Then ' wildcard
            ' get folder name
            Dim index As Integer = fullPath.LastIndexOf("\")
            Dim folder As String = fullPath.Substring(0, index + 1)
            Dim wild As String = fullPath.Substring(index + 1)
            Dim files() As String = Directory.GetFiles(folder, wild)
            If files.Length > 0 Then
                For i = 0 To files.Length - 1
                    Try
                        File.Delete(files(i))
                    Catch ex As Exception

                    End Try
                Next
            End If
        ElseIf File.Exists(fullPath) Then
            Try
                File.Delete(fullPath)
            Catch ex As Exception

            End Try
        Else
            ' file not found
            Return Nothing
        End If

        ' True even when a delete failed; only a missing non-wildcard file gives Nothing.
        Return True
    End Function
#End Region


End Class
