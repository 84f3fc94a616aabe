' Wraps one or more connected pipe-network pipes so they can be read and edited as a single run,
' and ExportPipeGroup is the shared list every member works on. The constructor and AddPipe
' validate that list through HasSameProperties, which is why size values such as diameter or wall
' thickness are read from the first pipe alone. StartPipeIndex and EndPipeIndex find the two ends
' of the structure chain on first use and cache them. The elevation, HGL and EGL setters write one
' end, then walk from pipe to pipe through PipeRunPipe's upstream or downstream lookup, spreading
' one overall slope across the run. Writes through the .NET pipe API open objects for write, and
' each either starts its own transaction or relies on one the caller already holds.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PipeImportExportItem

    ''' <summary>
    ''' The item keeps the caller's list instance, not a copy, so later changes to that list show
    ''' here too. The result of HasSameProperties is discarded; a mismatch throws out of the
    ''' constructor. An empty list fails at Item(0).
    ''' </summary>
    Public Sub New(ByRef Pipes As List(Of PipeRunPipe))
        Me.ExportPipeGroup = Pipes
        HasSameProperties()
    End Sub


    ''' <summary>
    ''' Every pipe is checked against the first pipe for alignment name, inner diameter or width,
    ''' inner height and wall thickness, using exact equality. At most one pipe may carry area
    ''' xdata. A failure is reported by the exception it throws, with its own message, never by a
    ''' False result.
    ''' </summary>
    Public Function HasSameProperties() As Boolean
        Dim PipeName As String = Me.ExportPipeGroup.Item(0).pipeAeccObj.GetAlignmentName
        Dim Diameter As Double = Me.ExportPipeGroup.Item(0).pipeAeccObj.InnerDiameterOrWidth
        Dim Height As Double = Me.ExportPipeGroup.Item(0).pipeAeccObj.InnerHeight
        Dim WallThick As Double = Me.ExportPipeGroup.Item(0).pipeAeccObj.WallThickness
        ' Records whether an earlier pipe in the loop had area xdata. For pipes A (has it), B
        ' (none) and C (has it), the check passes at A and B and throws at C.
        Dim hasAreaXdata As Boolean = False
        For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
            'Alignment Check
            If Not Pipe.pipeAeccObj.GetAlignmentName = PipeName Then
                Throw New Exception("Alignment Name Different")
            End If
            ' Doubles are compared exactly, so sizes that differ only by rounding noise still
            ' count as different.
            If Not Pipe.pipeAeccObj.InnerDiameterOrWidth = Diameter Then
                Throw New Exception("Diameter Different")
            End If
            If Not Pipe.pipeAeccObj.InnerHeight = Height Then
                Throw New Exception("Height Different")
            End If
            If Not Pipe.pipeAeccObj.WallThickness = WallThick Then
                Throw New Exception("Wall Thickness Different")
            End If
            Dim hasArea As Boolean = Pipe.pipeAeccObj.HasAreaXData()
            If hasAreaXdata And hasArea Then
                Throw New Exception("Has Duplicate Area XData")
            End If
            If hasArea Then hasAreaXdata = True
        Next

        'All Must Pass
        Return True
    End Function
    ''' <summary>
    ''' The pipe is appended before validation, and a mismatch takes it out again before the
    ''' exception goes on. Adding a new pipe clears both cached end indices so they are found again
    ''' on the next read. A pipe already present changes nothing.
    ''' </summary>
    Public Sub AddPipe(ByRef pipe As PipeRunPipe)
        If Not Me.ExportPipeGroup.Contains(pipe) Then
            Me.ExportPipeGroup.Add(pipe)
            Try
                Me.HasSameProperties()
            Catch
                Me.ExportPipeGroup.Remove(pipe)
                ' A bare Throw rethrows the same exception and keeps its original stack trace.
                Throw
            End Try
            _StartPipeIndex = -1
            _EndPipeIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Gives every pipe in the group the same part family and size through the .NET Pipe object.
    ''' GetObject needs a transaction the caller has already started; none is opened here.
    ''' partSizeObjId must resolve to a PartSize, because its rules style is read on every pass.
    ''' </summary>
    Public Sub SwapPartFamilyAndSize(ByRef prtFamId As ObjectId, ByRef partSizeObjId As ObjectId)
        For Each gPipe As PipeRunPipe In Me.ExportPipeGroup
            Dim gId As ObjectId = DBObject.FromAcadObject(gPipe.pipeAeccObj)
            Dim aPipe As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(gId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
            Dim partsize As Autodesk.Civil.DatabaseServices.Styles.PartSize = TryCast(partSizeObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
            ' The style is read before the swap and written back afterwards, so each pipe keeps
            ' its display style whatever the swap assigns.
            Dim styleId As ObjectId = aPipe.StyleId
            aPipe.SwapPartFamilyAndSize(prtFamId, partSizeObjId)
            aPipe.RuleSetStyleId = partsize.RulesStyleId
            aPipe.StyleId = styleId
        Next
    End Sub

    ''' <summary>
    ''' Pipes of part type 10 first get the part size that GetPartSizeIdByInnerDiameter picks from
    ''' their own family with the "LARGER" option. Only when that size, times SizeMultiplier, still
    ''' misses the target is the interop resize tried, and a failure there is swallowed. Pipes of
    ''' any other part type go straight to the interop resize, and its exceptions propagate.
    ''' </summary>
    Public Sub ResizeByInnerDiaOrWidth(ByVal csPartFamilyGuid As String, ByVal dInnerDiaOrWidth As Double, ByVal bUseClosestSize As Boolean, ByVal PipeNtwrkPartValues As PipeNetworkPartValues, ByVal SizeMultiplier As Integer)
        For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
            If Pipe.pipeAeccObj.PartType = 10 Then
                Dim gId As ObjectId = DBObject.FromAcadObject(Pipe.pipeAeccObj)
                Dim aPipe As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(gId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                ' The interop PartFamily property is read late-bound through reflection, and the
                ' returned object is then turned into an ObjectId for the .NET API.
                Dim prtFamId As ObjectId = DBObject.FromAcadObject(Pipe.pipeAeccObj.GetType().InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty, Nothing, Pipe.pipeAeccObj, New Object() {}))
                Dim partsizeID As ObjectId = PipeNtwrkPartValues.GetPartSizeIdByInnerDiameter(prtFamId, dInnerDiaOrWidth, "LARGER")
                Dim partsize As Autodesk.Civil.DatabaseServices.Styles.PartSize = TryCast(partsizeID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
                Dim styleId As ObjectId = aPipe.StyleId
                aPipe.SwapPartFamilyAndSize(prtFamId, partsizeID)
                ' A part size without a rules style leaves the pipe's current rule set in place.
                If Not partsize.RulesStyleId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
                    aPipe.RuleSetStyleId = partsize.RulesStyleId
                End If
                aPipe.StyleId = styleId
                ' Example: after the swap the inner diameter is 0.45, SizeMultiplier is 1000 and
                ' the target is 450. Then 0.45 × 1000 equals 450, so no second resize happens.
                ' With a target of 500 the interop resize runs.
                If Not (Pipe.pipeAeccObj.InnerDiameterOrWidth * SizeMultiplier).ApproximatelyEquals(dInnerDiaOrWidth) Then
                    Try
                        ' The style is saved and restored around the interop resize, the same as
                        ' after the swap above.
                        Dim savedPipeStyle = Pipe.pipeAeccObj.Style
                        Pipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                        Pipe.pipeAeccObj.Style = savedPipeStyle
                    Catch

                    End Try
                End If
            Else
                Dim savedPipeStyle = Pipe.pipeAeccObj.Style
                Pipe.pipeAeccObj.ResizeByInnerDiaOrWidth(csPartFamilyGuid, dInnerDiaOrWidth, bUseClosestSize)
                Pipe.pipeAeccObj.Style = savedPipeStyle
            End If
        Next

    End Sub
    ''' <summary>
    ''' Acts only when the first pipe's swept shape is 3; otherwise nothing changes. It searches
    ''' that pipe's part family for a size filter whose "PipeInnerHeight" field has a tag equal to
    ''' heightValue, then swaps every pipe to it under the given family GUID. If no filter matches,
    ''' no pipe is touched. CDbl throws on a tag that is not numeric.
    ''' </summary>
    Public Sub ResizeByInnerHeight(ByVal csPartFamilyGuid As String, ByVal heightValue As Double, ByVal bUseClosestSize As Boolean)
        If Me.ExportPipeGroup.Item(0).pipeAeccObj.SweptShape = 3 Then
            Dim partFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily = Me.ExportPipeGroup.Item(0).pipeAeccObj.PartFamily
            Dim partSize As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter
            For Each ps As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter In partFamily.SizeFilters
                For Each part As Autodesk.AECC.Interop.Pipe.AeccPartDataField In ps.PartDataRecord
                    If part.ContextString = "PipeInnerHeight" Then
                        If CDbl(part.Tag) = heightValue Then
                            partSize = ps
                            ' The jump only leaves the inner loop over data fields, and the outer
                            ' loop over filters goes on. When several filters match, the last
                            ' matching one is the one used.
                            GoTo gotpartsize
                        End If
                    End If
                Next
gotpartsize:
            Next
            ' Every group pipe receives the same filter, and its style is restored after the swap.
            If Not partSize Is Nothing Then
                For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                    Dim savedPipeStyle = Pipe.pipeAeccObj.Style
                    Pipe.pipeAeccObj.SwapPartFamilyAndSize(csPartFamilyGuid, partSize)
                    Pipe.pipeAeccObj.Style = savedPipeStyle
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls the interop Update on each pipe in list order.
    ''' </summary>
    Public Sub Update()
        For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
            Pipe.pipeAeccObj.Update()
        Next
    End Sub

    Public Property PipeIsLoaded As Boolean = False


    ''' <summary>
    ''' With one pipe, only its start Z is written. Otherwise the start pipe's start Z is set first,
    ''' so the overall slope below uses the new value: (end pipe end Z − new start Z) ÷ the summed
    ''' 2D length of all group pipes. The walk then goes downstream from the start pipe. Each pipe's
    ''' end Z becomes its rounded start Z plus its own 2D length times that slope, and the next
    ''' pipe's start Z takes that end value.
    ''' </summary>
    Public Sub SetStartPointZ(ByVal newZvalue As Double)

        If Me.ExportPipeGroup.Count = 1 Then
            Me.ExportPipeGroup.Item(0).pipeAeccObj.StartPoint.Z = newZvalue
        Else
            Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z = newZvalue

            Dim overallSlope As Double = ((-Me.ExportPipeGroup.Item(StartPipeIndex).pipeAeccObj.StartPoint.Z) + Me.ExportPipeGroup.Item(EndPipeIndex).pipeAeccObj.EndPoint.Z) / Me.Length2D
            Dim localZ As Double = newZvalue
            Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(StartPipeIndex)

            ' Example: new start Z is 100, end Z is 98 and the total length is 200, so the slope
            ' is −0.01. A first pipe 50 long ends at 100 + 50 × −0.01 = 99.5, if rounding leaves
            ' 100 unchanged, and the next pipe starts at 99.5. The loop bound caps the walk, and a
            ' missing downstream pipe ends it early.
            For index = 0 To Me.ExportPipeGroup.Count
                curpipe.pipeAeccObj.StartPoint.Z = localZ
                localZ = curpipe.pipeAeccObj.StartPoint.Z.RoundToPipeElevation + curpipe.pipeAeccObj.Length2D * overallSlope
                curpipe.pipeAeccObj.EndPoint.Z = localZ
                curpipe = curpipe.GetDownStreamPipe(Me.ExportPipeGroup)
                If curpipe Is Nothing Then
                    Exit For
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Mirror of SetStartPointZ. The end pipe's end Z is set first, the slope is (new end Z − start
    ''' Z) ÷ total 2D length, and the walk goes upstream. Each start Z is end Z minus length times
    ''' slope, with no rounding. Example: new end 95, start 100 and total 250 give a slope of −0.02;
    ''' a last pipe 100 long gets start Z 95 + 2 = 97.
    ''' </summary>
    Public Sub SetEndPointZ(ByVal newZValue As Double)
        If Me.ExportPipeGroup.Count = 1 Then

            Me.ExportPipeGroup.Item(0).pipeAeccObj.EndPoint.Z = newZValue
        Else

            Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z = newZValue
            Dim overallSlope As Double = (Me.ExportPipeGroup.Item(EndPipeIndex).pipeAeccObj.EndPoint.Z - Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z) / Me.Length2D
            Dim localZ As Double = newZValue
            Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(Me.EndPipeIndex)
            For index = 0 To Me.ExportPipeGroup.Count
                curpipe.pipeAeccObj.EndPoint.Z = localZ
                localZ = curpipe.pipeAeccObj.EndPoint.Z - curpipe.pipeAeccObj.Length2D * overallSlope
                curpipe.pipeAeccObj.StartPoint.Z = localZ
                curpipe = curpipe.GetUpStreamPipe(Me.ExportPipeGroup)
                If (curpipe Is Nothing) Then
                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Reads the first list entry, which is not necessarily the start of the chain. FirstPipe
    ''' resolves the chain start instead.
    ''' </summary>
    Public ReadOnly Property FirstPipeName As String
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.Name
        End Get
    End Property

    ''' <summary>
    ''' A single pipe returns its interop name. Several pipes return their PipeName values joined by
    ''' "~~" in list order, for example "P1~~P2~~P3". Setting the name is supported for a single
    ''' pipe only.
    ''' </summary>
    Public Property Name As String
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.Name
            Else
                Dim pipenames As New List(Of String)
                For Each Pipe As PipeRunPipe In Me._ExportPipeGroup
                    pipenames.Add(Pipe.PipeName)
                Next
                Dim nameStr As String = String.Join("~~", pipenames.ToArray())
                Return nameStr
            End If
        End Get
        Set(ByVal value As String)
            If Me.ExportPipeGroup.Count = 1 Then
                Me.ExportPipeGroup.Item(0).pipeAeccObj.Name = value
            Else
                Throw New NotImplementedException("Not Implemented")
            End If
        End Set
    End Property
    ''' <summary>
    ''' −1 means the chain start has not been found yet. AddPipe puts it back to −1.
    ''' </summary>
    Private _StartPipeIndex As Integer = -1
    ''' <summary>
    ''' A single pipe always gives 0. Otherwise the cached value is returned once it is 0 or more,
    ''' and the search runs only when nothing is cached. A value set here is returned unchanged, and
    ''' setting −1 forces the next read to search again.
    ''' </summary>
    Public Property StartPipeIndex As Integer
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                _StartPipeIndex = 0
                Return _StartPipeIndex
            Else
                If _StartPipeIndex > -1 Then
                    Return _StartPipeIndex
                End If
                _StartPipeIndex = LookToStartStructureForNextPipe()
                Return _StartPipeIndex
            End If
        End Get
        Set(ByVal value As Integer)
            _StartPipeIndex = value
        End Set
    End Property
    ''' <summary>
    ''' −1 means the chain end has not been found yet. AddPipe puts it back to −1, as it does for
    ''' the start index.
    ''' </summary>
    Private _EndPipeIndex As Integer = -1
    Public Property EndPipeIndex As Integer
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                _EndPipeIndex = 0
                Return _EndPipeIndex
            Else
                If _EndPipeIndex > -1 Then
                    Return _EndPipeIndex
                End If
                _EndPipeIndex = LookToEndStructureForNextPipe()
                Return _EndPipeIndex
            End If
        End Get
        Set(ByVal value As Integer)
            _EndPipeIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Walks the list in order and returns the index of the first pipe whose start structure is
    ''' missing, is not part type 101, or is the end structure of no group pipe. Example: A starts
    ''' at S1 and B ends at S1, so A passes. B starts at S0, where no pipe ends, so the result is 1.
    ''' If every pipe passes, the result equals the list count.
    ''' </summary>
    Public Function LookToStartStructureForNextPipe() As Integer
        Dim index As Integer = 0
        For Each gPipe As PipeRunPipe In Me.ExportPipeGroup
            If gPipe.pipeAeccObj.StartStructure Is Nothing OrElse Not gPipe.pipeAeccObj.StartStructure.PartType = 101 Then
                Return index
            End If
            If Me.FindPipeEndToStart(gPipe) Is Nothing Then Return index
            index += 1
        Next
        Return index
    End Function
    ''' <summary>
    ''' Mirror of LookToStartStructureForNextPipe on the downstream side. It returns the index of
    ''' the first pipe whose end structure is missing, is not part type 101, or is the start
    ''' structure of no group pipe. If every pipe passes, the result is the list count.
    ''' </summary>
    Public Function LookToEndStructureForNextPipe() As Integer
        Dim index As Integer = 0
        For Each gPipe As PipeRunPipe In Me.ExportPipeGroup
            If gPipe.pipeAeccObj.EndStructure Is Nothing OrElse Not gPipe.pipeAeccObj.EndStructure.PartType = 101 Then
                Return index
            End If
            If Me.FindPipeStartToEnd(gPipe) Is Nothing Then Return index
            index += 1
        Next
        Return index
    End Function
    ''' <summary>
    ''' Returns the first group pipe whose start structure is this pipe's end structure, or Nothing.
    ''' A group pipe without a start structure is passed over.
    ''' </summary>
    Public Function FindPipeStartToEnd(ByVal startPipe As PipeRunPipe) As PipeRunPipe
        ' The passed pipe's EndStructure is read without a check. LookToEndStructureForNextPipe
        ' calls this only after confirming that structure is not Nothing.
        Dim collectedPipes = (From p In Me.ExportPipeGroup Where p.pipeAeccObj.StartStructure IsNot Nothing AndAlso p.pipeAeccObj.StartStructure.ObjectID = startPipe.pipeAeccObj.EndStructure.ObjectID Select p).ToList()
        If collectedPipes.Count > 0 Then
            Return collectedPipes(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first group pipe whose end structure is the passed pipe's start structure, or
    ''' Nothing. Every group pipe's EndStructure is read, so each needs one for the query to
    ''' complete.
    ''' </summary>
    Public Function FindPipeEndToStart(ByVal startPipe As PipeRunPipe) As PipeRunPipe
        Dim collectedPipes = (From p In Me.ExportPipeGroup Where p.pipeAeccObj.EndStructure.ObjectID = startPipe.pipeAeccObj.StartStructure.ObjectID Select p).ToList()
        If collectedPipes.Count > 0 Then
            Return collectedPipes(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Collects both end structures of every pipe and skips missing ones, without removing repeats.
    ''' Two pipes that share a middle structure give four entries, with the middle one listed twice.
    ''' </summary>
    Public Function GetStructures() As List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)
        Dim stuct As New List(Of Autodesk.AECC.Interop.Pipe.AeccStructure)
        For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
            If Not Pipe.pipeAeccObj.StartStructure Is Nothing Then stuct.Add(Pipe.pipeAeccObj.StartStructure)
            If Not Pipe.pipeAeccObj.EndStructure Is Nothing Then stuct.Add(Pipe.pipeAeccObj.EndStructure)
        Next
        Return stuct
    End Function
    Public Function GetHighStructure() As Autodesk.AECC.Interop.Pipe.AeccStructure
        If Me.ExportPipeGroup.Count = 0 Then
            Return Me.ExportPipeGroup(0).pipeAeccObj.GetHighEndStructure()
        Else

            ' Starts from the first list pipe's high-end structure. A structure with only one
            ' connected pipe ends the search at once. Otherwise the recursive walk follows other
            ' group pipes, and the first pipe's name is pre-marked as visited so the walk does not
            ' come back to it.
            Dim currentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = Me.ExportPipeGroup.Item(0).pipeAeccObj.GetHighEndStructure()
            If currentStructure Is Nothing Then Return Nothing
            If currentStructure.ConnectedPipesCount = 1 Then Return currentStructure
            Dim pipeNamesStr As New List(Of String)
            pipeNamesStr.Add(Me.ExportPipeGroup.Item(0).pipeAeccObj.Name)
            Return GetNextHighestPipeStructure(currentStructure, Me.ExportPipeGroup.Item(0), pipeNamesStr)

        End If

    End Function
    ''' <summary>
    ''' At endStruct, the first connected pipe that is not currentPipe, is not yet visited and
    ''' belongs to this group is marked visited and followed to its own high-end structure,
    ''' recursively. Only that first match is followed. The current structure is returned when no
    ''' connected pipe qualifies or the next pipe has no high-end structure. The visited list stops
    ''' the walk from cycling.
    ''' </summary>
    Public Function GetNextHighestPipeStructure(ByRef endStruct As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef currentPipe As PipeRunPipe, ByRef pipeNamesChecked As List(Of String)) As Autodesk.AECC.Interop.Pipe.AeccStructure
        For idx As Integer = 0 To endStruct.ConnectedPipesCount - 1
            Dim pipe1 = endStruct.ConnectedPipe(idx)
            ' VB's And does not short-circuit, so all three tests run for every connected pipe.
            ' HasPipe matches against PipeName, while this line compares interop names.
            If currentPipe.pipeAeccObj.Name <> pipe1.Name And Not pipeNamesChecked.Contains(pipe1.Name) And HasPipe(pipe1.Name) Then
                pipeNamesChecked.Add(pipe1.Name)
                Dim nextPipe As PipeRunPipe = GetPipe(pipe1.Name)
                Dim nextStruct As Autodesk.AECC.Interop.Pipe.AeccStructure = nextPipe.pipeAeccObj.GetHighEndStructure
                If nextStruct Is Nothing Then Return endStruct
                Return GetNextHighestPipeStructure(nextStruct, nextPipe, pipeNamesChecked)
            End If
        Next
        Return endStruct
    End Function
    ''' <summary>
    ''' Sums every pipe in the list, whether or not it lies on the walked chain. It is the divisor
    ''' in the slope calculations, where a zero total gives infinity or NaN in Double division
    ''' rather than an exception.
    ''' </summary>
    Public ReadOnly Property Length2D As Double
        Get
            Dim f As Double = 0
            For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                f += Pipe.pipeAeccObj.Length2D
            Next
            Return f
        End Get
    End Property

    ''' <summary>
    ''' Taken from the first pipe. HasSameProperties keeps this value equal across the whole group.
    ''' </summary>
    Public ReadOnly Property InnerDiameterOrWidth As Double
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.InnerDiameterOrWidth
        End Get
    End Property
    Public ReadOnly Property InnerHeight As Double
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.InnerHeight
        End Get
    End Property

    ''' <summary>
    ''' For several pipes, the pipe at the chain start found through StartPipeIndex.
    ''' </summary>
    Public ReadOnly Property FirstPipe As PipeRunPipe
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0)
            Else
                Return Me.ExportPipeGroup.Item(Me.StartPipeIndex)
            End If
        End Get
    End Property
    Public ReadOnly Property EndPipe As PipeRunPipe
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0)
            Else
                Return Me.ExportPipeGroup.Item(Me.EndPipeIndex)
            End If
        End Get
    End Property
    ''' <summary>
    ''' The interop ObjectID of the first list pipe. Handle, by contrast, comes from the end pipe.
    ''' </summary>
    Public ReadOnly Property ObjectId As Long
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.ObjectID
        End Get
    End Property

    ''' <summary>
    ''' Returned as a percentage with sign adjustments. flipSlope comes from GetFlipSlope and is
    ''' negated again when the first pipe is marked as upstream direction. For one pipe, a stored
    ''' slope of 0.02 with flip 1 gives 0.02 × 1 × −100 = −2.
    ''' </summary>
    Public Property Slope As Double
        Get
            Dim flipSlope As Integer = GetFlipSlope()
            If ExportPipeGroup.Item(0).IsUpstreamDirection Then
                flipSlope = flipSlope * -1
            End If
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.Slope * flipSlope * -100
            Else
                'Slope Between first and last pipe
                If Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 1 Then
                    Return (Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z - Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z) / Me.Length2D * flipSlope * -100
                ElseIf Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 2 Then
                    Return (Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z - Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z) / Me.Length2D * flipSlope * -100
                ElseIf Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z > Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z Then
                    Return (Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z - Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z) / Me.Length2D * -100
                ElseIf Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z > Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z Then
                    Return (Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z - Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z) / Me.Length2D * -100
                End If
            End If

        End Get
        Set(ByVal value As Double)
            ' Converts the percentage back to a ratio. For example, −1 becomes 0.01.
            value = value / -100
            Dim flipSlope As Integer = GetFlipSlope()
            ' VB's And binds tighter than Or, so this is three alternatives, each pairing a flow
            ' direction with a flip or elevation test. The true branch sets end elevations from
            ' start elevations; the other branch does the reverse.
            If Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 1 And flipSlope = 1 _
                Or Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 2 And flipSlope = -1 _
                Or Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 0 And (Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z > Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z) Then

                ' Pipes are visited in list order, not along the structure chain. From the second
                ' pipe on, each start Z takes the previous end Z. Example: ratio 0.01, start 100
                ' and length 50 give an end of 100.5, and the next pipe starts at 100.5.
                Dim prevValue = Double.MinValue
                For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                    If prevValue > Double.MinValue Then
                        Pipe.pipeAeccObj.StartPoint.Z = prevValue
                    End If
                    Pipe.pipeAeccObj.EndPoint.Z = Pipe.pipeAeccObj.StartPoint.Z.RoundToPipeElevation() + Pipe.pipeAeccObj.Length2D.RoundToPipeElevation() * value
                    prevValue = Pipe.pipeAeccObj.EndPoint.Z
                Next
            Else
                ' Same chaining in the other direction. Each start Z is derived from the rounded
                ' end Z, and the next pipe's end Z takes that start value.
                Dim prevValue = Double.MinValue
                For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                    If prevValue > Double.MinValue Then
                        Pipe.pipeAeccObj.EndPoint.Z = prevValue
                    End If
                    Pipe.pipeAeccObj.StartPoint.Z = Pipe.pipeAeccObj.EndPoint.Z.RoundToPipeElevation() + Pipe.pipeAeccObj.Length2D.RoundToPipeElevation() * value
                    prevValue = Pipe.pipeAeccObj.StartPoint.Z
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Looks at the first list pipe only. It returns −1 when the flow direction is 2 and the end
    ''' lies below the start, or the direction is 1 and the start lies above the end; otherwise it
    ''' returns 1. Example: direction 1, start 100 and end 98 give −1.
    ''' </summary>
    Private Function GetFlipSlope() As Integer
        If Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 2 And Me.ExportPipeGroup.Item(0).pipeAeccObj.EndPoint.Z < Me.ExportPipeGroup.Item(0).pipeAeccObj.StartPoint.Z Then
            Return -1
        ElseIf Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection = 1 And Me.ExportPipeGroup.Item(0).pipeAeccObj.StartPoint.Z > Me.ExportPipeGroup.Item(0).pipeAeccObj.EndPoint.Z Then
            Return -1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' For several pipes, returns the deflection angle of the end pipe when the chain's start is
    ''' higher than its end, and of the start pipe otherwise.
    ''' </summary>
    Public ReadOnly Property DeflectionAngle As String
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.GetDeflectionAngle()
            Else
                If Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint.Z > Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint.Z Then
                    Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.GetDeflectionAngle()
                Else
                    Return Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.GetDeflectionAngle()
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property PartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.PartFamily
        End Get
    End Property
    Public ReadOnly Property WallThickness As Double
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.WallThickness
        End Get
    End Property
    Public ReadOnly Property StartPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartPoint
        End Get
    End Property
    Public ReadOnly Property EndPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Get
            Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndPoint
        End Get
    End Property
    ''' <summary>
    ''' The getter reads the first pipe. The setter writes the same text to every pipe.
    ''' </summary>
    Public Property Description As String
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.Description
        End Get
        Set(ByVal value As String)
            For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                Pipe.pipeAeccObj.Description = value
            Next
        End Set
    End Property
    Public ReadOnly Property PartSizeName As String
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.PartSizeName
        End Get
    End Property
    ''' <summary>
    ''' The getter reads the chain's end pipe. The setter writes the end pipe first, then computes
    ''' the slope from the start pipe's HGLUp and walks upstream. Each pipe's HGLUp becomes its
    ''' HGLDown plus length times slope, and the next pipe's HGLDown takes that value. Example:
    ''' value 90, start HGLUp 95 and total length 250 give a slope of 0.02. A last pipe 100 long
    ''' gets HGLUp 92, and the next upstream pipe gets HGLDown 92.
    ''' </summary>
    Public Property HGLDown As Double
        Get
            Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.HGLDown
        End Get
        Set(ByVal value As Double)
            If Me.ExportPipeGroup.Count = 1 Then
                Me.ExportPipeGroup.Item(0).pipeAeccObj.HGLDown = value
            Else
                Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.HGLDown = value

                Dim overallSlope As Double = (-Me.ExportPipeGroup.Item(EndPipeIndex).pipeAeccObj.HGLDown + Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.HGLUp) / Me.Length2D
                Dim localHgl As Double = value
                Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(Me.EndPipeIndex)

                For index = 0 To Me.ExportPipeGroup.Count
                    curpipe.pipeAeccObj.HGLDown = localHgl
                    localHgl = curpipe.pipeAeccObj.HGLDown + curpipe.pipeAeccObj.Length2D * overallSlope
                    curpipe.pipeAeccObj.HGLUp = localHgl
                    curpipe = curpipe.GetUpStreamPipe(Me.ExportPipeGroup)
                    If (curpipe Is Nothing) Then
                        Exit For
                    End If
                Next
            End If

        End Set
    End Property
    ''' <summary>
    ''' Same as HGLDown but for the energy grade line. The variable named localHgl holds EGL values
    ''' here.
    ''' </summary>
    Public Property EGLDown As Double
        Get
            Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EGLDown
        End Get
        Set(ByVal value As Double)
            If Me.ExportPipeGroup.Count = 1 Then
                Me.ExportPipeGroup.Item(0).pipeAeccObj.EGLDown = value
            Else
                Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EGLDown = value

                Dim overallSlope As Double = (-Me.ExportPipeGroup.Item(EndPipeIndex).pipeAeccObj.EGLDown + Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.EGLUp) / Me.Length2D
                Dim localHgl As Double = value
                Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(Me.EndPipeIndex)

                For index = 0 To Me.ExportPipeGroup.Count
                    curpipe.pipeAeccObj.EGLDown = localHgl
                    localHgl = curpipe.pipeAeccObj.EGLDown + curpipe.pipeAeccObj.Length2D * overallSlope
                    curpipe.pipeAeccObj.EGLUp = localHgl
                    curpipe = curpipe.GetUpStreamPipe(Me.ExportPipeGroup)
                    If (curpipe Is Nothing) Then
                        Exit For
                    End If
                Next
            End If

        End Set
    End Property


    ''' <summary>
    ''' Taken from the chain's end pipe, unlike ObjectId, which uses the first list pipe.
    ''' </summary>
    Public ReadOnly Property Handle As String
        Get
            Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.Handle
        End Get
    End Property
    ''' <summary>
    ''' The getter reads the chain's start pipe. The setter writes the start pipe first, takes the
    ''' slope toward the end pipe's HGLDown and walks downstream, setting each pipe's HGLDown and
    ''' carrying it on as the next pipe's HGLUp. Example: value 95, end HGLDown 90 and total length
    ''' 250 give a slope of −0.02. A first pipe 100 long gets HGLDown 93.
    ''' </summary>
    Public Property HGLUp As Double
        Get
            Return Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.HGLUp
        End Get
        Set(ByVal value As Double)
            If Me.ExportPipeGroup.Count = 1 Then
                Me.ExportPipeGroup.Item(0).pipeAeccObj.HGLUp = value
            Else
                Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.HGLUp = value

                Dim overallSlope As Double = (-Me.ExportPipeGroup.Item(StartPipeIndex).pipeAeccObj.HGLUp + Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.HGLDown) / Me.Length2D
                Dim localHgl As Double = value
                Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(Me.StartPipeIndex)

                For index = 0 To Me.ExportPipeGroup.Count
                    curpipe.pipeAeccObj.HGLUp = localHgl
                    localHgl = curpipe.pipeAeccObj.HGLUp + curpipe.pipeAeccObj.Length2D * overallSlope
                    curpipe.pipeAeccObj.HGLDown = localHgl
                    curpipe = curpipe.GetDownStreamPipe(Me.ExportPipeGroup)
                    If (curpipe Is Nothing) Then
                        Exit For
                    End If
                Next
            End If

        End Set
    End Property
    ''' <summary>
    ''' Energy grade line counterpart of HGLUp, with the same downstream walk.
    ''' </summary>
    Public Property EGLUp As Double
        Get
            Return Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.EGLUp
        End Get
        Set(ByVal value As Double)
            If Me.ExportPipeGroup.Count = 1 Then
                Me.ExportPipeGroup.Item(0).pipeAeccObj.EGLUp = value
            Else
                Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.EGLUp = value

                Dim overallSlope As Double = (-Me.ExportPipeGroup.Item(StartPipeIndex).pipeAeccObj.EGLUp + Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EGLDown) / Me.Length2D
                Dim localHgl As Double = value
                Dim curpipe As PipeRunPipe = Me.ExportPipeGroup.Item(Me.StartPipeIndex)

                For index = 0 To Me.ExportPipeGroup.Count
                    curpipe.pipeAeccObj.EGLUp = localHgl
                    localHgl = curpipe.pipeAeccObj.EGLUp + curpipe.pipeAeccObj.Length2D * overallSlope
                    curpipe.pipeAeccObj.EGLDown = localHgl
                    curpipe = curpipe.GetDownStreamPipe(Me.ExportPipeGroup)
                    If (curpipe Is Nothing) Then
                        Exit For
                    End If
                Next
            End If

        End Set
    End Property
    Public ReadOnly Property StartStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return Me.ExportPipeGroup.Item(Me.StartPipeIndex).pipeAeccObj.StartStructure
        End Get
    End Property
    Public ReadOnly Property EndStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return Me.ExportPipeGroup.Item(Me.EndPipeIndex).pipeAeccObj.EndStructure
        End Get
    End Property
    Public ReadOnly Property FlowDirection As Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.FlowDirection
        End Get
    End Property
    Public ReadOnly Property PartDataRecord As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.PartDataRecord
        End Get
    End Property
    ''' <summary>
    ''' The getter reads the interop field with context "Bedding_Type" from the first pipe. Any
    ''' failure, such as a missing field, yields "Not Set". The setter opens its own transaction and
    ''' writes the field "Bed" through the .NET part data of each pipe. It writes the record back so
    ''' the change is stored, silently skips pipes without that field, and commits once at the end.
    ''' </summary>
    Public Property Bedding As String
        Get
            Try
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.PartDataRecord.FindByContext("Bedding_Type").Tag.ToString()

            Catch
                Return "Not Set"
            End Try
        End Get
        Set(ByVal value As String)
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                    Dim gId As ObjectId = DBObject.FromAcadObject(Pipe.pipeAeccObj)
                    Dim aPipe As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(gId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                    Dim pData As Autodesk.Civil.DatabaseServices.PartDataRecord = aPipe.PartData
                    Try
                        pData.GetDataFieldBy("Bed").Value = value
                        aPipe.PartData = pData
                    Catch
                    End Try
                Next
                tr.Commit()
            End Using
        End Set
    End Property
    Public ReadOnly Property OuterDiameterOrWidth As Double
        Get
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.OuterDiameterOrWidth
        End Get
    End Property
    ''' <summary>
    ''' Sum over every list pipe, like Length2D.
    ''' </summary>
    Public ReadOnly Property Length3D As Double
        Get
            Dim f As Double = 0
            For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                f += Pipe.pipeAeccObj.Length3D
            Next
            Return f
        End Get
    End Property
    ''' <summary>
    ''' Only the first pipe in the list is used. A param above 1 lies past its end and raises an
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetPointAtParam(ByVal param As Double) As Autodesk.AutoCAD.Geometry.Point3d
        If param <= 1 Then
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.GetNETPipe().GetPointAtParam(param)
        End If
        Throw New ArgumentOutOfRangeException(NameOf(param))
    End Function
    ''' <summary>
    ''' A single pipe returns its own value. Several pipes return the largest maximum cover among
    ''' them; covers of 1.2, 2.5 and 1.8 give 2.5.
    ''' </summary>
    Public ReadOnly Property MaxCover As Double
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.MaximumCover
            Else
                Dim largestMaxCover As Double = Double.MinValue
                For idx = 0 To Me.ExportPipeGroup.Count - 1
                    Dim pipe As PipeRunPipe = Me.ExportPipeGroup.Item(idx)
                    If pipe.pipeAeccObj.MaximumCover > largestMaxCover Then largestMaxCover = pipe.pipeAeccObj.MaximumCover
                Next
                Return largestMaxCover
            End If

        End Get
    End Property
    ''' <summary>
    ''' Smallest minimum cover across the group; covers of 1.2, 2.5 and 1.8 give 1.2.
    ''' </summary>
    Public ReadOnly Property MinCover As Double
        Get
            If Me.ExportPipeGroup.Count = 1 Then
                Return Me.ExportPipeGroup.Item(0).pipeAeccObj.MinimumCover
            Else
                Dim smallestMin As Double = Double.MaxValue
                For idx = 0 To Me.ExportPipeGroup.Count - 1
                    Dim pipe As PipeRunPipe = Me.ExportPipeGroup.Item(idx)
                    If pipe.pipeAeccObj.MinimumCover < smallestMin Then smallestMin = pipe.pipeAeccObj.MinimumCover
                Next
                Return smallestMin
            End If

        End Get
    End Property
    ''' <summary>
    ''' The getter opens the first pipe through the .NET API without starting a transaction here.
    ''' Any exception, including the lack of an active transaction, yields "Not Set". The setter
    ''' converts the string with CDbl inside its own transaction. A non-numeric value throws on the
    ''' first pipe before anything is written, and leaving the Using block without Commit aborts the
    ''' transaction.
    ''' </summary>
    Public Property FlowRate As String
        Get
            Try
                Dim gid As ObjectId = DBObject.FromAcadObject(Me.ExportPipeGroup.Item(0).pipeAeccObj)
                Dim pipe = CType(gid.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                Return pipe.FlowRate.ToString()
            Catch ex As Exception
                Return "Not Set"
            End Try
        End Get
        Set(ByVal value As String)
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                    Dim gId As ObjectId = DBObject.FromAcadObject(Pipe.pipeAeccObj)
                    Dim aPipe As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(gId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                    aPipe.FlowRate = CDbl(value)
                Next
                tr.Commit()
            End Using
        End Set
    End Property
    ''' <summary>
    ''' The list that every member reads. Most members index Item(0) or the chain indices, so they
    ''' assume at least one entry.
    ''' </summary>
    Public Property ExportPipeGroup As List(Of PipeRunPipe)
    Public Property IngoreNullStructure As Boolean
    ''' <summary>
    ''' An empty or Nothing name returns "". In add mode, each pipe's value that parses as a Double
    ''' is summed and the rest are skipped; "2.5", "x" and "1" give "3.5". Parsing and ToString use
    ''' the current culture. Otherwise the first pipe's raw value is returned.
    ''' </summary>
    Public Function GetUDP(ByRef udp As String, ByVal ShouldAddUdp As Boolean) As String
        If String.IsNullOrEmpty(udp) Then Return ""
        If ShouldAddUdp Then
            Dim TotalV As Double = 0
            For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                Dim PipeVal As Double = 0
                If Double.TryParse(Pipe.pipeAeccObj.GetUDP(udp), PipeVal) Then
                    TotalV = TotalV + PipeVal
                End If
            Next
            Return TotalV.ToString()
        Else
            Return Me.ExportPipeGroup.Item(0).pipeAeccObj.GetUDP(udp)
        End If

    End Function
    ''' <summary>
    ''' Does nothing for an empty name. For each pipe, the field is located by its description and
    ''' set by its internal name. If that fails, the field is appended to the interop record with 0
    ''' and the lookup is retried. A second failure is swallowed, and that pipe stays unchanged. All
    ''' pipes share one transaction, committed at the end.
    ''' </summary>
    Public Sub SetUDP(ByRef udp As String, ByRef udpValue As String)
        If String.IsNullOrEmpty(udp) Then Return
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            For Each Pipe As PipeRunPipe In Me.ExportPipeGroup
                Dim gId As ObjectId = DBObject.FromAcadObject(Pipe.pipeAeccObj)
                Dim aPipe As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(gId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                Dim pData As Autodesk.Civil.DatabaseServices.PartDataRecord = aPipe.PartData
                Try
                    Dim udpcon As PartDataFieldInfo = GetContextByDescription(Pipe.pipeAeccObj, udp)

                    pData.GetDataFieldBy(udpcon.Name).Value = udpValue
                    aPipe.PartData = pData
                Catch
                    Try
                        Pipe.pipeAeccObj.PartDataRecord.Append(udp, 0)
                        ' PartData is read again after the interop append, so the record being
                        ' edited includes the new field.
                        pData = aPipe.PartData
                        Dim udpcon As PartDataFieldInfo = GetContextByDescription(Pipe.pipeAeccObj, udp)
                        pData.GetDataFieldBy(udpcon.Name).Value = udpValue
                        aPipe.PartData = pData
                    Catch
                    End Try

                End Try
            Next
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Matches on PipeName, not the interop name.
    ''' </summary>
    Public Function HasPipe(ByVal pipeName As String) As Boolean
        Dim collectedPipes = (From p In Me.ExportPipeGroup Where p.PipeName = pipeName Select p).ToList()
        If collectedPipes.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first pipe whose PipeName matches, or Nothing.
    ''' </summary>
    Public Function GetPipe(ByVal pipeName As String) As PipeRunPipe
        Dim collectedPipes = (From p In Me.ExportPipeGroup Where p.PipeName = pipeName Select p).ToList()
        If collectedPipes.Count > 0 Then
            Return collectedPipes(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Produces one item per pipe across the run and all its upstream runs.
    ''' </summary>
    Public Shared Function GetSelectedPipesListAsPipeImportExportItems(ByVal currentPipeRun As PipeRun) As List(Of PipeImportExportItem)
        Dim exportRunPipes As New List(Of PipeImportExportItem)
        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, exportRunPipes)
        Return exportRunPipes
    End Function
    ''' <summary>
    ''' Depth-first: each pipe is added, then its upstream run is expanded before the next pipe of
    ''' the current run. For run R1 = [A, B], where A has upstream run R2 = [C], the order is A, C,
    ''' B.
    ''' </summary>
    Public Shared Sub AddSelectedPipesAsPipeImportExportItems(ByVal currentPipeRun As PipeRun, ByRef exportRunPipes As List(Of PipeImportExportItem))

        For Each pipe As PipeRunPipe In currentPipeRun.PipeRunPipeList
            exportRunPipes.Add(pipe.ToPipeImportExportItem)
            If Not pipe.UpstreamPipeRun Is Nothing Then
                AddSelectedPipesAsPipeImportExportItems(pipe.UpstreamPipeRun, exportRunPipes)
            End If
        Next

    End Sub
    ''' <summary>
    ''' First process item with that PipeName, or Nothing.
    ''' </summary>
    Public Shared Function FindPipeProcessItem(pipeName As String, pipeIsLoaded As PipeImportExportProcessItems) As PipeImportExportProcessItem
        Return (From p In pipeIsLoaded.Items Where p.PipeName = pipeName Select p).FirstOrDefault()
    End Function
    ''' <summary>
    ''' Grows this item from its first list pipe by walking downstream or upstream. Each pipe
    ''' reached is added, removed from the caller's selectedPipes and marked loaded. The first pipe
    ''' is already in the group, so its AddPipe call changes nothing. The first process-item lookup
    ''' must succeed, while later ones may find none. A pipe that fails HasSameProperties throws out
    ''' of the walk, and pipes handled before it stay added and removed.
    ''' </summary>
    Public Sub GetConnectedPipes(ByVal selectedPipes As List(Of PipeRunPipe), ByVal GoDownStream As Boolean, ByVal pipeIsLoaded As PipeImportExportProcessItems)
        Dim shortPipeList As New List(Of PipeRunPipe)
        ' A copy is taken before any removal, so neighbour lookups still see pipes already taken
        ' out of selectedPipes.
        shortPipeList = selectedPipes.ToList
        Dim curPipe As PipeRunPipe = ExportPipeGroup.Item(0)
        If Not curPipe Is Nothing Then
            Dim foundPipeId = FindPipeProcessItem(curPipe.pipeAeccObj.Name, pipeIsLoaded)
            foundPipeId.IsLoaded = True
            While Not curPipe Is Nothing
                AddPipe(curPipe)
                RemovePipeByName(selectedPipes, curPipe.PipeName)
                If GoDownStream Then
                    curPipe = curPipe.GetDownStreamPipe(shortPipeList)
                Else
                    curPipe = curPipe.GetUpStreamPipe(shortPipeList)
                End If
                If Not curPipe Is Nothing Then
                    foundPipeId = FindPipeProcessItem(curPipe.pipeAeccObj.Name, pipeIsLoaded)
                    If foundPipeId IsNot Nothing Then foundPipeId.IsLoaded = True
                End If
            End While
        End If


    End Sub
    ''' <summary>
    ''' Matches are gathered into their own list first, then each is removed. Every entry with that
    ''' name is dropped, duplicates included.
    ''' </summary>
    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe), pipeName As String)
        Dim FoundPipes As List(Of PipeRunPipe) = (From p In shortPipeList Where p.PipeName = pipeName Select p).ToList
        For Each fp In FoundPipes
            shortPipeList.Remove(fp)
        Next

    End Sub

End Class
