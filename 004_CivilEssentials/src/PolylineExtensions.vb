Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.BoundaryRepresentation

Friend Module PolylineExtensions

    ''' <summary>
    ''' Determines if 'comparePoly' is fully inside 'poly' and returns true if it is.  Also, provides
    ''' the intersect area and if the two areas do intersect.
    ''' </summary>
    ''' <returns>boolean</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function IsInside(poly As Polyline, ByRef comparePoly As Polyline, ByRef isIntersect As Boolean, ByRef intersectArea As Double) As Boolean
        ' Puts both regions in one plane for the boolean operations. This changes the caller's
        ' comparePoly.
        comparePoly.Elevation = poly.Elevation

        Dim pReg As Region = poly.ToRegion
        Dim cpReg As Region = comparePoly.ToRegion

        Dim ar2 As Object = pReg.Area
        ' Each operation works on its own clone, so pReg keeps its original shape.
        Dim reg1 As Region = TryCast(pReg.Clone(), Region)
        Dim cpRegUnite As Region = TryCast(cpReg.Clone(), Region)
        reg1.BooleanOperation(BooleanOperationType.BoolUnite, cpRegUnite)
        ' If the union adds no area (to a millionth, for round-off), comparePoly lies wholly within poly.
        Dim inside As Boolean = Relationship_Global_Functions.AlmostEquals(ar2, reg1.Area)

        Dim reg2 As Region = TryCast(pReg.Clone(), Region)
        Dim cpRegSubtract As Region = TryCast(cpReg.Clone(), Region)
        reg2.BooleanOperation(BooleanOperationType.BoolSubtract, cpRegSubtract)

        Dim reg3 As Region = TryCast(pReg.Clone(), Region)
        reg3.BooleanOperation(BooleanOperationType.BoolIntersect, cpReg)
        isIntersect = reg2.Area <> ar2
        intersectArea = reg3.Area

        cpRegUnite.Dispose()
        cpRegSubtract.Dispose()
        reg3.Dispose()
        reg2.Dispose()
        reg1.Dispose()
        cpReg.Dispose()
        pReg.Dispose()

        Return inside
    End Function

    ''' <summary>
    ''' Converts 'poly' to a Region and returns it.  If the Polyline is closed, the Region
    ''' will have the area of the Polyline. 
    ''' </summary>
    ''' <returns>Region</returns>
    <Runtime.CompilerServices.Extension>
    Public Function ToRegion(poly As Polyline) As Region
        Dim coll As New DBObjectCollection
        coll.Add(poly)
        ' Only the first region built from the curve is returned.
        Return Region.CreateFromCurves(coll)(0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsPointInside(poly As Polyline, pt3d As Point3d) As Boolean
        Using reg As Region = poly.ToRegion
        Using brepObj As New Brep(reg)
            Dim pointClass As PointContainment
            brepObj.GetPointContainment(pt3d, pointClass)
            ' Points on the boundary count as inside.
            Return pointClass <> PointContainment.Outside
        End Using
        End Using
    End Function

    ''' <summary>
    '''     Converts the input Polyline3d to a Polyline. The 3d points are translated into Points2d
    ''' </summary>
    ''' <param name="poly3d">Polyline3d</param>
    ''' <returns>Polyline</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolyline(poly3d As Polyline3d, ByRef tr As Transaction, shouldDelete As Boolean) As Polyline

        Dim poly As New Polyline
        poly.SetDatabaseDefaults()

        Dim cnt As Int32 = 0
        For Each objId As ObjectId In poly3d
            Dim vert As PolylineVertex3d = TryCast(objId.GetObject(OpenMode.ForRead), PolylineVertex3d)

            ' Bulge and widths are zero and Z is dropped, so the result has only straight segments
            ' at default elevation.
            poly.AddVertexAt(cnt, vert.Position.ToPoint2d, 0.0, 0.0, 0.0)

            cnt += 1
        Next

        ' Model space of the working database is used, which may differ from the database that
        ' owns poly3d.
        Dim bt As BlockTable = HostApplicationServices.WorkingDatabase.BlockTableId.GetObject(OpenMode.ForRead)
        CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(poly)
        tr.AddNewlyCreatedDBObject(poly, True)
        ' Erasing needs poly3d already open, and it takes effect only when the caller commits tr.
        If shouldDelete Then
            poly3d.UpgradeOpen()
            poly3d.Erase()
        End If

        Return poly
    End Function

End Module
