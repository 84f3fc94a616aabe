Public Class PipeRun
    Property PipeRunName As String
    Property PipeRunPipeList As New List(Of PipeRunPipe)
    Property IsMainLine As Boolean
    Property CurrentPipe As PipeRunPipe
    Public Property UdpTotalsForRun As New UDPTotals 'AKA Aggreagate
    Property IncludeAsDownStreamPipeRun As Boolean ' True: For finding dowstream pipes for hydraulic calculations. False: For the original selected pipe that we wnat to sort of ignore.
    '.Includes just used for selecting hydraulics structure end elevation and other times that I want to sort of ignore a pipe.


    Public ReadOnly Property AeccPipeList As List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
        Get
            ' The list is initialised but still settable to Nothing, and then an empty list is
            ' returned.
            If PipeRunPipeList Is Nothing Then
                Return New List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
            Else
                Return PipeRunPipeList.Select(Function(p) p.pipeAeccObj).ToList
            End If
        End Get
    End Property

    Public Sub New(pipeRunNum As String)
        PipeRunName = pipeRunNum
        IncludeAsDownStreamPipeRun = True
    End Sub

    Public Shared Function GetUniquePipeList(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRunPipe)
        Dim listOfPipes As New List(Of PipeRunPipe)
        Dim uniquePipeNames As New List(Of String)
        For Each pipe In listOfPipesRaw
            ' Pipes are matched by drawing object name. The first occurrence is kept and input
            ' order is preserved.
            If uniquePipeNames.Contains(pipe.pipeAeccObj.Name) Then
                'skip it
            Else
                listOfPipes.Add(pipe)
                uniquePipeNames.Add(pipe.pipeAeccObj.Name)
            End If
        Next
        Return listOfPipes
    End Function
    Public Shared Function SortProvidedAeccPipesIntoRuns(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRun)
        Dim listOfRuns As New List(Of PipeRun)
        Dim listOfPipes As New List(Of PipeRunPipe)
        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns Entering ")

        Dim orderdPipeCollection As List(Of PipeRunPipe) = GetUniquePipeList(listOfPipesRaw)
        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns after get unique pipe list  ")
        'For finding the main run, will have some sort of search that looks for the most upstream Elevation
        '  We want a list of Pipe Ordered by highest pipe to lowest pipe
        ' Then we take the first pipe and start searching for the pipe that share the start of the End structure name. If there are more than one then we look for one that is the same size..... If still if there is none or more than one then we...... something
        '  example 2-out    need to look for 3-in or 3-out   2-out  --- 2-#into structure from 2-out?----- 2-#out from 3-out-----2#out from 3-in
        '   when we end up with nothing, then get of the first pipe added that isn't the last one added
        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns after making orded list of pipes ")
        ' Each run is seeded with the highest pipe still unassigned, so runs start at their
        ' upstream end.
        listOfPipes = orderdPipeCollection.OrderByDescending(Function(p) p.HighEndElev).ToList
        Dim counter As Integer = 0
        Do While listOfPipes.Count > 0
            ' Runs are named "0", "1", ... in creation order until one of the naming methods
            ' renames them.
            Dim newRun As New PipeRun(counter.ToString)
            newRun.CurrentPipe = listOfPipes(0)
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Processing " & counter.ToString & " Pipe: " & newRun.CurrentPipe.PipeName)
            newRun.PipeRunPipeList.Add(listOfPipes(0))
            listOfPipes.RemoveAt(0)
            newRun.IsMainLine = True
            Dim notDoneFindingDownStreamPipes As Boolean = True
            Do While notDoneFindingDownStreamPipes
                DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Going to get next pipe")
                Dim nextPipe As PipeRunPipe = GetNextPipe(newRun.CurrentPipe, listOfPipes)
                notDoneFindingDownStreamPipes = (nextPipe IsNot Nothing)
                If nextPipe IsNot Nothing Then
                    DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe " & nextPipe.PipeName)
                    newRun.CurrentPipe = nextPipe
                    newRun.PipeRunPipeList.Add(nextPipe)
                    ' Taking each found pipe out of the candidates keeps a pipe in one run only,
                    ' and lets the inner loop end because the candidate list shrinks on every
                    ' step.
                    listOfPipes.Remove(nextPipe) ' remove it so that we don't check it again
                Else
                    DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe not foud ")
                End If
            Loop
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Finished this run")
            counter += 1
            ' After the walk, the run is reordered high to low by elevation rather than by
            ' connection order. OrderByDescending is stable, so ties keep walk order.
            newRun.PipeRunPipeList = newRun.PipeRunPipeList.OrderByDescending(Function(obj) obj.GetHighestPipeElevation).ToList()

            listOfRuns.Add(newRun)
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Added this run to the list of runs")
        Loop
        Return listOfRuns
    End Function

    Private Shared Function GetNextPipe(ByRef currentPipe As PipeRunPipe, ByRef listOfPipes As List(Of PipeRunPipe)) As PipeRunPipe
        'We're going to assume knowledge of pipe direction is unknown. So we're going to make sure that the end of the pipe that's not attached to the currentPipe is at ~the same elevation the next pipe is at the high end.
        'This caused a problem with some electric that crossed over water vales.

        '2024.09.03 - I had problem with pipe run going in circles where it ended up not finding any pipes connencted on the high end.
        Dim upStreamStructure As String = currentPipe.StructureNameLowEnd
        ' A pipe with no structure at its low end ends the run.
        If String.IsNullOrEmpty(upStreamStructure) Then
            Return Nothing
        Else
            ' VB's And binds tighter than Or, and neither short-circuits. A pipe qualifies if its
            ' high end sits at this structure, or if it is level (start Z about equal to end Z)
            ' and either end touches the structure. Level pipes have no defined high end.
            Dim nextPipeCollection = listOfPipes.Where(Function(p) p.StructureNameHighEnd = upStreamStructure Or
                                                           p.pipeAeccObj.StartPoint.Z.ApproximatelyEquals(p.pipeAeccObj.EndPoint.Z) And
                                                           (p.StructureNameStart = upStreamStructure Or p.StructureNameEnd = upStreamStructure)).Select(Function(p) p).ToList


            If nextPipeCollection.Count = 0 Then
                Return Nothing
            ElseIf nextPipeCollection.Count = 1 Then
                Return nextPipeCollection(0)
            Else
                'We have more than 1 pipe
                'so we want to see if there is one with the same diameter. as most times we hope to not change pipe size within a pipe run, or have a pipe run that has only part of the pipe entering into the hydraulics structure
                Dim currentDiameter As Double = currentPipe.pipeAeccObj.InnerDiameterOrWidth
                ' Diameter is compared with exact Double equality. Pipes whose low end is this
                ' same structure are left out, so the walk does not turn back uphill into the
                ' structure.
                Dim nextPipesWithSameSizeCollection = nextPipeCollection.Where(Function(p) p.pipeAeccObj.InnerDiameterOrWidth = currentDiameter And p.StructureNameLowEnd <> upStreamStructure).Select(Function(p) p).ToList
                If nextPipesWithSameSizeCollection.Any = True Then
                    Return nextPipesWithSameSizeCollection(0)
                Else
                    ' Otherwise the first candidate in list order that does not drain into this
                    ' structure wins. If every candidate drains into it, the run ends below.
                    For Each p In nextPipeCollection
                        'should we also make sure we aren't picking up the pipe from the other end. ?
                        If p.StructureNameLowEnd <> upStreamStructure Then
                            Return p
                        End If
                    Next
                End If
            End If
            Return Nothing
        End If


    End Function

    Public Sub SetPipeRunNameByFirstPipe()
        If PipeRunPipeList.Count > 0 Then
            ' The name is the text before the first hyphen, for example "12-3" gives "12". A name
            ' without a hyphen is used whole.
            Dim pipeNameAsList As List(Of String) = PipeRunPipeList(0).PipeName.Split("-"c).ToList()
            If pipeNameAsList.Count > 0 Then
                PipeRunName = pipeNameAsList(0)
            Else
                PipeRunName = PipeRunPipeList(0).PipeName
            End If

        End If
    End Sub
    Public Sub SetPipeRunNameByRangeOfPipes()
        If PipeRunPipeList.Count = 1 Then
            SetPipeRunNameByFirstPipe()
            Return
        End If
        If PipeRunPipeList.Count > 1 Then

            ' This depends on the current list order, for example "P1 to P7" when high to low, and
            ' "P7 to P1" after a reversal.
            PipeRunName = PipeRunPipeList.First().PipeName & " to " & PipeRunPipeList.Last().PipeName
        End If
    End Sub


    Function GetSavedPipeRunNames() As List(Of String)
        Dim PipeRunNames As New List(Of String)

        For Each pipe In PipeRunPipeList
            ' Distinct names are returned in first-seen order.
            Dim pipeRunNameStr As String = pipe.GetPipeRunName()
            If Not PipeRunNames.Contains(pipeRunNameStr) Then
                PipeRunNames.Add(pipeRunNameStr)
            End If
        Next
        Return PipeRunNames
    End Function

    Function GetLastPipe() As PipeRunPipe
        If PipeRunPipeList.Count > 0 Then
            Return PipeRunPipeList.Last()
        Else
            Return Nothing
        End If
    End Function
    Function HasPipeName(pipeNameToCheck As String) As Boolean
        Return PipeRunPipeList.Select(Function(p) p.PipeName).ToList.Contains(pipeNameToCheck)
    End Function

    Shared Function GetPipeRunByPipeName(ByRef pipeRuns As List(Of PipeRun), pipeName As String) As PipeRun
        ' If a pipe name appears in more than one run, the first run in the list is returned.
        Dim pipeRun = pipeRuns.Where(Function(p) p.HasPipeName(pipeName)).Select(Function(p) p).ToList

        If pipeRun.Count > 0 Then Return pipeRun(0)
        Return Nothing
    End Function
    Public Function GetPipe(pipeName As String) As PipeRunPipe
        Dim retPipe = PipeRunPipeList.Where(Function(p) p.PipeName = pipeName).Select(Function(p) p).ToList

        If retPipe.Count > 0 Then Return retPipe(0)
        Return Nothing
    End Function
    ''' <summary>
    ''' The flag is set on every pipe, but the list is reversed on every call whatever the argument.
    ''' Two calls with the same value restore the original order.
    ''' </summary>
    Public Sub ChangePipeDirection(isUpstreamDirection As Boolean)
        For Each pipe In PipeRunPipeList
            pipe.IsUpstreamDirection = isUpstreamDirection
        Next
        PipeRunPipeList.Reverse()
    End Sub
End Class
