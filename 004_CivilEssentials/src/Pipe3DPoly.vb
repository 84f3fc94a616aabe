' Turns the pipe runs chosen in a modal dialog into Civil 3D feature lines or 3D polylines that
' trace the pipes at a chosen elevation (top, crown, center, invert or bottom). Each run is walked
' pipe by pipe, from each pipe's higher end to its lower end, into a list of PipePointData. The
' list holds structure-center and wall points, curve samples or arc bulges, all raised or lowered
' by a per-pipe elevation factor. When merging is on, runs that share a low-end or high-end
' structure are chained onto that list by mutually recursive upstream and downstream searches, and
' a shared list of processed run names keeps any run from being used twice. The list is then drawn
' whole or split into per-pipe groups, and every message is joined into the returned string; under
' Option Compare Text, string = comparisons such as structure names ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class Pipe3DPoly
    ''' <summary>
    ''' Opens a transaction on the active drawing before the dialog is shown, so every feature line
    ''' made for the selected runs goes through one transaction that is committed once after the
    ''' last run. On cancel or an exception the transaction is disposed without Commit and so is
    ''' aborted. Returns the collected messages joined by new lines, or an empty string if nothing
    ''' was reported.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim resultMessages As New List(Of String)
        Dim db As Database

        'Inputs
        Try
            db = Application.DocumentManager.MdiActiveDocument.Database
            Using trans = db.TransactionManager.StartTransaction
                Dim pipe3DPolyFrm As New frmPipe3DPoly
                ' The form supplies PipeRunsFound and CommandSettings, which are read for the rest
                ' of the command.
                Dim appResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(pipe3DPolyFrm)
                If appResult = DialogResult.OK Then
                    Dim pipeRunNamesProcessed As New List(Of String)
                    For Each run In pipe3DPolyFrm.PipeRunsFound
                        ' A run already pulled into an earlier merged chain is skipped here.
                        ' List.Contains uses the default case-sensitive string equality, which
                        ' Option Compare Text does not change.
                        If pipeRunNamesProcessed.Contains(run.PipeRunName) Then Continue For
                        Dim pointList As New List(Of PipePointData)

                        'First process this run
                        ProcessPipeRun(pipe3DPolyFrm, run, pointList)
                        ' Marking the run before the merge searches keeps them from matching the
                        ' run itself.
                        pipeRunNamesProcessed.Add(run.PipeRunName)

                        'Look for next pipe run upstream and add that to list as well
                        If pipe3DPolyFrm.CommandSettings.ShouldMergePipeRuns Then
                            ' Runs that share this run's low-end structure are added after its
                            ' points, and runs that share its high-end structure are put in front,
                            ' so the list stays one continuous path. Each search then keeps
                            ' extending its own end of the chain.
                            FindNextPipeRunUpstream(pipe3DPolyFrm, pipeRunNamesProcessed, run, pointList, False)
                            FindNextPipeRunDownstream(pipe3DPolyFrm, pipeRunNamesProcessed, run, pointList, True)
                        End If

                        'Draw the feature line or 3dpoly
                        If pointList.Count > 1 Then
                            ' The 3D polyline option takes precedence over SegmentType. For
                            ' feature lines, WholeRun gives one line for the full list, and any
                            ' other segment type gives one line per pipe group.
                            If pipe3DPolyFrm.CommandSettings.ShouldOutput3DPolyline Then
                                'Draw 3d polyline
                                Process3DPolylines(pipe3DPolyFrm, pointList)
                            ElseIf pipe3DPolyFrm.CommandSettings.SegmentType = enumSegmentType.WholeRun Then
                                'Draw the feature line
                                CreateFeatureLine(resultMessages, db, trans, run, pointList)
                            Else
                                'Get the groups of points and draw the feature line if segment type is pipe or structure
                                Dim pipeGroupsFromPoints As Dictionary(Of String, List(Of PipePointData)) = GetPipeGroupsFromPointList(pointList)
                                ' Each group holds one pipe's points in list order; the merging
                                ' below relies on groups being enumerated in the order their pipes
                                ' first appear in pointList.
                                For i = 0 To pipeGroupsFromPoints.Count - 1
                                    If pipe3DPolyFrm.CommandSettings.ShouldIgnoreNullStructures Then
                                        Dim pointsPerPipe As List(Of PipePointData) = pipeGroupsFromPoints.ElementAt(i).Value
                                        ' A group is drawn on its own when its last point is not
                                        ' at a null structure, or when it is the last group and
                                        ' there is nothing after it to join.
                                        If pointsPerPipe.Last.IsNullStructure = False Or i = pipeGroupsFromPoints.Count - 1 Then
                                            'Dont merge the polyline
                                            CreateFeatureLine(resultMessages, db, trans, run, pipeGroupsFromPoints.ElementAt(i).Value)
                                        Else
                                            'Merge with next polyline if they are the same structure
                                            Dim mergedPointList As New List(Of PipePointData)
                                            mergedPointList.AddRange(pointsPerPipe)
                                            Dim loopEnd = i
                                            ' Following groups are joined while their first point
                                            ' is at a null structure with the same name as this
                                            ' group's last point. The comparison is always made
                                            ' against this first group, and the first mismatch
                                            ' stops the scan. Example: groups A, B, C, where A
                                            ' ends and B starts at null structure S1 and C starts
                                            ' elsewhere, give one line A+B and then C on its own.
                                            For j = i + 1 To pipeGroupsFromPoints.Count - 1
                                                Dim pointsPerPipeToRight As List(Of PipePointData) = pipeGroupsFromPoints.ElementAt(j).Value
                                                If pointsPerPipeToRight.First.IsNullStructure = True And pointsPerPipeToRight.First.StructureName = pointsPerPipe.Last.StructureName Then
                                                    mergedPointList.AddRange(pointsPerPipeToRight)
                                                    loopEnd = j
                                                Else
                                                    Exit For
                                                End If
                                            Next
                                            ' VB allows the loop variable to be assigned inside a
                                            ' For loop; Next then continues from loopEnd + 1, so
                                            ' groups already joined are not drawn again. If
                                            ' nothing was joined, loopEnd equals i and the group
                                            ' is drawn alone.
                                            i = loopEnd 'Skip the next iteration(s) where we merged
                                            'Create feature line with merged point list
                                            CreateFeatureLine(resultMessages, db, trans, run, mergedPointList)
                                        End If
                                    Else
                                        ' With ShouldIgnoreNullStructures off, every pipe group
                                        ' becomes its own feature line.
                                        CreateFeatureLine(resultMessages, db, trans, run, pipeGroupsFromPoints.ElementAt(i).Value)
                                    End If
                                Next
                            End If
                        Else
                            ' Reached when the list has zero or one point, for example when
                            ' GetStructurePt returned no usable points for the run's pipes.
                            resultMessages.Add("Unable to create pipe 3d poly, not enough vertices, check to see if pipes in run have structures. Pipe run: " + run.PipeRunName)
                        End If
                    Next
                    ' Committed only after every run has been handled, so all feature lines from
                    ' this command go in together.
                    trans.Commit()
                Else
                    resultMessages.Add("User Canceled the form")
                End If
            End Using
        Catch ex As Exception
            ' Any exception ends processing of all remaining runs; the messages gathered so far
            ' are kept and returned with this one.
            resultMessages.Add("Error creating 3Dpolylines: " & ex.Message)
        End Try
        Return String.Join(System.Environment.NewLine, resultMessages)
    End Function
    ''' <summary>
    ''' Groups points by PipeName into lists that keep their original order within each pipe. Points
    ''' of one pipe that appear in separate stretches of the list still end up in one group. Curve
    ''' sample points carry their pipe's name, so they stay with that pipe.
    ''' </summary>
    Private Shared Function GetPipeGroupsFromPointList(ptList As List(Of PipePointData)) As Dictionary(Of String, List(Of PipePointData))
        Dim ptsPerPipe As Dictionary(Of String, List(Of PipePointData)) = (From p In ptList
                                                                           Group By p.PipeName
                                            Into PoinDataList = Group Select [Key] = PipeName, value = PoinDataList) _
                                                .ToDictionary(Function(x) x.Key, Function(x) x.value.ToList())
        Return ptsPerPipe
    End Function
    ''' <summary>
    ''' Follows the feature-line branch of RunCommand but for 3D polylines. WholeRun draws one
    ''' polyline through all points' 3D locations; otherwise one polyline is drawn per pipe group.
    ''' When ShouldIgnoreNullStructures is set, a group ending at a null structure is joined with
    ''' following groups that start at the same-named null structure. The caller's transaction is
    ''' not passed to CEUtil.Draw_Polyline.
    ''' </summary>
    Private Shared Sub Process3DPolylines(pipe3DPolyFrm As frmPipe3DPoly, ptList As List(Of PipePointData))
        If pipe3DPolyFrm.CommandSettings.SegmentType = enumSegmentType.WholeRun Then
            'Single line, draw it
            CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(ptList))
        Else
            'Get the groups of points and draw the 3d polylines if segment type is pipe or structure
            Dim pipeGroupsFromPoints As Dictionary(Of String, List(Of PipePointData)) = GetPipeGroupsFromPointList(ptList)
            For i = 0 To pipeGroupsFromPoints.Count - 1
                If pipe3DPolyFrm.CommandSettings.ShouldIgnoreNullStructures Then
                    Dim pointsPerPipe As List(Of PipePointData) = pipeGroupsFromPoints.ElementAt(i).Value
                    If pointsPerPipe.Last.IsNullStructure = False Or i = pipeGroupsFromPoints.Count - 1 Then
                        'Dont merge the polyline
                        CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(pipeGroupsFromPoints.ElementAt(i).Value))
                    Else
                        'Merge with next polyline if they are the same structure
                        Dim mergedPointList As New List(Of PipePointData)
                        mergedPointList.AddRange(pointsPerPipe)
                        Dim loopEnd = i
                        For j = i + 1 To pipeGroupsFromPoints.Count - 1
                            Dim pointsPerPipeToRight As List(Of PipePointData) = pipeGroupsFromPoints.ElementAt(j).Value
                            If pointsPerPipeToRight.First.IsNullStructure = True And pointsPerPipeToRight.First.StructureName = pointsPerPipe.Last.StructureName Then
                                mergedPointList.AddRange(pointsPerPipeToRight)
                                loopEnd = j
                            Else
                                Exit For
                            End If
                        Next
                        ' As in RunCommand, changing i skips the groups just merged.
                        i = loopEnd 'Skip the next iteration(s) where we merged
                        CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(mergedPointList))
                    End If
                Else
                    CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(pipeGroupsFromPoints.ElementAt(i).Value))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a temporary lightweight polyline from each point's XY and bulge, adds it to model
    ''' space so it has an ObjectId, creates a feature line from it and erases the polyline. The
    ''' polyline carries no per-vertex Z, so elevations are written afterwards point by point,
    ''' taking feature line point i to match vertex i. Example: points with Z 10.2, 10.0 and 9.8 are
    ''' drawn flat and then set to those three elevations.
    ''' </summary>
    Private Shared Sub CreateFeatureLine(resultMessages As List(Of String), db As Database, tr As Transaction, run As PipeRun, ptList As List(Of PipePointData))
        'Create a temp gemetry on which to create feature line
        Using pline As New Polyline
            For Each pt In ptList
                ' Each vertex is appended at the current end. A bulge stored on a vertex arcs the
                ' segment from it to the next vertex, which is why ProcessPipeRun puts a curved
                ' pipe's bulge on the point before the arc.
                pline.AddVertexAt(pline.NumberOfVertices, pt.Location.ToPoint2d, pt.Bulge, 0, 0)
            Next
            Dim bt = DirectCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            ' The polyline has to be in the database and registered with the transaction before
            ' FeatureLine.Create can take its ObjectId.
            DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(pline)
            tr.AddNewlyCreatedDBObject(pline, True)
            ' The GUID suffix keeps names unique when one run yields several feature lines, as the
            ' per-pipe segment types do.
            Dim oId As ObjectId = FeatureLine.Create(run.PipeRunName + "_" + Guid.NewGuid().ToString, pline.ObjectId)
            pline.Erase()

            'Set invert elevation on point level
            Dim fline As Object = TryCast(oId.GetObject(OpenMode.ForWrite), FeatureLine)
            Try
                For i = 0 To ptList.Count - 1
                    ' fline is typed as Object, so SetPointElevation is bound at run time. A
                    ' failure on any point stops the loop and leaves the earlier points set. One
                    ' message is added and the command goes on.
                    fline.SetPointElevation(i, ptList(i).Location.Z)
                Next
            Catch ex As Exception
                resultMessages.Add("Unable to assign invert elevations to feature line. Check for non-cyndrical structures which are not supported. Pipe run: " + run.PipeRunName)
            End Try
        End Using


    End Sub
    ''' <summary>
    ''' Finds the first unprocessed run whose last pipe has the same low-end structure name as the
    ''' given run's last pipe, turns it into points, marks it processed and splices it into ptList.
    ''' It then searches from that run for one sharing its high-end structure, so the chain
    ''' alternates low-end and high-end joins until no match is left. Only one run is taken per
    ''' call; other runs meeting at the same structure are left for the outer loop in RunCommand.
    ''' Returns True when a run was added.
    ''' </summary>
    Private Shared Function FindNextPipeRunUpstream(pipe3DPolyFrm As frmPipe3DPoly, ByRef pipeRunNamesProcessed As List(Of String), run As PipeRun, ByRef ptList As List(Of PipePointData), insertAtFront As Boolean) As Boolean
        For Each additionalRun In pipe3DPolyFrm.PipeRunsFound
            ' The given run is already in pipeRunNamesProcessed, so it never matches itself.
            If Not pipeRunNamesProcessed.Contains(additionalRun.PipeRunName) And additionalRun.GetLastPipe.StructureNameLowEnd = run.GetLastPipe.StructureNameLowEnd Then
                Dim ptsInAdditionalRun As New List(Of PipePointData)
                ProcessPipeRun(pipe3DPolyFrm, additionalRun, ptsInAdditionalRun)
                pipeRunNamesProcessed.Add(additionalRun.PipeRunName)
                ' The new run's points go high to low and finish at the shared low structure, so
                ' they are added reversed relative to ptList's open end. Example: ptList [A1, A2]
                ' ending at structure S and new run [B1, B2] ending at S give [A1, A2, B2, B1]
                ' when insertAtFront is False. When ptList instead starts at S, True gives [B1,
                ' B2, A1, A2].
                If insertAtFront Then
                    AddPointsAtFrontInReverse(ptList, ptsInAdditionalRun)
                Else
                    AddPointsAtEndInReverse(ptList, ptsInAdditionalRun)
                End If
                'Look down the next one
                FindNextPipeRunDownstream(pipe3DPolyFrm, pipeRunNamesProcessed, additionalRun, ptList, insertAtFront)
                Return True
            End If
        Next
        Return False
    End Function
    Private Shared Sub AddPointsAtEndInReverse(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For i As Integer = 0 To ptListMergeRun.Count - 1
            'This inverts the order we add now, the first item goes into the end of the working master list and the next one
            'goes on top of the first one.  So if you had points last pipe run 0,1,2 and this run from low end were 3,4,5, we would
            'add them to the list in order 5,4,3
            Dim ptIdx As Integer = ptListMergeRun.Count - 1 - i
            ptList.Add(ptListMergeRun.Item(ptIdx))
        Next
    End Sub
    ''' <summary>
    ''' Appends in the merge list's own order; used for a run joined at its high-end structure while
    ''' the chain grows at the end.
    ''' </summary>
    Private Shared Sub AddPointsAtEndInOrder(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For Each pt In ptListMergeRun
            ptList.Add(pt)
        Next
    End Sub
    ''' <summary>
    ''' Inserting each item at index 0 in turn leaves the merge list reversed at the front: merging
    ''' [C1, C2, C3] into [A1] gives [C3, C2, C1, A1]. This suits a run sharing the high-end
    ''' structure at the start of ptList, whose points then climb to that structure.
    ''' </summary>
    Private Shared Sub AddPointsAtFrontInOrder(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For Each pt In ptListMergeRun
            ptList.Insert(0, pt)
        Next
    End Sub
    ''' <summary>
    ''' Inserting from the last item to the first at index 0 leaves the merge list in its own order
    ''' at the front: [C1, C2, C3] into [A1] gives [C1, C2, C3, A1].
    ''' </summary>
    Private Shared Sub AddPointsAtFrontInReverse(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For i As Integer = 0 To ptListMergeRun.Count - 1
            Dim ptIdx As Integer = ptListMergeRun.Count - 1 - i
            ptList.Insert(0, ptListMergeRun.Item(ptIdx))
        Next
    End Sub
    ''' <summary>
    ''' Counterpart of FindNextPipeRunUpstream. It matches the first unprocessed run whose first
    ''' pipe has the same high-end structure name as the given run's first pipe, then searches
    ''' upstream from the new run. The new run's points start at the shared structure, so they are
    ''' added in order at the end of ptList and reversed at the front. Indexing PipeRunPipeList(0)
    ''' requires each run to have at least one pipe.
    ''' </summary>
    Private Shared Function FindNextPipeRunDownstream(pipe3DPolyFrm As frmPipe3DPoly, ByRef pipeRunNamesProcessed As List(Of String), run As PipeRun, ByRef ptList As List(Of PipePointData), insertAtFront As Boolean) As Boolean
        For Each additionalRun In pipe3DPolyFrm.PipeRunsFound
            If Not pipeRunNamesProcessed.Contains(additionalRun.PipeRunName) And additionalRun.PipeRunPipeList(0).StructureNameHighEnd = run.PipeRunPipeList(0).StructureNameHighEnd Then
                Dim ptsInAdditionalRun As New List(Of PipePointData)
                ProcessPipeRun(pipe3DPolyFrm, additionalRun, ptsInAdditionalRun)
                pipeRunNamesProcessed.Add(additionalRun.PipeRunName)
                If insertAtFront Then
                    AddPointsAtFrontInOrder(ptList, ptsInAdditionalRun)
                Else
                    AddPointsAtEndInOrder(ptList, ptsInAdditionalRun)
                End If
                'Look up the next one
                FindNextPipeRunUpstream(pipe3DPolyFrm, pipeRunNamesProcessed, additionalRun, ptList, insertAtFront)
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Appends points for each pipe of the run in pipe-list order, each pipe running from its
    ''' higher end to its lower end by Z; equal Z is handled as end-high. At the high end the points
    ''' go center, inside wall, outside wall, and at the low end in reverse, so the path runs from
    ''' one structure's center along the pipe into the next structure's center. ptList is only
    ''' appended to.
    ''' </summary>
    Private Shared Sub ProcessPipeRun(pipe3DPolyFrm As frmPipe3DPoly, run As PipeRun, ByRef ptList As List(Of PipePointData))
        For Each p In run.AeccPipeList
            ' Sets the shared ElevationFactor for this pipe. It has to run before the Fill calls
            ' below, which read it, and the next pipe overwrites it.
            GetElevationDifferenceFactor(p, pipe3DPolyFrm.CommandSettings)
            ' The COM pipe from the run is mapped to its .NET Pipe. COM supplies dimensions, end
            ' points and structure names, and .NET supplies geometry and structure points.
            Dim pipeId As ObjectId = DBObject.FromAcadObject(p)
            Dim pipeToUse = TryCast(pipeId.GetObject(OpenMode.ForRead), Pipe)

            If p.StartPoint.Z > p.EndPoint.Z Then
                'Start is high end
                FillPipeStartInformation(False, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                If pipeToUse.SubEntityType = PipeSubEntityType.Curved Then
                    ' In 3D polyline mode a curved pipe gets sampled points along its curve followed
                    ' by its low-end points. Feature lines instead use the end points and a bulge.
                    If Not pipe3DPolyFrm.CommandSettings.ShouldOutput3DPolyline Then
                        ' prevPipePtIdx is the last point added for the high end, and
                        ' thisPipePtIdx is the first low-end point added after it, or the same
                        ' point when none was added. The arc through those two points and the
                        ' pipe's mid-parameter point gives the bulge. The bulge is stored on the
                        ' earlier point because a polyline bulge applies to the segment that
                        ' starts at its vertex.
                        Dim prevPipePtIdx = ptList.Count - 1
                        FillPipeEndInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                        Dim thisPipePtIdx = Math.Min(prevPipePtIdx + 1, ptList.Count - 1)
                        Dim bulge = PressuePipeFeatureLines.GetArcBulge(ptList.Item(prevPipePtIdx).Location, pipeToUse.GetPointAtParam((pipeToUse.StartParam + pipeToUse.EndParam) / 2), ptList.Item(thisPipePtIdx).Location)
                        ptList.Item(prevPipePtIdx).Bulge = bulge    'Set bulge in prev point equal to the bulge
                    Else
                        'Add points along the curve for the 3d polyline
                        FillPipeCurveInformation(False, pipeToUse, pipe3DPolyFrm.CommandSettings, ptList)
                        FillPipeEndInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                    End If
                Else
                    'Straight pipe, add the end condition
                    FillPipeEndInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                End If
            Else
                'End is high end
                FillPipeEndInformation(False, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                If pipeToUse.SubEntityType = PipeSubEntityType.Curved Then
                    If Not pipe3DPolyFrm.CommandSettings.ShouldOutput3DPolyline Then
                        Dim prevPipePtIdx = ptList.Count - 1
                        FillPipeStartInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                        Dim thisPipePtIdx = Math.Min(prevPipePtIdx + 1, ptList.Count - 1)
                        Dim bulge = PressuePipeFeatureLines.GetArcBulge(ptList.Item(prevPipePtIdx).Location, pipeToUse.GetPointAtParam((pipeToUse.StartParam + pipeToUse.EndParam) / 2), ptList.Item(thisPipePtIdx).Location)
                        ptList.Item(prevPipePtIdx).Bulge = bulge    'Set bulge in prev point equal to the bulge
                    Else
                        'Add points along the curve for the 3d polyline
                        FillPipeCurveInformation(True, pipeToUse, pipe3DPolyFrm.CommandSettings, ptList)
                        FillPipeStartInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                    End If
                Else
                    'Straight pipe, add the start condition
                    FillPipeStartInformation(True, pipeToUse, p, ptList, pipe3DPolyFrm.CommandSettings)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds up to three points at the pipe's start connection (center, inside wall, outside wall),
    ''' each only if the settings enable it. Each point is shifted by ElevationFactor and tagged
    ''' with the pipe name and the start structure name, or an empty name when there is no start
    ''' structure. reverseCollectionOfPoints False adds them center first, for a pipe leaving this
    ''' end; True adds the outside wall first, for a pipe arriving at it. A point whose Z comes back
    ''' as Double.MinValue is skipped.
    ''' </summary>
    Private Shared Sub FillPipeStartInformation(reverseCollectionOfPoints As Boolean, ByRef pipeToUseNET As Pipe, ByRef pipeToUseCOM As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef ptList As List(Of PipePointData), ByRef commandSettings As Pipe3DPolySettings)
        ' Passed to each GetStructurePt call and stored with the point that call returns.
        Dim movePoint As Boolean = False
        Dim structureName As String = If(pipeToUseNET.StartStructureId.IsNull, "", pipeToUseCOM.StartStructure.Name)
        If reverseCollectionOfPoints = False Then
            If commandSettings.ShouldAddAtCenter Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.Center, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.InsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.OutsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
        Else
            'Reversing stack, so do it in the opposite direction from points in code above
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.OutsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.InsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtCenter Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.Center, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as FillPipeStartInformation, for the end connection and the end structure name.
    ''' </summary>
    Private Shared Sub FillPipeEndInformation(reverseCollectionOfPoints As Boolean, ByRef pipeToUseNET As Pipe, ByRef pipeToUseCOM As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef ptList As List(Of PipePointData), ByRef commandSettings As Pipe3DPolySettings)
        Dim movePoint As Boolean = False
        Dim structureName As String = If(pipeToUseNET.EndStructureId.IsNull, "", pipeToUseCOM.EndStructure.Name)
        If reverseCollectionOfPoints = False Then
            If commandSettings.ShouldAddAtCenter Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.Center, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.InsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.OutsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
        Else
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.OutsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.InsideWall, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
            If commandSettings.ShouldAddAtCenter Then
                Dim locPoint As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.Center, movePoint)
                If locPoint.Z <> Double.MinValue Then   'Ensure that pipe has structures at start and end before we add pipe "points"
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(locPoint.X, locPoint.Y, locPoint.Z + commandSettings.ElevationFactor), 0, movePoint, structureName))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Samples interior points of a curved pipe every CurvePipeDistance of length, converted to
    ''' parameter steps. The first sample is one step past startParam and sampling stops before
    ''' endParam, so the pipe's end points are not repeated. Example: parameters 0 to 100,
    ''' Length3DCenterToCenter 50 and CurvePipeDistance 10 give 2 parameter units per unit of
    ''' length, a step of 20 and samples at 20, 40, 60 and 80.
    ''' </summary>
    Private Shared Sub FillPipeCurveInformation(reversePoints As Boolean, ByRef pipeToUseNET As Pipe, cmdSettings As Pipe3DPolySettings, ByRef ptList As List(Of PipePointData))
        Dim startParam As Double = pipeToUseNET.StartParam
        Dim endParam As Double = pipeToUseNET.EndParam
        Dim pipeId As ObjectId = pipeToUseNET.ObjectId

        'Get start/end param
        Dim shouldMove As Boolean = False
        Dim structPt As Point3d
        Dim distance As Double = 0
        Dim lengthPerUnitParam As Double
        ' With wall points in use, sampling is limited to the stretch between the pipe points
        ' closest to each end's outside-wall structure point; the outside wall is used for both
        ' wall options. Where no structure point comes back, the full parameter range is kept.
        If cmdSettings.ShouldAddAtInsideWall Or cmdSettings.ShouldAddAtOutsideWall Then
            structPt = pipeToUseNET.GetStructurePt(ConnectorPositionType.Start, PipeEndLocation.OutsideWall, shouldMove)
            If structPt.Z <> Double.MinValue Then
                Dim prcis As Point3d = pipeToUseNET.GetClosestPointTo(structPt)
                startParam = pipeToUseNET.GetParamAtPoint(prcis)
            End If
            structPt = pipeToUseNET.GetStructurePt(ConnectorPositionType.End, PipeEndLocation.OutsideWall, shouldMove)
            If structPt.Z <> Double.MinValue Then
                Dim prcis As Point3d = pipeToUseNET.GetClosestPointTo(structPt)
                endParam = pipeToUseNET.GetParamAtPoint(prcis)
            End If
        End If

        ' Uses the pipe's full parameter range and length, not the trimmed range, so the step size
        ' is the same whichever range is sampled.
        lengthPerUnitParam = (pipeToUseNET.EndParam - pipeToUseNET.StartParam) / pipeToUseNET.Length3DCenterToCenter
        Dim ptsAtDist As New List(Of Point3d)
        'Add first start param distance
        distance = startParam + (cmdSettings.CurvePipeDistance * lengthPerUnitParam)
        While distance < endParam
            ptsAtDist.Add(pipeToUseNET.GetPointAtParam(distance))
            distance += (cmdSettings.CurvePipeDistance * lengthPerUnitParam)
        End While
        If reversePoints Then
            ptsAtDist.Reverse()
        End If
        For Each pipePt In ptsAtDist
            ' Samples get bulge 0, the flag False and an empty structure name; they carry the
            ' pipe's name so they group with it.
            ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pipePt.X, pipePt.Y, pipePt.Z + cmdSettings.ElevationFactor), 0, False, ""))
        Next
    End Sub
    ''' <summary>
    ''' Computes the vertical offset from the pipe centerline for the chosen elevation and stores it
    ''' in commandSettings.ElevationFactor, the state the Fill methods read. Example: InnerHeight
    ''' 0.6 and WallThickness 0.05 give Top 0.35, Crown 0.3, Center 0, Invert -0.3 and Bottom -0.35.
    ''' Any other PipeElevationLocation value gives 0.
    ''' </summary>
    Private Shared Sub GetElevationDifferenceFactor(ByRef pipeToUse As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef commandSettings As Pipe3DPolySettings)
        Dim factor As Double = 0
        Select Case commandSettings.PipeElevationLocation
            Case Pipe3DPolySettings.PipeLocation.Top
                factor = pipeToUse.InnerHeight / 2 + pipeToUse.WallThickness
            Case Pipe3DPolySettings.PipeLocation.Crown
                factor = pipeToUse.InnerHeight / 2
            Case Pipe3DPolySettings.PipeLocation.Center
                factor = 0
            Case Pipe3DPolySettings.PipeLocation.Invert
                factor = -1 * (pipeToUse.InnerHeight / 2)
            Case Pipe3DPolySettings.PipeLocation.Bottom
                factor = -1 * (pipeToUse.InnerHeight / 2 + pipeToUse.WallThickness)
        End Select
        commandSettings.ElevationFactor = factor
    End Sub
End Class
