''' <summary>
''' Groups pipes into ordered runs that follow the network downhill from structure to structure.
''' SortProvidedAeccPipesIntoRuns drops repeated names and orders the remaining pipes by high-end
''' elevation. It then repeatedly starts a run with the highest remaining pipe and uses GetNextPipe
''' to step to the pipe leaving that pipe's low-end structure. Each claimed pipe is removed from the
''' shared work list, so no pipe lands in two runs. The instance members then name runs, look up
''' pipes and flip the direction of finished runs.
''' </summary>
Public Class PipeRun
    Public Property PipeRunName As String
    Public Property PipeRunPipeList As List(Of PipeRunPipe)
    Public Property IsMainLine As Boolean
    Public Property CurrentPipe As PipeRunPipe
    Public Property UdpTotalsForRun As UDPTotals
    Public Property IncludeAsDownStreamPipeRun As Boolean
    ''' <summary>
    ''' Builds a new list on every read, in the run's current pipe order, and returns an empty list
    ''' rather than Nothing when the pipe list is unset.
    ''' </summary>
    Public ReadOnly Property AeccPipeList As List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
        Get
            If PipeRunPipeList Is Nothing Then
                Return New List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
            Else
                Return (From p In PipeRunPipeList
                        Select p.pipeAeccObj).ToList
            End If
        End Get
    End Property
    ''' <summary>
    ''' Allocates the pipe list and totals so callers can add pipes straight away; downstream
    ''' inclusion starts on.
    ''' </summary>
    Public Sub New(ByVal pipeRunNum As String)
        PipeRunPipeList = New List(Of PipeRunPipe)
        UdpTotalsForRun = New UDPTotals
        PipeRunName = pipeRunNum
        IncludeAsDownStreamPipeRun = True
    End Sub

    ''' <summary>
    ''' Keeps the first pipe seen for each Civil 3D pipe name and keeps input order, so names A, B,
    ''' A give A, B; the caller's list is not changed.
    ''' </summary>
    Public Shared Function GetUniquePipeList(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRunPipe)
        Dim currentUniquePipeList As New List(Of PipeRunPipe)
        Dim foundPipeNames As New List(Of String)
        For Each pipe As PipeRunPipe In listOfPipesRaw
            If foundPipeNames.Contains(pipe.pipeAeccObj.Name) Then
                Continue For
            Else
                currentUniquePipeList.Add(pipe)
                foundPipeNames.Add(pipe.pipeAeccObj.Name)
            End If
        Next
        Return currentUniquePipeList
    End Function

    Public Shared Function SortProvidedAeccPipesIntoRuns(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRun)
        Dim listOfRunsDone As New List(Of PipeRun)
        Dim listOfPipesToProcess As New List(Of PipeRunPipe)

        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns Entering ")
        Dim currentUniquePipeList As List(Of PipeRunPipe) = GetUniquePipeList(listOfPipesRaw)
        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns after get unique pipe list  ")
        Dim SortedListOfPipesByHeight As List(Of PipeRunPipe) = currentUniquePipeList
        DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns after making orded list of pipes ")

        ' Highest high end first, so each new run is seeded from the top of whatever pipes are
        ' still unclaimed.
        listOfPipesToProcess = (
                    From p In SortedListOfPipesByHeight
                    Order By p.HighEndElev Descending).ToList
        Dim pipeRunCount As Integer = 0
        Dim stopping As Boolean = False
        ' Each pass builds one run and removes at least its seed pipe, so the loop ends once every
        ' pipe is assigned.
        Do While listOfPipesToProcess.Count > 0

            Dim currentRun As New PipeRun(pipeRunCount.ToString)
            currentRun.CurrentPipe = listOfPipesToProcess(0)
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Processing " & pipeRunCount.ToString & " Pipe: " & currentRun.CurrentPipe.PipeName)
            currentRun.PipeRunPipeList.Add(listOfPipesToProcess(0))
            listOfPipesToProcess.RemoveAt(0)
            ' Every run built here is flagged as a main line.
            currentRun.IsMainLine = True

            Dim goFindNextPipe As Boolean = True
            ' CurrentPipe advances to each appended pipe, so the next search starts from the
            ' newest pipe's low-end structure; the loop stops when no candidate is found.
            Do While goFindNextPipe
                Dim nextPipeOfCurrRun As PipeRunPipe
                DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Going to get next pipe")
                nextPipeOfCurrRun = GetNextPipe(currentRun.CurrentPipe, listOfPipesToProcess)
                goFindNextPipe = nextPipeOfCurrRun IsNot Nothing
                If nextPipeOfCurrRun IsNot Nothing Then
                    DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe " & nextPipeOfCurrRun.PipeName)
                    currentRun.CurrentPipe = nextPipeOfCurrRun
                    currentRun.PipeRunPipeList.Add(nextPipeOfCurrRun)
                    ' Taking the pipe out of the shared list stops later runs, and this run, from
                    ' picking it again.
                    listOfPipesToProcess.Remove(nextPipeOfCurrRun)
                Else
                    DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe not foud ")
                End If
            Loop
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Finished this run")

            pipeRunCount += 1
            ' The finished run is re-sorted by highest pipe elevation, which can differ from the
            ' order in which the pipes were walked.
            currentRun.PipeRunPipeList = (
                    From obj In currentRun.PipeRunPipeList
                    Order By obj.GetHighestPipeElevation Descending).ToList
            listOfRunsDone.Add(currentRun)
            DebugProc.ddebug(1, "SortProvidedAeccPipesIntoRuns    Added this run to the list of runs")
        Loop
        Return listOfRunsDone
    End Function
    ''' <summary>
    ''' Candidates are pipes whose high-end structure is the current pipe's low-end structure, plus
    ''' flat pipes whose ends are at about the same Z and that touch that structure at either end.
    ''' Only unclaimed pipes in listOfPipes are searched. With several candidates, a pipe with the
    ''' same inner diameter whose low end is elsewhere wins. If none matches, the first candidate
    ''' whose low end is elsewhere is used. If every candidate drains back into the current
    ''' structure, there is no next pipe.
    ''' </summary>
    Private Shared Function GetNextPipe(ByRef currentPipe As PipeRunPipe, ByRef listOfPipes As List(Of PipeRunPipe)) As PipeRunPipe
        Dim objName As String = currentPipe.StructureNameLowEnd
        ' A pipe with no low-end structure ends the run.
        If String.IsNullOrEmpty(objName) Then Return Nothing
        Dim listOfPipeBelowCurr As List(Of PipeRunPipe) = (From p In listOfPipes
                                                           Where p.StructureNameHighEnd = objName Or (p.pipeAeccObj.StartPoint.Z.ApproximatelyEquals(p.pipeAeccObj.EndPoint.Z) _
                                                          And (p.StructureNameStart = objName Or p.StructureNameEnd = objName))
                                                           Select p).ToList
        If listOfPipeBelowCurr.Count = 0 Then
            'No Pipe is below found
            Return Nothing
        ElseIf listOfPipeBelowCurr.Count = 1 Then
            ' A single candidate is returned without the low-end check, so a flat pipe whose low
            ' end is the current structure can still extend the run.
            Return listOfPipeBelowCurr(0)
        Else
            Dim currentID As Double = currentPipe.pipeAeccObj.InnerDiameterOrWidth
            Dim listOfPipeBelowWithSizeCurrent As List(Of PipeRunPipe) = (From p In listOfPipeBelowCurr
                                                                          Where p.pipeAeccObj.InnerDiameterOrWidth = currentID And p.StructureNameLowEnd <> objName
                                                                          Select p).ToList
            If listOfPipeBelowWithSizeCurrent.Any Then
                Return listOfPipeBelowWithSizeCurrent(0)
            Else
                For Each pipe As PipeRunPipe In listOfPipeBelowCurr
                    If pipe.StructureNameLowEnd <> objName Then Return pipe
                Next
                Return Nothing
            End If
        End If
    End Function
    Public Sub SetPipeRunNameByFirstPipe()
        If PipeRunPipeList.Count > 0 Then
            Dim tmpPipe As String = PipeRunPipeList(0).PipeName
            ' The run name is the text before the first hyphen, so "12-3" gives "12"; a name with
            ' no hyphen is used whole.
            Dim r As List(Of String) = tmpPipe.Split("-"c).ToList
            If r.Count > 0 Then
                PipeRunName = r(0)
            Else
                PipeRunName = PipeRunPipeList(0).PipeName
            End If
        End If
    End Sub
    Public Sub SetPipeRunNameByRangeOfPipes()
        If PipeRunPipeList.Count = 1 Then
            Call SetPipeRunNameByFirstPipe()
        ElseIf PipeRunPipeList.Count > 1 Then
            ' Uses the list's current order, for example "P1 to P4", so the result changes after
            ' sorting or ChangePipeDirection.
            PipeRunName = PipeRunPipeList.First.PipeName & " to " & PipeRunPipeList.Last.PipeName
        End If
    End Sub
    ''' <summary>
    ''' Collects the distinct run names stored on the pipes, in first-seen order.
    ''' </summary>
    Public Function GetSavedPipeRunNames() As List(Of String)
        Dim out As New List(Of String)
        For Each p As PipeRunPipe In Me.PipeRunPipeList
            Dim data As String = p.GetPipeRunName
            If out.Contains(data) = False Then out.Add(data)
        Next
        Return out
    End Function
    Public Function GetLastPipe() As PipeRunPipe
        If PipeRunPipeList.Count > 0 Then
            Return PipeRunPipeList.Last
        End If
        Return Nothing
    End Function

    Public Function HasPipeName(pipeNameToCheck As String) As Boolean
        Dim pNames As List(Of String) = (From p In Me.PipeRunPipeList
                                         Select p.PipeName).ToList
        Return pNames.Contains(pipeNameToCheck)
    End Function
    ''' <summary>
    ''' Returns the first run that contains a pipe with this name, or Nothing if no run does.
    ''' </summary>
    Public Shared Function GetPipeRunByPipeName(ByRef pipeRuns As List(Of PipeRun), pipeName As String) As PipeRun
        Dim RunObj As List(Of PipeRun) = (From p In pipeRuns
                                          Where p.HasPipeName(pipeName)
                                          Select p).ToList
        If RunObj.Count > 0 Then
            Return RunObj(0)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the first pipe matching the name exactly, or Nothing.
    ''' </summary>
    Public Function GetPipe(pipeName As String) As PipeRunPipe
        Dim pobj As List(Of PipeRunPipe) = (From p In Me.PipeRunPipeList
                                            Where p.PipeName = pipeName
                                            Select p).ToList
        If pobj.Count > 0 Then
            Return pobj(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sets the flag to the given value but always reverses the list in place, so two calls restore
    ''' the original order even when both pass the same value.
    ''' </summary>
    Public Sub ChangePipeDirection(isUpstreamDirection As Boolean)
        For Each p As PipeRunPipe In Me.PipeRunPipeList
            p.IsUpstreamDirection = isUpstreamDirection
        Next
        Me.PipeRunPipeList.Reverse()
    End Sub
End Class
