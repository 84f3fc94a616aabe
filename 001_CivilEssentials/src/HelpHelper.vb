Public Class HelpHelper
    Public Shared Sub ShowHelp(ByRef controlForHelp As Object, ByVal helpTopic As String)
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = CivilEssentials.ceDatabase.GetCurDwg
        Try
            ' Any failure, such as the file not being found or an argument that is not a Control,
            ' is shown to the user in an alert.
            Dim path As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(CType(controlForHelp, System.Windows.Forms.Control), path, helpTopic)
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Application.ShowAlertDialog("The help file could not be opened: " & ex.Message)
        End Try
    End Sub
End Class
