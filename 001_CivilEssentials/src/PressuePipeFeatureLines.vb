' Groups Civil 3D pressure pipes into connected runs and turns each run into one polyline whose
' vertices follow the pipe ends in run order, with curved pipes carried as arc bulges. SortPipes
' grows each run from an unplaced pipe, first past its end and then past its start, using
' GetNextPipe to find the neighbour and recording whether each pipe is crossed start-to-end.
' RunCommand walks those runs and, beside each polyline, keeps a list of vertex elevations shifted
' by the chosen pipe location. It also draws vertical segments as model-space lines, and then
' either returns the polyline or converts it into a feature line carrying those elevations and
' erases the polyline. All new entities are added through the caller's transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Public Class PressuePipeFeatureLines

    ''' <summary>
    ''' Returns one id per run: the feature line for "3dfeatureline", the polyline for "lwpoly", and
    ''' nothing for any other returnObjType, though the polyline is still left in model space in
    ''' that case. elevPipeLoc selects the vertical offset applied to every elevation.
    ''' </summary>
    Public Shared Function RunCommand(ByRef tr As Transaction, ByRef db As Database, _
                                      ByRef pressPipes As List(Of Autodesk.Civil.DatabaseServices.PressurePipe), _
                                      returnObjType As String, _
                                      elevPipeLoc As String) As List(Of ObjectId)

        Dim createdObjIds As New List(Of ObjectId)
        ' Each run's Pipes list is in connection order with a direction flag per pipe, so vertices
        ' can be appended in sequence.
        Dim pressPipeRuns As List(Of PressurePipeRun) = SortPipes(pressPipes)
        Dim blkTable As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        ' Opened for write because the run polylines and vertical-segment lines are appended to
        ' it.
        Dim modelSpaceSpace As BlockTableRecord = TryCast(tr.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
        For Each pressPipeRun In pressPipeRuns
            ' Each pipe contributes exactly two vertices, so flElevs ends with one entry per
            ' vertex in the same order, and i_vert always equals the current vertex count.
            Dim flPoly As New Polyline
            flPoly.SetDatabaseDefaults()
            Dim flElevs As New List(Of Double)
            Dim i_vert As Integer = 0

            ' Collects the 3D ends of vertical segments, which later become extra elevation points
            ' on the feature line.
            Dim allPts As New List(Of Point3d)

            For Each pipe In pressPipeRun.Pipes

                Dim isArc As Boolean = False
                Dim arcPt As New Point3d()
                ' arcPt is passed to IsCurvePipe and later used as the middle point handed to
                ' GetArcBulge.
                isArc = pipe.PressPipe.IsCurvePipe(arcPt)

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim elevDist As Double

                ' Offset added to the Z of the pipe's points. Example: inner diameter 0.5 and wall
                ' 0.05 give top +0.30, obvert +0.25, center 0, invert −0.25, bottom −0.30. Any
                ' other value falls back to the invert offset.
                Select Case elevPipeLoc
                    Case "top"
                        elevDist = (pipe.PressPipe.InnerDiameter / 2) + pipe.PressPipe.WallThickness
                    Case "obvert"
                        elevDist = (pipe.PressPipe.InnerDiameter / 2)
                    Case "center"
                        elevDist = 0
                    Case "invert"
                        elevDist = -1 * (pipe.PressPipe.InnerDiameter / 2)
                    Case "bottom"
                        elevDist = -1 * ((pipe.PressPipe.InnerDiameter / 2) + pipe.PressPipe.WallThickness)
                    Case Else
                        elevDist = -1 * (pipe.PressPipe.InnerDiameter / 2)
                End Select

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                If isArc = False Then

                    'Do a little check if this is a direct fitting connection. Some pipes don't snap correctly to a fitting but refuse to snap close enough to see as connected.
                    If pipe.PressPipe.StartPartId.IsNull Or pipe.PressPipe.EndPartId.IsNull Then
                        ' Temporary line, never added to the database, used only to measure points
                        ' 0.001 in from an unconnected end. GetPointAtDist on a 3D line also
                        ' interpolates Z, so the moved point keeps the pipe's slope.
                        Using ln As New Line(pipe.PressPipe.StartPoint, pipe.PressPipe.EndPoint)
                            Dim startExtreme = Point3d.Origin
                            Dim endExtreme = Point3d.Origin

                            If pipe.PressPipe.StartPartId.IsNull Then
                                startExtreme = ln.GetPointAtDist(0.001)
                            Else
                                startExtreme = pipe.PressPipe.StartPoint
                            End If

                            If pipe.PressPipe.EndPartId.IsNull Then
                                ' Measured from the start, so Length − 0.001 lands 0.001 back from
                                ' EndPoint.
                                endExtreme = ln.GetPointAtDist(ln.Length - 0.001)
                            Else
                                endExtreme = pipe.PressPipe.EndPoint
                            End If

                            ' When the run crosses this pipe backwards, EndPoint is added first,
                            ' so the polyline always follows the run direction.
                            If pipe.IsStartToEnd = True Then
                                flPoly.AddVertexAt(i_vert, startExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(startExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                                flPoly.AddVertexAt(i_vert, endExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(endExtreme.Z + elevDist)
                                i_vert = i_vert + 1

                            Else
                                flPoly.AddVertexAt(i_vert, endExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(endExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                                flPoly.AddVertexAt(i_vert, startExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(startExtreme.Z + elevDist)
                                i_vert = i_vert + 1

                            End If
                        End Using
                    Else
                        If pipe.IsStartToEnd = True Then
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.StartPoint.Z + elevDist)
                            i_vert = i_vert + 1
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.EndPoint.Z + elevDist)
                            i_vert = i_vert + 1

                        Else
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.EndPoint.Z + elevDist)
                            i_vert = i_vert + 1
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.StartPoint.Z + elevDist)
                            i_vert = i_vert + 1

                        End If
                    End If
                Else
                    ' The bulge is computed with the points in travel order, so its sign matches
                    ' the direction in which the polyline crosses the arc.
                    Dim arcBulge As Double
                    If pipe.IsStartToEnd Then
                        arcBulge = GetArcBulge(pipe.PressPipe.StartPoint, arcPt, pipe.PressPipe.EndPoint)
                    Else
                        arcBulge = GetArcBulge(pipe.PressPipe.EndPoint, arcPt, pipe.PressPipe.StartPoint)
                    End If

                    If pipe.PressPipe.StartPartId.IsNull Or pipe.PressPipe.EndPartId.IsNull Then
                        ' Rebuilds the arc in the pipe's own start-to-end direction to measure
                        ' along it. When the run is reversed, arcBulge was computed end-to-start,
                        ' so it is negated here.
                        Using flpl As New Polyline
                            flpl.AddVertexAt(0, pipe.PressPipe.StartPoint.ToPoint2d, If(pipe.IsStartToEnd, arcBulge, -arcBulge), 0, 0)
                            flpl.AddVertexAt(1, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            ' Rise over plan arc length. Example: Z going from 10 to 11 over a
                            ' 50-unit arc gives 0.02, so a point 0.001 in from the start sits at
                            ' 10.00002.
                            Dim plSlope As Double = (pipe.PressPipe.EndPoint.Z - pipe.PressPipe.StartPoint.Z) / flpl.Length
                            Dim startExtreme = Point3d.Origin
                            Dim endExtreme = Point3d.Origin

                            If pipe.PressPipe.StartPartId.IsNull Then
                                startExtreme = flpl.GetPointAtDist(0.001)
                                ' This polyline is planar, so the returned point's Z is replaced
                                ' by one derived from the slope.
                                startExtreme = New Point3d(startExtreme.X, startExtreme.Y, pipe.PressPipe.StartPoint.Z + (plSlope * 0.001))
                            Else
                                startExtreme = pipe.PressPipe.StartPoint
                            End If

                            If pipe.PressPipe.EndPartId.IsNull Then
                                endExtreme = flpl.GetPointAtDist(flpl.Length - 0.001)
                                endExtreme = New Point3d(endExtreme.X, endExtreme.Y, pipe.PressPipe.EndPoint.Z - (plSlope * 0.001))
                            Else
                                endExtreme = pipe.PressPipe.EndPoint
                            End If

                            If pipe.IsStartToEnd = True Then
                                ' The bulge on the first vertex of the pair shapes the segment to
                                ' the second. The second gets bulge 0, so the connecting segment
                                ' to the next pipe's first vertex is straight.
                                flPoly.AddVertexAt(i_vert, startExtreme.ToPoint2d, arcBulge, 0, 0)
                                flElevs.Add(startExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                                flPoly.AddVertexAt(i_vert, endExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(endExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                            Else
                                flPoly.AddVertexAt(i_vert, endExtreme.ToPoint2d, arcBulge, 0, 0)
                                flElevs.Add(endExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                                flPoly.AddVertexAt(i_vert, startExtreme.ToPoint2d, 0, 0, 0)
                                flElevs.Add(startExtreme.Z + elevDist)
                                i_vert = i_vert + 1
                            End If
                        End Using
                    Else
                        If pipe.IsStartToEnd = True Then
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.StartPoint.ToPoint2d, arcBulge, 0, 0)
                            flElevs.Add(pipe.PressPipe.StartPoint.Z + elevDist)
                            i_vert = i_vert + 1
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.EndPoint.Z + elevDist)
                            i_vert = i_vert + 1
                        Else
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.EndPoint.ToPoint2d, arcBulge, 0, 0)
                            flElevs.Add(pipe.PressPipe.EndPoint.Z + elevDist)
                            i_vert = i_vert + 1
                            flPoly.AddVertexAt(i_vert, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            flElevs.Add(pipe.PressPipe.StartPoint.Z + elevDist)
                            i_vert = i_vert + 1

                        End If
                    End If
                End If

                ' Both vertices are inserted at index 0, so plvs runs from EndPoint to StartPoint,
                ' which is why the pipe's bulge is negated.
                If pipe.PressPipe.HasVerticalSegments = True Then
                    Using plvs As New Polyline
                        plvs.AddVertexAt(0, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                        plvs.AddVertexAt(0, pipe.PressPipe.EndPoint.ToPoint2d, -pipe.PressPipe.Bulge, 0, 0)
                        For Each vs In pipe.PressPipe.GetVerticalSegments
                            ' EndParam minus a parameter mirrors a value counted from StartPoint
                            ' onto this reversed polyline. With EndParam 1, a parameter of 0.25
                            ' lands at 0.75, which is the same plan spot.
                            Dim pt1 = plvs.GetPointAtParameter(plvs.EndParam - vs.StartParameter).ToPoint3d(vs.StartElevation + elevDist)
                            allPts.Add(pt1)
                            Dim pt2 = plvs.GetPointAtParameter(plvs.EndParam - vs.EndParameter).ToPoint3d(vs.EndElevation + elevDist)
                            allPts.Add(pt2)

                            ' Each vertical segment is also drawn as its own 3D line in model
                            ' space, committed with the transaction.
                            Using ln As New Line(pt1, pt2)
                                modelSpaceSpace.AppendEntity(ln)
                                tr.AddNewlyCreatedDBObject(ln, True)
                            End Using
                        Next
                    End Using
                End If

            Next

            ' The polyline must be in the database before FeatureLine.Create can take its
            ' ObjectId.
            modelSpaceSpace.AppendEntity(flPoly)
            tr.AddNewlyCreatedDBObject(flPoly, True)

            Select Case returnObjType
                Case "3dfeatureline"
                    Dim Id_featureLine As Guid = Guid.NewGuid
                    ' A new GUID string gives each feature line a distinct name.
                    Dim fl_obj = Autodesk.Civil.DatabaseServices.FeatureLine.Create(Id_featureLine.ToString, flPoly.ObjectId)
                    Dim fl_E = TryCast(fl_obj.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.FeatureLine)
                    ' Entry i of flElevs is the elevation recorded for polyline vertex i, so this
                    ' relies on the feature line's points lining up one-to-one with the polyline's
                    ' vertices.
                    For i As Integer = 0 To flElevs.Count - 1
                        fl_E.SetPointElevation(i, flElevs(i))
                    Next

                    ' Distinct drops exactly repeated points, so a point shared by two segments is
                    ' inserted only once.
                    allPts = allPts.Distinct.ToList
                    For Each pt In allPts
                        ' Any point whose insertion throws is skipped, and the remaining points
                        ' are still tried.
                        Try
                            fl_E.InsertElevationPoint(pt)
                        Catch ex As Exception

                        End Try
                    Next

                    createdObjIds.Add(fl_obj)
                    ' Once converted, the source polyline is removed, so only the feature line
                    ' remains.
                    flPoly.Erase()

                Case "lwpoly"
                    ' The elevations gathered in flElevs are not applied in this case, so the
                    ' polyline stays flat.
                    createdObjIds.Add(flPoly.ObjectId)

            End Select

        Next

        Return createdObjIds
    End Function

    ''' <summary>
    ''' Every input pipe lands in exactly one run, because each pipe is marked processed as soon as
    ''' it is placed. An empty list returns no runs.
    ''' </summary>
    Public Shared Function SortPipes(ByRef pressPipes As List(Of Autodesk.Civil.DatabaseServices.PressurePipe)) As List(Of PressurePipeRun)
        Dim allPipeRuns As New List(Of PressurePipeRun)

        Dim processedPipeObjIds As New List(Of ObjectId)

        If pressPipes.Any = False Then
            Return allPipeRuns
        End If

        'Go through pipes and add them to the pressure pipe runs. Get one end first, then the other end to get a full run.
        For i As Integer = 0 To pressPipes.Count - 1
            Dim currentPressPipe As Autodesk.Civil.DatabaseServices.PressurePipe = pressPipes(i)
            Dim pipeInRun As New PressurePipeRun
            ' A pipe already absorbed into an earlier run is skipped, so it cannot start a run of
            ' its own.
            If processedPipeObjIds.Contains(currentPressPipe.ObjectId) Then
            Else
                processedPipeObjIds.Add(currentPressPipe.ObjectId)

                Dim endFittingObjId As ObjectId = currentPressPipe.EndPartId
                Dim endPipeConnectionPt As Point3d = currentPressPipe.EndPoint

                pipeInRun.StartFittingObjId = currentPressPipe.StartPartId
                pipeInRun.EndFittingObjId = currentPressPipe.EndPartId

                'Add this pipe to the run info:
                Dim runPipeInfo As New PressurePipeRunPipe
                runPipeInfo.PressPipe = currentPressPipe
                ' The seed pipe is always taken start-to-end, and it fixes the run's direction.
                runPipeInfo.IsStartToEnd = True
                pipeInRun.Pipes.Add(runPipeInfo)

                ' Forward walk. Each pass marks the found pipe as processed, so the candidate pool
                ' shrinks and the loop stops when GetNextPipe returns Nothing.
                While (1)
                    'Check for downstream pipes.
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "CurrentPipe: " & currentPressPipe.Name)

                    Dim nextPipeinfo = GetNextPipe(endFittingObjId, endPipeConnectionPt, pressPipes, processedPipeObjIds)
                    If nextPipeinfo Is Nothing Then
                        'No further pipes.
                        Exit While
                    Else
                        'There is another pipe. Create a new PipeInfo object, and get the next fitting info from this current pipe as the key fitting to find the next pipe.
                        Dim nextRunPipeinfo As New PressurePipeRunPipe
                        nextRunPipeinfo.PressPipe = nextPipeinfo
                        ' If the next pipe's start has no part, it counts as forward when its
                        ' start matches the connection point in plan. Otherwise it is forward when
                        ' its start part is the current fitting. Example: current end at fitting F
                        ' and next StartPartId = F gives forward, so the next pipe's end becomes
                        ' the new search key.
                        If nextPipeinfo.StartPartId.IsNull Then
                            nextRunPipeinfo.IsStartToEnd = nextPipeinfo.StartPoint.X.ApproximatelyEquals(endPipeConnectionPt.X) And nextPipeinfo.StartPoint.Y.ApproximatelyEquals(endPipeConnectionPt.Y)
                        Else
                            nextRunPipeinfo.IsStartToEnd = nextPipeinfo.StartPartId = endFittingObjId
                        End If
                        If nextRunPipeinfo.IsStartToEnd Then
                            endFittingObjId = nextPipeinfo.EndPartId
                            endPipeConnectionPt = nextPipeinfo.EndPoint
                        Else
                            endFittingObjId = nextPipeinfo.StartPartId
                            endPipeConnectionPt = nextPipeinfo.StartPoint
                        End If
                        ' The run's end fitting tracks the far end of the newest pipe.
                        pipeInRun.EndFittingObjId = endFittingObjId
                        pipeInRun.Pipes.Add(nextRunPipeinfo)
                        processedPipeObjIds.Add(nextPipeinfo.ObjectId)

                    End If
                End While

                'Then do the other end of the original pipe.
                endFittingObjId = currentPressPipe.StartPartId
                ' Backward walk from the seed pipe's start. Here "start-to-end" means the pipe's
                ' end leads into the run's current start.
                endPipeConnectionPt = currentPressPipe.StartPoint
                While 1
                    'Check for downstream pipes.
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "CurrentPipe: " & currentPressPipe.Name)

                    Dim nextPipeinfo = GetNextPipe(endFittingObjId, endPipeConnectionPt, pressPipes, processedPipeObjIds)
                    If nextPipeinfo Is Nothing Then
                        'No further pipes.
                        Exit While
                    Else
                        'There is another pipe. Create a new PipeInfo object, and get the next fitting info from this current pipe as the key fitting to find the next pipe.
                        Dim nextRunPipeinfo As New PressurePipeRunPipe
                        nextRunPipeinfo.PressPipe = nextPipeinfo
                        ' When the current free end has no fitting, orientation comes from whether
                        ' the next pipe's EndPoint matches in plan. Otherwise it comes from
                        ' whether its EndPartId is that fitting.
                        If endFittingObjId.IsNull Then
                            nextRunPipeinfo.IsStartToEnd = nextPipeinfo.EndPoint.X.ApproximatelyEquals(endPipeConnectionPt.X) And nextPipeinfo.EndPoint.Y.ApproximatelyEquals(endPipeConnectionPt.Y)
                        Else
                            nextRunPipeinfo.IsStartToEnd = nextPipeinfo.EndPartId = endFittingObjId
                        End If
                        If nextRunPipeinfo.IsStartToEnd Then
                            endFittingObjId = nextPipeinfo.StartPartId
                            endPipeConnectionPt = nextPipeinfo.StartPoint
                        Else
                            endFittingObjId = nextPipeinfo.EndPartId
                            endPipeConnectionPt = nextPipeinfo.EndPoint
                        End If
                        pipeInRun.StartFittingObjId = endFittingObjId
                        ' Inserted at the front so Pipes stays ordered from run start to run end.
                        pipeInRun.Pipes.Insert(0, nextRunPipeinfo)
                        processedPipeObjIds.Add(nextPipeinfo.ObjectId)

                    End If
                End While

                allPipeRuns.Add(pipeInRun)
            End If
        Next
        Return allPipeRuns

    End Function

    ''' <summary>
    ''' Candidates are unprocessed pipes touching the fitting or having an end at testPt. Only the
    ''' first in pressPipes order is returned, so at a branching fitting the other branches start
    ''' their own runs later.
    ''' </summary>
    Private Shared Function GetNextPipe(fittingObjId As ObjectId, testPt As Point3d, _
                                        pressPipes As List(Of Autodesk.Civil.DatabaseServices.PressurePipe), _
                                        processedPipeObjIds As List(Of ObjectId)) As Autodesk.Civil.DatabaseServices.PressurePipe


        Dim otherPipesConnected As List(Of Autodesk.Civil.DatabaseServices.PressurePipe) = (From p In pressPipes _
                           Where processedPipeObjIds.Contains(p.ObjectId) = False _
                           Where PressurePipeExtensions.IsPartIdAtEnds(p, fittingObjId) Or PressurePipeExtensions.IsPointAtEnds(p, testPt) _
                           Select p).ToList

        ' Lists the candidate names on the command line for tracing.
        Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Connected Press Pipes: " & String.Join(", ", (otherPipesConnected.Select(Function(x) x.Name))))

        If otherPipesConnected.Any = False Then
            Return Nothing
        End If

        Return otherPipesConnected(0)
    End Function

    ''' <summary>
    ''' Recursively explodes block references and MText into their pieces and returns all other
    ''' pieces as they come. None of the results are added to the database.
    ''' </summary>
    Private Shared Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        Dim dbObjs As New List(Of DBObject)
        Dim dbObjsCol As New DBObjectCollection
        ent.Explode(dbObjsCol)
        For Each ent2 As Autodesk.AutoCAD.DatabaseServices.Entity In dbObjsCol
            If TypeOf ent2 Is BlockReference Or TypeOf ent2 Is MText Then
                dbObjs.AddRange(FullExplode(ent2))
            Else
                dbObjs.Add(ent2)
            End If
        Next
        Return dbObjs
    End Function

    ''' <summary>
    ''' Bulge is tan(sweep/4), and it is negative for clockwise arcs. Example: a counter-clockwise
    ''' half circle has sweep π and bulge 1, while a clockwise quarter gives about −0.414. Z values
    ''' are ignored.
    ''' </summary>
    Public Shared Function GetArcBulge(startPt As Point3d, midPt As Point3d, endPt As Point3d) As Double
        Using cirArc As New CircularArc2d(startPt.ToPoint2d, midPt.ToPoint2d, endPt.ToPoint2d)
            Dim sweep = cirArc.EndAngle - cirArc.StartAngle
            ' Wraps a negative angle difference into 0..2π before the direction sign is applied.
            If sweep < 0 Then sweep += (2 * Math.PI)
            If cirArc.IsClockWise Then sweep *= -1
            Dim bulge = Math.Tan(sweep / 4)
            Return bulge
        End Using
    End Function
End Class
