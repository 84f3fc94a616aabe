' Creates a directory and returns its path, or returns Nothing when it already exists.
Option Explicit On

Imports System.IO

Partial Public Class DosLib
    Public Shared Function Dos_MkDir(ByVal path As String)
        If System.IO.Directory.Exists(path) Then
            Return Nothing
        Else
            System.IO.Directory.CreateDirectory(path)
            Return path
        End If
    End Function
End Class
