' Builds one 2D polyline per connected run of Civil 3D pressure pipes, then either returns it or
' turns it into a feature line that carries the pipe elevations. SortPipes chains the given pipes
' into ordered runs by following shared part ids or matching endpoints, and GetNextPipe picks each
' neighbour. RunCommand then walks each run and adds two vertices per pipe, using GetArcBulge for
' curved pipes and a parallel list for the elevations. All new entities go into model space
' through the caller's open transaction. Option Compare Text makes the Select Case string matches
' case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports CivilApp = Autodesk.Civil.ApplicationServices

Public Class PressuePipeFeatureLines

    ''' <summary>
    ''' Returns the ids of the created entities, one per run, when returnObjType is "3dfeatureline"
    ''' or "lwpoly". For any other value the polylines stay in model space but their ids are not
    ''' returned. elevPipeLoc picks which part of the pipe section the elevations follow.
    ''' </summary>
    Public Shared Function RunCommand(ByRef tr As Transaction, ByRef db As Database, ByRef pressPipes As List(Of PressurePipe), returnObjType As String,
                                        elevPipeLoc As String) As List(Of ObjectId)
        Dim returnObjids As New List(Of ObjectId)
        Dim runs As List(Of PressurePipeRun) = SortPipes(pressPipes)
        Dim btOut As BlockTable
        Dim btrOut As BlockTableRecord
        btOut = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        ' Model space is opened for write once and reused for every polyline and vertical segment
        ' line in all runs.
        btrOut = TryCast(tr.GetObject(btOut(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

        For Each run As PressurePipeRun In runs

            Dim currentPline As New Polyline
            currentPline.SetDatabaseDefaults()
            ' zList holds one elevation per polyline vertex, in the order the vertices are added,
            ' because the polyline itself is flat. vertList gathers the 3D points produced by
            ' vertical segments.
            Dim zList As New List(Of Double)
            Dim vertList As New List(Of Point3d)
            ' Each pipe adds two vertices, so plineVertInd grows by 2 per pipe. Where pipes meet,
            ' the shared point is added twice in a row.
            Dim plineVertInd As Integer = 0

            For Each runPipe In run.Pipes

                'Is the current pipe an arc?
                Dim isPipeArc As Boolean = False
                Dim midArcPt As New Point3d
                ' IsCurvePipe fills midArcPt with a point on the arc. GetArcBulge needs that point
                ' to rebuild the curve.
                isPipeArc = runPipe.PressPipe.IsCurvePipe(midArcPt)

                Dim elevationOffset As Double
                ' Worked example with inner diameter 0.3 and wall 0.02: top gives +0.17, obvert
                ' +0.15, center 0, invert -0.15 and bottom -0.17. Any unmatched value falls back
                ' to the invert offset.
                Select Case elevPipeLoc
                    Case = "top"
                        elevationOffset = runPipe.PressPipe.InnerDiameter / 2 + runPipe.PressPipe.WallThickness
                    Case = "obvert"
                        elevationOffset = runPipe.PressPipe.InnerDiameter / 2
                    Case = "center"
                        elevationOffset = 0.0
                    Case = "invert"
                        elevationOffset = -1 * (runPipe.PressPipe.InnerDiameter / 2)
                    Case = "bottom"
                        elevationOffset = -1 * (runPipe.PressPipe.InnerDiameter / 2 + runPipe.PressPipe.WallThickness)
                    Case Else
                        elevationOffset = -1 * (runPipe.PressPipe.InnerDiameter / 2)
                End Select


                If Not isPipeArc Then

                    Dim startPt As Point3d
                    Dim endPt As Point3d
                    ' If a pipe end has no connected part, that vertex is moved 0.001 inward along
                    ' the pipe. An end that has a part stays exactly on the pipe end point.
                    If runPipe.PressPipe.StartPartId.IsNull Or runPipe.PressPipe.EndPartId.IsNull Then
                        ' The temporary Line runs in 3D between the pipe ends, so GetPointAtDist
                        ' also interpolates Z. The pulled-in point keeps the pipe's slope without
                        ' any separate Z calculation.
                        Using l As New Line(runPipe.PressPipe.StartPoint, runPipe.PressPipe.EndPoint)
                            If runPipe.PressPipe.StartPartId.IsNull Then
                                startPt = l.GetPointAtDist(0.001)
                            Else
                                startPt = runPipe.PressPipe.StartPoint
                            End If
                            If runPipe.PressPipe.EndPartId.IsNull Then
                                endPt = l.GetPointAtDist(l.Length - 0.001)
                            Else
                                endPt = runPipe.PressPipe.EndPoint
                            End If
                        End Using
                    Else
                        startPt = runPipe.PressPipe.StartPoint
                        endPt = runPipe.PressPipe.EndPoint
                    End If

                    'Add to the polyline
                    If runPipe.IsStartToEnd Then
                        currentPline.AddVertexAt(plineVertInd, startPt.ToPoint2d, 0, 0, 0)
                        zList.Add(startPt.Z + elevationOffset)
                        plineVertInd += 1
                        currentPline.AddVertexAt(plineVertInd, endPt.ToPoint2d, 0, 0, 0)
                        zList.Add(endPt.Z + elevationOffset)
                        plineVertInd += 1
                    Else
                        currentPline.AddVertexAt(plineVertInd, endPt.ToPoint2d, 0, 0, 0)
                        zList.Add(endPt.Z + elevationOffset)
                        plineVertInd += 1
                        currentPline.AddVertexAt(plineVertInd, startPt.ToPoint2d, 0, 0, 0)
                        zList.Add(startPt.Z + elevationOffset)
                        plineVertInd += 1
                    End If
                Else
                    'need to calculate the bulge of the pline segment
                    Dim bulgeUnadjusted As Double
                    ' The three points are given in run order, so the bulge sign matches the
                    ' direction the segment will be drawn. Reversing the order flips the sign of
                    ' the result.
                    If runPipe.IsStartToEnd Then
                        bulgeUnadjusted = GetArcBulge(runPipe.PressPipe.StartPoint, midArcPt, runPipe.PressPipe.EndPoint)
                    Else
                        bulgeUnadjusted = GetArcBulge(runPipe.PressPipe.EndPoint, midArcPt, runPipe.PressPipe.StartPoint)
                    End If

                    Dim startPt As Point3d
                    Dim endPt As Point3d
                    If runPipe.PressPipe.StartPartId.IsNull Or runPipe.PressPipe.EndPartId.IsNull Then

                        ' The polyline is rebuilt from pipe start to pipe end so distances can be
                        ' measured along the real arc. That is why a reversed run's bulge is
                        ' negated back here.
                        Using l As New Polyline
                            l.AddVertexAt(0, runPipe.PressPipe.StartPoint.ToPoint2d, If(runPipe.IsStartToEnd, bulgeUnadjusted, -bulgeUnadjusted), 0, 0)
                            l.AddVertexAt(1, runPipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            ' The slope is the rise over the 2D arc length. Because this polyline
                            ' has no Z, the pulled-in points get their elevation from it. Example:
                            ' Z 10 to 9 over a length of 50 gives -0.02, so the start point lands
                            ' at Z 9.99998.
                            Dim pipeSlope As Double = (runPipe.PressPipe.EndPoint.Z - runPipe.PressPipe.StartPoint.Z) / l.Length
                            If runPipe.PressPipe.StartPartId.IsNull Then
                                startPt = l.GetPointAtDist(0.001)
                                startPt = New Point3d(startPt.X, startPt.Y, runPipe.PressPipe.StartPoint.Z + pipeSlope * 0.001)
                            Else
                                startPt = runPipe.PressPipe.StartPoint
                            End If
                            If runPipe.PressPipe.EndPartId.IsNull Then
                                endPt = l.GetPointAtDist(l.Length - 0.001)
                                endPt = New Point3d(endPt.X, endPt.Y, runPipe.PressPipe.EndPoint.Z - pipeSlope * 0.001)
                            Else
                                endPt = runPipe.PressPipe.EndPoint
                            End If
                        End Using
                    Else
                        startPt = runPipe.PressPipe.StartPoint
                        endPt = runPipe.PressPipe.EndPoint
                    End If

                    If runPipe.IsStartToEnd Then
                        ' A polyline bulge belongs to the segment that leaves a vertex. So the
                        ' bulge goes on the first vertex of the pair and the closing vertex gets
                        ' 0.
                        currentPline.AddVertexAt(plineVertInd, startPt.ToPoint2d, bulgeUnadjusted, 0, 0)
                        zList.Add(startPt.Z + elevationOffset)
                        plineVertInd += 1
                        currentPline.AddVertexAt(plineVertInd, endPt.ToPoint2d, 0, 0, 0)
                        zList.Add(endPt.Z + elevationOffset)
                        plineVertInd += 1
                    Else
                        currentPline.AddVertexAt(plineVertInd, endPt.ToPoint2d, bulgeUnadjusted, 0, 0)
                        zList.Add(endPt.Z + elevationOffset)
                        plineVertInd += 1
                        currentPline.AddVertexAt(plineVertInd, startPt.ToPoint2d, 0, 0, 0)
                        zList.Add(startPt.Z + elevationOffset)
                        plineVertInd += 1
                    End If
                End If

                'create segment lines for vertical segments

                If runPipe.PressPipe.HasVerticalSegments Then
                    Using vertSegPline As New Polyline
                        vertSegPline.AddVertexAt(0, runPipe.PressPipe.StartPoint.ToPoint2d, 0, 0, 0)
                        ' Inserting at index 0 again puts the pipe end first, with the bulge
                        ' negated. The result is a copy of the pipe path running from end to
                        ' start.
                        vertSegPline.AddVertexAt(0, runPipe.PressPipe.EndPoint.ToPoint2d, -runPipe.PressPipe.Bulge, 0, 0)
                        For Each vertSeg As PipeVerticalSegment In runPipe.PressPipe.GetVerticalSegments
                            ' This single-segment polyline runs over parameters 0 to 1 from pipe
                            ' end to pipe start. EndParam minus a parameter counted from the pipe
                            ' start lands on the same spot; for example, 0.25 maps to 0.75. Z is
                            ' the segment elevation plus the section offset.
                            Dim pt1FromEnd As Point3d = vertSegPline.GetPointAtParameter(vertSegPline.EndParam - vertSeg.StartParameter).ToPoint3d(vertSeg.StartElevation + elevationOffset)

                            vertList.Add(pt1FromEnd)
                            Dim pt2FromEnd As Point3d = vertSegPline.GetPointAtParameter(vertSegPline.EndParam - vertSeg.EndParameter).ToPoint3d(vertSeg.EndElevation + elevationOffset)
                            vertList.Add(pt2FromEnd)
                            ' Each vertical segment is also drawn as its own 3D Line in model
                            ' space. These lines are not included in the returned ids.
                            Using verticalSegmentLine As New Line(pt1FromEnd, pt2FromEnd)
                                btrOut.AppendEntity(verticalSegmentLine)
                                tr.AddNewlyCreatedDBObject(verticalSegmentLine, True)
                            End Using

                        Next

                    End Using
                End If

            Next

            'append to the drawing
            btrOut.AppendEntity(currentPline)
            ' The polyline must belong to the database before FeatureLine.Create can take its
            ' ObjectId.
            tr.AddNewlyCreatedDBObject(currentPline, True)

            Select Case returnObjType
                Case = "3dfeatureline"
                    'Create the 3D feature line
                    Dim newFeatureLineId As ObjectId = FeatureLine.Create(Guid.NewGuid.ToString, currentPline.ObjectId)
                    Dim newFeatureLine As FeatureLine = TryCast(newFeatureLineId.GetObject(OpenMode.ForWrite), FeatureLine)
                    ' This depends on the feature line keeping one point per polyline vertex in
                    ' the same order. zList entry i sets the elevation of point i.
                    For featureLineInd As Integer = 0 To zList.Count - 1
                        newFeatureLine.SetPointElevation(featureLineInd, zList(featureLineInd))
                    Next
                    ' Distinct removes repeated 3D points, such as where one vertical segment ends
                    ' and the next begins. Points that fail to insert are skipped without stopping
                    ' the loop.
                    vertList = vertList.Distinct.ToList
                    For Each elevPt As Point3d In vertList
                        Try
                            newFeatureLine.InsertElevationPoint(elevPt)
                        Catch ex As Exception

                        End Try
                    Next
                    returnObjids.Add(newFeatureLineId)
                    ' After conversion the source polyline is erased, so only the feature line
                    ' stays in the drawing.
                    currentPline.Erase()
                Case = "lwpoly"
                    returnObjids.Add(currentPline.ObjectId)
            End Select


        Next

        Return returnObjids
    End Function

    ''' <summary>
    ''' Every input pipe ends up in exactly one run, because processedPipeObjIds is shared across
    ''' all seeds and searches. Each unprocessed pipe seeds a run, which is grown forward from its
    ''' end and then backward from its start. An empty list returns an empty list.
    ''' </summary>
    Public Shared Function SortPipes(ByRef pressPipes As List(Of PressurePipe)) As List(Of PressurePipeRun)
        Dim returnRuns As New List(Of PressurePipeRun)
        Dim processedPipeObjIds As New List(Of ObjectId)

        If Not pressPipes.Any Then
            Return returnRuns
        End If

        For pipeInd As Integer = 0 To pressPipes.Count - 1
            Dim pipe As PressurePipe = pressPipes(pipeInd)

            'Check if we've processed this pipe already
            Dim newRun As New PressurePipeRun
            If Not processedPipeObjIds.Contains(pipe.ObjectId) Then

                'If we haven't. Initialize the run
                processedPipeObjIds.Add(pipe.ObjectId)

                'Get what's connected to the End Fitting Id
                Dim nextFittingObjId As ObjectId = pipe.EndPartId
                ' The search follows both the part id and the point, because an end without a part
                ' has a null id and can only be matched by position.
                Dim nextPointAtComp As Point3d = pipe.EndPoint
                newRun.StartFittingObjId = pipe.StartPartId 'initialize the start and end fittings in the run. Pipes will be added sequentially as found
                newRun.EndFittingObjId = pipe.EndPartId

                Dim runPipe As New PressurePipeRunPipe
                runPipe.PressPipe = pipe
                ' The seed pipe defines the run direction, so it always counts as running start to
                ' end.
                runPipe.IsStartToEnd = True
                newRun.Pipes.Add(runPipe)

                Do 'start the do loop to search for connecting pipes

                    ' Progress goes to the command line on every search step, so long runs produce
                    ' many messages.
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine + "CurrentPipe: " + pipe.Name)

                    Dim nextPipe As PressurePipe = GetNextPipe(nextFittingObjId, nextPointAtComp, pressPipes, processedPipeObjIds)
                    If nextPipe Is Nothing Then
                        Exit Do 'already processed this pipe and returned it
                    Else
                        Dim newPipe As New PressurePipeRunPipe
                        newPipe.PressPipe = nextPipe
                        ' A pipe with no start part cannot be matched by part id. Its direction
                        ' comes from whether its start point matches the current connection point
                        ' in X and Y.
                        If nextPipe.StartPartId.IsNull Then
                            'assume that if we are processing this as a correctly ordered sequence of connecting pipes, then this is an outfall pipe
                            newPipe.IsStartToEnd = (nextPipe.StartPoint.X.ApproximatelyEquals(nextPointAtComp.X)) And (nextPipe.StartPoint.Y.ApproximatelyEquals(nextPointAtComp.Y))
                        Else
                            newPipe.IsStartToEnd = (nextPipe.StartPartId = nextFittingObjId)
                        End If
                        If newPipe.IsStartToEnd Then
                            ' The run continues from the far side of the pipe just added. That far
                            ' side is its end if it runs forward and its start if it is reversed.
                            nextFittingObjId = nextPipe.EndPartId
                            nextPointAtComp = nextPipe.EndPoint
                        Else
                            nextFittingObjId = nextPipe.StartPartId
                            nextPointAtComp = nextPipe.StartPoint
                        End If
                        ' EndFittingObjId always holds the part beyond the last pipe added, which
                        ' is null when that end is free.
                        newRun.EndFittingObjId = nextFittingObjId
                        newRun.Pipes.Add(newPipe)
                        processedPipeObjIds.Add(nextPipe.ObjectId)
                    End If
                Loop

                'See if there are any pipes previous to the current pipe
                Dim previousFittingObjId As ObjectId = pipe.StartPartId
                Dim previousPointAtComp As Point3d = pipe.StartPoint
                Do 'start the do loop to search for connecting pipes

                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine + "CurrentPipe: " + pipe.Name)

                    ' The backward search mirrors the forward one. A pipe runs start to end here
                    ' when its end meets the current connection, and it is inserted at the front
                    ' so the run keeps its order.
                    Dim nextPipe As PressurePipe = GetNextPipe(previousFittingObjId, previousPointAtComp, pressPipes, processedPipeObjIds)
                    If nextPipe Is Nothing Then
                        Exit Do 'already processed this pipe and returned it
                    Else
                        Dim newPipe As New PressurePipeRunPipe
                        newPipe.PressPipe = nextPipe
                        If previousFittingObjId.IsNull Then
                            'assume that if we are processing this as a correctly ordered sequence of connecting pipes, then this is an outfall pipe
                            newPipe.IsStartToEnd = (nextPipe.EndPoint.X.ApproximatelyEquals(previousPointAtComp.X)) And (nextPipe.EndPoint.Y.ApproximatelyEquals(previousPointAtComp.Y))
                        Else
                            newPipe.IsStartToEnd = (nextPipe.EndPartId = previousFittingObjId)
                        End If
                        If newPipe.IsStartToEnd Then
                            previousFittingObjId = nextPipe.StartPartId
                            previousPointAtComp = nextPipe.StartPoint
                        Else
                            previousFittingObjId = nextPipe.EndPartId
                            previousPointAtComp = nextPipe.EndPoint
                        End If
                        ' StartFittingObjId tracks the part beyond the pipe most recently inserted
                        ' at the front.
                        newRun.StartFittingObjId = previousFittingObjId
                        newRun.Pipes.Insert(0, newPipe)
                        processedPipeObjIds.Add(nextPipe.ObjectId)
                    End If
                Loop

                'Add the pipe run
                returnRuns.Add(newRun)
            End If

        Next

        Return returnRuns
    End Function

    ''' <summary>
    ''' Returns the first unprocessed pipe that touches the given part id or has an end at testPt,
    ''' or Nothing if none does. When several pipes qualify, only the first in list order is
    ''' followed.
    ''' </summary>
    Private Shared Function GetNextPipe(fittingObjId As ObjectId, testPt As Point3d, pressPipes As List(Of PressurePipe),
                                           processedPipeObjIds As List(Of ObjectId)) As PressurePipe

        Dim nextPipe As PressurePipe
        ' Excluding pipes that are already processed is what ends the Do loops in SortPipes and
        ' stops a pipe from being placed in two runs.
        Dim nextPipes As List(Of PressurePipe) = (From p In pressPipes
                                                  Where Not processedPipeObjIds.Contains(p.ObjectId)
                                                  Where p.IsPartIdAtEnds(fittingObjId) = True Or
                                                          p.IsPointAtEnds(testPt) = True
                                                  Select p).ToList
        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine + "Connected Press Pipes: " +
                                                                            String.Join(", ",
                                                                            (From p In nextPipes
                                                                             Select p.Name)
                                                                            )
                                                                         )
        If nextPipes.Any Then
            nextPipe = nextPipes(0)
        Else
            nextPipe = Nothing
        End If
        Return nextPipe
    End Function


    'this should exist elsewhere in the application, but was event return empty listin testing
    Private Shared Function FullExplode(ByRef ent As Entity) As List(Of DBObject)
        Dim returnObjects As New List(Of DBObject)
        Dim explodedObjects As New DBObjectCollection

        ent.Explode(explodedObjects)
        For Each explodedEnt As Entity In explodedObjects
            If TypeOf explodedEnt Is BlockReference Or TypeOf explodedEnt Is MText Then
                returnObjects.AddRange(FullExplode(explodedEnt))
            Else
                returnObjects.Add(explodedEnt)
            End If
        Next

        Return returnObjects
    End Function

    ''' <summary>
    ''' Builds a 2D circle arc through the three points, so their Z values are ignored. Bulge is
    ''' tan(angle/4), and the sign comes from the turning direction. Examples: a counterclockwise
    ''' semicircle gives 1, the same arc clockwise gives -1, and a counterclockwise quarter arc
    ''' gives about 0.414.
    ''' </summary>
    Public Shared Function GetArcBulge(startPt As Point3d, midPt As Point3d, endPt As Point3d) As Double
        Dim bulge As Double
        ' create an arc from the 3 points
        Using arc As New CircularArc2d(startPt.ToPoint2d, midPt.ToPoint2d, endPt.ToPoint2d)
            'Get the angle of the arc by subtracting the start of the arc from the end of the arc
            Dim angle As Double = arc.EndAngle - arc.StartAngle

            'Ensure our rotation is positive
            If angle < 0 Then angle = angle + 2 * Math.PI
            'If this is not positively oriented, make the angle negative
            If arc.IsClockWise Then
                angle = angle * -1
            End If

            'Bulge is tangent of one fourth the total included angle
            bulge = Math.Tan(angle * 0.25)
        End Using

        Return bulge
    End Function

End Class

''' <summary>
''' Holds an ordered chain of connected pipes together with the parts beyond its two outer ends.
''' Name gets a new GUID for every instance.
''' </summary>
Public Class PressurePipeRun
    Public Property Name As Guid = Guid.NewGuid
    Public Property Length2d As Double
    ''' <summary>
    ''' StartFittingObjId and EndFittingObjId are null when that end of the run has no connected
    ''' part.
    ''' </summary>
    Public Property StartFittingObjId As ObjectId
    Public Property EndFittingObjId As ObjectId
    Public Property Pipes As New List(Of PressurePipeRunPipe)
End Class

''' <summary>
''' Links one pipe to its place in a run. IsStartToEnd is True when the pipe's own start-to-end
''' direction matches the run order and False when the pipe is walked backward.
''' </summary>
Public Class PressurePipeRunPipe
    Public Property PressPipe As PressurePipe
    Public Property IsStartToEnd As Boolean
End Class
