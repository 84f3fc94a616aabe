' Extension methods on Civil 3D TIN surfaces that gather the surface's vertices and return them as
' AutoLISP result buffers. GetOutputPoints extracts the plan border, selects the vertices inside
' it, then erases the temporary border entities. Both buffer builders call it with the caller's
' transaction. One buffer lists every vertex. The other splits them into points above and not
' above a datum surface, using FindElevationAtXYWithCatch so that points off the datum give a
' sentinel value instead of an exception.
Option Compare Text

Imports System.Collections.Concurrent
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices

Module TinSurfaceExtensions
    ''' <summary>
    ''' Find the elevation of the surface at the given XY location.
    ''' </summary>
    ''' <param name="tinSurf"></param>
    ''' <param name="dX"></param>
    ''' <param name="dY"></param>
    ''' <returns>If location is within surface, returns the elevation. Otherwise returns double.MinValue</returns>
    ''' <remarks>Wraps the FindElevationAtXY vb.net code in a Try/Catch. </remarks>
    <Runtime.CompilerServices.Extension()> Public Function FindElevationAtXYWithCatch(tinSurf As Autodesk.Civil.DatabaseServices.TinSurface, ByVal dX As Double, ByVal dY As Double) As Double
        Try
            Return tinSurf.FindElevationAtXY(dX, dY)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Double.MinValue is lower than any real elevation, and the over/under split relies on
            ' that.
            Return Double.MinValue
        End Try
    End Function

    ''' <summary>
    ''' The transaction must be open, because the border objects are opened, converted and erased
    ''' through it.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function GetOutputPoints(tinSurf As TinSurface, ByRef tr As Transaction) As TinSurfaceVertex()
        ' Class DXF names are compared to tell 2D polylines apart from other border objects.
        Dim const_RXClass_PolylineClassDxfName As String = RXObject.GetClass(GetType(Polyline)).DxfName
        Dim borderOids As ObjectIdCollection = tinSurf.ExtractBorder(Autodesk.Civil.SurfaceExtractionSettingsType.Plan)
        Dim borderOidsPoly As New ObjectIdCollection
        For Each borderOid As ObjectId In borderOids
            If borderOid.ObjectClass.GetRXClass.DxfName = const_RXClass_PolylineClassDxfName Then
                borderOidsPoly.Add(borderOid)
            Else
                ' Any border that is not a Polyline is opened as a Polyline3d and converted with
                ' ToPolyline, so GetVerticesInsidePolylines receives polylines only.
                Using pl3d As Polyline3d = TryCast(borderOid.GetObject(OpenMode.ForRead), Polyline3d)
                    Dim plPoly As Polyline = pl3d.ToPolyline(tr, True)
                    borderOidsPoly.Add(plPoly.ObjectId)
                End Using
            End If

        Next

        Dim allVerts() As TinSurfaceVertex = tinSurf.GetVerticesInsidePolylines(borderOidsPoly)

        ' Erasing comes after the vertex query because that query needs the borders. Both the
        ' extracted and the converted borders are removed, so none stay in the drawing once the
        ' transaction commits.
        For Each borderOid As ObjectId In borderOidsPoly
            Using borderEnt As Autodesk.AutoCAD.DatabaseServices.Entity = borderOid.GetObject(OpenMode.ForWrite)
                borderEnt.Erase()
            End Using
        Next

        Return allVerts

    End Function

    <Runtime.CompilerServices.Extension()> Public Function GetOutputPointsResultBuffer(tinSurf As TinSurface, ByRef tr As Transaction) As ResultBuffer
        'Modeled on /PointOutputCommand.vb

        Dim returnBuff As New ResultBuffer
        ' The result is one flat LISP list of points in vertex-array order. An empty vertex array
        ' still gives an empty list.
        returnBuff.Add(New TypedValue(LispDataType.ListBegin))

        Dim allVerts() As TinSurfaceVertex = tinSurf.GetOutputPoints(tr)
        ' The list order matches the vertex array.
        For index As Integer = 0 To allVerts.Count - 1
            returnBuff.Add(New TypedValue(LispDataType.Point3d, allVerts(index).Location))
        Next


        returnBuff.Add(New TypedValue(LispDataType.ListEnd))

        Return returnBuff
    End Function

    <Runtime.CompilerServices.Extension()> Public Function GetOutputPointsOverUnderResultBuffer(tinSurf As TinSurface, ByRef tr As Transaction, datumSurf As TinSurface) As ResultBuffer
        'Modeled on /PointOutputCommand.vb

        Dim returnBuff As New ResultBuffer
        ' Opens the outer list. The result is shaped as (above-list below-list), for example ((p1
        ' p2) (p3)).
        returnBuff.Add(New TypedValue(LispDataType.ListBegin))

        Dim allVerts() As TinSurfaceVertex = tinSurf.GetOutputPoints(tr)

        Dim outputPointsBelow As New ConcurrentBag(Of Point3d)
        Dim outputPointsAbove As New ConcurrentBag(Of Point3d)
        ' Vertices are sorted in parallel into concurrent bags, so the point order inside each
        ' sublist does not follow the vertex array.
        Parallel.For(0, allVerts.Count, Sub(index)
                                            Dim locPnt As Point3d = allVerts(index).Location
                                            Dim datumElev As Double = FindElevationAtXYWithCatch(datumSurf, locPnt.X, locPnt.Y)
                                            ' A vertex at the same elevation as the datum goes to
                                            ' the below list. A vertex outside the datum gets
                                            ' Double.MinValue and so lands in the above list.
                                            If datumElev < locPnt.Z Then
                                                outputPointsAbove.Add(locPnt)
                                            Else
                                                outputPointsBelow.Add(locPnt)
                                            End If
                                        End Sub)


        returnBuff.Add(New TypedValue(LispDataType.ListBegin))
        Dim outputPointsAbove_ListOfPnt3d() As Point3d = outputPointsAbove.ToArray
        For index As Integer = 0 To outputPointsAbove_ListOfPnt3d.Count - 1
            returnBuff.Add(New TypedValue(LispDataType.Point3d, outputPointsAbove_ListOfPnt3d(index)))
        Next
        returnBuff.Add(New TypedValue(LispDataType.ListEnd))

        returnBuff.Add(New TypedValue(LispDataType.ListBegin))
        Dim outputPointsBelow_ListOfPnt3d() As Point3d = outputPointsBelow.ToArray
        For index As Integer = 0 To outputPointsBelow_ListOfPnt3d.Count - 1
            returnBuff.Add(New TypedValue(LispDataType.Point3d, outputPointsBelow_ListOfPnt3d(index)))
        Next
        returnBuff.Add(New TypedValue(LispDataType.ListEnd))

        ' Closes the outer list that wraps the two sublists.
        returnBuff.Add(New TypedValue(LispDataType.ListEnd))

        Return returnBuff
    End Function
End Module
