Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Public Class PressuePipeFeatureLines

    ''' <summary>
    ''' Each sorted run becomes one polyline in model space. "3dfeatureline" replaces it with a
    ''' feature line, "lwpoly" keeps it, and any other value leaves the polyline in the drawing but
    ''' returns nothing for it.
    ''' </summary>
    Public Shared Function RunCommand(ByRef tr As Transaction, ByRef db As Database, ByRef pressPipes As List(Of PressurePipe), returnObjType As String, elevPipeLoc As String) As List(Of ObjectId)

        Dim RetList As New List(Of ObjectId)

        'Sort pipes into runs
        Dim outPipeRuns As List(Of PressurePipeRun) = PressuePipeFeatureLines.SortPipes(pressPipes)

        'Create polylines at desired location
        Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
        For Each pipeRun As PressurePipeRun In outPipeRuns

            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            ' One elevation per polyline vertex, in vertex order; the feature line step sets
            ' elevations by index, so both must grow together.
            Dim LineweightElev As New List(Of Double)

            'Iterate through piperun, adding vertices to the polyline along the way and keeping track
            'Of the elevation at those points to flatten the polyline upon creation

            Dim vertCount As Integer = 0

            For Each pipe As PressurePipeRunPipe In pipeRun.Pipes

                'Check whether the pipe is curved
                Dim isArc As Boolean = False
                Dim pipeArcCenter As New Point3d
                isArc = pipe.PressPipe.IsCurvePipe(pipeArcCenter)

                ' Offset from the pipe centreline. With inner diameter 0.3 and wall 0.02: top
                ' +0.17, obvert +0.15, invert -0.15, bottom -0.17. Unrecognised values fall back
                ' to invert.
                Dim pipeElevOffset As Double
                Select Case elevPipeLoc
                    Case "top"
                        pipeElevOffset = pipe.PressPipe.InnerDiameter / 2 + pipe.PressPipe.WallThickness
                    Case "obvert"
                        pipeElevOffset = pipe.PressPipe.InnerDiameter / 2
                    Case "center"
                        pipeElevOffset = 0
                    Case "invert"
                        pipeElevOffset = -1 * (pipe.PressPipe.InnerDiameter / 2)
                    Case "bottom"
                        pipeElevOffset = -1 * (pipe.PressPipe.InnerDiameter / 2 + pipe.PressPipe.WallThickness)
                    Case Else 'Invert
                        pipeElevOffset = -1 * (pipe.PressPipe.InnerDiameter / 2)
                End Select

                If Not isArc Then
                    Dim startPt As Point3d
                    Dim endPt As Point3d

                    ' A pipe end without a fitting is pulled 0.001 drawing units inward along the
                    ' pipe; ends with a fitting keep the exact pipe point.
                    If pipe.PressPipe.StartFittingId.IsNull Or pipe.PressPipe.EndFittingId.IsNull Then
                        Using ln As New Line(pipe.PressPipe.StartPoint, pipe.PressPipe.EndPoint)
                            If pipe.PressPipe.StartFittingId.IsNull Then
                                startPt = ln.GetPointAtDist(0.001)
                            Else
                                startPt = pipe.PressPipe.StartPoint
                            End If

                            If pipe.PressPipe.EndFittingId.IsNull Then
                                endPt = ln.GetPointAtDist(ln.Length - 0.001)
                            Else
                                endPt = pipe.PressPipe.EndPoint
                            End If
                        End Using
                    Else
                        startPt = pipe.PressPipe.StartPoint
                        endPt = pipe.PressPipe.EndPoint
                    End If

                    ' Vertex order follows the run direction, so a pipe stored against the run is
                    ' added end first.
                    If pipe.IsStartToEnd Then
                        'Add StartFitting
                        pl.AddVertexAt(vertCount, startPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(startPt.Z + pipeElevOffset)
                        vertCount += 1

                        'Add EndFitting
                        pl.AddVertexAt(vertCount, endPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(endPt.Z + pipeElevOffset)
                        vertCount += 1
                    Else
                        'Add EndFitting
                        pl.AddVertexAt(vertCount, endPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(endPt.Z + pipeElevOffset)
                        vertCount += 1


                        'Add StartFitting
                        pl.AddVertexAt(vertCount, startPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(startPt.Z + pipeElevOffset)
                        vertCount += 1
                    End If

                Else
                    Dim pipeBulge As Double

                    ' The bulge is computed in travel direction; reversing the pipe reverses the
                    ' arc's sense.
                    If pipe.IsStartToEnd Then
                        pipeBulge = GetArcBulge(pipe.PressPipe.StartPoint, pipeArcCenter, pipe.PressPipe.EndPoint)
                    Else
                        pipeBulge = GetArcBulge(pipe.PressPipe.EndPoint, pipeArcCenter, pipe.PressPipe.StartPoint)
                    End If

                    Dim startPt As Point3d
                    Dim endPt As Point3d

                    If pipe.PressPipe.StartFittingId.IsNull Or pipe.PressPipe.EndFittingId.IsNull Then
                        Using ln As New Polyline
                            ln.AddVertexAt(0, pipe.PressPipe.StartPoint.ToPoint2d, If(pipe.IsStartToEnd, pipeBulge, -pipeBulge), 0, 0)
                            ln.AddVertexAt(1, pipe.PressPipe.EndPoint.ToPoint2d, 0, 0, 0)
                            ' The helper polyline is flat, so Z at the trimmed points is
                            ' interpolated by slope over its 2D length. A rise of 0.5 over length
                            ' 10 gives slope 0.05 and moves Z by 0.00005. A zero-length pipe
                            ' divides by zero.
                            Dim lnSlope As Double = (pipe.PressPipe.EndPoint.Z - pipe.PressPipe.StartPoint.Z) / ln.Length

                            If pipe.PressPipe.StartFittingId.IsNull Then
                                startPt = ln.GetPointAtDist(0.001)
                                startPt = New Point3d(startPt.X, startPt.Y, pipe.PressPipe.StartPoint.Z + (lnSlope * 0.001))
                            Else
                                startPt = pipe.PressPipe.StartPoint
                            End If

                            If pipe.PressPipe.EndFittingId.IsNull Then
                                endPt = ln.GetPointAtDist(ln.Length - 0.001)
                                endPt = New Point3d(endPt.X, endPt.Y, pipe.PressPipe.EndPoint.Z - (lnSlope * 0.001))
                            Else
                                endPt = pipe.PressPipe.EndPoint
                            End If

                        End Using

                    Else
                        startPt = pipe.PressPipe.StartPoint
                        endPt = pipe.PressPipe.EndPoint
                    End If

                    If pipe.IsStartToEnd Then
                        'Add StartFitting
                        pl.AddVertexAt(vertCount, startPt.ToPoint2d, pipeBulge, 0, 0)
                        LineweightElev.Add(startPt.Z + pipeElevOffset)
                        vertCount += 1

                        'Add EndFitting
                        pl.AddVertexAt(vertCount, endPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(endPt.Z + pipeElevOffset)
                        vertCount += 1
                    Else
                        'Add EndFitting
                        pl.AddVertexAt(vertCount, endPt.ToPoint2d, pipeBulge, 0, 0)
                        LineweightElev.Add(endPt.Z + pipeElevOffset)
                        vertCount += 1


                        'Add StartFitting
                        pl.AddVertexAt(vertCount, startPt.ToPoint2d, 0, 0, 0)
                        LineweightElev.Add(startPt.Z + pipeElevOffset)
                        vertCount += 1
                    End If

                End If

            Next
            ' The polyline must be in the database before FeatureLine.Create can take its
            ' ObjectId.
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)

            'Change elevation of vertices
            Select Case returnObjType
                Case "3dfeatureline"
                    'Convert to Featureline (delete the lwpolyline)
                    Dim flId = FeatureLine.Create(Guid.NewGuid.ToString, pl.ObjectId)
                    Dim fl As FeatureLine = TryCast(flId.GetObject(OpenMode.ForWrite), FeatureLine)

                    ' The polyline vertices carry no Z, so elevations are applied afterwards,
                    ' index j matching the j-th added vertex.
                    For j As Integer = 0 To LineweightElev.Count - 1
                        fl.SetPointElevation(j, LineweightElev.Item(j))
                    Next
                    RetList.Add(flId)
                    ' The feature line is already created from the polyline, so the source
                    ' polyline is erased.
                    pl.Erase()

                Case "lwpoly"
                    'Keep the polyline
                    RetList.Add(pl.ObjectId)
                Case Else
                    'Do nothing
            End Select
        Next

        Return RetList

    End Function

    ''' <summary>
    ''' Each pipe not yet used seeds a run, which grows from the seed's end and then from its start.
    ''' Every pipe joins exactly one run. Runs appear in the order of their seed pipes, and an empty
    ''' list gives no runs.
    ''' </summary>
    Public Shared Function SortPipes(ByRef pressPipes As List(Of PressurePipe)) As List(Of PressurePipeRun)

        Dim runList As New List(Of PressurePipeRun)

        Dim processedPipeObjIds As New List(Of ObjectId)

        If pressPipes.Any = False Then Return runList

        For i As Integer = 0 To pressPipes.Count - 1

            Dim sPipe As PressurePipe = pressPipes(i)

            'Check if the pipe is already used by other run and continue if so
            Dim pRun As New PressurePipeRun

            If processedPipeObjIds.Contains(sPipe.ObjectId) Then
                Continue For
            Else
                processedPipeObjIds.Add(sPipe.ObjectId)
            End If

            'Go to the end fitting and get its connecting pipe (if it exists), and the end fitting connected to it (if it exists).
            Dim endFittingObjId As ObjectId = sPipe.EndFittingId
            Dim testPt As Point3d = sPipe.EndPoint 'Use PressurePipeEndFitting.EndPoint for Fittings
            pRun.StartFittingObjId = sPipe.StartFittingId
            pRun.EndFittingObjId = sPipe.EndFittingId


            Dim nextPipe As New PressurePipeRunPipe
            nextPipe.PressPipe = sPipe
            nextPipe.IsStartToEnd = True
            pRun.Pipes.Add(nextPipe)

            Do
                Dim testPipe As PressurePipe = GetNextPipe(endFittingObjId, testPt, pressPipes, processedPipeObjIds)
                If testPipe Is Nothing Then Exit Do

                Dim nextPipeRun As New PressurePipeRunPipe
                nextPipeRun.PressPipe = testPipe

                'Compare the end fitting objectid (the known end connection objectid) to this pipe's start/end fitting objectids
                'This will allow us to know if the start of this pipe is connected (or looking up the run is start to end) or the end
                'of this pipe is connected (or looking up the run is end to start)
                If testPipe.StartFittingId.IsNull Then
                    ' Without a start fitting, orientation is decided by plan XY match of the
                    ' start point only; Z is ignored.
                    nextPipeRun.IsStartToEnd = DoubleExtensions.ApproximatelyEquals(testPipe.StartPoint.X, testPt.X) And DoubleExtensions.ApproximatelyEquals(testPipe.StartPoint.Y, testPt.Y)
                Else
                    nextPipeRun.IsStartToEnd = testPipe.StartFittingId = endFittingObjId
                End If


                'Next upstream pipe is valid.  Set next end fitting as the start fitting of the next pipe, and repeat this process for next pipe
                If nextPipeRun.IsStartToEnd Then
                    endFittingObjId = testPipe.EndFittingId
                    testPt = testPipe.EndPoint
                Else
                    endFittingObjId = testPipe.StartFittingId
                    testPt = testPipe.StartPoint
                End If

                'Update the run's end fitting objectid for the next pipe segment to reference (if we continue in the loop or exit the loop)
                pRun.EndFittingObjId = endFittingObjId
                pRun.Pipes.Add(nextPipeRun)
                processedPipeObjIds.Add(testPipe.ObjectId)

            Loop

            'Go to the start fitting and find the connecting pipe
            endFittingObjId = sPipe.StartFittingId
            testPt = sPipe.StartPoint 'Use StartPoint for Fittings

            Do
                Dim testPipe As PressurePipe = GetNextPipe(endFittingObjId, testPt, pressPipes, processedPipeObjIds)
                If testPipe Is Nothing Then Exit Do

                Dim nextPipeRun As New PressurePipeRunPipe
                nextPipeRun.PressPipe = testPipe
                ' Walking backwards, a pipe is start to end when its end meets the current run
                ' start.
                If endFittingObjId.IsNull Then
                    nextPipeRun.IsStartToEnd = DoubleExtensions.ApproximatelyEquals(testPipe.EndPoint.X, testPt.X) And DoubleExtensions.ApproximatelyEquals(testPipe.EndPoint.Y, testPt.Y)
                Else
                    nextPipeRun.IsStartToEnd = testPipe.EndFittingId = endFittingObjId
                End If

                'Next upstream pipe is valid.  Set next end fitting as the start fitting of the next pipe, and repeat this process for next pipe
                If nextPipeRun.IsStartToEnd Then
                    endFittingObjId = testPipe.StartFittingId
                    testPt = testPipe.StartPoint
                Else
                    endFittingObjId = testPipe.EndFittingId
                    testPt = testPipe.EndPoint
                End If

                'Update the run's end fitting objectid for the next pipe segment to reference (if we continue in the loop or exit the loop)
                pRun.StartFittingObjId = endFittingObjId
                ' Inserting at the front keeps Pipes ordered from the run start to the run end.
                pRun.Pipes.Insert(0, nextPipeRun)
                processedPipeObjIds.Add(testPipe.ObjectId)
            Loop

            'Run is sorted.  Add it to the list.
            runList.Add(pRun)

        Next


        Return runList

    End Function

    Private Shared Function GetNextPipe(ByVal fittingObjId As ObjectId, ByVal testPt As Point3d, ByVal pressPipes As List(Of PressurePipe), processedPipeObjIds As List(Of ObjectId)) As PressurePipe
        ' Matches an unused pipe sharing the given fitting at either end or, when there is no
        ' fitting, one whose start or end lies at testPt in plan. The first match wins, so at a
        ' branch the other pipes go to later runs.
        Dim nxtPp As List(Of PressurePipe) = (From p As PressurePipe In pressPipes Where Not processedPipeObjIds.Contains(p.ObjectId) And ((Not fittingObjId.IsNull And fittingObjId = p.EndFittingId) Or (Not fittingObjId.IsNull And fittingObjId = p.StartFittingId) Or (fittingObjId.IsNull And ((testPt.X.ApproximatelyEquals(p.EndPoint.X) And testPt.Y.ApproximatelyEquals(p.EndPoint.Y)) Or (testPt.X.ApproximatelyEquals(p.StartPoint.X) And testPt.Y.ApproximatelyEquals(p.StartPoint.Y)))))).Select(Function(p) p).ToList
        If nxtPp.Any Then
            Return nxtPp(0)
        Else
            Return Nothing
        End If
    End Function

    Private Shared Function FullExplode(ByRef ent As Entity) As List(Of DBObject)
        Dim RetList As New List(Of DBObject)
        Dim colln As New DBObjectCollection

        ent.Explode(colln)

        For Each ent2 As Entity In colln
            If TypeOf ent2 Is BlockReference Or TypeOf ent2 Is MText Then
                RetList.AddRange(FullExplode(ent2))
            Else
                RetList.Add(ent2)
            End If
        Next
        Return RetList

    End Function

    ''' <summary>
    ''' Returns tan(included angle / 4), negative for clockwise. A counterclockwise quarter arc
    ''' gives tan(pi/8) = 0.414, a semicircle gives 1. A negative angle difference is wrapped into 0
    ''' to 2*pi first.
    ''' </summary>
    Public Shared Function GetArcBulge(ByVal startPt As Point3d, ByVal midPt As Point3d, ByVal endPt As Point3d) As Double
        Using cirArc2d As New CircularArc2d(startPt.ToPoint2d, midPt.ToPoint2d, endPt.ToPoint2d)
            Dim angle As Double = cirArc2d.EndAngle - cirArc2d.StartAngle
            If angle < 0 Then
                angle += 2 * Math.PI
            End If
            If cirArc2d.IsClockWise Then
                angle = angle * -1
            End If
            Return Math.Tan(angle / 4) ' Bulge Equals Tangent of Arc's Included Angle Divided by 4 
        End Using
    End Function

End Class

''' <summary>
''' Pipes are ordered from StartFittingObjId to EndFittingObjId; either id is null where the run
''' ends at a free pipe end.
''' </summary>
Public Class PressurePipeRun
    Public Property Name As Guid = Guid.NewGuid
    Public Property Length2d As Double
    Public Property StartFittingObjId As ObjectId
    Public Property EndFittingObjId As ObjectId
    Public Property Pipes As New List(Of PressurePipeRunPipe)
End Class

Public Class PressurePipeRunPipe

    Public Property PressPipe As PressurePipe
    ''' <summary>
    ''' True when the pipe's own start point faces the run start.
    ''' </summary>
    Public Property IsStartToEnd As Boolean

End Class
