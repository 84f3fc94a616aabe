' Turns a set of Civil 3D pressure pipes into lightweight polylines or 3D feature lines, one per
' connected run of pipes. SortPipes first groups the pipes into runs. It walks forward from each
' unvisited pipe through its end connection and backward through its start connection, using
' GetNextPipe to find the neighbour that shares a part id or an end point. RunCommand then draws
' each run as one polyline in model space, adding two vertices per pipe in run order. Arcs become
' bulges from GetArcBulge, and a list of elevations is kept in step with the vertices. For feature
' line output those elevations are written point by point and the source polyline is erased.
Imports System.Guid
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials.Enumerations
Imports CivilEssentials.Extensions


Public Class PressuePipeFeatureLines

    ''' <summary>
    ''' Needs an open transaction on db. Returns one id per run when returnObjType is
    ''' "3dfeatureline" or "lwpoly". Any other value still leaves the polylines in model space but
    ''' returns an empty list.
    ''' </summary>
    Public Shared Function RunCommand(ByRef tr As Transaction, ByRef db As Database, ByRef pressPipes As List(Of PressurePipe), returnObjType As String, elevPipeLoc As String) As List(Of ObjectId)

        Dim returnObjIds As New List(Of ObjectId)

        'Sorts 

        Dim runs As List(Of PressurePipeRun) = SortPipes(pressPipes)

        Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        ' Model space is opened for write because every run's polyline is appended to it.
        Dim cs As BlockTableRecord = TryCast(tr.GetObject((bt(BlockTableRecord.ModelSpace)), OpenMode.ForWrite), BlockTableRecord)
        For Each run As PressurePipeRun In runs
            Dim plineFromPressPipe As New Polyline()
            plineFromPressPipe.SetDatabaseDefaults()
            ' Holds one elevation per polyline vertex in vertex order, so index i later lines up
            ' with feature line point i.
            Dim elevs As New List(Of Double)
            Dim elevPts As New List(Of Point3d)
            ' Always equals the number of vertices added so far, so each AddVertexAt appends at
            ' the end. Consecutive pipes each add their own pair, so the shared point between two
            ' pipes appears as two coincident vertices.
            Dim vertNo As Integer = 0
            For Each pipe As PressurePipeRunPipe In run.Pipes

                Dim iscurve As Boolean = False
                Dim archpt As New Point3d()
                iscurve = pipe.PressPipe.IsCurvePipe(archpt) 'assigns new point3d to archpt if pipe is curved above and returns True


                'Create polyline Vertices
                Dim offset As Double
                ' Moves the vertex elevation from the pipe's centreline to the chosen surface. For
                ' example, inner diameter 0.3 and wall 0.02 give top +0.17, obvert +0.15, center
                ' 0, invert -0.15 and bottom -0.17.
                Select Case elevPipeLoc
                    Case "top"
                        offset = (pipe.PressPipe.InnerDiameter / 2) + (pipe.PressPipe.WallThickness)
                    Case "obvert"
                        offset = (pipe.PressPipe.InnerDiameter / 2)
                    Case "center"
                        offset = 0
                    Case "invert"
                        offset = -1 * (pipe.PressPipe.InnerDiameter / 2)
                    Case "bottom"
                        offset = -1 * (pipe.PressPipe.InnerDiameter / 2 + pipe.PressPipe.WallThickness)
                    ' Any unrecognized location string falls back to the invert offset.
                    Case Else
                        offset = -1 * (pipe.PressPipe.InnerDiameter / 2)
                End Select

                If Not iscurve Then
                    ' A null part id marks an end with nothing connected. Such an end is pulled
                    ' 0.001 inward along the 3D line, so its Z is interpolated too. On a 10-unit
                    ' pipe with a free start, the start vertex sits 0.001 from StartPoint and the
                    ' end stays at EndPoint.
                    If pipe.PressPipe.StartPartId.IsNull Or pipe.PressPipe.EndPartId.IsNull Then
                        Using ln As New Line(pipe.PressPipe.StartPoint, pipe.PressPipe.EndPoint)
                            Dim startpt As Point3d
                            Dim endpt As Point3d
                            If pipe.PressPipe.StartPartId.IsNull Then
                                startpt = ln.GetPointAtDist(0.001)
                            Else
                                startpt = pipe.PressPipe.StartPoint
                            End If

                            If pipe.PressPipe.EndPartId.IsNull Then
                                endpt = ln.GetPointAtDist(ln.Length - 0.001)
                            Else
                                endpt = pipe.PressPipe.EndPoint
                            End If

                            ' A pipe walked against its own direction adds its end before its
                            ' start, so the polyline runs continuously from the run's start
                            ' fitting to its end fitting.
                            If pipe.IsStartToEnd = True Then
                                plineFromPressPipe.AddVertexAt(vertNo, startpt.ToPoint2d, 0, 0, 0)
                                elevs.Add(startpt.Z + offset)
                                vertNo += 1

                                plineFromPressPipe.AddVertexAt(vertNo, endpt.ToPoint2d, 0, 0, 0)
                                elevs.Add(endpt.Z + offset)
                                vertNo += 1
                            Else
                                plineFromPressPipe.AddVertexAt(vertNo, endpt.ToPoint2d, 0, 0, 0)
                                elevs.Add(endpt.Z + offset)
                                vertNo += 1

                                plineFromPressPipe.AddVertexAt(vertNo, startpt.ToPoint2d, 0, 0, 0)
                                elevs.Add(startpt.Z + offset)
                                vertNo += 1
                            End If
                        End Using

                    Else
                        If pipe.IsStartToEnd = True Then
                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.StartPoint.Z + offset)
                            vertNo += 1

                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.EndPoint.Z + offset)

                            vertNo += 1
                        Else
                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.EndPoint.Z + offset)
                            vertNo += 1

                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.StartPoint.Z + offset)
                            vertNo += 1
                        End If
                    End If

                Else
                    ' create bulge of arc with a midpoint along it
                    Dim arcBulge As Double
                    ' The bulge is computed in the direction the vertices will be added, so its
                    ' sign matches the traversal: Start-mid-End for forward pipes, End-mid-Start
                    ' for reversed ones.
                    If pipe.IsStartToEnd Then
                        arcBulge = GetArcBulge(pipe.PressPipe.StartPoint, archpt, pipe.PressPipe.EndPoint)
                    Else
                        arcBulge = GetArcBulge(pipe.PressPipe.EndPoint, archpt, pipe.PressPipe.StartPoint)
                    End If

                    If pipe.PressPipe.StartPartId.IsNull Or pipe.PressPipe.EndPartId.IsNull Then
                        ' The temporary polyline is never added to the database and is used only
                        ' to measure along the arc. Its first bulge is negated for reversed pipes,
                        ' since arcBulge was then taken End to Start, so it always traces
                        ' StartPoint to EndPoint.
                        Using archpline As New Polyline()

                            ' Set the start, end points
                            'create polyline in place of CircularArc2d
                            archpline.AddVertexAt(0, pipe.PressPipe.StartPoint.ToPoint2d, If(pipe.IsStartToEnd, arcBulge, -arcBulge), 0, 0)
                            archpline.AddVertexAt(1, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)

                            ' calculate "unit slope"
                            Dim deltaZ As Double = pipe.PressPipe.EndPoint.Z - pipe.PressPipe.StartPoint.Z
                            ' Change in Z per unit of plan arc length. With deltaZ -0.5 over a
                            ' length of 25, the slope is -0.02, so pulling the start in by 0.001
                            ' changes its Z by -0.00002.
                            Dim unitSlope As Double = deltaZ / archpline.Length

                            ' find start, end points for insribed arc


                            Dim archpipestart As Point3d
                            If pipe.PressPipe.StartPartId.IsNull Then
                                archpipestart = archpline.GetPointAtDist(0.001)
                                archpipestart = New Point3d(archpipestart.X, archpipestart.Y, pipe.PressPipe.StartPoint.Z + unitSlope * 0.001)
                            Else
                                archpipestart = pipe.PressPipe.StartPoint
                            End If


                            Dim archpipeend As Point3d
                            If pipe.PressPipe.EndPartId.IsNull Then
                                ' The free end is pulled back 0.001 along the arc, and its Z is
                                ' stepped back from EndPoint by the same slope.
                                archpipeend = archpline.GetPointAtDist(archpline.Length - 0.001)
                                archpipeend = New Point3d(archpipeend.X, archpipeend.Y, pipe.PressPipe.EndPoint.Z - unitSlope * 0.001)
                            Else
                                archpipeend = pipe.PressPipe.EndPoint
                            End If


                            ' Get arcBulge at left side of polyline - if negative, arc turned to the right, postive to left
                            If pipe.IsStartToEnd = True Then

                                ' A bulge applies to the segment from its vertex to the next one.
                                ' The first vertex of the pair therefore carries the arc, and the
                                ' second gets 0 so the link to the next pipe stays straight.
                                plineFromPressPipe.AddVertexAt(vertNo, archpipestart.ToPoint2d, arcBulge, 0, 0)
                                elevs.Add(archpipestart.Z + offset)
                                vertNo += 1

                                plineFromPressPipe.AddVertexAt(vertNo, archpipeend.ToPoint2d, 0, 0, 0)
                                elevs.Add(archpipeend.Z + offset)
                                vertNo += 1

                            Else

                                plineFromPressPipe.AddVertexAt(vertNo, archpipeend.ToPoint2d, arcBulge, 0, 0)
                                elevs.Add(archpipeend.Z + offset)
                                vertNo += 1

                                plineFromPressPipe.AddVertexAt(vertNo, archpipestart.ToPoint2d, 0, 0, 0)
                                elevs.Add(archpipestart.Z + offset)
                                vertNo += 1
                            End If
                        End Using
                    Else
                        If pipe.IsStartToEnd = True Then
                            ' Same pattern as the free-end arc case, but using the pipe's own
                            ' endpoints because both ends are connected.
                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.StartPoint.ToPoint2d, arcBulge, 0, 0)
                            elevs.Add(pipe.PressPipe.StartPoint.Z + offset)
                            vertNo += 1

                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.EndPoint.Z + offset)
                            vertNo += 1
                        Else
                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.EndPoint.ToPoint2d, arcBulge, 0, 0)
                            elevs.Add(pipe.PressPipe.EndPoint.Z + offset)
                            vertNo += 1

                            plineFromPressPipe.AddVertexAt(vertNo, pipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                            elevs.Add(pipe.PressPipe.StartPoint.Z + offset)
                            vertNo += 1
                        End If

                    End If


                End If
            Next

            ' Add the new object to the block table record and the transaction
            cs.AppendEntity(plineFromPressPipe)
            tr.AddNewlyCreatedDBObject(plineFromPressPipe, True)

            ' The polyline is already in the database at this point, which FeatureLine.Create
            ' needs because it takes the polyline's ObjectId.
            Select Case returnObjType
                Case "3dfeatureline"
                    ' create feature line
                    Dim featureLineId As ObjectId = FeatureLine.Create(Guid.NewGuid().ToString(), plineFromPressPipe.ObjectId)

                    ' loop through profile polyline and assign elevations to each point based on the elevs list
                    Dim fl As FeatureLine = TryCast(featureLineId.GetObject(OpenMode.ForWrite), FeatureLine)
                    ' Relies on the feature line having one point per polyline vertex in the same
                    ' order, so each point receives the elevation gathered for it.
                    For i As Integer = 0 To elevs.Count - 1
                        fl.SetPointElevation(i, elevs(i))
                    Next


                    Dim elevPts2 As List(Of Point3d) = elevPts.Distinct.ToList
                    For Each pt As Point3d In elevPts2
                        ' A failing insertion is ignored, so the remaining points and the run
                        ' still complete.
                        Try
                            fl.InsertElevationPoint(pt)
                        Catch ex As System.Exception

                        End Try

                    Next

                    returnObjIds.Add(featureLineId)
                    ' Only the feature line stays in the drawing. Its id was already recorded, so
                    ' erasing the polyline does not affect the returned list.
                    plineFromPressPipe.Erase()

                Case "lwpoly"
                    ' In this case the polyline itself is kept and returned.
                    returnObjIds.Add(plineFromPressPipe.ObjectId)

            End Select


        Next

        Return returnObjIds

    End Function


    ''' <summary>
    ''' Every pipe lands in exactly one run. The outer loop seeds a new run only from pipes not yet
    ''' recorded in sortingList, and each pipe is recorded as soon as it is placed. An empty input
    ''' gives an empty list.
    ''' </summary>
    Public Shared Function SortPipes(ByRef pressPipes As List(Of PressurePipe)) As List(Of PressurePipeRun)
        Dim returnRuns As New List(Of PressurePipeRun)
        Dim sortingList As New List(Of ObjectId)

        If Not pressPipes.Any Then Return returnRuns


        ' Find the first pipe whose partID at one end is null
        ' If not found, just start with the first pipe
        For i As Integer = 0 To pressPipes.Count - 1
            Dim CurrentPipe As PressurePipe = pressPipes(i)
            Dim NewRun As New PressurePipeRun

            ' Pipes already pulled into an earlier run by the walks below are skipped, so they are
            ' not seeded again.
            If sortingList.Contains(CurrentPipe.ObjectId) Then Continue For
            sortingList.Add(CurrentPipe.ObjectId)

            Dim NextPartId As ObjectId = CurrentPipe.EndPartId
            Dim NextPoint As Point3d = CurrentPipe.EndPoint
            ' The seed pipe is taken in its own direction. These fitting ids are then widened as
            ' the run grows at either end.
            NewRun.StartFittingObjId = CurrentPipe.StartPartId
            NewRun.EndFittingObjId = CurrentPipe.EndPartId

            Dim FirstRunPipe As New PressurePipeRunPipe
            FirstRunPipe.PressPipe = CurrentPipe
            FirstRunPipe.IsStartToEnd = True
            NewRun.Pipes.Add(FirstRunPipe)

            ' Forward walk: repeatedly finds an unvisited pipe touching the current far end and
            ' stops when none is left.
            While True
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "CurrentPipe: " & CurrentPipe.Name)
                Dim NextPipe As PressurePipe = GetNextPipe(NextPartId, NextPoint, pressPipes, sortingList)
                If NextPipe Is Nothing Then
                    Exit While
                End If
                Dim RunPipe As New PressurePipeRunPipe
                RunPipe.PressPipe = NextPipe

                ' With no start part, direction is decided by whether the start point's X and Y
                ' match the current end point within tolerance. Otherwise it depends on whether
                ' the start part is the same fitting the run arrived at.
                If NextPipe.StartPartId.IsNull Then
                    RunPipe.IsStartToEnd = NextPipe.StartPoint.X.ApproximatelyEquals(NextPoint.X) And NextPipe.StartPoint.Y.ApproximatelyEquals(NextPoint.Y)
                Else
                    RunPipe.IsStartToEnd = (NextPipe.StartPartId = NextPartId)
                End If

                ' The walk continues from whichever end of the new pipe was not the connecting
                ' one.
                If RunPipe.IsStartToEnd Then
                    NextPartId = NextPipe.EndPartId
                    NextPoint = NextPipe.EndPoint
                Else
                    NextPartId = NextPipe.StartPartId
                    NextPoint = NextPipe.StartPoint
                End If

                NewRun.EndFittingObjId = NextPartId
                NewRun.Pipes.Add(RunPipe)
                sortingList.Add(NextPipe.ObjectId)
            End While

            ' Backward walk: grows the run from the seed's start in the same way, prepending
            ' pipes.
            NextPartId = CurrentPipe.StartPartId
            NextPoint = CurrentPipe.StartPoint
            While True
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "CurrentPipe: " & CurrentPipe.Name)
                Dim NextPipe As PressurePipe = GetNextPipe(NextPartId, NextPoint, pressPipes, sortingList)
                If NextPipe Is Nothing Then
                    Exit While
                End If
                Dim RunPipe As New PressurePipeRunPipe
                RunPipe.PressPipe = NextPipe

                ' Here a forward-reading pipe is one whose end touches the run's head. That is
                ' tested by X and Y when the connection has no part id, and by end part id
                ' otherwise.
                If (NextPartId.IsNull) Then
                    RunPipe.IsStartToEnd = NextPipe.EndPoint.X.ApproximatelyEquals(NextPoint.X) And NextPipe.EndPoint.Y.ApproximatelyEquals(NextPoint.Y)
                Else
                    RunPipe.IsStartToEnd = (NextPipe.EndPartId = NextPartId)
                End If

                If RunPipe.IsStartToEnd Then
                    NextPartId = NextPipe.StartPartId
                    NextPoint = NextPipe.StartPoint
                Else
                    NextPartId = NextPipe.EndPartId
                    NextPoint = NextPipe.EndPoint
                End If

                NewRun.StartFittingObjId = NextPartId
                ' Inserting at index 0 keeps Pipes ordered from the start fitting to the end
                ' fitting.
                NewRun.Pipes.Insert(0, RunPipe)
                sortingList.Add(NextPipe.ObjectId)
            End While

            returnRuns.Add(NewRun)
        Next

        Return returnRuns
    End Function

    ''' <summary>
    ''' Returns an unprocessed pipe with an end at the given fitting or at the given point, or
    ''' Nothing when there is none. This Nothing return is what ends both walks in SortPipes.
    ''' </summary>
    Private Shared Function GetNextPipe(fittingObjId As ObjectId, testPt As Point3d, pressPipes As List(Of PressurePipe), processedPipeObjIds As List(Of ObjectId)) As PressurePipe
        'every post in candidate list includes one end at fittingobjectID and does not
        Dim candidateList As List(Of PressurePipe) = pressPipes.Where(Function(x) Not processedPipeObjIds.Contains(x.ObjectId)). _
            Where(Function(p) p.IsPartIdAtEnds(fittingObjId) Or p.IsPointAtEnds(testPt)). _
            Select(Function(p) p).ToList

        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Connected Press Pipes: " & String.Join(", ", candidateList.Select(Function(x) x.Name)))

        If candidateList.Any Then
            ' Only the first match is followed. Where more than two pipes meet, the others are
            ' left unprocessed and later seed runs of their own.
            Return candidateList.FirstOrDefault
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Recursively explodes an entity. Block references and MText produced along the way are
    ''' exploded again, and every other resulting object is collected as is.
    ''' </summary>
    Private Shared Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        'this function not currently used; removing brep entities
        Dim exploRes As New List(Of DBObject)
        Dim too As New DBObjectCollection
        ent.Explode(too)
        For Each it As Autodesk.AutoCAD.DatabaseServices.Entity In too
            If TypeOf it Is BlockReference Or TypeOf it Is MText Then
                exploRes.AddRange(FullExplode(it))
            Else
                exploRes.Add(it)
            End If

        Next
        Return exploRes
    End Function

    ''' <summary>
    ''' Bulge is the tangent of a quarter of the included angle, negative for clockwise arcs. A
    ''' counter-clockwise half circle (pi) gives tan(pi/4) = 1, and a clockwise quarter circle gives
    ''' -tan(pi/8) ≈ -0.414.
    ''' </summary>
    Public Shared Function GetArcBulge(ByVal startPt As Point3d, ByVal midPt As Point3d, ByVal endPt As Point3d) As Double

        Using arc As New CircularArc2d(startPt.ToPoint2d, midPt.ToPoint2d, endPt.ToPoint2d)

            Dim includedAngle As Double = arc.EndAngle - arc.StartAngle
            ' Wraps a negative angle difference into 0 to 2*pi, so an arc crossing angle zero
            ' still gets its true sweep.
            If includedAngle < 0 Then includedAngle = includedAngle + (2 * Math.PI)

            If arc.IsClockWise Then includedAngle = includedAngle * -1

            Dim bulge As Double = Math.Tan(includedAngle * 0.25)
            Return bulge
        End Using

    End Function

End Class

''' <summary>
''' One connected chain of pipes. Pipes is ordered from StartFittingObjId to EndFittingObjId, and
''' Name is a fresh Guid for each instance.
''' </summary>
Public Class PressurePipeRun
    Public Property Name As Guid = Guid.NewGuid
    Public Property Length2d As Double
    Public Property StartFittingObjId As ObjectId
    Public Property EndFittingObjId As ObjectId
    Public Property Pipes As New List(Of PressurePipeRunPipe)
End Class

''' <summary>
''' IsStartToEnd is True when the run passes through the pipe from its StartPoint to its EndPoint,
''' and False when it passes the other way.
''' </summary>
Public Class PressurePipeRunPipe
    Public Property PressPipe As PressurePipe
    Public Property IsStartToEnd As Boolean
End Class
