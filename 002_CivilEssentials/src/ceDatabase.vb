' Returns the database of the drawing in the active document window.
#Region "Namespaces"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime

#End Region

Public Class ceDatabase

    Public Shared Function GetCurDwg() As Autodesk.AutoCAD.DatabaseServices.Database
        ' This can differ from HostApplicationServices.WorkingDatabase, which CELayer uses. With
        ' no drawing open, MdiActiveDocument is Nothing and this line throws.
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    End Function

End Class
