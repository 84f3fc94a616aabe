Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class Util
    ''' <summary>
    ''' Full path of a support file of the plug-in, found by the host's file search.
    ''' </summary>
    Public Shared Function GetFileLocation(fileName As String) As String
        Return HostApplicationServices.Current.FindFile(fileName, HostApplicationServices.WorkingDatabase, FindFileHint.Default)
    End Function
End Class
