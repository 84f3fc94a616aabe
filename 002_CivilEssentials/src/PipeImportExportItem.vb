' Groups one or more connected Civil 3D pipes into a single run that can be read and edited as if
' it were one pipe. The constructor and AddPipe validate the group through HasSameProperties, so
' all pipes share alignment, inner size and wall thickness. Run-wide values such as slope,
' elevations, HGL and EGL are spread over the member pipes by walking from a start or end pipe.
' The start and end pipes are located by matching structure ids and are cached in two index fields
' until the membership changes. Writes through the .NET API open each pipe for write inside one
' transaction and commit once at the end, while other members go through the COM pipe object
' directly.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices


''' <summary>
''' Member pipes are reached through pipeAeccObj (COM) or converted to an ObjectId when the .NET
''' Pipe API is needed; most single-value getters read only the first list entry, while edits loop
''' over every member.
''' </summary>
Public Class PipeImportExportItem
    ''' <summary>
    ''' Holds the same list instance the caller passed to the constructor, with no copy, so AddPipe
    ''' and GetConnectedPipes also change the caller's list.
    ''' </summary>
    Public Property ExportPipeGroup As List(Of PipeRunPipe)
    Public Property PipeIsLoaded As Boolean = False
    ''' <summary>
    ''' Validation runs at construction, so a list with mixed sizes or alignments throws here, and
    ''' an empty list throws on the index 0 read inside HasSameProperties.
    ''' </summary>
    Public Sub New(ByRef Pipes As List(Of PipeRunPipe))

        ExportPipeGroup = Pipes
        HasSameProperties()
    End Sub

    ''' <summary>
    ''' Compares every pipe against the first one and throws with a descriptive message on the first
    ''' mismatch; it returns True only when nothing threw, so callers rely on the exception and not
    ''' the return value.
    ''' </summary>
    Public Function HasSameProperties() As Boolean

        Dim AlignmentName = ExportPipeGroup(0).pipeAeccObj.GetAlignmentName
        Dim diameter = ExportPipeGroup(0).pipeAeccObj.InnerDiameterOrWidth
        Dim Height = ExportPipeGroup(0).pipeAeccObj.InnerHeight
        Dim WallThickness = ExportPipeGroup(0).pipeAeccObj.WallThickness
        ' Tracks whether an earlier pipe already carried area XData, so at most one pipe in the
        ' group may have it; a second one throws "Has Duplicate Area XData".
        Dim PipeHasXDataArea As Boolean = False

        For Each p In ExportPipeGroup
            If p.pipeAeccObj.GetAlignmentName() <> AlignmentName Then Throw New Exception("Alignment Name Different")
            If p.pipeAeccObj.InnerDiameterOrWidth <> diameter Then Throw New Exception("Diameter Different")
            If p.pipeAeccObj.InnerHeight <> Height Then Throw New Exception("Height Different")
            If p.pipeAeccObj.WallThickness <> WallThickness Then Throw New Exception("Wall Thickness Different")
            Dim pHasArea = p.pipeAeccObj.HasAreaXData()
            If PipeHasXDataArea And pHasArea Then Throw New Exception("Has Duplicate Area XData")
            If pHasArea Then PipeHasXDataArea = True
        Next
        Return True
    End Function

    ''' <summary>
    ''' Duplicates, judged by list Contains, are ignored, and the cached start and end indices are
    ''' left untouched in that case.
    ''' </summary>
    Public Sub AddPipe(ByRef pipe As PipeRunPipe)
        If ExportPipeGroup.Contains(pipe) = False Then
            ExportPipeGroup.Add(pipe)
            ' The pipe is added before validation because HasSameProperties reads the list itself;
            ' on failure it is removed again and the exception rethrown, so the group never keeps
            ' an incompatible pipe.
            Try
                HasSameProperties()
            Catch
                ExportPipeGroup.Remove(pipe)
                Throw
            End Try

            ' Setting both cached indices back to -1 makes the next StartPipeIndex or EndPipeIndex
            ' read search the new membership again.
            _StartPipeIndex = -1
            _EndPipeIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Applies the given family and size to each pipe through the .NET API; ObjectId.GetObject
    ''' needs an active top transaction from the caller.
    ''' </summary>
    Public Sub SwapPartFamilyAndSize(ByRef prtFamId As ObjectId, ByRef partSizeObjId As ObjectId)
        For Each p In ExportPipeGroup
            Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(p.pipeAeccObj)

            Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = (objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite))
            Dim partSize = TryCast(partSizeObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
            ' The style id is saved before the swap and written back after it, so each pipe ends
            ' with the style it had beforehand, whatever the swap assigns.
            Dim pipeStyleObjId = AeccPipe.StyleId

            AeccPipe.SwapPartFamilyAndSize(prtFamId, partSizeObjId)
            AeccPipe.RuleSetStyleId = partSize.RulesStyleId

            AeccPipe.StyleId = pipeStyleObjId

        Next
    End Sub

    ''' <summary>
    ''' Linear pipes get a size looked up in their own part family; other part types are resized
    ''' through the COM call alone.
    ''' </summary>
    Public Sub ResizeByInnerDiaOrWidth(ByVal csPartFamilyGuid As String, ByVal dInnerDiaOrWidth As Double, ByVal bUseClosestSize As Boolean, ByVal PipeNtwrkPartValues As PipeNetworkPartValues, ByVal SizeMultiplier As Integer)
        For Each RunPipe In ExportPipeGroup
            If RunPipe.pipeAeccObj.PartType = Autodesk.AECC.Interop.Pipe.AeccPartType.aeccLinearPart Then

                Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(RunPipe.pipeAeccObj)

                Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = (objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite))
                ' The part family is read through late-bound reflection on the COM object and then
                ' converted to an ObjectId for the size lookup.
                Dim PartFam As Object = RunPipe.pipeAeccObj.GetType().InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty, Nothing, RunPipe.pipeAeccObj, New Object() {})
                Dim PartFamId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(PartFam)
                ' The lookup is asked for the "LARGER" size matching the requested inner diameter
                ' or width.
                Dim SizeId As Autodesk.AutoCAD.DatabaseServices.ObjectId = PipeNtwrkPartValues.GetPartSizeIdByInnerDiameter(PartFamId, dInnerDiaOrWidth, "LARGER")
                Dim partSize = TryCast(SizeId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
                Dim pipeStyleObjId = AeccPipe.StyleId

                AeccPipe.SwapPartFamilyAndSize(PartFamId, SizeId)
                ' The rule set is copied only when the part size has one; a Null rules style
                ' leaves the pipe's current rule set in place.
                If partSize.RulesStyleId <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then AeccPipe.RuleSetStyleId = partSize.RulesStyleId

                AeccPipe.StyleId = pipeStyleObjId

                ' Checks whether the family swap reached the requested size. Example with
                ' SizeMultiplier 12: an inner value of 1.5 gives 18, which matches a request of 18
                ' and skips the COM resize; 1.25 gives 15 and triggers it.
                Dim scaledDiameter = RunPipe.pipeAeccObj.InnerDiameterOrWidth * SizeMultiplier
                If Not scaledDiameter.ApproximatelyEquals(dInnerDiaOrWidth) Then
                    ' Any error from the fallback COM resize is swallowed, so the pipe keeps the
                    ' size the swap produced.
                    Try
                        Dim style = RunPipe.pipeAeccObj.Style
                        RunPipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                        RunPipe.pipeAeccObj.Style = style
                    Catch
                    End Try
                End If
            Else
                ' Non-linear parts keep their style across the COM resize by saving and restoring
                ' it.
                Dim style = RunPipe.pipeAeccObj.Style
                RunPipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                RunPipe.pipeAeccObj.Style = style
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only acts when the first pipe is rectangular; for any other swept shape the call changes
    ''' nothing.
    ''' </summary>
    Public Sub ResizeByInnerHeight(ByVal csPartFamilyGuid As String, ByVal heightValue As Double, ByVal bUseClosestSize As Boolean)
        'If the network part is box...
        If ExportPipeGroup(0).pipeAeccObj.SweptShape = Autodesk.AECC.Interop.Pipe.AeccPipeSweptShape.aeccSweptShapeRectangle Then

            Dim partFam As Autodesk.AECC.Interop.Pipe.AeccPartFamily = ExportPipeGroup(0).pipeAeccObj.PartFamily
            Dim sizeFltr As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter = Nothing
            ' Exit For leaves only the inner field loop, so the outer loop goes on through the
            ' remaining filters and the last filter with a matching height is the one kept.
            For Each filter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter In partFam.SizeFilters
                For Each partDataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField In filter.PartDataRecord
                    If partDataField.ContextString = "PipeInnerHeight" Then
                        ' The match is an exact Double comparison of the field tag against the
                        ' requested height, so a value not equal to a stored box height finds
                        ' nothing.
                        If CDbl(partDataField.Tag) = heightValue Then
                            'we found the box size based on the given interior height
                            'its stored in the variable "sizeFltr"
                            sizeFltr = filter
                            Exit For
                        End If
                    End If
                Next
            Next


            'If we cant find a box size that has that height...
            'this should never happen as it was pulled from the drop down that bases its values on the existing boxes.
            If sizeFltr Is Nothing Then Return


            ' Every pipe gets the same filter, with its style kept across the swap.
            For Each p In ExportPipeGroup
                Dim style = p.pipeAeccObj.Style
                p.pipeAeccObj.SwapPartFamilyAndSize(csPartFamilyGuid, sizeFltr)
                p.pipeAeccObj.Style = style
            Next


        End If
    End Sub

    ''' <summary>
    ''' Calls Update on every pipe's COM object in list order.
    ''' </summary>
    Public Sub Update()
        For Each p In ExportPipeGroup
            p.pipeAeccObj.Update()
        Next
    End Sub

    ''' <summary>
    ''' For a single pipe only its start Z changes; for a run the new start is set and every pipe is
    ''' regraded to one uniform slope down to the unchanged end Z.
    ''' </summary>
    Public Sub SetStartPointZ(newZvalue As Double)
        If ExportPipeGroup.Count = 1 Then
            ExportPipeGroup(0).pipeAeccObj.StartPoint.Z = newZvalue
        Else
            ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z = newZvalue

            ' The run slope is the drop from the new start Z to the current end Z over the total
            ' 2D length. Example: start set to 12, end at 8, Length2D 100 gives 0.04 per unit.
            Dim pipeVerticalSlope As Double = (ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Length2D
            Dim nextZStart = newZvalue
            Dim CurrentPipe = ExportPipeGroup(StartPipeIndex)
            ' Walks downstream from the start pipe, setting each pipe's start to the previous
            ' pipe's end and stopping when GetDownStreamPipe finds no further member.
            For i = 0 To ExportPipeGroup.Count()
                CurrentPipe.pipeAeccObj.StartPoint.Z = nextZStart

                ' Continuing the example, a 40-unit first pipe starting at 12 ends at 12 - 40 *
                ' 0.04 = 10.4, which becomes the next pipe's start.
                nextZStart = CurrentPipe.pipeAeccObj.StartPoint.Z.RoundToPipeElevation - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                CurrentPipe.pipeAeccObj.EndPoint.Z = nextZStart
                CurrentPipe = CurrentPipe.GetDownStreamPipe(ExportPipeGroup)
                If CurrentPipe Is Nothing Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SetStartPointZ from the end: the end Z is set and pipes are walked upstream, each
    ''' start being derived from its end and the run slope.
    ''' </summary>
    Public Sub SetEndPointZ(newZValue As Double)
        If ExportPipeGroup.Count = 1 Then
            ExportPipeGroup(0).pipeAeccObj.EndPoint.Z = newZValue
        Else
            ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z = newZValue

            ' Here the slope is end minus start over Length2D, and each pipe's start is end minus
            ' length times that slope. Example: end set to 6, start at 10, Length2D 100 gives
            ' -0.04, so a 25-unit last pipe starts at 6 + 1 = 7.
            Dim pipeVerticalSlope As Double = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Length2D
            Dim nextZEnd = newZValue
            Dim CurrentPipe = ExportPipeGroup(EndPipeIndex)
            For i = 0 To ExportPipeGroup.Count()
                CurrentPipe.pipeAeccObj.EndPoint.Z = nextZEnd

                nextZEnd = CurrentPipe.pipeAeccObj.EndPoint.Z - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                CurrentPipe.pipeAeccObj.StartPoint.Z = nextZEnd
                CurrentPipe = CurrentPipe.GetUpStreamPipe(ExportPipeGroup)
                If CurrentPipe Is Nothing Then
                    Exit For
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Always the first list entry's name, which need not be the run's start pipe.
    ''' </summary>
    Public ReadOnly Property FirstPipeName As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.Name
        End Get
    End Property

    ''' <summary>
    ''' A single pipe reports its COM name; a run reports its members' PipeName values joined in
    ''' list order, e.g. "P1~~P2".
    ''' </summary>
    Public Property Name As String
        Get
            If ExportPipeGroup.Count = 1 Then

                Return ExportPipeGroup(0).pipeAeccObj.Name
            Else
                Dim names As New List(Of String)
                For Each p In _ExportPipeGroup
                    names.Add(p.PipeName)
                Next
                Return String.Join("~~", names.ToArray)

            End If
        End Get
        Set(value As String)
            ' Renaming is supported only for a one-pipe group; a run throws
            ' NotImplementedException.
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.Name = value
            Else
                Throw New NotImplementedException("Not Implemented")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Lazily computed and cached in _StartPipeIndex; -1 means not yet found, and a one-pipe group
    ''' always reports 0.
    ''' </summary>
    Public Property StartPipeIndex As Integer
        Get

            If ExportPipeGroup.Count = 1 Then
                _StartPipeIndex = 0
                Return _StartPipeIndex
            ElseIf _StartPipeIndex > -1 Then
                Return _StartPipeIndex
            Else
                _StartPipeIndex = LookToStartStructureForNextPipe()
                Return _StartPipeIndex
            End If

        End Get
        Set(value As Integer)
            _StartPipeIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Same caching scheme as StartPipeIndex, using _EndPipeIndex and a search toward end
    ''' structures.
    ''' </summary>
    Public Property EndPipeIndex As Integer
        Get

            If ExportPipeGroup.Count = 1 Then
                _EndPipeIndex = 0
                Return _EndPipeIndex
            ElseIf _EndPipeIndex > -1 Then
                Return _EndPipeIndex
            Else
                _EndPipeIndex = LookToEndStructureForNextPipe()
                Return _EndPipeIndex
            End If
        End Get
        Set(value As Integer)
            _EndPipeIndex = value
        End Set
    End Property


    ''' <summary>
    ''' -1 marks the cache as stale; AddPipe resets both fields to this value.
    ''' </summary>
    Private _StartPipeIndex As Integer = -1
    Private _EndPipeIndex As Integer = -1
    ''' <summary>
    ''' Returns the list position of the first pipe, in list order, whose start has no structure or
    ''' has a structure that no group pipe ends at; the counter rises once per skipped pipe, so it
    ''' equals that pipe's index.
    ''' </summary>
    Public Function LookToStartStructureForNextPipe() As Integer
        Dim startIndex As Integer = 0
        For Each p In ExportPipeGroup

            ' A missing start structure, or a connected part that is not a structure, means
            ' nothing can lie upstream, so this pipe is taken as the start.
            If p.pipeAeccObj.StartStructure Is Nothing OrElse p.pipeAeccObj.StartStructure.PartType <> Autodesk.AECC.Interop.Pipe.AeccPartType.aeccStructurePart Then
                Return startIndex
            End If
            Dim nextPipe As PipeRunPipe = FindPipeEndToStart(p)
            If nextPipe Is Nothing Then
                Return startIndex
            Else
                startIndex += 1
            End If

        Next
        Return startIndex
    End Function

    ''' <summary>
    ''' Same search as LookToStartStructureForNextPipe in the other direction: the first pipe whose
    ''' end structure has no group pipe starting at it is taken as the end.
    ''' </summary>
    Public Function LookToEndStructureForNextPipe() As Integer
        Dim endIndex As Integer = 0
        For Each p In ExportPipeGroup
            If p.pipeAeccObj.EndStructure Is Nothing OrElse p.pipeAeccObj.EndStructure.PartType <> Autodesk.AECC.Interop.Pipe.AeccPartType.aeccStructurePart Then
                Return endIndex
            End If
            Dim nextPipe As PipeRunPipe = FindPipeStartToEnd(p)
            If nextPipe Is Nothing Then
                Return endIndex
            Else
                endIndex += 1
            End If
        Next
        Return endIndex
    End Function

    ''' <summary>
    ''' Returns the first group pipe whose start structure has the same ObjectID as the given pipe's
    ''' end structure, or Nothing; the given pipe itself is also a candidate.
    ''' </summary>
    Public Function FindPipeStartToEnd(startPipe As PipeRunPipe) As PipeRunPipe
        Dim pipe = (From p In ExportPipeGroup
                    Where p.pipeAeccObj.StartStructure IsNot Nothing AndAlso p.pipeAeccObj.StartStructure.ObjectID = startPipe.pipeAeccObj.EndStructure.ObjectID
                    Select p).ToList()

        If pipe.Count > 0 Then
            Return pipe(0)

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the first group pipe whose end structure has the same ObjectID as the given pipe's
    ''' start structure, or Nothing.
    ''' </summary>
    Public Function FindPipeEndToStart(startPipe As PipeRunPipe) As PipeRunPipe
        Dim pipe = (From p In ExportPipeGroup
                    Where p.pipeAeccObj.EndStructure.ObjectID = startPipe.pipeAeccObj.StartStructure.ObjectID
                    Select p).ToList()

        If pipe.Count > 0 Then

            Return pipe(0)
        Else

            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Collects start and end structures of every pipe in list order; a structure shared by two
    ''' pipes appears once for each pipe.
    ''' </summary>
    Public Function GetStructures() As List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)

        Dim structureList As New List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)
        For Each p In ExportPipeGroup
            If p.pipeAeccObj.StartStructure IsNot Nothing Then
                structureList.Add(p.pipeAeccObj.StartStructure)
            End If
            If p.pipeAeccObj.EndStructure IsNot Nothing Then
                structureList.Add(p.pipeAeccObj.EndStructure)
            End If
        Next
        Return structureList
    End Function
    Public Function GetHighStructure() As Autodesk.AECC.Interop.Pipe.AeccStructure

        If ExportPipeGroup.Count = 0 Then
            Return ExportPipeGroup(0).pipeAeccObj.GetHighEndStructure
        Else
            ' The first pipe's high-end structure is the starting point; a structure with only one
            ' connected pipe is a run end and is returned directly.
            Dim endStruct As Autodesk.AECC.Interop.Pipe.AeccStructure = ExportPipeGroup(0).pipeAeccObj.GetHighEndStructure
            If endStruct Is Nothing Then
                Return Nothing
            ElseIf endStruct.ConnectedPipesCount = 1 Then
                Return endStruct
            Else
                ' The first pipe's name is recorded so the recursive walk never steps back onto
                ' it.
                Dim namesChecked As New List(Of String)
                namesChecked.Add(ExportPipeGroup(0).pipeAeccObj.Name)
                Return GetNextHighestPipeStructure(endStruct, ExportPipeGroup(0), namesChecked)
            End If

        End If

    End Function


    ''' <summary>
    ''' Recursive climb: at each structure it takes the first connected pipe that belongs to the
    ''' group and has not been visited, then moves to that pipe's high-end structure, returning the
    ''' last structure reached when no such pipe is left.
    ''' </summary>
    Public Function GetNextHighestPipeStructure(ByRef endStruct As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef currentPipe As PipeRunPipe, ByRef pipeNamesChecked As List(Of String)) As Autodesk.AECC.Interop.Pipe.AeccStructure

        For i = 0 To endStruct.ConnectedPipesCount - 1
            Dim pipe As Autodesk.AECC.Interop.Pipe.AeccPipe = endStruct.Item(i)
            ' The visited-name list stops the walk from cycling between two pipes that share a
            ' structure, and HasPipe keeps it inside this group.
            If Not currentPipe.pipeAeccObj.Name = pipe.Name And Not pipeNamesChecked.Contains(pipe.Name) And HasPipe(pipe.Name) Then

                pipeNamesChecked.Add(pipe.Name)
                Dim nextPipe As PipeRunPipe = GetPipe(pipe.Name)
                Dim nextStruct As Autodesk.AECC.Interop.Pipe.AeccStructure = nextPipe.pipeAeccObj.GetHighEndStructure
                ' A pipe with no high-end structure ends the climb at the current structure.
                If nextStruct Is Nothing Then Return endStruct
                Return GetNextHighestPipeStructure(nextStruct, nextPipe, pipeNamesChecked)

            End If
        Next
        Return endStruct

    End Function

    ''' <summary>
    ''' Sum of every member's 2D length; the elevation and grade-line setters divide by it, so a run
    ''' of zero total length yields an infinite or NaN slope.
    ''' </summary>
    Public ReadOnly Property Length2D() As Double
        Get
            Dim length As Double = 0
            For Each p In ExportPipeGroup
                length += p.pipeAeccObj.Length2D

            Next
            Return length
        End Get
    End Property

    Public ReadOnly Property InnerDiameterOrWidth() As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.InnerDiameterOrWidth
        End Get
    End Property

    Public ReadOnly Property InnerHeight() As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.InnerHeight
        End Get
    End Property

    ''' <summary>
    ''' A single pipe is returned directly; a run uses the cached start index.
    ''' </summary>
    Public ReadOnly Property FirstPipe As PipeRunPipe
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0)
            Else
                Return ExportPipeGroup(StartPipeIndex)
            End If
        End Get
    End Property

    Public ReadOnly Property EndPipe As PipeRunPipe
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0)

            Else
                Return ExportPipeGroup(EndPipeIndex)

            End If
        End Get
    End Property

    ''' <summary>
    ''' The COM ObjectID of the first list entry, not of the run's start pipe.
    ''' </summary>
    Public ReadOnly Property ObjectId() As Long
        Get
            Return ExportPipeGroup(0).pipeAeccObj.ObjectID
        End Get
    End Property

    ''' <summary>
    ''' Reported as a percentage with the sign adjusted by flow direction; the setter divides by
    ''' -100 to undo this scale.
    ''' </summary>
    Public Property Slope() As Double
        Get
            Dim slopeValue As Double

            ' GetFlipSlope gives -1 when the first pipe falls in its flow direction, and an
            ' upstream-direction first pipe inverts that sign again.
            Dim SlopeMultiplyer As Integer = GetFlipSlope()

            If ExportPipeGroup(0).IsUpstreamDirection Then SlopeMultiplyer *= -1

            If ExportPipeGroup.Count = 1 Then

                ' Single-pipe example: a pipe Slope of 0.02 with a multiplier of -1 gives 0.02 *
                ' -1 * -100 = 2.
                slopeValue = ExportPipeGroup(0).pipeAeccObj.Slope * SlopeMultiplyer * -100
            ElseIf ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then

                ' Run example for start-to-end flow: start Z 10, end Z 8, Length2D 100, multiplier
                ' -1 gives 0.02 * -1 * -100 = 2.
                slopeValue = (ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Length2D * SlopeMultiplyer * -100


            ElseIf ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart Then


                slopeValue = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Length2D * SlopeMultiplyer * -100
            ElseIf ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z > ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z Then


                slopeValue = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Length2D * -100
            ElseIf ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z Then


                slopeValue = (ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Length2D * -100
            End If

            Return slopeValue


        End Get
        Set(value As Double)
            ' Converts the percentage back to a ratio. Example: 2 becomes -0.02.
            value /= -100

            Dim dIsFlipped As Integer = GetFlipSlope()

            'Handle Start to end flow with a pipe length slope
            If (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And dIsFlipped = 1) _
                Or (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And dIsFlipped = -1) _
                Or (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionBidirectional And ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) Then


                ' Double.MinValue marks that no previous pipe has been graded yet, so the first
                ' pipe keeps its own start Z.
                Dim newEndZValue As Double = Double.MinValue

                ' Pipes are chained in list order, not by connectivity: each pipe's start takes
                ' the previous pipe's end.
                For Each p In ExportPipeGroup

                    If newEndZValue > Double.MinValue Then
                        p.pipeAeccObj.StartPoint.Z = newEndZValue
                    End If

                    ' Example: rounded start Z 10 and rounded length 50 with ratio -0.02 gives an
                    ' end Z of 10 + 50 * -0.02 = 9.
                    p.pipeAeccObj.EndPoint.Z = p.pipeAeccObj.StartPoint.Z.RoundToPipeElevation + p.pipeAeccObj.Length2D.RoundToPipeElevation * value
                    newEndZValue = p.pipeAeccObj.EndPoint.Z

                Next

            Else
                ' Mirror branch: each pipe's end Z takes the previous pipe's new start, and its
                ' start is derived from its own end.
                Dim newStartZValue As Double = Double.MinValue

                For Each p In ExportPipeGroup
                    If newStartZValue > Double.MinValue Then
                        p.pipeAeccObj.EndPoint.Z = newStartZValue
                    End If

                    p.pipeAeccObj.StartPoint.Z = p.pipeAeccObj.EndPoint.Z.RoundToPipeElevation + p.pipeAeccObj.Length2D.RoundToPipeElevation * value
                    newStartZValue = p.pipeAeccObj.StartPoint.Z
                Next

            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks only at the first pipe: -1 when the pipe is lower at the end its flow points to, 1
    ''' otherwise, including bidirectional flow and level pipes.
    ''' </summary>
    Private Function GetFlipSlope() As Integer
        If ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart _
            And ExportPipeGroup(0).pipeAeccObj.EndPoint.Z < ExportPipeGroup(0).pipeAeccObj.StartPoint.Z Then
            Return -1

        ElseIf ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd _
            And ExportPipeGroup(0).pipeAeccObj.StartPoint.Z > ExportPipeGroup(0).pipeAeccObj.EndPoint.Z Then
            Return -1
        Else
            Return 1
        End If


    End Function

    ''' <summary>
    ''' For a run, the angle comes from the pipe at the lower end: the end pipe when the start is
    ''' higher, otherwise the start pipe.
    ''' </summary>
    Public ReadOnly Property DeflectionAngle() As String
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0).pipeAeccObj.GetDeflectionAngle
            Else
                If ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z Then

                    Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.GetDeflectionAngle

                Else

                    Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.GetDeflectionAngle
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property PartFamily() As Autodesk.AECC.Interop.Pipe.AeccPartFamily
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartFamily
        End Get
    End Property

    Public ReadOnly Property WallThickness() As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.WallThickness
        End Get
    End Property

    ''' <summary>
    ''' Uses StartPipeIndex, so for a run this is the run's start point rather than the first list
    ''' entry's.
    ''' </summary>
    Public ReadOnly Property StartPoint() As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint() As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint
        End Get
    End Property

    ''' <summary>
    ''' Reads the first pipe's description but writes the value to every member.
    ''' </summary>
    Public Property Description As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.Description
        End Get
        Set(value As String)
            For Each p In ExportPipeGroup
                p.pipeAeccObj.Description = value
            Next
        End Set
    End Property

    Public ReadOnly Property PartSizeName As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartSizeName
        End Get
    End Property

    ''' <summary>
    ''' The getter reads the end pipe; the setter regrades HGL over the run the way SetEndPointZ
    ''' does for inverts.
    ''' </summary>
    Public Property HGLDown As Double
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.HGLDown = value
            Else
                ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown = value

                ' Slope of the grade line from the current upstream HGLUp to the new downstream
                ' value over Length2D. Example: 5 set at the end, 7 at the start, Length2D 100
                ' gives -0.02.
                Dim pipeVerticalSlope As Double = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown - ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp) / Length2D

                Dim nextEnd As Double = value

                Dim CurrentPipe = ExportPipeGroup(EndPipeIndex)
                ' Walks upstream from the end pipe, giving each pipe's HGLUp its HGLDown minus
                ' length times that slope and passing it on as the next pipe's HGLDown.
                For i = 0 To ExportPipeGroup.Count()
                    CurrentPipe.pipeAeccObj.HGLDown = nextEnd
                    nextEnd = CurrentPipe.pipeAeccObj.HGLDown - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                    CurrentPipe.pipeAeccObj.HGLUp = nextEnd
                    CurrentPipe = CurrentPipe.GetUpStreamPipe(ExportPipeGroup)
                    If CurrentPipe Is Nothing Then
                        Exit For
                    End If
                Next

            End If
        End Set
    End Property

    ''' <summary>
    ''' Same upstream regrading as HGLDown, applied to the energy grade line.
    ''' </summary>
    Public Property EGLDown As Double
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.EGLDown = value
            Else
                ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown = value

                Dim pipeVerticalSlope As Double = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown - ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp) / Length2D

                Dim nextEnd As Double = value

                Dim CurrentPipe = ExportPipeGroup(EndPipeIndex)
                For i = 0 To ExportPipeGroup.Count()
                    CurrentPipe.pipeAeccObj.EGLDown = nextEnd
                    nextEnd = CurrentPipe.pipeAeccObj.EGLDown - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                    CurrentPipe.pipeAeccObj.EGLUp = nextEnd
                    CurrentPipe = CurrentPipe.GetUpStreamPipe(ExportPipeGroup)
                    If CurrentPipe Is Nothing Then
                        Exit For
                    End If
                Next

            End If
        End Set
    End Property

    ''' <summary>
    ''' Taken from the end pipe of the run, unlike ObjectId, which uses the first list entry.
    ''' </summary>
    Public ReadOnly Property Handle() As String
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.Handle
        End Get
    End Property

    ''' <summary>
    ''' Setting HGLUp regrades downstream from the start pipe, deriving each HGLDown from HGLUp and
    ''' the run slope, mirroring SetStartPointZ.
    ''' </summary>
    Public Property HGLUp As Double
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.HGLUp = value
            Else
                ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp = value

                ' Example: new HGLUp 9, end HGLDown 5, Length2D 100 gives 0.04, so a 30-unit first
                ' pipe gets HGLDown 9 - 1.2 = 7.8.
                Dim pipeVerticalSlope As Double = (ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp - ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown) / Length2D

                Dim nextStart As Double = value

                Dim CurrentPipe = ExportPipeGroup(StartPipeIndex)
                For i = 0 To ExportPipeGroup.Count()
                    CurrentPipe.pipeAeccObj.HGLUp = nextStart
                    nextStart = CurrentPipe.pipeAeccObj.HGLUp - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                    CurrentPipe.pipeAeccObj.HGLDown = nextStart
                    CurrentPipe = CurrentPipe.GetDownStreamPipe(ExportPipeGroup)
                    If CurrentPipe Is Nothing Then
                        Exit For
                    End If
                Next

            End If
        End Set
    End Property

    ''' <summary>
    ''' Downstream regrading like HGLUp, for the energy grade line.
    ''' </summary>
    Public Property EGLUp As Double
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.EGLUp = value
            Else
                ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp = value

                Dim pipeVerticalSlope As Double = (ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown) / Length2D

                Dim nextStart As Double = value

                Dim CurrentPipe = ExportPipeGroup(StartPipeIndex)
                For i = 0 To ExportPipeGroup.Count()
                    CurrentPipe.pipeAeccObj.EGLUp = nextStart
                    nextStart = CurrentPipe.pipeAeccObj.EGLUp - CurrentPipe.pipeAeccObj.Length2D * pipeVerticalSlope

                    CurrentPipe.pipeAeccObj.EGLDown = nextStart
                    CurrentPipe = CurrentPipe.GetDownStreamPipe(ExportPipeGroup)
                    If CurrentPipe Is Nothing Then
                        Exit For
                    End If
                Next

            End If
        End Set
    End Property

    Public ReadOnly Property StartStructure() As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartStructure
        End Get
    End Property

    Public ReadOnly Property EndStructure() As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndStructure
        End Get
    End Property

    Public ReadOnly Property FlowDirection() As Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection
        Get
            Return ExportPipeGroup(0).pipeAeccObj.FlowDirection
        End Get
    End Property

    Public ReadOnly Property PartDataRecord() As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartDataRecord
        End Get
    End Property

    ''' <summary>
    ''' Reads the "Bedding_Type" context field of the first pipe; any failure, such as a missing
    ''' field, yields "Not Set".
    ''' </summary>
    Public Property Bedding As String
        Get
            Try
                Dim dataRecord As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord = ExportPipeGroup(0).pipeAeccObj.PartDataRecord
                Dim dataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField = dataRecord.FindByContext("Bedding_Type")

                Return dataField.Tag.ToString
            Catch
                Return "Not Set"
            End Try
        End Get
        Set(value As String)

            ' The setter writes the "Bed" field on every pipe inside one transaction started here;
            ' a pipe lacking the field is skipped silently.
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each p In ExportPipeGroup

                    Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(p.pipeAeccObj)
                    Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim dataRecord As Autodesk.Civil.DatabaseServices.PartDataRecord = AeccPipe.PartData
                    Try
                        Dim dataField As Autodesk.Civil.DatabaseServices.PartDataField = dataRecord.GetDataFieldBy("Bed")

                        dataField.Value = value

                        ' The record is assigned back to PartData after the field change so the
                        ' edit is written to the pipe.
                        AeccPipe.PartData = dataRecord
                    Catch
                    End Try
                Next

                tr.Commit()
            End Using

        End Set
    End Property

    Public ReadOnly Property OuterDiameterOrWidth() As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.OuterDiameterOrWidth
        End Get
    End Property

    ''' <summary>
    ''' Sum of every member's 3D length.
    ''' </summary>
    Public ReadOnly Property Length3D() As Double
        Get
            Dim length As Double = 0
            For Each p In ExportPipeGroup
                length += p.pipeAeccObj.Length3D
            Next
            Return length
        End Get
    End Property

    Public Function GetPointAtParam(param As Double) As Point3d
        ' A param above 1 lies past the first pipe's end and raises an ArgumentOutOfRangeException.
        If param <= 1 Then

            ' Only the first list entry is evaluated, whatever the run's start index.
            Return ExportPipeGroup(0).pipeAeccObj.GetNETPipe().GetPointAtParam(param)

        Else
            Throw New ArgumentOutOfRangeException(NameOf(param))

        End If
    End Function

    ''' <summary>
    ''' A run reports the largest maximum cover of any member, starting from Double.MinValue so any
    ''' real value replaces it.
    ''' </summary>
    Public ReadOnly Property MaxCover() As Double
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0).pipeAeccObj.MaximumCover
            Else
                Dim value As Double = Double.MinValue
                For i = 0 To ExportPipeGroup.Count - 1
                    Dim p = ExportPipeGroup(i)
                    If p.pipeAeccObj.MaximumCover > value Then
                        value = p.pipeAeccObj.MaximumCover
                    End If
                Next
                Return value
            End If
        End Get

    End Property

    ''' <summary>
    ''' A run reports the smallest minimum cover of any member.
    ''' </summary>
    Public ReadOnly Property MinCover() As Double
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0).pipeAeccObj.MinimumCover
            Else
                Dim value As Double = Double.MaxValue
                For i = 0 To ExportPipeGroup.Count - 1
                    Dim p = ExportPipeGroup(i)
                    If p.pipeAeccObj.MinimumCover < value Then
                        value = p.pipeAeccObj.MinimumCover
                    End If
                Next
                Return value
            End If
        End Get

    End Property

    ''' <summary>
    ''' Reads the first pipe's flow rate as text, returning "Not Set" on any failure; the setter
    ''' writes the same value to every member in one committed transaction.
    ''' </summary>
    Public Property FlowRate As String

        Get
            Try
                Dim pipe = ExportPipeGroup(0)
                Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj)
                Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Return AeccPipe.FlowRate.ToString()
            Catch
                Return "Not Set"
            End Try
        End Get
        Set(value As String)

            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each p In ExportPipeGroup
                    Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(p.pipeAeccObj)
                    Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    AeccPipe.FlowRate = value

                Next

                tr.Commit()
            End Using

        End Set
    End Property


    Public Property IngoreNullStructure As Boolean

    ''' <summary>
    ''' An empty name returns "". When ShouldAddUdp is set, numeric values are summed across pipes
    ''' and text that does not parse is skipped, e.g. "1.5", "x" and "2" give "3.5"; otherwise the
    ''' first pipe's raw value is returned.
    ''' </summary>
    Public Function GetUDP(ByRef udp As String, ByVal ShouldAddUdp As Boolean) As String

        If String.IsNullOrEmpty(udp) Then Return ""

        If ShouldAddUdp Then
            Dim udpValue As Double = 0
            For Each p In ExportPipeGroup
                Dim val = p.pipeAeccObj.GetUDP(udp)
                Dim dVal As Double
                If Double.TryParse(val, dVal) Then
                    udpValue += dVal
                End If
            Next
            Return udpValue.ToString
        Else
            Return ExportPipeGroup(0).pipeAeccObj.GetUDP(udp)
        End If


    End Function

    ''' <summary>
    ''' Writes the value to every pipe inside one transaction; each pipe's outcome is independent,
    ''' and a pipe that cannot be written is left unchanged.
    ''' </summary>
    Public Sub SetUDP(ByRef udp As String, ByRef udpValue As String)
        If String.IsNullOrEmpty(udp) Then Return


        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each p In ExportPipeGroup
                Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(p.pipeAeccObj)

                Dim AeccPipe As Autodesk.Civil.DatabaseServices.Pipe = (objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite))
                Dim dataRecord As Autodesk.Civil.DatabaseServices.PartDataRecord = AeccPipe.PartData
                Try

                    ' The property is located by its description, and its context name selects the
                    ' .NET data field.
                    Dim dataField As Autodesk.Civil.DatabaseServices.PartDataField = dataRecord.GetDataFieldBy(p.pipeAeccObj.GetContextByDescription(udp).Name)
                    dataField.Value = udpValue

                    AeccPipe.PartData = dataRecord

                Catch
                    Try

                        ' When the field cannot be found or set, the property is first appended
                        ' through the COM record with value 0, and the record is then read again
                        ' from the .NET pipe before retrying.
                        p.pipeAeccObj.PartDataRecord.Append(udp, 0)
                        dataRecord = AeccPipe.PartData
                        Dim dataField As Autodesk.Civil.DatabaseServices.PartDataField = dataRecord.GetDataFieldBy(p.pipeAeccObj.GetContextByDescription(udp).Name)
                        dataField.Value = udpValue
                        AeccPipe.PartData = dataRecord


                    Catch
                    End Try
                End Try
            Next
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Matches on PipeName, the same key used by GetPipe and the visited list in
    ''' GetNextHighestPipeStructure.
    ''' </summary>
    Public Function HasPipe(ByVal pipeName As String) As Boolean
        Dim pipe = (From p In ExportPipeGroup
                    Where p.PipeName = pipeName
                    Select p).ToList()

        Return (pipe.Count > 0)
    End Function

    ''' <summary>
    ''' Returns the first pipe whose PipeName matches, or Nothing.
    ''' </summary>
    Public Function GetPipe(ByVal pipeName As String) As PipeRunPipe
        Dim pipe = (From p In ExportPipeGroup
                    Where p.PipeName = pipeName
                    Select p).ToList()

        If pipe.Count > 0 Then
            Return pipe(0)

        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a new list and fills it through the recursive adder.
    ''' </summary>
    Public Shared Function GetSelectedPipesListAsPipeImportExportItems(currentPipeRun As PipeRun) As List(Of PipeImportExportItem)

        Dim runPipes As New List(Of PipeImportExportItem)
        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, runPipes)

        Return runPipes
    End Function

    ''' <summary>
    ''' Depth-first: each pipe is converted and added, and its upstream run's pipes are added before
    ''' the next pipe of the current run.
    ''' </summary>
    Public Shared Sub AddSelectedPipesAsPipeImportExportItems(currentPipeRun As PipeRun, ByRef exportRunPipes As List(Of PipeImportExportItem))

        For Each p In currentPipeRun.PipeRunPipeList

            exportRunPipes.Add(p.ToPipeImportExportItem)

            If p.UpstreamPipeRun IsNot Nothing Then

                AddSelectedPipesAsPipeImportExportItems(p.UpstreamPipeRun, exportRunPipes)
            End If
        Next

    End Sub

    ''' <summary>
    ''' First process item with the given pipe name, or Nothing.
    ''' </summary>
    Public Shared Function FindPipeProcessItem(pipeName As String, pipeIsLoaded As PipeImportExportProcessItems) As PipeImportExportProcessItem

        Dim p = (From i In pipeIsLoaded.Items
                 Where i.PipeName = pipeName
                 Select i).FirstOrDefault()

        Return p
    End Function

    ''' <summary>
    ''' Grows this group by walking from its first pipe in one direction, marking each reached pipe
    ''' as loaded and removing it from selectedPipes so the caller does not group it again.
    ''' </summary>
    Public Sub GetConnectedPipes(ByVal selectedPipes As List(Of PipeRunPipe), ByVal GoDownStream As Boolean, pipeIsLoaded As PipeImportExportProcessItems)
        Dim p As PipeRunPipe
        Dim RunSet As New List(Of PipeRunPipe)
        ' The walk searches a copy of the selection because selectedPipes shrinks during the loop;
        ' neighbours are still found after they leave the caller's list.
        RunSet = selectedPipes.ToList()
        p = ExportPipeGroup(0)

        If p IsNot Nothing Then
            Dim item = FindPipeProcessItem(p.pipeAeccObj.Name, pipeIsLoaded)
            item.IsLoaded = True
            Do While (p IsNot Nothing)
                ' The first pipe is already a member, so AddPipe skips it; each later pipe passes
                ' through HasSameProperties and throws if it does not match.
                AddPipe(p)
                RemovePipeByName(selectedPipes, p.PipeName)

                If GoDownStream Then
                    p = p.GetDownStreamPipe(RunSet)
                Else
                    p = p.GetUpStreamPipe(RunSet)
                End If
                If p IsNot Nothing Then
                    item = FindPipeProcessItem(p.pipeAeccObj.Name, pipeIsLoaded)
                    If item IsNot Nothing Then item.IsLoaded = True
                End If
            Loop

        End If

    End Sub

    ''' <summary>
    ''' Matches are gathered into a separate list first, since removing items from the list being
    ''' queried during enumeration would throw.
    ''' </summary>
    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe), pipeName As String)

        Dim ListofPipesToRemove = (From p In shortPipeList
                                   Where p.PipeName = pipeName
                                   Select p).ToList()

        For Each pipe In ListofPipesToRemove
            shortPipeList.Remove(pipe)
        Next
    End Sub


End Class
