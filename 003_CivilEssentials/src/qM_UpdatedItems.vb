' Sets an elevation at a station given as a percent of an object's 2D length, for a Civil 3D
' feature line, a Civil 3D profile and an AutoCAD 3D polyline. Each class keeps its object in the
' public Entity field, which its constructors set and both of its members read.
' GetSignificantVertices maps each vertex's percent position to its elevation.
' UpdateStationElevation turns a percent into a distance and finds the vertex or segment there. A
' vertex within the tolerance, also a percent of length, takes the new elevation; otherwise a new
' vertex is added at that spot.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Aecc220 = Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Module qM_UpdatedItems

    ''' <summary>
    ''' Edits a feature line through the Civil 3D COM interop. Positions are measured with the
    ''' line's own 2D distance methods, so arcs are measured along the curve.
    ''' </summary>
    Class UpdateOffsetFeatureLine

        Public Entity As Aecc220.AeccLandFeatureLine

        Public Sub New(_FeatureLine As Aecc220.AeccLandFeatureLine)

            Entity = _FeatureLine

        End Sub

        ''' <summary>
        ''' Takes the database object's COM AcadObject, which is late-bound, so the object must be a
        ''' feature line for the assignment to succeed.
        ''' </summary>
        Public Sub New(_FeatureLine As DBObject)

            Entity = _FeatureLine.AcadObject
        End Sub


        ''' <summary>
        ''' Builds a new list on each read, keyed by percent of 2D length (0 to 100), holding the
        ''' elevation of each PI point.
        ''' </summary>
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                Dim _SVertices As New SortedList(Of Double, Double)

                _SVertices.Clear()

                ' The result is a flat array of x, y, z triples, so each loop below steps by
                ' three.
                Dim _P3dFl() As Double = Entity.GetPoints(Aecc220.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or Aecc220.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)

                Dim _FeatureLineILength As Double = Entity.Length2D
                Dim _FeatureLineElev As Double

                For i As Integer = 0 To _P3dFl.Length - 1 Step 3

                    Dim _Point As Object = New Double() {_P3dFl(i), _P3dFl(i + 1), _P3dFl(i + 2)}

                    _FeatureLineElev = _P3dFl(i + 2)
                    Dim _Station As Double = Entity.Get2dDistanceAtPoint(_Point) / _FeatureLineILength * 100

                    ' Two PIs at the same position keep only the first elevation read.
                    If Not _SVertices.ContainsKey(_Station) Then

                        _SVertices.Add(_Station, _FeatureLineElev)

                    End If

                Next

                Return _SVertices

            End Get
        End Property

        ''' <summary>
        ''' q_PerD and q_ToleranceForNewStation are percents of Length2D, and q_Elev is the
        ''' elevation to set.
        ''' </summary>
        Public Sub UpdateStationElevation(q_PerD As Double,
                                          q_Elev As Double,
                                          q_ToleranceForNewStation As Double)

            Dim _FeatureLine As Aecc220.AeccLandFeatureLine = Entity

            Dim _P3dFl() As Double =
                _FeatureLine.GetPoints(Aecc220.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or Aecc220.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)

            Dim _FeatureLineILength As Double = _FeatureLine.Length2D

            Dim _NewPtS3dArr As New ArrayList
            _NewPtS3dArr.Clear()

            ' Keeps each PI's point, elevation and bulge so the segment after any vertex can be
            ' rebuilt once the line has been edited.
            For i As Integer = 0 To _P3dFl.Length - 1 Step 3

                Dim _NewPtS3d As New ArrayList
                _NewPtS3d.Add(New Double() {_P3dFl(i), _P3dFl(i + 1), _P3dFl(i + 2)})
                _NewPtS3d.Add(_P3dFl(i + 2))
                _NewPtS3d.Add(_FeatureLine.GetBulgeAtPoint(New Double() {_P3dFl(i), _P3dFl(i + 1), _P3dFl(i + 2)}))

                _NewPtS3dArr.Add(New ArrayList(_NewPtS3d))

            Next

            Dim _ElevationFl() As Double = _P3dFl.Clone

            For j As Integer = 2 To _ElevationFl.Length - 1 Step 3

                _ElevationFl(j) = 0

            Next

            _FeatureLine.SetPointsElevation(_ElevationFl)
            _FeatureLine.Update()

            ' Example: length 200 and q_PerD 25 give a target of 50 along the line.
            Dim _CStaValue As Double = _FeatureLineILength * q_PerD * 0.01

            ' Starting at 1 keeps index - 1 valid, so the line needs at least two PIs.
            Dim _IntCStaValue As Integer = 1

            Dim _P3dCurrent As Double() = _NewPtS3dArr.Item(_IntCStaValue)(0)

            ' Stops at the first PI at or beyond the target, or at the last PI. The target then
            ' lies on the segment from index - 1 to index.
            While _FeatureLine.Get2dDistanceAtPoint(_P3dCurrent) < _CStaValue AndAlso _IntCStaValue < _NewPtS3dArr.Count - 1

                _IntCStaValue += 1
                _P3dCurrent = _NewPtS3dArr.Item(_IntCStaValue)(0)

            End While

            Dim _P3dPrev As Double() = _NewPtS3dArr.Item(_IntCStaValue - 1)(0)
            Dim _BulgP3dPrev As Double = _NewPtS3dArr.Item(_IntCStaValue - 1)(2)
            Dim _P3dNext As Double() = _NewPtS3dArr.Item(_IntCStaValue)(0)

            Dim _NewStaTolVal As Double = q_ToleranceForNewStation * 0.01 * _FeatureLineILength

            ' The distance from the previous PI to the target, used as the offset along the
            ' segment when a point is built.
            Dim _DistCalases As Double = Math.Abs(_FeatureLine.Get2dDistanceAtPoint(_P3dPrev) - _CStaValue)

            Dim _GetBulgAtCStaValue As Double = 0

            Dim _HasToInsertFl As Boolean = False

            Dim _PointToInsFl As Double()

            ' The previous PI is checked before the next, so it wins when both are within the
            ' tolerance. A matched PI is reused, and no point is inserted.
            If _DistCalases < _NewStaTolVal Then

                _PointToInsFl = _P3dPrev.Clone

            ElseIf Math.Abs(_FeatureLine.Get2dDistanceAtPoint(_P3dNext) - _CStaValue) < _NewStaTolVal Then

                _PointToInsFl = _P3dNext.Clone

            Else

                Dim _Pt3dPrev As New Point3d(_P3dPrev(0), _P3dPrev(1), 0)
                Dim _Pt3dNext As New Point3d(_P3dNext(0), _P3dNext(1), 0)

                ' A zero bulge is a straight segment. The point is placed by solleRen_Polar from
                ' the previous PI, toward the next PI, at the offset.
                If _BulgP3dPrev = 0 Then

                    Dim _MdPt As Point3d = solleRen_Polar(_Pt3dPrev, solleRen_GetAngle(_Pt3dPrev, _Pt3dNext), _DistCalases)
                    _PointToInsFl = New Double() {_MdPt.X, _MdPt.Y, 0}

                    solleRen_CreatePoint(_PointToInsFl)
                    _HasToInsertFl = True

                Else

                    ' A bulge is the tangent of a quarter of the arc's included angle. The offset
                    ' divided by the arc length gives the share of that angle up to the target.
                    ' Example: bulge 1 is a half circle (angle pi); with an arc length of 31.42
                    ' and an offset of 15.71, _DistPreA is pi/2, and the new bulge is tan(pi/8),
                    ' about 0.414.
                    Dim _AngleAtCenter As Double = (Math.Atan(_BulgP3dPrev) * 4)
                    Dim _DistPreA As Double = _DistCalases * _AngleAtCenter / _FeatureLine.Get2dDistanceBetweenPoints(_P3dPrev, _P3dNext)
                    Dim _DistPreB As Double = solleRen_GetDist2D(_P3dPrev, _P3dNext)

                    _GetBulgAtCStaValue = Math.Tan(_DistPreA / 4)

                    Dim _AngleBetweenPoints As Double = solleRen_GetAngle(_Pt3dPrev, _Pt3dNext)

                    ' The distance from the chord midpoint to the centre is half the chord divided
                    ' by tan(angle/2). It is near zero for a half circle, so the centre sits at
                    ' the chord midpoint.
                    Dim _DistPtRadiDiff As Double = _DistPreB / 2 / Math.Tan(_AngleAtCenter / 2)

                    Dim _Center As Point3d = solleRen_Polar(solleRen_GetMidPoint(_Pt3dPrev, _Pt3dNext), _AngleBetweenPoints + Math.PI / 2, _DistPtRadiDiff)

                    ' The point is rotated from the previous PI about the centre by the partial
                    ' angle, keeping the arc's radius.
                    Dim _StAngle As Double = solleRen_GetAngle(_Center, _Pt3dPrev) + _DistPreA

                    Dim _PtToInsert As Point3d = solleRen_Polar(_Center, _StAngle, _Center.DistanceTo(_Pt3dPrev))

                    _HasToInsertFl = True

                    _PointToInsFl = New Double() {_PtToInsert.X, _PtToInsert.Y, 0}

                End If

            End If

            If _HasToInsertFl Then

                _FeatureLine.InsertFeaturePoint(_PointToInsFl, Aecc220.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)

                If _GetBulgAtCStaValue <> 0 Then

                    _FeatureLine.SetBulgeAtPoint(_P3dPrev, _GetBulgAtCStaValue)

                End If

                _FeatureLine.Update()

            End If

            ' Puts back the original PI elevations, then sets q_Elev at the matched or inserted
            ' point's x and y.
            _FeatureLine.SetPointsElevation(_P3dFl)
            _FeatureLine.SetPointElevation(New Double() {_PointToInsFl(0), _PointToInsFl(1), q_Elev})

        End Sub
    End Class

    ''' <summary>
    ''' Edits a profile through its PVIs, measured in stations from StartingStation to
    ''' EndingStation.
    ''' </summary>
    Class UpdateOffsetProfile

        Public Entity As Aecc220.AeccProfile

        Public Sub New(_Profile As Aecc220.AeccProfile)

            Entity = _Profile

        End Sub

        Public Sub New(_Profile As DBObject)

            Entity = _Profile.AcadObject
        End Sub


        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                Dim _SVertices As New SortedList(Of Double, Double)

                Dim _PIlength As Double = Entity.EndingStation - Entity.StartingStation

                _SVertices.Clear()

                For Each _PVI As Aecc220.AeccProfilePVI In Entity.PVIs

                    ' Example: start 1000, end 1500, and a PVI at 1200 gives key 40.
                    Dim _Station As Double = (_PVI.Station - Entity.StartingStation) / _PIlength * 100

                    If Not _SVertices.ContainsKey(_Station / _PIlength * 100) Then
                        _SVertices.Add(_Station, _PVI.Elevation)
                    End If

                Next

                Return _SVertices

            End Get
        End Property

        Public Sub UpdateStationElevation(q_PerD As Double,
                                          q_Elev As Double,
                                          q_ToleranceForNewStation As Double)


            Dim _Profile As Aecc220.AeccProfile = Entity

            Dim _PIlength As Double = _Profile.EndingStation - _Profile.StartingStation

            ' Example: with the range above, q_PerD 40 targets station 1200. A tolerance of 1
            ' allows 5, so a PVI at 1203 is matched.
            Dim _ToleranceStation As Double = q_ToleranceForNewStation * 0.01 * _PIlength
            Dim _Station As Double = _Profile.StartingStation + _PIlength * q_PerD * 0.01
            Dim _MinimtStation As Double = _Station

            Dim _CanAddPv As Boolean = True


            Dim _ObjPVIFinal As Aecc220.AeccProfilePVI = Nothing

            ' Every PVI is checked, so when several are within the tolerance the last one in the
            ' collection is used.
            For Each _PVI As Aecc220.AeccProfilePVI In _Profile.PVIs

                If Math.Abs(_PVI.Station - _Station) <= _ToleranceStation Then

                    _MinimtStation = _PVI.Station
                    _ObjPVIFinal = _PVI
                    _CanAddPv = False

                End If

            Next

            If _CanAddPv Then

                Dim _PVIs As Aecc220.AeccProfilePVIs = _Profile.PVIs
                ' A new PVI is added as a tangent point at the target station.
                _PVIs.Add(_MinimtStation, q_Elev, Aecc220.AeccProfilePVICurveType.aeccProfileTangent)

            Else

                ' A matched PVI keeps its station, and only its elevation changes.
                _ObjPVIFinal.Elevation = q_Elev

            End If

            _Profile.Update()

        End Sub

    End Class
    ''' <summary>
    ''' Edits an AutoCAD 3D polyline. Its segments are treated as straight, with distances measured
    ''' in plan (x and y only).
    ''' </summary>
    Class UpdateOffsetLine3dPoly

        Public Entity As Polyline3d

        Public Sub New(_Profile As Polyline3d)

            Entity = _Profile

        End Sub

        Public Sub New(_Profile As DBObject)

            ' An implicit conversion, so the object passed in must be a Polyline3d.
            Entity = _Profile
        End Sub


        ''' <summary>
        ''' solleRen_GetPolyline3DPoints is read as flat x, y, z triples. Each key is the percent of
        ''' total 2D length reached at a vertex, so the last key is 100.
        ''' </summary>
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                Dim _SVertices As New SortedList(Of Double, Double)

                Dim _Vertices As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
                Dim _CountI As Integer

                Dim _LengthP As Double = 0
                ' Stopping at Count - 4 pairs each vertex with the one after it.
                For _CountI = 0 To _Vertices.Count - 4 Step 3

                    _LengthP +=
                        solleRen_GetDist2D(New Double() {_Vertices(_CountI), _Vertices(_CountI + 1)},
                                      New Double() {_Vertices(_CountI + 3), _Vertices(_CountI + 4)})

                Next

                _SVertices.Clear()

                ' The first vertex is always key 0. Keys after it are cumulative percents; a
                ' zero-length segment repeats a key, and the first elevation found is kept.
                _SVertices.Add(0, _Vertices(2))

                Dim _DistP As Double = 0

                For _CountI = 0 To _Vertices.Count - 4 Step 3

                    _DistP +=
                        solleRen_GetDist2D(New Double() {_Vertices(_CountI), _Vertices(_CountI + 1)},
                            New Double() {_Vertices(_CountI + 3), _Vertices(_CountI + 4)})

                    If Not _SVertices.ContainsKey(_DistP / _LengthP * 100) Then
                        ' The key reached at the end of a segment takes the elevation of that
                        ' segment's end vertex (index + 5).
                        _SVertices.Add(_DistP / _LengthP * 100, _Vertices(_CountI + 5))
                    End If

                Next

                Return _SVertices

            End Get
        End Property

        ''' <summary>
        ''' Walks the vertices in order and subtracts each segment's length until the segment
        ''' holding the target is found. The edit is made on that segment only.
        ''' </summary>
        Public Sub UpdateStationElevation(q_PerD As Double,
                                          q_Elev As Double,
                                          q_ToleranceForNewStation As Double)

            Dim _Profile As Polyline3d = Entity

            Dim _MinimtStation As Boolean = True

            Dim _CountI As Integer

            Dim _Vertices As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
            Dim _Length As Double = 0

            For _CountI = 0 To _Vertices.Count - 4 Step 3

                _Length += solleRen_GetDist2D(New Double() {_Vertices(_CountI), _Vertices(_CountI + 1)},
                                         New Double() {_Vertices(_CountI + 3), _Vertices(_CountI + 4)})

            Next

            ' Example: segments of 30 and 40 with q_PerD 71.43 give a target near 50. After the
            ' first segment, 20 remains, so the point lies 20 along the second.
            Dim _StaToFindElev As Double = _Length * q_PerD * 0.01
            Dim _ToleranceStation As Double = q_ToleranceForNewStation * 0.01 * _Length

            '________________________________________________________

            Dim _PreVertex3D As PolylineVertex3d = Nothing

            Using _Tx As Transaction =
            Acad.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                Dim _BlockTable As BlockTable = _Tx.GetObject(
                    Acad.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                Dim _ModelSpace As BlockTableRecord = _Tx.GetObject(
                    _BlockTable.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Each vertex is opened for write in the transaction, so its Position can be
                ' changed directly.
                For Each _PVID As ObjectId In _Profile


                    Dim _CurrentPVert As PolylineVertex3d =
                        _Tx.GetObject(_PVID, OpenMode.ForWrite)

                    ' _MinimtStation stays True until the segment is found, so later segments are
                    ' only walked and not edited.
                    If _PreVertex3D IsNot Nothing And _MinimtStation Then

                        Dim _PtS As Double() = {_PreVertex3D.Position.X, _PreVertex3D.Position.Y, 0}
                        Dim _PtE As Double() = {_CurrentPVert.Position.X, _CurrentPVert.Position.Y, 0}

                        Dim _DistPE As Double = solleRen_GetDist2D(_PtS, _PtE)


                        If _DistPE >= _StaToFindElev Then

                            _MinimtStation = False

                            Dim _PtMiN As Double() = solleRen_Polar(_PtS, solleRen_GetAngle(_PtS, _PtE), _StaToFindElev)

                            Dim _PtIns As Double() = {_PtMiN(0), _PtMiN(1), q_Elev}

                            ' A vertex within the tolerance is moved to the computed point, so its
                            ' x and y shift as well as its elevation.
                            If solleRen_GetDist2D(_PtS, _PtIns) <= _ToleranceStation Then

                                _PreVertex3D.Position = New Point3d(_PtIns(0), _PtIns(1), q_Elev)

                            ElseIf solleRen_GetDist2D(_PtIns, _PtE) <= _ToleranceStation Then

                                _CurrentPVert.Position = New Point3d(_PtIns(0), _PtIns(1), q_Elev)

                            Else

                                ' The polyline is opened for write in this transaction, and the
                                ' new vertex is inserted relative to the previous vertex.
                                Dim _Profile3dPoly As Polyline3d = _Tx.GetObject(Entity.ObjectId, OpenMode.ForWrite)

                                Dim _PVertex3DInserted As New PolylineVertex3d(New Point3d(_PtIns(0), _PtIns(1), q_Elev))
                                _Profile3dPoly.InsertVertexAt(_PreVertex3D.ObjectId, _PVertex3DInserted)

                                ' The new vertex must be added to the transaction, or the database
                                ' does not keep it.
                                _Tx.AddNewlyCreatedDBObject(_PVertex3DInserted, True)

                            End If

                        End If

                        ' Runs for every segment while the search is on, including the one that is
                        ' found, so the remaining distance is right for the next segment.
                        _StaToFindElev -= solleRen_GetDist2D(_PtS, _PtE)

                    End If

                    _PreVertex3D = _CurrentPVert

                Next

                ' Without Commit, disposing the transaction would undo every vertex change.
                _Tx.Commit()

            End Using

        End Sub

    End Class

End Module
