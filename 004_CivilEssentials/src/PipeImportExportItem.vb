' Treats a list of connected pipe-run pipes (ExportPipeGroup) as one pipe, so that it can be read
' and edited as a single run: sizes, elevations, slope, hydraulic and energy grade lines,
' descriptions, flow rate and part data. Construction and AddPipe check that every pipe shares the
' first pipe's alignment name, inner diameter or width, inner height and wall thickness, and that
' no more than one carries area xdata. StartPipeIndex and EndPipeIndex are found by walking
' structure connections, then cached until AddPipe clears them. Elevation and grade-line setters
' write one end of the run and then walk pipe by pipe through GetDownStreamPipe or
' GetUpStreamPipe. Edits go either through the COM object (pipeAeccObj) or through the .NET Civil
' Pipe reached with FromAcadObject, some inside transactions committed at the end. Option Compare
' Text makes every = and <> string comparison here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

''' <summary>
''' Run Pipe Collection
''' </summary>
Public Class PipeImportExportItem

    ''' <summary>
    ''' Stores the same list object, not a copy, so later changes the caller makes to that list show
    ''' up here. The check throws when the pipes differ, so construction fails; an empty list fails
    ''' as soon as the check indexes element 0.
    ''' </summary>
    Public Sub New(ByRef Pipes As List(Of PipeRunPipe))
        ExportPipeGroup = Pipes
        HasSameProperties()
    End Sub


    ''' <summary>
    ''' Compares each pipe with the first pipe's values using exact Double equality, so 0.3 and
    ''' 0.30000001 count as different. It never returns False: it either returns True or throws an
    ''' Exception whose message names the first property that differs. The first pipe is compared
    ''' with itself, which always passes.
    ''' </summary>
    Public Function HasSameProperties() As Boolean
        Dim name As String = ExportPipeGroup(0).pipeAeccObj.GetAlignmentName()
        Dim inner As Double = ExportPipeGroup(0).pipeAeccObj.InnerDiameterOrWidth
        Dim innerHeight As Double = ExportPipeGroup(0).pipeAeccObj.InnerHeight
        Dim WallThickness As Double = ExportPipeGroup(0).pipeAeccObj.WallThickness
        Dim hasArea As Boolean = False
        For Each pipeRunpipe As PipeRunPipe In ExportPipeGroup()
            If pipeRunpipe.pipeAeccObj.GetAlignmentName <> name Then Throw New Exception("Alignment Name Different")
            If pipeRunpipe.pipeAeccObj.InnerDiameterOrWidth <> inner Then Throw New Exception("Diameter Different")
            If pipeRunpipe.pipeAeccObj.InnerHeight <> innerHeight Then Throw New Exception("Height Different")
            If pipeRunpipe.pipeAeccObj.WallThickness <> WallThickness Then Throw New Exception("Wall Thickness Different")
            Dim hasThis As Boolean = pipeRunpipe.pipeAeccObj.HasAreaXData
            ' hasArea records whether an earlier pipe had area xdata. For pipes A (area), B (none)
            ' and C (area), the loop throws at C; a group with only one area pipe passes.
            If hasArea And hasThis = True Then Throw New Exception("Has Duplicate Area XData")
            If hasThis = True Then hasArea = True
        Next
        Return True
    End Function

    ''' <summary>
    ''' A pipe already in the group is ignored. A new pipe is added before the check, and is taken
    ''' out again if the check throws.
    ''' </summary>
    Public Sub AddPipe(ByRef pipe As PipeRunPipe)
        ' Duplicates are judged by List.Contains, so a pipe that is already present does not
        ' trigger the check again.
        If ExportPipeGroup.Contains(pipe) = False Then
            ExportPipeGroup.Add(pipe)
            Try
                HasSameProperties()
            Catch
                ExportPipeGroup.Remove(pipe)
                Throw
            End Try
            ' A new pipe can change which pipe starts or ends the run, so both cached indices go
            ' back to -1 and are recomputed on the next read.
            _StartPipeIndex = -1
            _EndPipeIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Swaps every pipe to the given family and size through the .NET API. Each pipe is opened for
    ''' write through its ObjectId, so the caller must have a transaction running. The rule set is
    ''' taken from the new part size, and the StyleId read before the swap is written back
    ''' afterwards so that each pipe keeps its style.
    ''' </summary>
    Public Sub SwapPartFamilyAndSize(ByRef prtFamId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef partSizeObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId)
        For Each pipe In ExportPipeGroup

            Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj)
            Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe = pipeID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim partSizeCivil As Autodesk.Civil.DatabaseServices.Styles.PartSize = TryCast(partSizeObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
            Dim styleOID As Autodesk.AutoCAD.DatabaseServices.ObjectId = civilPipe.StyleId
            civilPipe.SwapPartFamilyAndSize(prtFamId, partSizeObjId)
            civilPipe.RuleSetStyleId = partSizeCivil.RulesStyleId
            civilPipe.StyleId = styleOID

        Next
    End Sub

    ''' <summary>
    ''' Pipe parts get the smallest part size in their own family whose inner size is at least the
    ''' request (mode "LARGER"), so that the shape is right, and then keep their old style. If the
    ''' resulting inner size times SizeMultiplier is not approximately the request, the COM resize
    ''' is tried as well and any failure is ignored. Example: a request of 0.45 that lands on a 0.5
    ''' size with multiplier 1 leads to a second COM resize to 0.45. Parts that are not pipes go
    ''' straight to the COM resize.
    ''' </summary>
    Public Sub ResizeByInnerDiaOrWidth(ByVal csPartFamilyGuid As String, ByVal dInnerDiaOrWidth As Double, ByVal bUseClosestSize As Boolean, ByVal PipeNtwrkPartValues As PipeNetworkPartValues, ByVal SizeMultiplier As Integer)
        For Each pipe In ExportPipeGroup
            If pipe.pipeAeccObj.PartType = Autodesk.AECC.Interop.Pipe.AeccPartType.aeccPipe Then
                Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj)
                Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe = pipeID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim partFamilyID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj.PartFamily)
                ''Get part size object by specified inner diameter or width
                Dim partSizeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = PipeNtwrkPartValues.GetPartSizeIdByInnerDiameter(partFamilyID, dInnerDiaOrWidth, "LARGER")
                Dim partSizeCivil As Autodesk.Civil.DatabaseServices.Styles.PartSize = TryCast(partSizeID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
                Dim styleOID As Autodesk.AutoCAD.DatabaseServices.ObjectId = civilPipe.StyleId
                civilPipe.SwapPartFamilyAndSize(partFamilyID, partSizeID)
                ' The rules style is only replaced when the new part size names one; otherwise the
                ' pipe keeps its current rule set.
                If partSizeCivil.RulesStyleId <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
                    civilPipe.RuleSetStyleId = partSizeCivil.RulesStyleId
                End If
                civilPipe.StyleId = styleOID
                If Not DoubleExtensions.ApproximatelyEquals(pipe.pipeAeccObj.InnerDiameterOrWidth * SizeMultiplier, dInnerDiaOrWidth) Then
                    ''We swap the size anyway above to make sure it's the right shape, then we try to resize again just in case it's non-standard.
                    Try
                        ' The COM resize can change the pipe's style, so the style is captured
                        ' here and assigned back after the call.
                        Dim aeccPStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle = pipe.pipeAeccObj.Style
                        pipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                        pipe.pipeAeccObj.Style = aeccPStyle
                    Catch
                    End Try
                End If
            Else
                ' Parts that are not pipes do not get a part size lookup; bUseClosestSize only
                ' matters on this COM path and in the retry above.
                Dim aeccPStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle = pipe.pipeAeccObj.Style
                pipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                pipe.pipeAeccObj.Style = aeccPStyle
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works only when the first pipe has a box swept shape; other shapes return without any
    ''' change. The size filters of the first pipe's family are scanned for a data field with
    ''' context "PipeInnerHeight" whose tag equals heightValue exactly. If no filter matches,
    ''' nothing is changed and no error is raised.
    ''' </summary>
    Public Sub ResizeByInnerHeight(ByVal csPartFamilyGuid As String, ByVal heightValue As Double, ByVal bUseClosestSize As Boolean)
        If ExportPipeGroup(0).pipeAeccObj.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.aeccBox Then
            Dim partFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily = ExportPipeGroup(0).pipeAeccObj.PartFamily
            Dim selectedPartSizeFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter = Nothing

            For Each partSizefilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter In partFamily.SizeFilters
                For Each o As Autodesk.AECC.Interop.Pipe.AeccPartDataField In partSizefilter.PartDataRecord
                    If o.ContextString = "PipeInnerHeight" AndAlso CType(o.Tag, Double) = heightValue Then
                        selectedPartSizeFilter = partSizefilter
                        ' Exit For leaves only the inner field loop, so the outer loop keeps
                        ' scanning filters, and the last filter that matches is the one used.
                        Exit For
                    End If
                Next
            Next
            If selectedPartSizeFilter IsNot Nothing Then
                For Each pipe In ExportPipeGroup
                    Dim aeccPStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle = pipe.pipeAeccObj.Style
                    ' Every pipe in the group goes to the same filter, with its own style restored
                    ' afterwards, which relies on the group sharing one family.
                    pipe.pipeAeccObj.SwapPartFamilyAndSize(csPartFamilyGuid, selectedPartSizeFilter)
                    pipe.pipeAeccObj.Style = aeccPStyle
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls the COM Update on each pipe so that the drawing reflects changes made through
    ''' pipeAeccObj.
    ''' </summary>
    Public Sub Update()
        For Each p In ExportPipeGroup
            p.pipeAeccObj.Update()
        Next
    End Sub

    Public Property PipeIsLoaded As Boolean = False

    ''' <summary>
    ''' With one pipe, only its start Z changes. Otherwise the start pipe's start Z is set, one
    ''' slope is worked out from it to the end pipe's current end Z over the run's total 2D length,
    ''' and the pipes are walked downstream, each end set to its rounded start plus its length times
    ''' that slope. Example: start 100, end 98, lengths 30 and 70 give slope -0.02, so the first
    ''' pipe ends at 99.4 and the second runs from 99.4 to 98.0.
    ''' </summary>
    Public Sub SetStartPointZ(newZvalue As Double)
        If ExportPipeGroup.Count = 1 Then
            ExportPipeGroup(0).pipeAeccObj.StartPoint.Z = newZvalue
            Exit Sub
        End If
        ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z = newZvalue
        ' This reads back the start Z just written, so the slope uses the new start elevation and
        ' the unchanged end elevation.
        Dim _slope As Double = (-ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z + ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Me.Length2D

        Dim currentElev = newZvalue
        Dim currentPipe As PipeRunPipe = ExportPipeGroup(StartPipeIndex)
        ' The counter is never read; it only limits the walk to Count + 1 steps, and the walk
        ' stops sooner when no downstream pipe is found in the group.
        For currentIndex = 0 To ExportPipeGroup.Count
            currentPipe.pipeAeccObj.StartPoint.Z = currentElev
            ' The elevation carried to the next pipe is this pipe's end Z, which becomes that
            ' pipe's start Z on the next pass.
            currentElev = currentPipe.pipeAeccObj.StartPoint.Z.RoundToPipeElevation + (currentPipe.pipeAeccObj.Length2D * _slope)
            currentPipe.pipeAeccObj.EndPoint.Z = currentElev

            currentPipe = currentPipe.GetDownStreamPipe(ExportPipeGroup)
            If currentPipe Is Nothing Then Exit For
        Next

    End Sub

    ''' <summary>
    ''' Mirrors SetStartPointZ from the other end: the end pipe's end Z is set, and the pipes are
    ''' walked upstream, each start set to its end minus its length times the slope, without
    ''' rounding. Example: new end 97, start 100, total length 100 give slope -0.03; a 70-long last
    ''' pipe starts at 99.1, and a 30-long pipe before it runs from 100.0 to 99.1.
    ''' </summary>
    Public Sub SetEndPointZ(newZValue As Double)

        If ExportPipeGroup.Count = 1 Then
            ExportPipeGroup(0).pipeAeccObj.EndPoint.Z = newZValue
            Exit Sub
        End If

        ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z = newZValue
        Dim _slope As Double = (ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Me.Length2D
        Dim currentElev = newZValue
        Dim currentPipe As PipeRunPipe = ExportPipeGroup(EndPipeIndex)
        For currentIndex = 0 To ExportPipeGroup.Count
            currentPipe.pipeAeccObj.EndPoint.Z = currentElev
            currentElev = currentPipe.pipeAeccObj.EndPoint.Z - (currentPipe.pipeAeccObj.Length2D * _slope)
            currentPipe.pipeAeccObj.StartPoint.Z = currentElev
            currentPipe = currentPipe.GetUpStreamPipe(ExportPipeGroup)
            If currentPipe Is Nothing Then Exit For
        Next

    End Sub


    ''' <summary>
    ''' Uses list position 0, which need not be the start of the run; FirstPipe uses StartPipeIndex.
    ''' </summary>
    Public ReadOnly Property FirstPipeName As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.Name
        End Get
    End Property

    ''' <summary>
    ''' A single pipe gives its COM name. Several pipes give each PipeName joined with "~~" in list
    ''' order, such as "P1~~P2~~P3". Renaming is supported only for a single pipe; otherwise the
    ''' setter throws NotImplementedException.
    ''' </summary>
    Public Property Name As String
        Get
            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0).pipeAeccObj.Name
            Else
                Dim pipeNames As New List(Of String)
                For Each pipe As PipeRunPipe In _ExportPipeGroup
                    pipeNames.Add(pipe.PipeName)
                Next
                Return String.Join("~~", pipeNames.ToArray)
            End If
        End Get
        Set(value As String)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.Name = value
            Else
                Throw New NotImplementedException("Not Implemented")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached list positions of the run's first and last pipe; -1 means not computed yet.
    ''' </summary>
    Private _StartPipeIndex As Integer = -1
    Private _EndPipeIndex As Integer = -1

    ''' <summary>
    ''' A single pipe is always index 0. Otherwise a cached value is returned, or one is computed
    ''' once by LookToStartStructureForNextPipe. Setting -1 forces the next read to compute it
    ''' again.
    ''' </summary>
    Public Property StartPipeIndex As Integer
        Get
            If ExportPipeGroup.Count = 1 Then
                _StartPipeIndex = 0
                Return _StartPipeIndex
            End If
            If _StartPipeIndex > -1 Then Return _StartPipeIndex
            _StartPipeIndex = LookToStartStructureForNextPipe()
            Return _StartPipeIndex
        End Get
        Set(value As Integer)
            _StartPipeIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Same caching as StartPipeIndex, computed by LookToEndStructureForNextPipe.
    ''' </summary>
    Public Property EndPipeIndex As Integer
        Get
            If ExportPipeGroup.Count = 1 Then
                _EndPipeIndex = 0
                Return _EndPipeIndex
            End If
            If _EndPipeIndex > -1 Then Return _EndPipeIndex
            _EndPipeIndex = LookToEndStructureForNextPipe()
            Return _EndPipeIndex
        End Get
        Set(value As Integer)
            _EndPipeIndex = value
        End Set
    End Property


    ''' <summary>
    ''' At the pass for list index i, pipeFoundCount equals i, so the result is the index of the
    ''' first pipe in list order that has no usable start structure, or whose start structure is not
    ''' the end structure of any pipe in the group. Example: for list [B, A] where A ends at B's
    ''' start structure, B passes and A has no start structure, so the result is 1 (A). If every
    ''' pipe passes, the result equals Count.
    ''' </summary>
    Public Function LookToStartStructureForNextPipe() As Integer
        Dim pipeFoundCount As Integer = 0
        For Each pipe In ExportPipeGroup

            ' A missing start structure, or one that is not a structure part, counts as the open
            ' end of the run.
            If pipe.pipeAeccObj.StartStructure Is Nothing OrElse pipe.pipeAeccObj.StartStructure.PartType <> Autodesk.AECC.Interop.Pipe.AeccPartType.aeccStructure Then
                Return pipeFoundCount
            End If

            Dim probablePipe As PipeRunPipe = FindPipeEndToStart(pipe)

            If probablePipe Is Nothing Then Return pipeFoundCount

            pipeFoundCount += 1

        Next
        Return pipeFoundCount
    End Function

    ''' <summary>
    ''' Mirror of LookToStartStructureForNextPipe: returns the list index of the first pipe whose
    ''' end structure is missing, is not a structure, or is not the start structure of another pipe
    ''' in the group.
    ''' </summary>
    Public Function LookToEndStructureForNextPipe() As Integer
        Dim pipeFoundCount As Integer = 0
        For Each pipe In ExportPipeGroup

            If pipe.pipeAeccObj.EndStructure Is Nothing OrElse pipe.pipeAeccObj.EndStructure.PartType <> Autodesk.AECC.Interop.Pipe.AeccPartType.aeccStructure Then
                Return pipeFoundCount
            End If

            Dim probablePipe As PipeRunPipe = FindPipeStartToEnd(pipe)

            If probablePipe Is Nothing Then Return pipeFoundCount

            pipeFoundCount += 1

        Next
        Return pipeFoundCount
    End Function

    ''' <summary>
    ''' Returns the first group pipe whose start structure has the same ObjectID as startPipe's end
    ''' structure, or Nothing. The caller must make sure startPipe has an end structure, as
    ''' LookToEndStructureForNextPipe does.
    ''' </summary>
    Public Function FindPipeStartToEnd(startPipe As PipeRunPipe) As PipeRunPipe
        Dim probablePipe As List(Of PipeRunPipe) = (From p As PipeRunPipe In ExportPipeGroup
                                                   Where p.pipeAeccObj.StartStructure IsNot Nothing AndAlso p.pipeAeccObj.StartStructure.ObjectID = startPipe.pipeAeccObj.EndStructure.ObjectID Select p).ToList
        If probablePipe.Count > 0 Then
            Return probablePipe(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the first group pipe whose end structure has the same ObjectID as startPipe's start
    ''' structure, or Nothing. The caller must make sure startPipe has a start structure. Unlike
    ''' FindPipeStartToEnd, this query has no null check on each candidate's end structure.
    ''' </summary>
    Public Function FindPipeEndToStart(startPipe As PipeRunPipe) As PipeRunPipe
        Dim probablePipe As List(Of PipeRunPipe) = (From p As PipeRunPipe In ExportPipeGroup
                                               Where p.pipeAeccObj.EndStructure.ObjectID = startPipe.pipeAeccObj.StartStructure.ObjectID Select p).ToList
        If probablePipe.Count > 0 Then
            Return probablePipe(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds each pipe's start and then end structure, skipping missing ones. A structure shared by
    ''' two pipes appears twice, because nothing removes duplicates.
    ''' </summary>
    Public Function GetStructures() As List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)
        Dim structures As New List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)
        For Each p As PipeRunPipe In ExportPipeGroup
            If p.pipeAeccObj.StartStructure IsNot Nothing Then
                structures.Add(p.pipeAeccObj.StartStructure)
            End If
            If p.pipeAeccObj.EndStructure IsNot Nothing Then
                structures.Add(p.pipeAeccObj.EndStructure)
            End If
        Next
        Return structures
    End Function

    Public Function GetHighStructure() As Autodesk.AECC.Interop.Pipe.AeccStructure
        If ExportPipeGroup.Count = 0 Then Return ExportPipeGroup(0).pipeAeccObj.GetHighEndStructure
        ' The starting point is the high-end structure of the first pipe in the list. If that
        ' structure has only one connected pipe, it is the end of the network and is returned at
        ' once.
        Dim StructEnd As Autodesk.AECC.Interop.Pipe.AeccStructure = ExportPipeGroup(0).pipeAeccObj.GetHighEndStructure
        If StructEnd Is Nothing Then Return Nothing
        If StructEnd.ConnectedPipesCount = 1 Then Return StructEnd
        ' The first pipe is marked as visited so that the search does not step back onto it.
        Dim pipesChecked As New List(Of String)
        pipesChecked.Add(ExportPipeGroup(0).pipeAeccObj.Name)
        Return GetNextHighestPipeStructure(StructEnd, ExportPipeGroup(0), pipesChecked)
    End Function

    ''' <summary>
    ''' Looks at each pipe connected to endStruct. The first one that is not currentPipe, has not
    ''' been visited and is in this group by name is followed to its high-end structure, and the
    ''' search recurses from there. It returns endStruct when no such pipe exists or when the next
    ''' pipe has no high-end structure. Only the first qualifying branch is followed at each
    ''' structure.
    ''' </summary>
    Public Function GetNextHighestPipeStructure(ByRef endStruct As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef currentPipe As PipeRunPipe, ByRef pipeNamesChecked As List(Of String)) As Autodesk.AECC.Interop.Pipe.AeccStructure
        For currentStructIndex As Integer = 0 To endStruct.ConnectedPipesCount - 1
            Dim newPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = endStruct.Item(currentStructIndex)
            If currentPipe.pipeAeccObj.Name <> newPipe.Name And pipeNamesChecked.Contains(newPipe.Name) = False Then
                If HasPipe(newPipe.Name) = True Then
                    pipeNamesChecked.Add(newPipe.Name)
                    Dim nextPipe As PipeRunPipe = GetPipe(newPipe.Name)
                    Dim nextStruct As Autodesk.AECC.Interop.Pipe.AeccStructure = nextPipe.pipeAeccObj.GetHighEndStructure
                    If nextStruct Is Nothing Then Return endStruct
                    Return GetNextHighestPipeStructure(nextStruct, nextPipe, pipeNamesChecked)
                End If
            End If
        Next
        Return endStruct
    End Function

    ''' <summary>
    ''' Sum of every pipe's 2D length, used as the divisor in the run slope calculations. A total of
    ''' zero makes those Double divisions give Infinity or NaN instead of throwing.
    ''' </summary>
    Public ReadOnly Property Length2D As Double
        Get
            Dim length As Double = 0
            For Each pipe As PipeRunPipe In ExportPipeGroup
                length += pipe.pipeAeccObj.Length2D
            Next
            Return length
        End Get
    End Property

    Public ReadOnly Property InnerDiameterOrWidth As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.InnerDiameterOrWidth
        End Get
    End Property


    Public ReadOnly Property InnerHeight As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.InnerHeight
        End Get
    End Property

    ''' <summary>
    ''' Unlike FirstPipeName, this uses StartPipeIndex, the pipe found by following structure
    ''' connections.
    ''' </summary>
    Public ReadOnly Property FirstPipe As PipeRunPipe
        Get
            If ExportPipeGroup.Count = 1 Then Return ExportPipeGroup(0)
            Return ExportPipeGroup(StartPipeIndex)
        End Get
    End Property

    ''' <summary>
    ''' The pipe at EndPipeIndex, or the only pipe.
    ''' </summary>
    Public ReadOnly Property EndPipe As PipeRunPipe
        Get
            If ExportPipeGroup.Count = 1 Then Return ExportPipeGroup(0)
            Return ExportPipeGroup(EndPipeIndex)
        End Get
    End Property
    ''' <summary>
    ''' The COM ObjectID of the pipe at list position 0.
    ''' </summary>
    Public ReadOnly Property ObjectId As Long
        Get
            Return ExportPipeGroup(0).pipeAeccObj.ObjectID
        End Get
    End Property
    ''' <summary>
    ''' Gives the slope in percent. GetFlipSlope sets the sign from the first pipe's flow direction
    ''' and elevations, and the sign is negated again when the first pipe is walked in the upstream
    ''' direction. Example: flow StartToEnd, start 100, end 98, length 100: flip is -1, so (100 -
    ''' 98) / 100 * -1 * -100 = 2.
    ''' </summary>
    Public Property Slope As Double
        Get
            Dim flipSlope As Integer = GetFlipSlope()
            If ExportPipeGroup(0).IsUpstreamDirection = True Then
                flipSlope *= -1
            End If

            If ExportPipeGroup.Count = 1 Then
                Return ExportPipeGroup(0).pipeAeccObj.Slope * flipSlope * -100
            End If
            If ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                Return ((ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Length2D) * flipSlope * -100
            ElseIf ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart Then
                Return ((ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Length2D) * flipSlope * -100
            ElseIf ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z > ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z Then
                Return ((ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z - ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z) / Length2D) * -100
            ElseIf ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z Then
                Return ((ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z - ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Length2D) * -100
            End If
        End Get
        Set(value As Double)
            ' The percent is turned back into a ratio with the getter's sign convention: 2 becomes
            ' -0.02.
            value = value / -100
            Dim flipSlope As Integer = GetFlipSlope()
            ' These three cases fix the start of each pipe and work out its end. The other cases
            ' fix the end of each pipe and work out its start.
            If (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And flipSlope = 1) Or
                (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And flipSlope = -1) Or
                (ExportPipeGroup(0).pipeAeccObj.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionBidirectional And ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) Then
                ''these directions don't need to be flipped
                Dim longDistance As Double = Double.MinValue
                ' Walks in list order, not by connection, so the result is a continuous chain only
                ' when the list is ordered along the run. Double.MinValue marks the first pipe,
                ' which keeps its own start Z. Each later pipe starts at the previous end.
                ' Example: ratio -0.02 on a 30-long pipe starting at 100 gives an end of 99.4, and
                ' 99.4 becomes the next start.
                For Each p As PipeRunPipe In ExportPipeGroup
                    If longDistance > Double.MinValue Then
                        p.pipeAeccObj.StartPoint.Z = longDistance
                    End If
                    p.pipeAeccObj.EndPoint.Z = p.pipeAeccObj.StartPoint.Z.RoundToPipeElevation + p.pipeAeccObj.Length2D.RoundToPipeElevation * value
                    longDistance = p.pipeAeccObj.EndPoint.Z
                Next
            Else
                Dim shortDistance As Double = Double.MinValue
                ' Same walk with the roles of the ends swapped: each pipe's start is its rounded
                ' end plus its rounded length times the ratio, and that start becomes the next
                ' pipe's end.
                For Each p As PipeRunPipe In ExportPipeGroup
                    If shortDistance > Double.MinValue Then
                        p.pipeAeccObj.EndPoint.Z = shortDistance
                    End If
                    p.pipeAeccObj.StartPoint.Z = p.pipeAeccObj.EndPoint.Z.RoundToPipeElevation + p.pipeAeccObj.Length2D.RoundToPipeElevation * value
                    shortDistance = p.pipeAeccObj.StartPoint.Z
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' Looks only at the first pipe in the list. It returns -1 for EndToStart with the end lower
    ''' than the start, or StartToEnd with the start higher than the end. Every other case returns
    ''' 1, including bidirectional and level pipes.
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
    ''' With several pipes, returns the angle of the pipe at the lower end of the run: the end pipe
    ''' when the run's start is higher, otherwise the start pipe, which also covers level ends.
    ''' </summary>
    Public ReadOnly Property DeflectionAngle As String
        Get
            If ExportPipeGroup.Count = 1 Then Return ExportPipeGroup(0).pipeAeccObj.GetDeflectionAngle
            If (ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint.Z > ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint.Z) Then
                Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.GetDeflectionAngle
            Else
                Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.GetDeflectionAngle
            End If
        End Get
    End Property

    Public ReadOnly Property PartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartFamily
        End Get
    End Property

    Public ReadOnly Property WallThickness As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.WallThickness
        End Get
    End Property

    ''' <summary>
    ''' Returns the COM position object of the start pipe, not a copy of its values.
    ''' </summary>
    Public ReadOnly Property StartPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndPoint
        End Get
    End Property

    ''' <summary>
    ''' Reads from the first pipe; writing sets the same description on every pipe.
    ''' </summary>
    Public Property Description As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.Description
        End Get
        Set(value As String)
            For Each pipe In ExportPipeGroup
                pipe.pipeAeccObj.Description = value
            Next
        End Set
    End Property

    Public ReadOnly Property PartSizeName As String
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartSizeName
        End Get
    End Property

    ''' <summary>
    ''' The getter reads the end pipe. The setter mirrors SetEndPointZ for the hydraulic grade line:
    ''' it writes the end pipe's HGLDown, takes one slope to the start pipe's HGLUp over the total
    ''' 2D length, and walks upstream, setting each HGLUp to HGLDown plus length times slope.
    ''' Example: HGLDown 95, start HGLUp 97 and total 100 give slope 0.02; a 40-long end pipe gets
    ''' HGLUp 95.8, and a 60-long pipe before it runs from 95.8 to 97.0.
    ''' </summary>
    Public Property HGLDown As Double
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.HGLDown = value
                Exit Property
            End If
            ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown = value
            Dim _slope As Double = (-ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown + ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp) / Me.Length2D
            Dim currentElev = value
            Dim currentPipe As PipeRunPipe = ExportPipeGroup(EndPipeIndex)
            For currentIndex = 0 To ExportPipeGroup.Count
                currentPipe.pipeAeccObj.HGLDown = currentElev
                currentElev = currentPipe.pipeAeccObj.HGLDown + currentPipe.pipeAeccObj.Length2D * _slope
                currentPipe.pipeAeccObj.HGLUp = currentElev
                currentPipe = currentPipe.GetUpStreamPipe(ExportPipeGroup)
                If currentPipe Is Nothing Then Exit For
            Next

        End Set
    End Property

    ''' <summary>
    ''' Same walk as the HGLDown setter, applied to the energy grade line values.
    ''' </summary>
    Public Property EGLDown As Double
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.EGLDown = value
                Exit Property
            End If
            ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown = value
            Dim _slope As Double = (-ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown + ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp) / Me.Length2D
            Dim currentElev = value
            Dim currentPipe As PipeRunPipe = ExportPipeGroup(EndPipeIndex)
            For currentIndex = 0 To ExportPipeGroup.Count
                currentPipe.pipeAeccObj.EGLDown = currentElev
                currentElev = currentPipe.pipeAeccObj.EGLDown + currentPipe.pipeAeccObj.Length2D * _slope
                currentPipe.pipeAeccObj.EGLUp = currentElev
                currentPipe = currentPipe.GetUpStreamPipe(ExportPipeGroup)
                If currentPipe Is Nothing Then Exit For
            Next

        End Set
    End Property
    ''' <summary>
    ''' Handle of the end pipe, not the first pipe in the list.
    ''' </summary>
    Public ReadOnly Property Handle As String
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.Handle
        End Get
    End Property
    ''' <summary>
    ''' The getter reads the start pipe. The setter writes the start pipe's HGLUp, takes a slope to
    ''' the end pipe's HGLDown over the total 2D length, and walks downstream, setting each HGLDown
    ''' to HGLUp plus length times slope. Example: HGLUp 97, end HGLDown 95 and total 100 give
    ''' -0.02, so a 40-long first pipe ends at 96.2.
    ''' </summary>
    Public Property HGLUp As Double
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.HGLUp = value
                Exit Property
            End If

            ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp = value
            Dim _slope As Double = (-ExportPipeGroup(StartPipeIndex).pipeAeccObj.HGLUp + ExportPipeGroup(EndPipeIndex).pipeAeccObj.HGLDown) / Me.Length2D
            Dim currentElev = value
            Dim currentPipe As PipeRunPipe = ExportPipeGroup(StartPipeIndex)
            For currentIndex = 0 To ExportPipeGroup.Count
                currentPipe.pipeAeccObj.HGLUp = currentElev
                currentElev = currentPipe.pipeAeccObj.HGLUp + currentPipe.pipeAeccObj.Length2D * _slope
                currentPipe.pipeAeccObj.HGLDown = currentElev
                currentPipe = currentPipe.GetDownStreamPipe(ExportPipeGroup)
                If currentPipe Is Nothing Then Exit For
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same downstream walk as the HGLUp setter, applied to the energy grade line values.
    ''' </summary>
    Public Property EGLUp As Double
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp
        End Get
        Set(value As Double)
            If ExportPipeGroup.Count = 1 Then
                ExportPipeGroup(0).pipeAeccObj.EGLUp = value
                Exit Property
            End If

            ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp = value
            Dim _slope As Double = (-ExportPipeGroup(StartPipeIndex).pipeAeccObj.EGLUp + ExportPipeGroup(EndPipeIndex).pipeAeccObj.EGLDown) / Me.Length2D
            Dim currentElev = value
            Dim currentPipe As PipeRunPipe = ExportPipeGroup(StartPipeIndex)
            For currentIndex = 0 To ExportPipeGroup.Count
                currentPipe.pipeAeccObj.EGLUp = currentElev
                currentElev = currentPipe.pipeAeccObj.EGLUp + currentPipe.pipeAeccObj.Length2D * _slope
                currentPipe.pipeAeccObj.EGLDown = currentElev
                currentPipe = currentPipe.GetDownStreamPipe(ExportPipeGroup)
                If currentPipe Is Nothing Then Exit For
            Next
        End Set
    End Property

    ''' <summary>
    ''' The structure at the open start of the run, which may be Nothing.
    ''' </summary>
    Public ReadOnly Property StartStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return ExportPipeGroup(StartPipeIndex).pipeAeccObj.StartStructure
        End Get
    End Property
    ''' <summary>
    ''' The structure at the open end of the run, which may be Nothing.
    ''' </summary>
    Public ReadOnly Property EndStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return ExportPipeGroup(EndPipeIndex).pipeAeccObj.EndStructure
        End Get
    End Property
    Public ReadOnly Property FlowDirection As Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection
        Get
            Return ExportPipeGroup(0).pipeAeccObj.FlowDirection
        End Get
    End Property

    Public ReadOnly Property PartDataRecord As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
        Get
            Return ExportPipeGroup(0).pipeAeccObj.PartDataRecord
        End Get
    End Property

    ''' <summary>
    ''' The getter reads the first pipe's COM field with context "Bedding_Type", and any exception
    ''' gives "Not Set". The setter instead looks up a .NET part data field named "Bed" on every
    ''' pipe and assigns the changed record back to PartData. Pipes whose record lacks that field
    ''' are skipped silently.
    ''' </summary>
    Public Property Bedding As String
        Get
            Try
                Dim bedTypeContext As Autodesk.AECC.Interop.Pipe.AeccPartDataField = ExportPipeGroup(0).pipeAeccObj.PartDataRecord.FindByContext("Bedding_Type")
                Return bedTypeContext.Tag.ToString
            Catch
                Return "Not Set"
            End Try
        End Get
        Set(value As String)
            ' ObjectId.GetObject needs a top transaction. Every pipe is changed in this one
            ' transaction, which is committed only after the loop.
            Using tx As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each pipe In ExportPipeGroup
                    Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj)
                    Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe = pipeID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim userDefinedPrtDataRec As Autodesk.Civil.DatabaseServices.PartDataRecord = civilPipe.PartData
                    Try
                        userDefinedPrtDataRec.GetDataFieldBy("Bed").Value = value
                        civilPipe.PartData = userDefinedPrtDataRec
                    Catch
                    End Try
                Next
                tx.Commit()
            End Using
        End Set
    End Property
    Public ReadOnly Property OuterDiameterOrWidth As Double
        Get
            Return ExportPipeGroup(0).pipeAeccObj.OuterDiameterOrWidth
        End Get
    End Property
    ''' <summary>
    ''' Sum of every pipe's 3D length.
    ''' </summary>
    Public ReadOnly Property Length3D As Double
        Get
            Dim length As Double = 0
            For Each pipe As PipeRunPipe In ExportPipeGroup
                length += pipe.pipeAeccObj.Length3D
            Next
            Return length
        End Get
    End Property

    ''' <summary>
    ''' Only the first pipe in the list is used, through its .NET pipe. Any param above 1 throws
    ''' ArgumentOutOfRangeException; no lower bound is checked here.
    ''' </summary>
    Public Function GetPointAtParam(param As Double) As Autodesk.AutoCAD.Geometry.Point3d
        If param <= 1 Then
            Return ExportPipeGroup(0).pipeAeccObj.GetNETPipe.GetPointAtParam(param)
        End If
        Throw New ArgumentOutOfRangeException(NameOf(param))
    End Function

    ''' <summary>
    ''' The largest MaximumCover of any pipe. The seed Double.MinValue makes sure the first pipe's
    ''' value replaces it.
    ''' </summary>
    Public ReadOnly Property MaxCover As Double
        Get
            If ExportPipeGroup.Count = 1 Then Return ExportPipeGroup(0).pipeAeccObj.MaximumCover
            Dim maxCoverValue As Double = Double.MinValue
            For currentIndex = 0 To ExportPipeGroup.Count - 1
                Dim p As PipeRunPipe = ExportPipeGroup(currentIndex)
                If p.pipeAeccObj.MaximumCover > maxCoverValue Then
                    maxCoverValue = p.pipeAeccObj.MaximumCover
                End If
            Next
            Return maxCoverValue
        End Get
    End Property

    ''' <summary>
    ''' The smallest MinimumCover of any pipe, seeded with Double.MaxValue.
    ''' </summary>
    Public ReadOnly Property MinCover As Double
        Get
            If ExportPipeGroup.Count = 1 Then Return ExportPipeGroup(0).pipeAeccObj.MinimumCover
            Dim minCoverValue As Double = Double.MaxValue
            For currentIndex = 0 To ExportPipeGroup.Count - 1
                Dim p As PipeRunPipe = ExportPipeGroup(currentIndex)
                If p.pipeAeccObj.MinimumCover < minCoverValue Then
                    minCoverValue = p.pipeAeccObj.MinimumCover
                End If
            Next
            Return minCoverValue
        End Get
    End Property

    ''' <summary>
    ''' The getter opens the first pipe through the .NET API, and any exception gives "Not Set". The
    ''' setter converts the text with CDbl for each pipe. Non-numeric text throws before Commit, so
    ''' the Using block disposes the transaction uncommitted and no pipe keeps a change.
    ''' </summary>
    Public Property FlowRate As String
        Get
            Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe

            Try
                civilPipe = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(ExportPipeGroup(0).pipeAeccObj).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Return civilPipe.FlowRate.ToString
            Catch
                Return "Not Set"
            End Try

        End Get
        Set(value As String)
            Using tx As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each pipe In ExportPipeGroup
                    Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    civilPipe.FlowRate = CDbl(value)
                Next
                tx.Commit()
            End Using
        End Set
    End Property

    ''' <summary>
    ''' The shared pipe list behind every member. Most members index element 0, so it must not be
    ''' empty. The cached start and end indices are positions in this list, so changing it other
    ''' than through AddPipe leaves them stale.
    ''' </summary>
    Public Property ExportPipeGroup As List(Of PipeRunPipe)

    Private _IgnoreNullStructure As Boolean

    Public Property IngoreNullStructure As Boolean
        Get
            Return _IgnoreNullStructure
        End Get
        Set(value As Boolean)
            _IgnoreNullStructure = value
        End Set
    End Property


    ''' <summary>
    ''' An empty name gives "". When summing, each pipe's value is parsed with Double.TryParse and
    ''' values that do not parse are skipped: "1.5", "x" and "2" give "3.5". Otherwise the first
    ''' pipe's raw text is returned.
    ''' </summary>
    Public Function GetUDP(ByRef udp As String, ShouldAddUdp As Boolean) As String
        If String.IsNullOrEmpty(udp) = True Then Return ""
        If ShouldAddUdp = True Then
            Dim sum As Double = 0
            For Each pipe As PipeRunPipe In ExportPipeGroup
                Dim dblVal As Double
                If Double.TryParse(pipe.pipeAeccObj.GetUDP(udp), dblVal) Then
                    sum += dblVal
                End If
            Next
            Return sum.ToString
        End If
        Return ExportPipeGroup(0).pipeAeccObj.GetUDP(udp)
    End Function

    ''' <summary>
    ''' For each pipe the description is mapped to a field name and the value is set through the
    ''' .NET part data. If that fails, a field named udp with value 0 is added to the COM record and
    ''' the set is tried once more. A second failure skips that pipe silently. Every pipe shares one
    ''' transaction, committed at the end.
    ''' </summary>
    Public Sub SetUDP(ByRef udp As String, ByRef udpValue As String)
        If String.IsNullOrEmpty(udp) = True Then Exit Sub

        Using tx As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each pipe As PipeRunPipe In ExportPipeGroup
                Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe.pipeAeccObj)
                Dim civilPipe As Autodesk.Civil.DatabaseServices.Pipe = pipeID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim userDefinedPrtDataRec As Autodesk.Civil.DatabaseServices.PartDataRecord = civilPipe.PartData
                Try
                    Dim partDataFieldInfo As PartDataFieldInfo = pipe.pipeAeccObj.GetContextByDescription(udp)
                    userDefinedPrtDataRec.GetDataFieldBy(partDataFieldInfo.Name).Value = udpValue
                    civilPipe.PartData = userDefinedPrtDataRec
                Catch
                    Try
                        pipe.pipeAeccObj.PartDataRecord.Append(udp, 0)
                        ' The record is read again so that it includes the field just added
                        ' through the COM record before the value is set.
                        userDefinedPrtDataRec = civilPipe.PartData
                        Dim partDataFieldInfo As PartDataFieldInfo = pipe.pipeAeccObj.GetContextByDescription(udp)
                        userDefinedPrtDataRec.GetDataFieldBy(partDataFieldInfo.Name).Value = udpValue
                        civilPipe.PartData = userDefinedPrtDataRec
                    Catch
                    End Try

                End Try
            Next
            tx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Matches on PipeName without regard to case, because of Option Compare Text.
    ''' </summary>
    Public Function HasPipe(pipeName As String) As Boolean

        Dim probablePipe As List(Of PipeRunPipe) = (From p As PipeRunPipe In ExportPipeGroup
                                               Where p.PipeName = pipeName Select p).ToList
        If probablePipe.Count > 0 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' The first pipe whose PipeName matches, ignoring case, or Nothing.
    ''' </summary>
    Public Function GetPipe(pipeName As String) As PipeRunPipe

        Dim probablePipe As List(Of PipeRunPipe) = (From p As PipeRunPipe In ExportPipeGroup
                                               Where p.PipeName = pipeName Select p).ToList
        If probablePipe.Count > 0 Then
            Return probablePipe(0)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Builds a new list and fills it through the recursive Add method below.
    ''' </summary>
    Shared Function GetSelectedPipesListAsPipeImportExportItems(currentPipeRun As PipeRun) _
     As List(Of PipeImportExportItem)
        Dim exportRunPipes As New List(Of PipeImportExportItem)

        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, exportRunPipes)

        Return exportRunPipes

    End Function


    ''' <summary>
    ''' Each pipe becomes its own item, followed by every pipe of its upstream run, depth first. So
    ''' the order is a pipe, then its whole upstream tree, then the next pipe of this run.
    ''' </summary>
    Shared Sub AddSelectedPipesAsPipeImportExportItems(currentPipeRun As PipeRun,
                                                       ByRef exportRunPipes As List(Of PipeImportExportItem))
        For Each selectedPipe As PipeRunPipe In currentPipeRun.PipeRunPipeList
            exportRunPipes.Add(selectedPipe.ToPipeImportExportItem)

            If selectedPipe.UpstreamPipeRun IsNot Nothing Then
                AddSelectedPipesAsPipeImportExportItems(selectedPipe.UpstreamPipeRun, exportRunPipes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first process item whose PipeName matches, ignoring case, or Nothing.
    ''' </summary>
    Shared Function FindPipeProcessItem(pipeName As String, pipeIsLoaded As PipeImportExportProcessItems) _
        As PipeImportExportProcessItem

        Dim firstPipe As PipeImportExportProcessItem = (From p As PipeImportExportProcessItem In pipeIsLoaded.Items
                                                        Where p.PipeName = pipeName Select p).FirstOrDefault
        Return firstPipe
    End Function

    ''' <summary>
    ''' Starting from the first pipe in the list, walks downstream or upstream among the selected
    ''' pipes. Each pipe reached is added to this group and removed from the caller's selectedPipes
    ''' list, and its process item is marked loaded. If a neighbour fails the property check,
    ''' AddPipe throws and the walk stops, leaving that neighbour in selectedPipes. The start pipe
    ''' is already in the group, so its AddPipe call does nothing.
    ''' </summary>
    Public Sub GetConnectedPipes(selectedPipes As List(Of PipeRunPipe), GoDownStream As Boolean,
                                 pipeIsLoaded As PipeImportExportProcessItems)
        Dim startPipeForCollection As PipeRunPipe
        Dim shortList As New List(Of PipeRunPipe)
        ' A copy made before any removals, so neighbour lookups still see every pipe that was
        ' selected at the start.
        shortList = selectedPipes.ToList
        startPipeForCollection = ExportPipeGroup(0)
        If Not startPipeForCollection Is Nothing Then
            ' The first pipe must have a process item in pipeIsLoaded, because the result is used
            ' without a null check. Each neighbour's item, where it has one, is set too.
            Dim tempPipeIsLoaded As PipeImportExportProcessItem = PipeImportExportItem.FindPipeProcessItem(startPipeForCollection.pipeAeccObj.Name, pipeIsLoaded)
            tempPipeIsLoaded.IsLoaded = True
            Do Until startPipeForCollection Is Nothing
                AddPipe(startPipeForCollection)
                RemovePipeByName(selectedPipes, startPipeForCollection.PipeName)

                If GoDownStream Then
                    startPipeForCollection = startPipeForCollection.GetDownStreamPipe(shortList)
                Else
                    startPipeForCollection = startPipeForCollection.GetUpStreamPipe(shortList)
                End If

                If startPipeForCollection IsNot Nothing Then
                    tempPipeIsLoaded = PipeImportExportItem.FindPipeProcessItem(startPipeForCollection.pipeAeccObj.Name, pipeIsLoaded)
                    If tempPipeIsLoaded IsNot Nothing Then tempPipeIsLoaded.IsLoaded = True
                End If

            Loop
        End If
    End Sub

    ''' <summary>
    ''' Removes every pipe with that name, ignoring case. The matches are collected into a list
    ''' first, because removing from shortPipeList while enumerating a query over it would throw.
    ''' </summary>
    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe), pipeName As String)
        Dim pipesToRemove As List(Of PipeRunPipe) = (From p As PipeRunPipe In shortPipeList
                                                Where p.PipeName = pipeName Select p).ToList

        For Each pipe As PipeRunPipe In pipesToRemove
            shortPipeList.Remove(pipe)
        Next
    End Sub

End Class
