' Returns the database of the document that is active in the AutoCAD editor.
Option Strict Off
Public Class ceDatabase
    Public Shared Function GetCurDwg() As Autodesk.AutoCAD.DatabaseServices.Database
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    End Function
End Class
