' Groups pipe records into downstream runs and offers lookups, naming and direction changes on a
' run's pipe list. SortProvidedAeccPipesIntoRuns first drops repeated pipe names through
' GetUniquePipeList, then orders the remaining pipes by high-end elevation. It repeatedly starts a
' run at the highest unclaimed pipe and follows GetNextPipe from structure to structure, taking
' each chosen pipe out of the shared working list so that no pipe joins two runs. Option Compare
' Text makes the = and <> string tests here case-insensitive, but List.Contains still compares
' exactly.
Option Compare Text
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UIAnonymous
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PipeRun

    Public Property PipeRunName As String
    Public Property PipeRunPipeList As List(Of PipeRunPipe) = New List(Of PipeRunPipe)
    Public Property IsMainLine As Boolean
    Public Property CurrentPipe As PipeRunPipe
    Public Property UdpTotalsForRun As UDPTotals = New UDPTotals
    Public Property IncludeAsDownStreamPipeRun As Boolean

    ''' <summary>
    ''' Builds a new list on every read, so changing the returned list does not change
    ''' PipeRunPipeList.
    ''' </summary>
    Public ReadOnly Property AeccPipeList As List(Of AeccPipe)
        Get
            If PipeRunPipeList Is Nothing Then Return New List(Of AeccPipe)
            Return PipeRunPipeList.Select(Function(p) p.pipeAeccObj).ToList
        End Get
    End Property

    Public Sub New(ByVal pipeRunNum As String)
        PipeRunName = pipeRunNum
        IncludeAsDownStreamPipeRun = True
    End Sub
    ''' <summary>
    ''' Keeps the first pipe for each name and keeps input order; later pipes with an exact-case
    ''' duplicate name are dropped.
    ''' </summary>
    Public Shared Function GetUniquePipeList(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRunPipe)

        Dim uniquePipeList As New List(Of PipeRunPipe)
        Dim uniquePipeNames As New List(Of String)
        For Each p In listOfPipesRaw
            If Not uniquePipeNames.Contains(p.pipeAeccObj.Name) Then
                uniquePipeList.Add(p)
                uniquePipeNames.Add(p.pipeAeccObj.Name)
            End If
        Next
        Return uniquePipeList
    End Function


    Public Shared Function SortProvidedAeccPipesIntoRuns(ByRef listOfPipesRaw As List(Of PipeRunPipe)) As List(Of PipeRun)

        Dim pipeRuns As New List(Of PipeRun)
        Dim orderedPipeList As New List(Of PipeRunPipe)

        ddebug(1, "SortProvidedAeccPipesIntoRuns Entering ")
        Dim uniquePipeList As List(Of PipeRunPipe) = GetUniquePipeList(listOfPipesRaw)

        ddebug(1, "SortProvidedAeccPipesIntoRuns after get unique pipe list  ")

        ddebug(1, "SortProvidedAeccPipesIntoRuns after making orded list of pipes ")
        ' The working list stays sorted highest first, so index 0 is always the highest unclaimed
        ' pipe and becomes the head of the next run.
        orderedPipeList = uniquePipeList.OrderByDescending(Function(p) p.HighEndElev).ToList
        Dim runCount As Integer = 0
        ' Every pass removes at least the head pipe, so the outer loop ends; every run is flagged
        ' as a main line and named by its count, "0", "1" and so on.
        While orderedPipeList.Count > 0
            Dim currentRun As PipeRun = New PipeRun(runCount.ToString)
            currentRun.CurrentPipe = orderedPipeList(0)
            ddebug(1, "SortProvidedAeccPipesIntoRuns    Processing " & runCount.ToString & " Pipe: " & currentRun.CurrentPipe.PipeName)
            currentRun.PipeRunPipeList.Add(orderedPipeList(0))
            orderedPipeList.RemoveAt(0)
            currentRun.IsMainLine = True

            Dim nextPipe As PipeRunPipe
            Dim hasDownStreamDirection As Boolean = True

            While hasDownStreamDirection

                ddebug(1, "SortProvidedAeccPipesIntoRuns       Going to get next pipe")
                ' GetNextPipe searches only unclaimed pipes, so a pipe already placed in a run
                ' can't be picked again. Because each pick is also removed, the inner loop ends
                ' when the list runs out or no connection is found.
                nextPipe = GetNextPipe(currentRun.CurrentPipe, orderedPipeList)

                hasDownStreamDirection = nextPipe IsNot Nothing

                If nextPipe IsNot Nothing Then
                    ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe " & nextPipe.PipeName)
                    currentRun.CurrentPipe = nextPipe
                    currentRun.PipeRunPipeList.Add(nextPipe)
                    orderedPipeList.Remove(nextPipe)
                Else
                    ddebug(1, "SortProvidedAeccPipesIntoRuns       Nextpipe not foud ")
                End If

            End While

            ddebug(1, "SortProvidedAeccPipesIntoRuns    Finished this run")
            runCount += 1
            ' After tracing, the run's pipes are reordered by their highest elevation. For
            ' example, with A (high end 100, low end at S1), B (high end 95 at S1) and an
            ' unconnected C (90), run 0 holds A then B and run 1 holds C.
            currentRun.PipeRunPipeList = currentRun.PipeRunPipeList.OrderByDescending(Function(obj) obj.GetHighestPipeElevation).ToList
            pipeRuns.Add(currentRun)
            ddebug(1, "SortProvidedAeccPipesIntoRuns    Added this run to the list of runs")

        End While
        Return pipeRuns
    End Function

    ''' <summary>
    ''' Finds the pipe leaving the current pipe's low-end structure; returns Nothing when that
    ''' structure name is empty or when no candidate fits.
    ''' </summary>
    Private Shared Function GetNextPipe(ByRef currentPipe As PipeRunPipe, ByRef listOfPipes As List(Of PipeRunPipe)) As PipeRunPipe

        Dim nxtPip As PipeRunPipe

        Dim strLowEndStructure As String = currentPipe.StructureNameLowEnd

        If String.IsNullOrEmpty(strLowEndStructure) Then Return Nothing

        ' And binds tighter than Or, so a candidate either starts its high end at the structure,
        ' or is level (equal end Z values) and touches the structure at either end.
        Dim pipeList As List(Of PipeRunPipe) = (From p As PipeRunPipe In listOfPipes
                                                Where p.StructureNameHighEnd = strLowEndStructure Or
                                                p.pipeAeccObj.StartPoint.Z.ApproximatelyEquals(p.pipeAeccObj.EndPoint.Z) And (p.StructureNameStart = strLowEndStructure Or p.StructureNameEnd = strLowEndStructure)
                                                Select p).ToList

        If pipeList.Count = 0 Then 'no more pipes found
            Return Nothing
        ElseIf pipeList.Count = 1 Then ' simple case one pipe
            Return pipeList(0)
        End If

        ' With several candidates, same inner size is preferred, compared exactly, and a candidate
        ' whose low end is this same structure is skipped, so the trace keeps moving away from the
        ' junction.
        Dim dimension As Double = currentPipe.pipeAeccObj.InnerDiameterOrWidth

        Dim jnxPipes As List(Of PipeRunPipe) = (From p As PipeRunPipe In pipeList
                                                Where p.pipeAeccObj.InnerDiameterOrWidth = dimension And p.StructureNameLowEnd <> strLowEndStructure
                                                Select p).ToList

        If jnxPipes.Any Then
            Return jnxPipes(0)
        Else

            ' Fallback when no candidate matches the size: takes the first one, in elevation
            ' order, whose low end is elsewhere.
            For Each jnxPipe As PipeRunPipe In pipeList
                If jnxPipe.StructureNameLowEnd <> strLowEndStructure Then
                    Return jnxPipe
                End If
            Next

        End If

        nxtPip = Nothing


        Return nxtPip

    End Function

    Public Sub SetPipeRunNameByFirstPipe()
        If PipeRunPipeList.Count > 0 Then
            ' The name becomes the text before the first hyphen, so "P12-3" gives "P12", and a
            ' name without a hyphen is used whole.
            Dim parts As List(Of String) = PipeRunPipeList(0).PipeName.Split("-"c).ToList
            If parts.Count > 0 Then
                PipeRunName = parts(0)
            Else
                PipeRunName = PipeRunPipeList(0).PipeName
            End If
        End If
    End Sub

    Public Sub SetPipeRunNameByRangeOfPipes()
        If PipeRunPipeList.Count = 1 Then
            SetPipeRunNameByFirstPipe()
        ElseIf PipeRunPipeList.Count > 1 Then
            ' For example, pipes "P1" through "P4" give "P1 to P4".
            PipeRunName = PipeRunPipeList.First.PipeName & " to " & PipeRunPipeList.Last.PipeName
        End If
    End Sub

    ''' <summary>
    ''' Returns each pipe's stored run name once, in first-seen order, matching exact case.
    ''' </summary>
    Public Function GetSavedPipeRunNames() As List(Of String)
        Dim pipeRunNames As List(Of String) = New List(Of String)
        For Each p As PipeRunPipe In PipeRunPipeList
            Dim s As String = p.GetPipeRunName
            If Not pipeRunNames.Contains(s) Then
                pipeRunNames.Add(s)
            End If
        Next
        Return pipeRunNames
    End Function

    Public Function GetLastPipe() As PipeRunPipe
        If PipeRunPipeList.Count > 0 Then
            Return PipeRunPipeList.Last
        Else
            Return Nothing
        End If
    End Function

    Public Function HasPipeName(ByVal pipeNameToCheck As String) As Boolean
        ' Compares names with exact case, unlike GetPipe, which matches regardless of case.
        Return (From p In PipeRunPipeList Select p.PipeName).ToList.Contains(pipeNameToCheck)
    End Function

    Public Shared Function GetPipeRunByPipeName(ByRef pipeRuns As List(Of PipeRun), ByVal pipeName As String) As PipeRun
        ' Returns the first run holding the name; if a name is in more than one run, later runs
        ' are ignored.
        Dim runs As List(Of PipeRun) = (From p In pipeRuns Where p.HasPipeName(pipeName) Select p).ToList
        If runs.Count > 0 Then
            Return runs(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetPipe(ByVal pipeName As String) As PipeRunPipe
        Dim pips As List(Of PipeRunPipe) = (From p In PipeRunPipeList Where p.PipeName = pipeName Select p).ToList
        If pips.Count > 0 Then
            Return pips(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reverses the list on every call, whatever the flag is, so two calls restore the original
    ''' order.
    ''' </summary>
    Public Sub ChangePipeDirection(ByVal isUpstreamDirection As Boolean)
        For Each p As PipeRunPipe In PipeRunPipeList
            p.IsUpstreamDirection = isUpstreamDirection
        Next
        PipeRunPipeList.Reverse()
    End Sub

End Class
