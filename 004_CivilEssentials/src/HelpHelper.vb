Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

Public Class HelpHelper

    Public Shared Sub ShowHelp(ByRef controlForHelp As Object, ByVal helpTopic As String)
        Dim myDb As Database = ceDatabase.GetCurDwg

        Try
            ' FindFile searches the host's support paths and throws when the file is missing, so
            ' the alert below tells the user.
            Dim pathName As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", myDb, FindFileHint.Default)
            Help.ShowHelp(controlForHelp, pathName, helpTopic)
        Catch ex As Exception
            Autodesk.AutoCAD.ApplicationServices.Application.ShowAlertDialog("The help file could not be opened: " & ex.Message)
        End Try
    End Sub

End Class
