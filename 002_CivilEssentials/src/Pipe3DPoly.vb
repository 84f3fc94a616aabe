Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Public Class Pipe3DPoly
    ' STEP 1: Level 1 command method. Is what is referenced from the ribbon or command line.
    ' -------------------------------------------------------------------------------------
    Public Shared Function RunCommand() As String
        Dim resultMessages As New List(Of String)
        Try
            ' get the active database and start a transaction. We need to establish a transaction to make updates.
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' The transaction is opened before the dialog and committed only after every run is
            ' handled. An exception skips Commit, so disposing the transaction discards the
            ' feature lines made in it.
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim mainForm As New frmPipe3DPoly() ' creating instance of the form
                ' Only OK proceeds. Cancel records a message and commits nothing.
                If Application.ShowModalDialog(mainForm) = DialogResult.OK Then
                    ' proceed with method.
                    Dim pipeRunsProcessed As New List(Of String)
                    For Each pipeRun As PipeRun In mainForm.PipeRunsFound
                        ' Runs already absorbed by a merge are in this list, so they are not drawn
                        ' twice. A run whose name matches an earlier run is also skipped.
                        If pipeRunsProcessed.Contains(pipeRun.PipeRunName) Then
                            ' do nothing. Pipe run has already been processed.
                        Else
                            Dim pointList As New List(Of PipePointData)
                            ' Points come back ordered from the higher end of each pipe to the
                            ' lower, one pipe after another.
                            ProcessPipeRun(mainForm, pipeRun, pointList)
                            pipeRunsProcessed.Add(pipeRun.PipeRunName) ' add pipe run to collection of run names.

                            ' we need to check for pipe runs which have been processed and connect to the current one that we want to add.
                            If mainForm.CommandSettings.ShouldMergePipeRuns Then
                                ' Find next pipe run at END of the point list.
                                FindNextPipeRunUpstream(mainForm, pipeRunsProcessed, pipeRun, pointList, False)
                                ' The upstream search above appends at the tail a run ending at
                                ' the same low-end structure as this run. This search puts at the
                                ' head a run starting at the same high-end structure. Each search
                                ' merges at most one run, then chains to the opposite search with
                                ' the merged run as reference. The line keeps extending until no
                                ' unprocessed run touches it.
                                FindNextPipeRunDownstream(mainForm, pipeRunsProcessed, pipeRun, pointList, True)
                            End If

                            ' A line needs at least two vertices. A run falls short when nearly
                            ' every position comes back as a no-point result.
                            If pointList.Count > 1 Then
                                If mainForm.CommandSettings.ShouldOutput3DPolyline Then
                                    Process3DPolylines(mainForm, pointList)
                                Else
                                    ' Continuous gives one feature line for the whole point list;
                                    ' otherwise one per pipe name, with joining across null
                                    ' structures when that setting is on.
                                    If mainForm.CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.Continuous Then
                                        CreateFeatureLine(resultMessages, db, tr, pipeRun, pointList)
                                    Else
                                        ' We are creating segmented feature lines by pipe name
                                        ' Group pipes together by common name.
                                        Dim dictPipeGroups As Dictionary(Of String, List(Of PipePointData)) = GetPipeGroupsFromPointList(pointList)
                                        ' dictPipeGroups has now seperated your points into different collections.

                                        If mainForm.CommandSettings.ShouldIgnoreNullStructures Then
                                            ' Groups are visited in the order they were added to
                                            ' the dictionary, which is the order pipe names first
                                            ' appear in pointList.
                                            For x = 0 To dictPipeGroups.Count - 1
                                                ' The last group is drawn as it stands since nothing
                                                ' follows it. VB Or evaluates both sides. GroupBy
                                                ' never yields an empty group, so Last cannot throw.
                                                Dim pipeGroup As List(Of PipePointData) = dictPipeGroups.ElementAt(x).Value
                                                ' important note: if this is the last pipe in the collection, you can savely not bother this and move on. You're at the end.
                                                If pipeGroup.Last.IsNullStructure = False Or x = dictPipeGroups.Count - 1 Then
                                                    CreateFeatureLine(resultMessages, db, tr, pipeRun, dictPipeGroups.ElementAt(x).Value)
                                                Else
                                                    Dim gatheredPoints As New List(Of PipePointData)
                                                    gatheredPoints.AddRange(pipeGroup)
                                                    ' pipe run does not seem to end at this point. Let's see if it continues.
                                                    Dim counter As Integer = x
                                                    ' Following groups are pulled in only while they
                                                    ' start at a null structure with the same name as
                                                    ' this group's end. x is then set to the last group
                                                    ' gathered. VB honours changes to a For variable, so
                                                    ' Next resumes after that group. For example, with x
                                                    ' = 1 and groups 2 and 3 gathered, counter is 3 and
                                                    ' the loop continues at 4.
                                                    For y = x + 1 To dictPipeGroups.Count - 1
                                                        Dim currentPipeGroup As List(Of PipePointData) = dictPipeGroups.ElementAt(y).Value
                                                        If currentPipeGroup.First.IsNullStructure = True Then
                                                            If currentPipeGroup.First.StructureName = pipeGroup.Last.StructureName Then ' Ok, we've confirmed that this null structure's name
                                                                gatheredPoints.AddRange(currentPipeGroup)
                                                                counter += 1
                                                            Else
                                                                ' potential pickle: this could be a case where another pipe is in between. May be a rare circumstance.
                                                                Exit For
                                                            End If
                                                        Else
                                                            Exit For ' pipe run must end here, move on.
                                                        End If
                                                    Next
                                                    ' update the For Loop to continue
                                                    x = counter


                                                    CreateFeatureLine(resultMessages, db, tr, pipeRun, gatheredPoints)

                                                End If
                                            Next
                                        Else
                                            For y = 0 To dictPipeGroups.Count - 1
                                                CreateFeatureLine(resultMessages, db, tr, pipeRun, dictPipeGroups.ElementAt(y).Value)
                                            Next
                                        End If
                                    End If
                                End If
                            Else
                                resultMessages.Add("Unable to create pipe 3d poly, not enough vertices, check to see if pipes in run have structures. Pipe run: " & pipeRun.PipeRunName)
                            End If
                        End If
                    Next

                    tr.Commit()

                Else
                    resultMessages.Add("User Canceled the form")
                End If

            End Using
        Catch ex As Exception
            resultMessages.Add("Error creating 3Dpolylines: " & ex.Message)
        End Try
        ' return the final string for the message.
        Return String.Join(Environment.NewLine, resultMessages)

    End Function

    ''' <summary>
    ''' GroupBy keeps each name's points in list order and makes the keys unique, so ToDictionary
    ''' cannot fail on duplicates. Points of one pipe name that are not adjacent still end up in one
    ''' group.
    ''' </summary>
    Private Shared Function GetPipeGroupsFromPointList(ptList As List(Of PipePointData)) As Dictionary(Of String, List(Of PipePointData))
        Return ptList.GroupBy(Function(p) p.PipeName, Function(PipeName, Points) New With {.PipeName = PipeName, .PoinDataList = Points}).
            Select(Function(x) New With {.Key = x.PipeName, .value = x.PoinDataList}).
            ToDictionary(Function(p) p.Key, Function(p) p.value.ToList)

    End Function

    ''' <summary>
    ''' Same grouping and null-structure joining as the feature-line path in RunCommand, drawing 3D
    ''' polylines instead.
    ''' </summary>
    Private Shared Sub Process3DPolylines(pipe3DPolyFrm As frmPipe3DPoly, ptList As List(Of PipePointData))
        '' We are drawing 3dpolylines
        If pipe3DPolyFrm.CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.Continuous Then
            CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(ptList))
        Else
            ' Group pipes together by common name.
            Dim dictPipeGroups As Dictionary(Of String, List(Of PipePointData)) = GetPipeGroupsFromPointList(ptList)
            ' dictPipeGroups has now seperated your points into different collections.

            If pipe3DPolyFrm.CommandSettings.ShouldIgnoreNullStructures Then
                For x = 0 To dictPipeGroups.Count - 1
                    Dim pipeGroup As List(Of PipePointData) = dictPipeGroups.ElementAt(x).Value
                    ' important note: if this is the last pipe in the collection, you can savely not bother this and move on. You're at the end.
                    If pipeGroup.Last.IsNullStructure = False Or x = dictPipeGroups.Count - 1 Then
                        CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(dictPipeGroups.ElementAt(x).Value))
                    Else
                        Dim gatheredPoints As New List(Of PipePointData)
                        gatheredPoints.AddRange(pipeGroup)
                        ' pipe run does not seem to end at this point. Let's see if it continues.
                        Dim counter As Integer = x
                        ' Same joining as in RunCommand: x jumps to the last group gathered, so
                        ' Next resumes after it and those groups are not drawn twice.
                        For y = x + 1 To dictPipeGroups.Count - 1
                            Dim currentPipeGroup As List(Of PipePointData) = dictPipeGroups.ElementAt(y).Value
                            If currentPipeGroup.First.IsNullStructure = True Then
                                If currentPipeGroup.First.StructureName = pipeGroup.Last.StructureName Then ' Ok, we've confirmed that this null structure's name
                                    gatheredPoints.AddRange(currentPipeGroup)
                                    counter += 1
                                Else
                                    ' potential pickle: this could be a case where another pipe is in between. May be a rare circumstance.
                                    Exit For
                                End If
                            Else
                                Exit For ' pipe run must end here, move on.
                            End If
                        Next
                        ' update the For Loop to continue
                        x = counter
                        CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(gatheredPoints))
                    End If
                Next
            Else
                For y = 0 To dictPipeGroups.Count - 1
                    CEUtil.Draw_Polyline(PipePointData.Get3dPointColl(dictPipeGroups.ElementAt(y).Value))
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' FeatureLine.Create takes the ObjectId of an entity in the drawing. A lightweight polyline is
    ''' therefore built, appended to model space and registered with the transaction before the
    ''' call, then erased so only the feature line remains. The GUID suffix keeps names distinct
    ''' when one run yields several feature lines.
    ''' </summary>
    Private Shared Sub CreateFeatureLine(resultMessages As List(Of String), db As Database, tr As Transaction, run As PipeRun, ptList As List(Of PipePointData))
        ' create polyline.
        Using _3dpolyline As New Polyline
            For Each pt In ptList
                ' ToPoint2d drops Z; elevations are applied to the feature line after it is
                ' created. The bulge on a point shapes the segment that leaves it.
                _3dpolyline.AddVertexAt(_3dpolyline.NumberOfVertices, pt.Location.ToPoint2d, pt.Bulge, 0.0, 0.0)
            Next
            ' open up modelspace, add polyline, commit.
            Dim bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            btr.AppendEntity(_3dpolyline)
            tr.AddNewlyCreatedDBObject(_3dpolyline, True)


            ' You should probably get the id back from the create methold.
            Dim result As ObjectId = FeatureLine.Create(run.PipeRunName & "_" & Guid.NewGuid.ToString, _3dpolyline.ObjectId)
            _3dpolyline.Erase()
            Dim fl As Object = TryCast(result.GetObject(OpenMode.ForWrite), FeatureLine)
            Try
                'assign points to feature line.
                For i = 0 To ptList.Count - 1
                    ' Vertex i of the feature line is taken to match ptList(i). If Create produced
                    ' a different vertex count, SetPointElevation throws and only a message is
                    ' recorded, so the remaining vertices keep no elevation.
                    fl.SetPointElevation(i, ptList(i).Location.Z)
                Next
            Catch ex As Exception
                resultMessages.Add("Unable to assign invert elevations to feature line. Check for non-cyndrical structures which are not supported. Pipe run: " & run.PipeRunName)
            End Try


        End Using
    End Sub

    ''' <summary>
    ''' Looks for an unprocessed run whose last pipe ends at the same low-end structure as run's
    ''' last pipe. Its points, which run high to low, are added reversed, so the line continues from
    ''' the shared structure back up that run. Returns True once one run is merged.
    ''' </summary>
    Private Shared Function FindNextPipeRunUpstream(pipe3DPolyFrm As frmPipe3DPoly, ByRef pipeRunNamesProcessed As List(Of String), run As PipeRun, ByRef ptList As List(Of PipePointData), insertAtFront As Boolean) As Boolean
        For Each pipeRun As PipeRun In pipe3DPolyFrm.PipeRunsFound
            If pipeRunNamesProcessed.Contains(pipeRun.PipeRunName) = False And pipeRun.GetLastPipe.StructureNameLowEnd = run.GetLastPipe.StructureNameLowEnd Then
                ' merge these runs together.
                Dim mergeRunPointList As New List(Of PipePointData)
                ProcessPipeRun(pipe3DPolyFrm, pipeRun, mergeRunPointList)
                ' Add the name of the pipe run to the collection of processed pipe run names
                pipeRunNamesProcessed.Add(pipeRun.PipeRunName)
                ' merge the 2 point collections.
                If insertAtFront Then
                    AddPointsAtFrontInReverse(ptList, mergeRunPointList)
                Else
                    AddPointsAtEndInReverse(ptList, mergeRunPointList)
                End If
                ' carousel. Looking for other pipe runs to merge into the feature line.
                FindNextPipeRunDownstream(pipe3DPolyFrm, pipeRunNamesProcessed, pipeRun, ptList, insertAtFront)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Appends ptListMergeRun last to first: [p] plus [a,b,c] gives [p,c,b,a].
    ''' </summary>
    Private Shared Sub AddPointsAtEndInReverse(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For i = 0 To ptListMergeRun.Count - 1
            ' get the index.
            Dim index As Integer = ptListMergeRun.Count - 1 - i
            ' Add an item to the list (at end of collection.)
            ptList.Add(ptListMergeRun.Item(index))
        Next
    End Sub
    Private Shared Sub AddPointsAtEndInOrder(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For Each item As PipePointData In ptListMergeRun
            ptList.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Inserting each item at index 0 reverses the block: [a,b,c] ahead of [p] gives [c,b,a,p].
    ''' </summary>
    Private Shared Sub AddPointsAtFrontInOrder(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For Each item As PipePointData In ptListMergeRun
            ptList.Insert(0, item)
        Next
    End Sub
    ''' <summary>
    ''' Walking backwards while inserting at index 0 keeps the block in its original order: [a,b,c]
    ''' ahead of [p] gives [a,b,c,p].
    ''' </summary>
    Private Shared Sub AddPointsAtFrontInReverse(ptList As List(Of PipePointData), ptListMergeRun As List(Of PipePointData))
        For i = 0 To ptListMergeRun.Count - 1
            ' get the index.
            Dim index As Integer = ptListMergeRun.Count - 1 - i
            ' Add an item to the list.
            ptList.Insert(0, ptListMergeRun.Item(index))
        Next
    End Sub

    ''' <summary>
    ''' Looks for an unprocessed run whose first pipe starts at the same high-end structure as run's
    ''' first pipe. With insertAtFront its points are placed reversed ahead of the list, so the line
    ''' climbs that run to the shared structure and then descends run. Without it they are appended
    ''' in order.
    ''' </summary>
    Private Shared Function FindNextPipeRunDownstream(pipe3DPolyFrm As frmPipe3DPoly, ByRef pipeRunNamesProcessed As List(Of String), run As PipeRun, ByRef ptList As List(Of PipePointData), insertAtFront As Boolean) As Boolean
        For Each pipeRun As PipeRun In pipe3DPolyFrm.PipeRunsFound
            If pipeRunNamesProcessed.Contains(pipeRun.PipeRunName) = False And pipeRun.PipeRunPipeList(0).StructureNameHighEnd = run.PipeRunPipeList(0).StructureNameHighEnd Then
                ' merge these runs together.
                Dim mergeRunPointList As New List(Of PipePointData)
                ProcessPipeRun(pipe3DPolyFrm, pipeRun, mergeRunPointList)
                ' Add the name of the pipe run to the collection of processed pipe run names
                pipeRunNamesProcessed.Add(pipeRun.PipeRunName)
                ' merge the 2 point collections.

                ' This is going to vary based on if we are appending this collection to the front or end.
                If insertAtFront Then
                    AddPointsAtFrontInOrder(ptList, mergeRunPointList)
                Else
                    AddPointsAtEndInOrder(ptList, mergeRunPointList)
                End If
                ' carousel. Looking for other pipe runs to merge into the feature line.
                FindNextPipeRunUpstream(pipe3DPolyFrm, pipeRunNamesProcessed, pipeRun, ptList, insertAtFront)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Every pipe is written from its higher end to its lower, judged by comparing StartPoint and
    ''' EndPoint Z. Equal Z is treated as flowing from end to start.
    ''' </summary>
    Private Shared Sub ProcessPipeRun(pipe3DPolyFrm As frmPipe3DPoly, run As PipeRun, ByRef ptList As List(Of PipePointData))
        For Each pipeToUseCOM As Autodesk.AECC.Interop.Pipe.AeccPipe In run.AeccPipeList
            ' ElevationFactor lives on the shared settings and is overwritten for every pipe, so
            ' it must be set before this pipe's points are filled.
            GetElevationDifferenceFactor(pipeToUseCOM, pipe3DPolyFrm.CommandSettings)
            Dim obId As ObjectId = DBObject.FromAcadObject(pipeToUseCOM)
            Dim pipeToUseNET As Pipe = TryCast(obId.GetObject(OpenMode.ForRead), Pipe)
            ' pipe flow can either go from st->end, or end->st. We need to write this differently based on the flow direction.
            If pipeToUseCOM.StartPoint.Z > pipeToUseCOM.EndPoint.Z Then

                FillPipeStartInformation(False, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                If pipeToUseNET.SubEntityType = PartSubEntityType.Curve Then
                    If pipe3DPolyFrm.CommandSettings.ShouldOutput3DPolyline Then
                        FillPipeCurveInformation(False, pipeToUseNET, pipe3DPolyFrm.CommandSettings, ptList)
                        FillPipeEndInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                    Else
                        Dim prevPipePtIdx = ptList.Count - 1
                        FillPipeEndInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                        SetArcBulge(ptList, prevPipePtIdx, pipeToUseNET)
                    End If
                Else
                    FillPipeEndInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                End If
            Else
                FillPipeEndInformation(False, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                If pipeToUseNET.SubEntityType = PartSubEntityType.Curve Then
                    If pipe3DPolyFrm.CommandSettings.ShouldOutput3DPolyline Then
                        FillPipeCurveInformation(True, pipeToUseNET, pipe3DPolyFrm.CommandSettings, ptList)
                        FillPipeStartInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                    Else
                        Dim prevPipePtIdx = ptList.Count - 1
                        FillPipeStartInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                        SetArcBulge(ptList, prevPipePtIdx, pipeToUseNET)
                    End If
                Else
                    FillPipeStartInformation(True, pipeToUseNET, pipeToUseCOM, ptList, pipe3DPolyFrm.CommandSettings)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A feature line keeps a curved pipe as its end points with a bulge. The bulge sits on the
    ''' last point before the pipe's own points (prevPipePtIdx), the vertex that starts the arc
    ''' segment to the pipe's first point. 3D polylines hold no bulges, so for them the curve is
    ''' sampled instead.
    ''' </summary>
    Private Shared Sub SetArcBulge(ptList As List(Of PipePointData), prevPipePtIdx As Integer, pipe As Pipe)
        Dim thisPipePtIdx = Math.Min(prevPipePtIdx + 1, ptList.Count - 1)
        Dim bulge As Object = PressuePipeFeatureLines.GetArcBulge(ptList(prevPipePtIdx).Location, pipe.GetPointAtParam((pipe.StartParam + pipe.EndParam) / 2), ptList(thisPipePtIdx).Location)
        ptList(prevPipePtIdx).Bulge = CDbl(bulge)
    End Sub

    ''' <summary>
    ''' Start points are written Center, Inside, Outside, and FillPipeEndInformation writes its
    ''' points in the mirrored order. reverseCollectionOfPoints picks the order that matches the
    ''' direction of travel along the pipe.
    ''' </summary>
    Private Shared Sub FillPipeStartInformation(reverseCollectionOfPoints As Boolean, ByRef pipeToUseNET As Pipe, ByRef pipeToUseCOM As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef ptList As List(Of PipePointData), ByRef commandSettings As Pipe3DPolySettings)
        Dim structureLocationBool As Boolean = False
        Dim stName As String = If(pipeToUseNET.StartStructureId.IsNull, "", pipeToUseCOM.StartStructure.Name)
        'read in all pipe data to points collection.
        If reverseCollectionOfPoints = False Then
            If commandSettings.ShouldAddAtCenter Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Center, structureLocationBool)
                ' A Z of Double.MinValue is the no-point result here, and that position is skipped
                ' rather than added.
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Inside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Outside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
        Else
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Outside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Inside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtCenter Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Center, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
        End If
    End Sub

    Private Shared Sub FillPipeEndInformation(reverseCollectionOfPoints As Boolean, ByRef pipeToUseNET As Pipe, ByRef pipeToUseCOM As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef ptList As List(Of PipePointData), ByRef commandSettings As Pipe3DPolySettings)
        Dim structureLocationBool As Boolean = False
        Dim stName As String = If(pipeToUseNET.EndStructureId.IsNull, "", pipeToUseCOM.EndStructure.Name)
        If reverseCollectionOfPoints = False Then
            If commandSettings.ShouldAddAtCenter Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Center, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Inside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Outside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
        Else
            If commandSettings.ShouldAddAtOutsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Outside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtInsideWall Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Inside, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
            If commandSettings.ShouldAddAtCenter Then
                Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Center, structureLocationBool)
                If pt.Z <> Double.MinValue Then
                    ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(pt.X, pt.Y, pt.Z + commandSettings.ElevationFactor), 0.0, structureLocationBool, stName))
                End If
            End If
        End If
    End Sub

    Private Shared Sub FillPipeCurveInformation(reversePoints As Boolean, ByRef pipeToUseNET As Pipe, cmdSettings As Pipe3DPolySettings, ByRef ptList As List(Of PipePointData))
        Dim startParam As Double = pipeToUseNET.StartParam
        Dim endParam As Double = pipeToUseNET.EndParam
        Dim startPartid As ObjectId = pipeToUseNET.ObjectId
        Dim isNull As Boolean = False

        Dim distanceFromStartOfPipe As Double = 0.0
        ' With wall output on, sampling starts and stops at the pipe parameters closest to the
        ' outside-wall points rather than at the pipe's own ends.
        If cmdSettings.ShouldAddAtInsideWall Or cmdSettings.ShouldAddAtOutsideWall Then
            ' peform check here to redefine st/end param
            Dim pt As Point3d = pipeToUseNET.GetStructurePt(ConnectorPositionType.StartConnectorPosition, PipeEndLocation.Outside, isNull)
            If pt.Z <> Double.MinValue Then
                Dim closestPointToWall As Point3d = pipeToUseNET.GetClosestPointTo(pt)
                startParam = pipeToUseNET.GetParamAtPoint(closestPointToWall)
            End If
            pt = pipeToUseNET.GetStructurePt(ConnectorPositionType.EndConnectorPosition, PipeEndLocation.Outside, isNull)
            If pt.Z <> Double.MinValue Then
                Dim closestPointToWall As Point3d = pipeToUseNET.GetClosestPointTo(pt)
                endParam = pipeToUseNET.GetParamAtPoint(closestPointToWall)
            End If
        End If
        ' Converts 3D length to parameter. For example, params 0 to 1 over 50 units with
        ' CurvePipeDistance 5 give a step of 0.1 and samples at 0.1 through 0.9; the end parameter
        ' itself is never sampled. CurvePipeDistance must be above zero: at zero the step is zero
        ' and the loop never ends.
        Dim distanceFormula As Double = (pipeToUseNET.EndParam - pipeToUseNET.StartParam) / pipeToUseNET.Length3DCenterToCenter
        Dim pointCollOnCurve As New List(Of Point3d)
        ' loop until = or greater than end param.
        distanceFromStartOfPipe = startParam + cmdSettings.CurvePipeDistance * distanceFormula
        While distanceFromStartOfPipe < endParam
            pointCollOnCurve.Add(pipeToUseNET.GetPointAtParam(distanceFromStartOfPipe))
            distanceFromStartOfPipe = distanceFromStartOfPipe + cmdSettings.CurvePipeDistance * distanceFormula
        End While
        ' reversal for runs that come at the end.
        If reversePoints = True Then
            ' Reversed when the pipe is written end to start, so samples follow the same direction
            ' as the points around them.
            pointCollOnCurve.Reverse()
        End If
        For Each point As Point3d In pointCollOnCurve
            ptList.Add(New PipePointData(pipeToUseNET.Name, New Point3d(point.X, point.Y, point.Z + cmdSettings.ElevationFactor), 0.0, False, ""))
        Next
    End Sub

    ''' <summary>
    ''' Offset added to every point's Z. For example, InnerHeight 0.6 and WallThickness 0.05 give
    ''' Top +0.35, Crown +0.30, Invert -0.30 and Bottom -0.35. Any other setting leaves 0.
    ''' </summary>
    Private Shared Sub GetElevationDifferenceFactor(ByRef pipeToUse As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef commandSettings As Pipe3DPolySettings)
        Dim elevationOffsetFactor As Double = 0.0 ' we want to add (or sub) this to the elevation.
        Select Case commandSettings.PipeElevationLocation
            Case Pipe3DPolySettings.PipeLocation.Top
                elevationOffsetFactor = (pipeToUse.InnerHeight / 2.0) + pipeToUse.WallThickness
            Case Pipe3DPolySettings.PipeLocation.Crown
                elevationOffsetFactor = pipeToUse.InnerHeight / 2.0
            Case Pipe3DPolySettings.PipeLocation.Center
                elevationOffsetFactor = 0.0
            Case Pipe3DPolySettings.PipeLocation.Invert
                elevationOffsetFactor = -1.0 * (pipeToUse.InnerHeight / 2.0)
            Case Pipe3DPolySettings.PipeLocation.Bottom
                elevationOffsetFactor = -1.0 * ((pipeToUse.InnerHeight / 2.0) + pipeToUse.WallThickness)
        End Select
        commandSettings.ElevationFactor = elevationOffsetFactor
    End Sub


End Class
