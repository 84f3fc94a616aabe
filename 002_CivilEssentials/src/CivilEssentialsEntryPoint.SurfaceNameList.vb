' Exposes a LISP-callable function that collects the name of each surface in the active Civil
' document and returns the names to the caller as strings. A small item class pairs an object id
' with a display name.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports ACApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports System.Runtime.InteropServices

Partial Public Class CivilEssentialsEntryPoint

    'constants

    <LispFunction("net_surftest")>
    Public Shared Function net_surftest(args As ResultBuffer) As ResultBuffer

        Dim outBuff As New ResultBuffer
        Dim acCurDb As Database = ACApp.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = ACApp.DocumentManager.MdiActiveDocument.Editor

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim hideSurface As ObjectId = civDoc.GetHideSurfaceStyle
            ' GetSurfaceIds yields untyped items, so each is cast to ObjectId before it is opened.
            ' A drawing with no surfaces returns an empty buffer.
            For Each I In civDoc.GetSurfaceIds
                Dim oId As ObjectId = CType(I, ObjectId)
                ' GetObject opens through the transaction started above, so this must stay inside
                ' the Using block.
                Dim s As Surface = TryCast(oId.GetObject(OpenMode.ForRead), Surface)
                outBuff.Add(New TypedValue(RTSTR, s.Name))
            Next

            acTrans.Commit()
        End Using
        Return outBuff

    End Function

End Class
Public Class AcadListItem
    Property ObjId As ObjectId
    Property Name As String
    ''' <summary>
    ''' Returning Name lets list controls display the item by its name.
    ''' </summary>
    Overrides Function ToString() As String
        Return Me.Name
    End Function

End Class
