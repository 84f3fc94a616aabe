Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Exception = Autodesk.AutoCAD.Runtime.Exception

Friend Module TinSurfaceExtensions

    ''' <summary>
    ''' Get elevation of the tin at a specified coordinate. Use this because Civil3D will throw an exception if
    ''' you look up an elevation outside the surface boundaries.
    ''' </summary>
    ''' <param name="tinSurf">Surface to query</param>
    ''' <param name="dX">X coordinate to query</param>
    ''' <param name="dY">Y coordinate to query</param>
    ''' <returns>Returns double.MinValue if there is no elevation, otherwise returns Z value of the surface</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function FindElevationAtXYWithCatch(tinSurf As TinSurface, dX As Double, dY As Double) As Double
        Try
            Return tinSurf.FindElevationAtXY(dX, dY)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'nothing, just return double.minvalue
        End Try
        ' Reached only when the lookup threw.
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' Get a list of output points inside a given tin or grid surface.
    ''' </summary>
    ''' <param name="tinSurf">Surface to grab data from</param>
    ''' <param name="tr">Transaction used to convert 3D boundary polylines</param>
    ''' <remarks>Points are returned in World Coordinate system</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOutputPoints(tinSurf As TinSurface, ByRef tr As Autodesk.AutoCAD.DatabaseServices.Transaction) As TinSurfaceVertex()
        'Get list of points from boundary
        Dim boundaryLines As ObjectIdCollection = tinSurf.ExtractBorder(Autodesk.Civil.SurfaceExtractionSettingsType.Plan)
        Dim boundaryLines2 As New ObjectIdCollection()
        For Each line As ObjectId In boundaryLines
            If line.ObjectClass.GetRXClass().DxfName = RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)).DxfName Then
                boundaryLines2.Add(line)
            Else
                ' Any border entity other than a lightweight polyline is treated as a 3D polyline
                ' and flattened into a new polyline through tr.
                Using pline = TryCast(line.GetObject(OpenMode.ForRead), Polyline3d)
                    Dim templine As Polyline = pline.ToPolyline(tr, True)
                    boundaryLines2.Add(templine.ObjectId)
                End Using
            End If

        Next
        Dim pts = tinSurf.GetVerticesInsidePolylines(boundaryLines2)

        'Remove the temporary boundary polylines
        For Each bnd As ObjectId In boundaryLines2
            ' Every boundary polyline is erased, both the extracted ones and the converted copies.
            ' This must stay after the vertex query, which needs them in the drawing.
            Using ent As Autodesk.AutoCAD.DatabaseServices.Entity = bnd.GetObject(OpenMode.ForWrite)
                'Just make the polylines disappear lol
                ent.Erase()
            End Using
        Next

        Return pts
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetOutputPointsResultBuffer(tinSurf As TinSurface, ByRef tr As Autodesk.AutoCAD.DatabaseServices.Transaction) As ResultBuffer
        'Loop through the surface, getting all the points within the boundary
        Dim resultBuf As New ResultBuffer
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin))
        Dim pts = GetOutputPoints(tinSurf, tr)
        ' Points reach the buffer in no fixed order because of the parallel loop, so LISP callers
        ' must not rely on vertex order.
        Threading.Tasks.Parallel.For(0, pts.Count,
            Sub(index)
                SyncLock resultBuf
                    resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Point3d, pts(index).Location))
                End SyncLock
            End Sub)
        Debug.WriteLine("Done creating result buffer")
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd))
        Return resultBuf
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetOutputPointsOverUnderResultBuffer(tinSurf As TinSurface, ByRef tr As Autodesk.AutoCAD.DatabaseServices.Transaction, datumSurf As TinSurface) As ResultBuffer

        ' The buffer holds one outer list wrapping two sublists, over points first and then under
        ' points. Either sublist can be empty.
        Dim resultBuf As New ResultBuffer
        'LispDataType.PointList is broken...
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin))

        'Loop through the surface, getting all the points within the boundary
        Dim pts = GetOutputPoints(tinSurf, tr)
        Dim underPts = New Collections.Concurrent.ConcurrentBag(Of Point3d)
        Dim overPts = New Collections.Concurrent.ConcurrentBag(Of Point3d)
        Threading.Tasks.Parallel.For(0, pts.Count,
            Sub(index)
                Dim pt = pts(index).Location
                Dim pointElev = datumSurf.FindElevationAtXYWithCatch(pt.X, pt.Y)
                ' A datum elevation of Double.MinValue means the datum has no surface at this XY,
                ' which counts as lower than any Z, so such points land in the over list. Points
                ' exactly at datum elevation go under.
                If pointElev < pt.Z Then overPts.Add(pt) Else underPts.Add(pt)
            End Sub
        )

        'Make a point list of the over points
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin))
        ' Parallel.For returns only after every iteration has finished, so this snapshot holds all
        ' classified points.
        Dim overPtsArr = overPts.ToArray
        Threading.Tasks.Parallel.For(0, overPtsArr.Count,
            Sub(index)
                SyncLock resultBuf
                    resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Point3d, overPtsArr(index)))
                End SyncLock
            End Sub)
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd))
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin))

        'Make a point list of the under points
        Dim underPtsArr = underPts.ToArray
        Threading.Tasks.Parallel.For(0, underPtsArr.Count,
            Sub(index)
                SyncLock resultBuf
                    resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Point3d, underPtsArr(index)))
                End SyncLock
            End Sub)
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd))
        ' Closes the outer list opened before the over and under sublists.
        resultBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd))
        Return resultBuf
    End Function
End Module
