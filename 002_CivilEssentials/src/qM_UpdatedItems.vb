Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module qM_UpdatedItems
    ''' <summary>
    ''' Percentages here are of the feature line's 2D length.
    ''' </summary>
    Class UpdateOffsetFeatureLine
        Public Entity As AeccLandFeatureLine
        Public Sub New(_FeatureLine As AeccLandFeatureLine)
            Entity = _FeatureLine
        End Sub
        Public Sub New(_FeatureLine As Autodesk.AutoCAD.DatabaseServices.DBObject)
            Entity = _FeatureLine.AcadObject
        End Sub

        ''' <summary>
        ''' Maps percentage to elevation. The list is rebuilt on every read.
        ''' </summary>
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                'This routine is limited due to the fact that it is adding to a sorted list by percentage of the total length. This does, however, reduce code processing.

                Dim SignificantVertices As New SortedList(Of Double, Double)
                Dim fLine As AeccLandFeatureLine
                Dim currSta As Double
                fLine = Entity

                SignificantVertices.Clear()
                ' GetPoints returns a flat array of X, Y, Z triples, which is why the loop steps
                ' by 3.
                Dim Pts As Double() = fLine.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
                Dim Len As Double = fLine.Length2D
                For q As Integer = 0 To Pts.Length - 1 Step 3
                    Dim _PT2d As Double() = {Pts(q), Pts(q + 1), Pts(q + 2)}
                    currSta = Pts(q + 2)
                    ' The key is the 2D distance over Length2D times 100. For example, 25 along a
                    ' 200 line gives 12.5. When two vertices give the same percentage, only the
                    ' first is kept.
                    If Not SignificantVertices.ContainsKey(fLine.Get2dDistanceAtPoint(_PT2d) / Len * 100) Then
                        SignificantVertices.Add(fLine.Get2dDistanceAtPoint(_PT2d) / Len * 100, currSta)
                    End If
                Next

                'Return the Loaded SortedList Collection
                Return SignificantVertices
            End Get
        End Property
        ''' <summary>
        ''' q_PerD and q_ToleranceForNewStation are percentages of the 2D length. An existing PI
        ''' within tolerance is reused, otherwise a new one is inserted.
        ''' </summary>
        Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
            Dim fLine As AeccLandFeatureLine
            fLine = Entity

            'Gather all point information into a list
            Dim Pts As Double() = fLine.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
            Dim Len As Double = fLine.Length2D
            Dim Lst As New ArrayList
            Lst.Clear()
            Dim Pt1 As Double()
            Dim Pt2 As Double()
            For q As Integer = 0 To Pts.Length - 1 Step 3
                Dim _PT3D As New ArrayList
                _PT3D.Add(New Double() {Pts(q), Pts(q + 1), Pts(q + 2)})
                _PT3D.Add(Pts(q + 2))
                _PT3D.Add(fLine.GetBulgeAtPoint(New Double() {Pts(q), Pts(q + 1), Pts(q + 2)}))
                Lst.Add(New ArrayList(_PT3D))
            Next
            Dim ctr As Integer = 1 'Following point (not the current one)
            ' All elevations are zeroed on a copy, and Pts stays untouched so the originals can be
            ' put back once any PI has been inserted.
            Dim offsetPts As Double() = Pts.Clone
            For q As Integer = 2 To offsetPts.Length - 1 Step 3
                offsetPts(q) = 0
            Next
            fLine.SetPointsElevation(offsetPts)
            fLine.Update()

            ' For example, 40 percent of a 250 long line gives 100.
            Dim q_DistTo3D As Double = Len * q_PerD * 0.01
            ctr = 1
            Dim PT1t As Double() = Lst(ctr)(0) 'Initializing the starting point of the curve
            ' Stops at the first PI whose 2D distance reaches the target, so Pt2 is at or past it
            ' and Pt1 is before it. A 0 percent target leaves ctr at 1. At least two PIs are
            ' needed.
            While fLine.Get2dDistanceAtPoint(PT1t) < q_DistTo3D And ctr < Lst.Count - 1
                ctr += 1
                PT1t = Lst(ctr)(0)
            End While

            'Pt1 = Where is the point being modified near [start point]
            Pt1 = Lst(ctr - 1)(0)
            Dim Bulge1 As Double = Lst(ctr - 1)(2)

            'Pt2 = Where does the feature line curve go? [End point]
            Pt2 = Lst(ctr)(0)

            'Determine the starting vertex to build in PVI (This happens on the starting vertex, not the ending vertex)
            Dim StartVertex As Integer = ctr

            'At this modifying point, check if a new PI needs to be created
            'List of variables for the new PI, if required
            '----------
            Dim PreviousStationBulge As Double = 0
            Dim PreviousStationBulge_E As Double = 0

            'Tolerance check
            Dim ToleranceForNewStation As Double = q_ToleranceForNewStation * 0.01 * Len
            Dim qDiffDist1 As Double = Math.Abs(fLine.Get2dDistanceAtPoint(Pt1) - q_DistTo3D)
            'Indicates if a new point station was created.
            Dim NoMatchFound As Boolean = False
            Dim ChosenPt As Double() 'This is the pt3d that is truely on the line (check the vert 1 and vert 2, then create a new point if necessary)

            ' Pt1 is tested first, so when both ends are within tolerance Pt1 is reused.
            If qDiffDist1 < ToleranceForNewStation Then
                ChosenPt = Pt1.Clone
            ElseIf Math.Abs(fLine.Get2dDistanceAtPoint(Pt2) - q_DistTo3D) < ToleranceForNewStation Then
                ChosenPt = Pt2.Clone
            Else 'Create a new point and toggle NoMatchfound to true
                'The station chosen is not near an existing station, therefore, a new PI needs to be created and injected before vertex StartVertex

                Dim _Pt1 As Point3d = New Point3d(Pt1(0), Pt1(1), 0) 'Plane curve given in two dimensions and should remain in a plane
                Dim _Pt2 As Point3d = New Point3d(Pt2(0), Pt2(1), 0) 'Plane curve given in two dimensions and should remain in a plane


                'Injecting New Point---
                If Bulge1 = 0 Then 'Chords Edge
                    ' On a straight segment the new point is placed qDiffDist1 from Pt1 along the
                    ' chord toward Pt2.
                    Dim _CPt As Point3d = solleRen_Polar(_Pt1, solleRen_GetAngle(_Pt1, _Pt2), qDiffDist1)
                    ChosenPt = {_CPt.X, _CPt.Y, 0}
                    solleRen_CreatePoint(ChosenPt)
                    NoMatchFound = True
                Else
                    'SetPointElevation Works for everything but the Bulge Value. Therefore, additional change is required for a change in bulge

                    Dim BulgeAtPoint As Double = Math.Atan(Bulge1) * 4 'Before we added a PI, there was only one line with this value, now there is two with two different values
                    ' The included angle is split in proportion to distance along the arc. For
                    ' example, an angle of 1.2 on a 120 span, split 30 from Pt1, gives 0.3 for the
                    ' first part and 0.9 for the second. These parts are turned back into bulges
                    ' below.
                    Dim BulgeAtPoint_S As Double = qDiffDist1 * BulgeAtPoint / fLine.Get2dDistanceBetweenPoints(Pt1, Pt2)
                    Dim BulgeAtPoint_E As Double = (fLine.Get2dDistanceBetweenPoints(Pt1, Pt2) - qDiffDist1) * BulgeAtPoint / fLine.Get2dDistanceBetweenPoints(Pt1, Pt2)

                    PreviousStationBulge = Math.Tan(BulgeAtPoint_S / 4)
                    PreviousStationBulge_E = Math.Tan(BulgeAtPoint_E / 4)


                    Dim HalfChordDist As Double = (solleRen_GetDist2D(Pt1, Pt2) / 2)
                    Dim CircleRadius As Double = HalfChordDist / Math.Tan(BulgeAtPoint / 2)
                    Dim OldCircleRadius As Double = HalfChordDist / Math.Sin(BulgeAtPoint / 2)


                    'Solve for 3 values:
                    'The new angle
                    'The new radii
                    'The expected endpoint.
                    Dim _LineAngle As Double = solleRen_GetAngle(_Pt1, _Pt2)

                    'Tangent of radius / length of line from midpt to pt at link = HalfChordDist

                    Dim CurveRadius As Double = HalfChordDist / Math.Tan(BulgeAtPoint / 2)

                    'Find the new curve center
                    Dim NewCurveCenter As Point3d
                    Dim _ptCenter As Point3d = solleRen_Polar(solleRen_GetMidPoint(_Pt1, _Pt2), _LineAngle + (Math.PI / 2), CurveRadius)

                    'Angle formed between the center of the curve to the pt on existing curve plus the bulge angle of the first segment
                    Dim NewAngle As Double = solleRen_GetAngle(_ptCenter, _Pt1) + BulgeAtPoint_S
                    Dim NewPt1 As Point3d = solleRen_Polar(_ptCenter, NewAngle, _ptCenter.DistanceTo(_Pt1))


                    NoMatchFound = True
                    ChosenPt = {NewPt1.X, NewPt1.Y, 0}


                End If

            End If

            If NoMatchFound Then
                fLine.InsertFeaturePoint(ChosenPt, AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
                If PreviousStationBulge <> 0 Then
                    ' The new PI divides the arc, so the bulge stored at Pt1 must be cut down to
                    ' the first part's share.
                    fLine.SetBulgeAtPoint(Pt1, PreviousStationBulge)
                    fLine.SetBulgeAtPoint(ChosenPt, PreviousStationBulge_E)
                End If

                fLine.Update() 'Required to inject the new point.
            End If


            'Reset the elevations to the original values, then set the chosen point to the new elevation
            fLine.SetPointsElevation(Pts)
            ' Only X and Y identify the vertex here; its Z is replaced with q_Elev.
            fLine.SetPointElevation(New Double() {ChosenPt(0), ChosenPt(1), q_Elev})

        End Sub
    End Class

    ''' <summary>
    ''' Percentages here are of the station range, EndingStation minus StartingStation.
    ''' </summary>
    Class UpdateOffsetProfile
        Public Entity As AeccProfile
        Public Sub New(_Profile As AeccProfile)
            Entity = _Profile
        End Sub
        Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.DBObject)
            Entity = _Profile.AcadObject
        End Sub
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                'This routine is limited due to the fact that it is adding to a sorted list by percentage of the total length. This does, however, reduce code processing.

                Dim SignificantVertices As New SortedList(Of Double, Double)
                Dim offProf As AeccProfile
                offProf = Entity
                Dim currSta As Double
                Dim _profLength As Double = offProf.EndingStation - offProf.StartingStation
                SignificantVertices.Clear()
                Dim pvi As AeccProfilePVI
                For Each pvi In offProf.PVIs
                    currSta = pvi.Station - offProf.StartingStation
                    If Not SignificantVertices.ContainsKey(currSta / _profLength * 100 / _profLength * 100) Then
                        ' The key is the distance from the starting station over the profile length
                        ' times 100. For example, station 50 on a 200 length starting at 0 gives 25.
                        SignificantVertices.Add(currSta / _profLength * 100, pvi.Elevation)
                    End If
                Next

                'Return the Loaded SortedList Collection
                Return SignificantVertices
            End Get
        End Property
        Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
            Dim offProf As AeccProfile
            offProf = Entity

            Dim _profLength As Double = offProf.EndingStation - offProf.StartingStation
            Dim _ToleranceForNewStation As Double = q_ToleranceForNewStation * 0.01 * _profLength
            ' For example, 30 percent of a 400 long profile gives 120.
            Dim q_3dDist As Double = offProf.StartingStation + _profLength * q_PerD * 0.01 'This will be the assumed station according to the percentage provided.


            'Either set it within tolerance or setup the new station.
            Dim NewStation As Double = q_3dDist
            Dim NewStaNotUsed As Boolean = True
            Dim pviUse As AeccProfilePVI
            'Rather than pulling the elevation, we shoot for the station.

            For Each pvi As AeccProfilePVI In offProf.PVIs

                ' The loop does not exit early, so when several PVIs are within tolerance
                ' (inclusive), the last one wins.
                If Math.Abs(pvi.Station - q_3dDist) <= _ToleranceForNewStation Then
                    'station exist use this station, if not exists, create a new station with the assumed elevation.
                    NewStation = pvi.Station
                    pviUse = pvi
                    NewStaNotUsed = False
                End If
            Next
            If NewStaNotUsed Then
                Dim profPVIs As AeccProfilePVIs = offProf.PVIs
                profPVIs.Add(NewStation, q_Elev, AeccProfilePVICurveType.aeccProfileTangent)
            Else
                pviUse.Elevation = q_Elev
            End If

            offProf.Update()

        End Sub
    End Class
    ''' <summary>
    ''' Percentages here are of the summed horizontal vertex-to-vertex length.
    ''' </summary>
    Class UpdateOffsetLine3dPoly
        Public Entity As Autodesk.AutoCAD.DatabaseServices.Polyline3d
        Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.Polyline3d)
            Entity = _Profile
        End Sub
        Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.DBObject)
            Entity = _Profile
        End Sub
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                'This routine is limited due to the fact that it is adding to a sorted list by percentage of the total length. This does, however, reduce code processing.

                Dim SignificantVertices As New SortedList(Of Double, Double)
                Dim Pts As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
                Dim ctr As Integer
                Dim totLen As Double = 0
                ' The list holds flat X, Y, Z triples. Stopping at Count - 4 pairs each vertex
                ' with the next one.
                For ctr = 0 To Pts.Count - 4 Step 3
                    totLen = totLen + solleRen_GetDist2D({Pts(ctr), Pts(ctr + 1)}, {Pts(ctr + 3), Pts(ctr + 4)})
                Next
                'Since the 3D polyline from civil is always 0 for the length of the plinegen, we need to calculate the distance instead of getting it from the polyline.
                SignificantVertices.Clear()
                'Build array of station and elevations.
                SignificantVertices.Add(0, Pts(2))
                Dim currSta As Double = 0
                For ctr = 0 To Pts.Count - 4 Step 3
                    currSta = currSta + solleRen_GetDist2D({Pts(ctr), Pts(ctr + 1)}, {Pts(ctr + 3), Pts(ctr + 4)})
                    ' Pts(ctr + 5) is the Z of the vertex that ends the segment.
                    If Not SignificantVertices.ContainsKey(currSta / totLen * 100) Then
                        SignificantVertices.Add(currSta / totLen * 100, Pts(ctr + 5))
                    End If
                Next

                'Return the Loaded SortedList Collection
                Return SignificantVertices
            End Get
        End Property
        Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
            Dim tempNotProcessed As Boolean = True
            Dim ctr As Integer

            Dim Pts As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))

            Dim q As Double = 0
            For ctr = 0 To Pts.Count - 4 Step 3
                q = q + solleRen_GetDist2D({Pts(ctr), Pts(ctr + 1)}, {Pts(ctr + 3), Pts(ctr + 4)})
            Next

            'Since the 3D polyline from civil is always 0 for the length of the plinegen, we need to calculate the distance instead of getting it from the polyline.

            Dim q_Dist As Double = q * q_PerD * 0.01
            Dim _ToleranceForNewStation As Double = q_ToleranceForNewStation * 0.01 * q
            Dim oldPVI As PolylineVertex3d = Nothing

            Dim ActDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ActDoc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = tr.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                For Each ObjId As ObjectId In Entity
                    Dim currPVI As PolylineVertex3d = tr.GetObject(ObjId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' tempNotProcessed makes sure only the first segment that holds the target is
                    ' edited.
                    If Not oldPVI Is Nothing And tempNotProcessed Then
                        'We have found our startpoint as well as our line to modify
                        Dim p1 As Double() = {oldPVI.Position.X, oldPVI.Position.Y, 0}
                        Dim p2 As Double() = {currPVI.Position.X, currPVI.Position.Y, 0}
                        'Check if desired station falls between the 2 points
                        If solleRen_GetDist2D(p1, p2) >= q_Dist Then
                            tempNotProcessed = False
                            Dim PT_IntAtStation As Double() = solleRen_Polar(p1, solleRen_GetAngle(p1, p2), q_Dist)

                            'Check if PT_IntAtStation and p1 are within specified range
                            Dim TempStationDef As Double() = {PT_IntAtStation(0), PT_IntAtStation(1), q_Elev}
                            ' p1 is tested before p2. A matched vertex is also moved onto the
                            ' computed XY, not only given the new elevation.
                            If solleRen_GetDist2D(p1, TempStationDef) <= _ToleranceForNewStation Then
                                'Station and p1 match, so editing p1
                                oldPVI.Position = New Autodesk.AutoCAD.Geometry.Point3d(TempStationDef(0), TempStationDef(1), q_Elev)
                            ElseIf solleRen_GetDist2D(TempStationDef, p2) <= _ToleranceForNewStation Then
                                'Station and P2 of the line are a match.  So are editing p2
                                currPVI.Position = New Autodesk.AutoCAD.Geometry.Point3d(TempStationDef(0), TempStationDef(1), q_Elev)
                            Else
                                'Else we need to create a new vertex and add it into the mix on the new line.
                                Dim actPL As Polyline3d = tr.GetObject(Entity.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                Dim newPVI As New PolylineVertex3d(New Autodesk.AutoCAD.Geometry.Point3d(TempStationDef(0), TempStationDef(1), q_Elev))
                                ' The new vertex goes in after oldPVI, between p1 and p2, and it
                                ' has to be added to the transaction as well.
                                actPL.InsertVertexAt(oldPVI.ObjectId, newPVI)
                                tr.AddNewlyCreatedDBObject(newPVI, True)
                            End If

                        End If
                        q_Dist = q_Dist - solleRen_GetDist2D(p1, p2)
                    End If
                    oldPVI = currPVI
                Next
                ' Without the commit, every vertex edit is thrown away when the Using block ends.
                tr.Commit()
            End Using

        End Sub
    End Class
End Module
