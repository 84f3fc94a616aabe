' Opens a topic in the add-in's compiled help file for a given control. The file is located
' through the host application's file search for the current drawing. Any failure in locating or
' opening it is shown to the user as an alert rather than thrown to the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry

Public Class HelpHelper

    Public Shared Sub ShowHelp(ByRef controlForHelp As Object, helpTopic As String)
        Dim myDatabase As Database = ceDatabase.GetCurDwg

        Try
            Dim myHelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", myDatabase, FindFileHint.Default)

            Help.ShowHelp(controlForHelp, myHelpFile, helpTopic)
        Catch ex As Exception
            Autodesk.AutoCAD.ApplicationServices.Application.ShowAlertDialog("The help file could not be opened: " & ex.Message)
        End Try

    End Sub
End Class
