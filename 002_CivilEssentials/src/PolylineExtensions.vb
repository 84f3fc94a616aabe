' Region-based tests and conversions for polylines. IsInside and IsPointInside turn polylines into
' regions through ToRegion; IsInside then compares areas after boolean operations, while
' IsPointInside queries a boundary representation. ToPolyline flattens a 3D polyline into a new
' model-space polyline within the caller's transaction.
Imports acaDb = Autodesk.AutoCAD.DatabaseServices
Imports acaBr = Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Geometry

Module PolylineExtensions

    ''' <summary>
    ''' True when uniting adds no area, so comparePoly lies within poly: a 10 by 10 square (area
    ''' 100) with a 2 by 2 square inside unites to 100; shifted half outside, the union becomes 102.
    ''' </summary>
    Public Function IsInside(poly As acaDb.Polyline, ByRef comparePoly As acaDb.Polyline, ByRef isIntersect As Boolean, ByRef intersectArea As Double) As Boolean

        ' Puts the caller's comparePoly at poly's elevation so both regions are built on one
        ' plane.
        comparePoly.Elevation = poly.Elevation

        Dim region1 As acaDb.Region = poly.ToRegion
        Dim region2 As acaDb.Region = comparePoly.ToRegion
        Dim areaOrig As Object = region1.Area

        ' BooleanOperation changes its own region and empties the argument, so union and subtract
        ' work on clones and leave region1 and region2 whole.
        Dim unionRegion As acaDb.Region = TryCast(region1.Clone, acaDb.Region)
        Dim region2Unite As acaDb.Region = TryCast(region2.Clone, acaDb.Region)
        unionRegion.BooleanOperation(acaDb.BooleanOperationType.BoolUnite, region2Unite)

        ' Areas are compared to a millionth, so round-off in the union's area does not count.
        Dim isEqual As Boolean = Relationship_Global_Functions.AlmostEquals(areaOrig, unionRegion.Area)

        Dim subtractRegion As acaDb.Region = TryCast(region1.Clone, acaDb.Region)
        Dim region2Subtract As acaDb.Region = TryCast(region2.Clone, acaDb.Region)
        subtractRegion.BooleanOperation(acaDb.BooleanOperationType.BoolSubtract, region2Subtract)

        Dim region1_resBoolIntersect As acaDb.Region = TryCast(region1.Clone, acaDb.Region)
        ' region2 itself is consumed here, so this step must stay after the clones are taken.
        region1_resBoolIntersect.BooleanOperation(acaDb.BooleanOperationType.BoolIntersect, region2)

        ' Any overlap removes area: the inner 2 by 2 square leaves 96, not 100, so isIntersect is
        ' True.
        isIntersect = subtractRegion.Area <> areaOrig
        intersectArea = region1_resBoolIntersect.Area

        region2Unite.Dispose()
        region2Subtract.Dispose()
        region1_resBoolIntersect.Dispose()
        subtractRegion.Dispose()
        unionRegion.Dispose()
        region2.Dispose()
        region1.Dispose()


        IsInside = isEqual

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToRegion(poly As acaDb.Polyline) As acaDb.Region
        Dim dbObjects = New acaDb.DBObjectCollection

        dbObjects.Add(poly)
        ' Only the first region created is returned, so the polyline is expected to enclose one
        ' area.
        Dim regionObjects = acaDb.Region.CreateFromCurves(dbObjects)

        ToRegion = regionObjects.Item(0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsPointInside(poly As acaDb.Polyline, pt3d As Point3d) As Boolean

        Using acRegion As acaDb.Region = poly.ToRegion
        Using brep As New acaBr.Brep(acRegion)
            Dim ptContainment As acaBr.PointContainment
            Dim brepEnt As acaBr.BrepEntity = brep.GetPointContainment(pt3d, ptContainment)

            ' Points on the boundary count as inside, since only Outside is rejected.
            Return Not (ptContainment = acaBr.PointContainment.Outside)
        End Using
        End Using
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToPolyline(poly3d As acaDb.Polyline3d, ByRef tr As acaDb.Transaction, shouldDelete As Boolean) As acaDb.Polyline
        Dim acPoly As New acaDb.Polyline

        acPoly.SetDatabaseDefaults()
        Dim cnt As Integer = 0
        For Each objId As acaDb.ObjectId In poly3d
            Dim poly3dVertex As acaDb.PolylineVertex3d = TryCast(objId.GetObject(acaDb.OpenMode.ForRead), acaDb.PolylineVertex3d)
            ' Vertex order and X, Y are kept; Z is dropped, with zero bulge and widths.
            acPoly.AddVertexAt(cnt, poly3dVertex.Position.ToPoint2d, 0, 0, 0)
            cnt += 1
        Next

        Dim acDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim acBlkTblRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

        Dim bt = CType(acDb.BlockTableId.GetObject(acaDb.OpenMode.ForRead), acaDb.BlockTable)
        ' The new polyline goes into the working database's model space through the caller's
        ' transaction.
        acBlkTblRcd = CType(tr.GetObject(bt(acaDb.BlockTableRecord.ModelSpace),
                                            acaDb.OpenMode.ForWrite),
                                                        acaDb.BlockTableRecord)
        acBlkTblRcd.AppendEntity(acPoly)

        tr.AddNewlyCreatedDBObject(acPoly, True)

        If shouldDelete Then
            ' The source may be open for read, so it is upgraded before being erased.
            poly3d.UpgradeOpen()
            poly3d.Erase()
        End If

        Return acPoly

    End Function

End Module
