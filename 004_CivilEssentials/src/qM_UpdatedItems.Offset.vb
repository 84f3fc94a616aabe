' Wraps three kinds of linear drawing objects (a Civil 3D feature line, a Civil 3D profile and an
' AutoCAD 3D polyline) behind the same two members, so callers can read and edit elevations by
' position given as a percentage of plan length. GetSignificantVertices returns a sorted map from
' percent of length (0 to 100) to the elevation at each vertex. UpdateStationElevation takes a
' percent, an elevation and a tolerance, also in percent of length. If an existing vertex lies
' within that tolerance of the target position, it is reused; otherwise a new vertex is placed
' there, and that vertex gets the requested elevation.
Imports System.Reflection
Imports Autodesk
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module qM_UpdatedItems
    ''' <summary>
    ''' Edits a feature line through its COM interface, where point arrays are flat x, y, z triples.
    ''' </summary>
    Public Class UpdateOffsetFeatureLine
        Public Entity As Land.AeccLandFeatureLine

        Sub New(ByVal _FeatureLine As Land.AeccLandFeatureLine)
            Entity = _FeatureLine
        End Sub

        ''' <summary>
        ''' Takes the COM object behind a managed database object, so the argument must wrap a
        ''' feature line.
        ''' </summary>
        Sub New(ByVal _FeatureLine As AutoCAD.DatabaseServices.DBObject)
            Entity = _FeatureLine.AcadObject
        End Sub

        ''' <summary>
        ''' Return Percentage Length as Key and Elev as Value
        ''' </summary>
        ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
            Get
                ' Keys are each vertex's 2D distance along the line divided by Length2D and
                ' multiplied by 100; values are that vertex's Z. If two vertices land on the same
                ' percentage, only the first one is kept.
                Dim ListOfStations As New SortedList(Of Double, Double)
                Dim TotalLength As Double = Entity.Length2D
                Dim temp2dArr As Double()
                Dim temp2dpoint As Double
                ListOfStations.Clear()
                temp2dArr = Entity.GetPoints(Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll)
                Dim temppoint As Double()
                For i As Integer = 0 To temp2dArr.Length - 1 Step 3
                    temppoint = {temp2dArr(i), temp2dArr(i + 1), temp2dArr(i + 2)}
                    temp2dpoint = temp2dArr(i + 2)
                    If Not ListOfStations.ContainsKey(Entity.Get2dDistanceAtPoint(temppoint) / TotalLength * 100.0) Then
                        ListOfStations.Add(Entity.Get2dDistanceAtPoint(temppoint) / TotalLength * 100.0, temp2dpoint)
                    End If
                Next
                Return ListOfStations
            End Get
        End Property


        ''' <summary>
        ''' Natural Coordinate System per user request
        ''' </summary>
        ''' <param name="q_PerD">Percentage of the 2D length</param>
        ''' <param name="q_Elev">New elevation</param>
        ''' <param name="q_ToleranceForNewStation">Percentage of the 2D length within which an existing point is reused</param>
        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)

            Dim BulgeArr As Double
            Dim TempArr As ArrayList
            Dim i As Integer
            ' Captures the original points before any change, so their elevations can be put back
            ' at the end.
            Dim POINTS As Double() = Entity.GetPoints(Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll)
            Dim TotalLength As Double = Entity.Length2D 'TOTAL LENGTH 2D
            Dim Arr2 As New ArrayList
            'WRITING XY COORDINATES INTO ARRAY ARR2
            Arr2.Clear()
            ' Each Arr2 entry holds the vertex's xyz array, its Z and the bulge at that vertex, in
            ' that order; later code reads the entries by those indices.
            For i = 0 To POINTS.Length - 1 Step 3
                TempArr = New ArrayList
                TempArr.Add(New Double() {POINTS(i), POINTS(i + 1), POINTS(i + 2)})
                TempArr.Add(POINTS(i + 2))
                TempArr.Add(Entity.GetBulgeAtPoint({POINTS(i), POINTS(i + 1), POINTS(i + 2)}))
                Arr2.Add(New ArrayList(TempArr))
                'BULGE ARRAY
            Next

            Dim ArcNumber As Object = 1
            ' Works on a copy of the points with every Z set to 0, so the line is flattened during
            ' the insertion below; POINTS itself keeps the original elevations.
            Dim POINTS2() As Double = CType(POINTS.Clone, Double())

            For i = 2 To POINTS2.Length - 1 Step 3
                POINTS2(i) = 0
            Next
            Entity.SetPointsElevation(POINTS2)

            Entity.Update()
            Dim TargetLengthIn2D As Double = TotalLength * q_PerD * 0.01
            ' Finds the first vertex, from index 1 on, whose distance is at least the target,
            ' which brackets the target between vertices i-1 and i. For example, with Length2D
            ' 200, q_PerD 30 and vertices at 0, 50 and 100, the target is 60, so i stops at 2 and
            ' the span runs from 50 to 100. A target beyond the last vertex stops at the last
            ' index.
            i = 1
            Dim ArrString As Double() = CType(Arr2(i)(0), Double())
            While Entity.Get2dDistanceAtPoint(ArrString) < TargetLengthIn2D And i < Arr2.Count - 1
                i = i + 1
                ArrString = CType(Arr2(i)(0), Double())
            End While
            Dim xystart As Double() = CType(Arr2(i - 1)(0), Double())
            Dim BULGESTART As Double = Arr2(i - 1)(2) ' 1.keep bulgeof pi i-1 -used alter
            Dim xyend As Double() = CType(Arr2(i)(0), Double())

            ' Converts the tolerance from percent to a length; 1% of 200 gives 2.
            Dim ToleranceForNewStation = q_ToleranceForNewStation * 0.01 * TotalLength

            Dim differenceStartPoint As Double = Math.Abs(Entity.Get2dDistanceAtPoint(xystart) - TargetLengthIn2D)
            BulgeArr = 0.0
            Dim bulgeEnd As Double = 0.0
            Dim newPIReq As Boolean = False
            Dim CurvedUpdate() As Double
            ' Reuses the start vertex first, then the end vertex, when either is within tolerance
            ' of the target. Otherwise it computes a new point at the target; in the example, 10
            ' from the start and 40 from the end, both beyond 2, so a new point is made.
            If differenceStartPoint < ToleranceForNewStation Then

                CurvedUpdate = xystart.Clone
            ElseIf Math.Abs(Entity.Get2dDistanceAtPoint(xyend) - TargetLengthIn2D) < ToleranceForNewStation Then
                CurvedUpdate = xyend.Clone
            Else
                Dim newPoint As Point3d
                Dim xyStart3d As New Point3d(xystart(0), xystart(1), 0.0)
                Dim xyEnd3d As New Point3d(xyend(0), xyend(1), 0.0)
                ' For a straight span, the new point sits along the direction from start to end,
                ' at the distance still remaining past the start vertex.
                If BULGESTART = 0.0 Then
                    newPoint = solleRen_Polar(xyStart3d, solleRen_GetAngle(xyStart3d, xyEnd3d), differenceStartPoint)
                    CurvedUpdate = {newPoint.X, newPoint.Y, 0.0}
                    solleRen_CreatePoint(CurvedUpdate)
                    newPIReq = True
                Else
                    ' Recovers the arc's included angle from the bulge: bulge = tan(angle/4). A
                    ' bulge of 1 gives π, a semicircle.
                    Dim includedangle = Math.Atan(BULGESTART) * 4

                    ' Splits the included angle into the part before and after the new point, in
                    ' proportion to differenceStartPoint over the straight start-to-end distance.
                    Dim d1 = differenceStartPoint * includedangle / Entity.Get2dDistanceBetweenPoints(xystart, xyend)
                    Dim d2 = ((Entity.Get2dDistanceBetweenPoints(xystart, xyend)) - differenceStartPoint) * includedangle / Entity.Get2dDistanceBetweenPoints(xystart, xyend)

                    Dim DistStartEnd As Object = solleRen_GetDist2D(xystart, xyend)
                    Dim DivFirstBSA = DistStartEnd / 2 / Math.Tan(includedangle / 2)

                    Dim DTemp = DistStartEnd / 2 / Math.Sin(includedangle / 2)
                    ' Turns each part angle back into a bulge, so the two new sub-arcs together
                    ' follow the original arc.
                    BulgeArr = Math.Tan(d1 / 4)
                    bulgeEnd = Math.Tan(d2 / 4)

                    'update PI

                    Dim qTemp = solleRen_GetAngle(xyStart3d, xyEnd3d)
                    ' Half the chord divided by tan(angle/2) is the distance from the chord
                    ' midpoint to the arc centre, measured along the perpendicular to the chord.
                    Dim newPISetNewPI = DistStartEnd / 2 / Math.Tan(includedangle / 2)
                    Dim arcCenter = solleRen_Polar(solleRen_GetMidPoint(xyStart3d, xyEnd3d), qTemp + Math.PI / 2, newPISetNewPI)
                    ' Rotates from the start vertex about the centre by d1; the point is then
                    ' placed at the arc radius, taken as the centre's distance to the start
                    ' vertex.
                    Dim newAngle2 = solleRen_GetAngle(arcCenter, xyStart3d) + d1

                    Dim arcPoint = solleRen_Polar(arcCenter, newAngle2, arcCenter.DistanceTo(xyStart3d))
                    newPIReq = True
                    CurvedUpdate = {arcPoint.X, arcPoint.Y, 0.0}
                End If
            End If

            If newPIReq Then
                ' Insertion happens only for a computed point, never when an existing vertex was
                ' reused.
                Entity.InsertFeaturePoint(CurvedUpdate, Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)

                ' The bulges are set only in the arc case, so the original single arc is replaced
                ' by two arcs that meet at the inserted point.
                If BulgeArr <> 0.0 Then
                    Entity.SetBulgeAtPoint(xystart, BulgeArr)
                    Entity.SetBulgeAtPoint(CurvedUpdate, bulgeEnd)
                End If
                Entity.Update()
            End If
            ' Restores the elevations captured at the start, then gives the chosen point the
            ' requested elevation, matched by its XY.
            Entity.SetPointsElevation(POINTS)
            Entity.SetPointElevation({CurvedUpdate(0), CurvedUpdate(1), q_Elev})
        End Sub
    End Class

    ''' <summary>
    ''' Edits a profile, where position is its station relative to StartingStation.
    ''' </summary>
    Public Class UpdateOffsetProfile
        Public Entity As Land.AeccProfile

        Sub New(ByVal _Profile As Land.AeccProfile)
            Entity = _Profile
        End Sub

        Sub New(ByVal _Profile As AutoCAD.DatabaseServices.DBObject)
            Entity = _Profile.AcadObject
        End Sub

        ''' <summary>
        ''' Return Percentage Length as Key and Elev as Value
        ''' </summary>
        ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
            Get
                Dim ListOfStations As New SortedList(Of Double, Double)
                ' Total length is the station range, so percent 0 is StartingStation and percent
                ' 100 is EndingStation.
                Dim TotalLength As Double = Entity.EndingStation - Entity.StartingStation

                ListOfStations.Clear()
                For Each PVI As Land.AeccProfilePVI In Entity.PVIs
                    If Not ListOfStations.ContainsKey((PVI.Station - Entity.StartingStation) / TotalLength * 100.0) Then
                        ListOfStations.Add((PVI.Station - Entity.StartingStation) / TotalLength * 100.0, PVI.Elevation)
                    End If
                Next
                Return ListOfStations
            End Get
        End Property

        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)
            Dim TotalLength As Double = Entity.EndingStation - Entity.StartingStation
            Dim ToleranceForNewStation = q_ToleranceForNewStation * 0.01 * (TotalLength)
            ' For example, with stations 1000 to 1500 and q_PerD 40, the target station is 1200; a
            ' 2% tolerance gives 10, so a PVI at 1195 would be reused.
            Dim TargetLengthIn2D As Double = Entity.StartingStation + TotalLength * q_PerD * 0.01
            Dim StationToModify As Double = TargetLengthIn2D
            Dim FindNewStation As Boolean = True
            Dim PVIToUpdate As Land.AeccProfilePVI = Nothing
            ' The loop does not stop at the first match, so when several PVIs are within
            ' tolerance, the last one in the collection is the one updated.
            For Each PVI As Land.AeccProfilePVI In Entity.PVIs
                If Math.Abs(PVI.Station - TargetLengthIn2D) <= ToleranceForNewStation Then
                    StationToModify = PVI.Station
                    PVIToUpdate = PVI
                    FindNewStation = False
                End If
            Next
            If FindNewStation Then
                ' Adds a tangent PVI at the target station; Missing.Value leaves the optional COM
                ' arguments unset.
                Entity.PVIs.Add(StationToModify, q_Elev, Land.AeccProfilePVICurveType.aeccProfileTangent, Missing.Value, Missing.Value)
            Else
                PVIToUpdate.Elevation = q_Elev
            End If
            Entity.Update()
        End Sub


    End Class

    ''' <summary>
    ''' Edits an AutoCAD 3D polyline directly through its vertices inside a transaction.
    ''' </summary>
    Public Class UpdateOffsetLine3dPoly
        Public Entity As Autodesk.AutoCAD.DatabaseServices.Polyline3d

        Sub New(ByVal _Profile As AutoCAD.DatabaseServices.Polyline3d)
            Entity = _Profile
        End Sub

        Sub New(ByVal _Profile As AutoCAD.DatabaseServices.DBObject)
            Entity = _Profile
        End Sub


        ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
            Get
                Dim ListOfStations As New SortedList(Of Double, Double)
                Dim list As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
                Dim i As Integer
                Dim TotalLength As Double = 0.0
                ' The flat list holds x, y, z per vertex; stopping at Count - 4 pairs each vertex
                ' with the next, so the last pair is the last two vertices. The total is the sum
                ' of the XY distances between them.
                For i = 0 To list.Count - 4 Step 3
                    TotalLength += solleRen_GetDist2D({list(i), list(i + 1)}, {list(i + 3), list(i + 4)})
                Next

                ListOfStations.Clear()
                ' The first vertex is always keyed at 0%. Each later vertex uses its cumulative XY
                ' distance as a percent of the total, with the Z at index i + 5; a zero-length
                ' segment repeats a key and is skipped.
                ListOfStations.Add(0.0, list(2))
                Dim sumToIone As Double = 0.0
                For i = 0 To list.Count - 4 Step 3
                    sumToIone += solleRen_GetDist2D({list(i), list(i + 1)}, {list(i + 3), list(i + 4)})
                    If Not ListOfStations.ContainsKey(sumToIone / TotalLength * 100.0) Then
                        ListOfStations.Add(sumToIone / TotalLength * 100.0, list(i + 5))
                    End If
                Next
                Return ListOfStations
            End Get
        End Property
        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)
            Dim updateNow As Boolean = True
            Dim list As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
            Dim i As Integer
            Dim totalLength As Double = 0.0
            For i = 0 To list.Count - 4 Step 3
                totalLength += solleRen_GetDist2D({list(i), list(i + 1)}, {list(i + 3), list(i + 4)})
            Next
            Dim targetLength As Double = totalLength * q_PerD * 0.01
            Dim targetTolerance As Double = q_ToleranceForNewStation * 0.01 * totalLength
            Dim start As AutoCAD.DatabaseServices.PolylineVertex3d = Nothing
            Dim dbInstance As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = dbInstance.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable = tr.GetObject(dbInstance.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRee As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Iterating the polyline yields its vertex ids in order; start trails one vertex
                ' behind, so each pass handles one segment.
                For Each id As AutoCAD.DatabaseServices.ObjectId In Entity
                    Dim vertex As AutoCAD.DatabaseServices.PolylineVertex3d = tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    If Not start Is Nothing And updateNow Then
                        Dim startPt As Double() = {start.Position.X, start.Position.Y, 0.0}
                        Dim endPt As Double() = {vertex.Position.X, vertex.Position.Y, 0.0}
                        Dim dist As Double = solleRen_GetDist2D(startPt, endPt)
                        ' targetLength is the distance still to go, so the first segment at least
                        ' that long holds the target. For example, with segments of 40 and 30 and
                        ' q_PerD 80, the target is 56, which leaves 16 within the second segment.
                        If dist >= targetLength Then
                            updateNow = False
                            Dim polarPt As Double() = solleRen_Polar(startPt, solleRen_GetAngle(startPt, endPt), targetLength)
                            Dim newPt As Double() = {polarPt(0), polarPt(1), q_Elev}
                            ' Moves the segment's start vertex, or else its end vertex, to the
                            ' target XY at the new elevation when it is within tolerance.
                            ' Otherwise it inserts a new vertex.
                            If solleRen_GetDist2D(startPt, newPt) <= targetTolerance Then
                                start.Position = New Geometry.Point3d(newPt(0), newPt(1), q_Elev)
                            ElseIf solleRen_GetDist2D(newPt, endPt) <= targetTolerance Then
                                vertex.Position = New Geometry.Point3d(newPt(0), newPt(1), q_Elev)
                            Else
                                Dim PL3d As Polyline3d = tr.GetObject(Entity.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                Dim pVert2 As AutoCAD.DatabaseServices.PolylineVertex3d
                                pVert2 = New AutoCAD.DatabaseServices.PolylineVertex3d(New AutoCAD.Geometry.Point3d(newPt(0), newPt(1), q_Elev))

                                ' The new vertex goes right after the segment's start vertex. It
                                ' must then be added to the transaction, or it would not be
                                ' stored.
                                PL3d.InsertVertexAt(start.ObjectId, pVert2)
                                tr.AddNewlyCreatedDBObject(pVert2, True)
                            End If

                        End If
                        ' Moves the remaining distance past this segment. Once updateNow is False,
                        ' no segment reaches this line again; if the target lies past the end,
                        ' nothing is changed.
                        targetLength = targetLength - solleRen_GetDist2D(startPt, endPt)
                    End If
                    start = vertex
                Next
                tr.Commit()
            End Using
        End Sub

    End Class

End Module
