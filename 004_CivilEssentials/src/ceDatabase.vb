' Returns the Database of the document that is active in AutoCAD's document manager, rather than
' the host's working database used by the layer helpers.
Imports Autodesk.AECC
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class ceDatabase
    Public Shared Function GetCurDwg() As Database
        GetCurDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    End Function
End Class
