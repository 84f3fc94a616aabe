Imports Autodesk.AECC.Interop.Pipe
Module AeccPipeNetworkExtensions

    ''' <summary>
    '''     A technique to efficiently and quickly sort out the individual runs of
    '''     a Pipe Network and save them to a list.
    ''' </summary>
    ''' <param name="pipeNetwork"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetNetworkAsRuns(pipeNetwork As AeccPipeNetwork) _
        As List(Of PipeRun)
        Dim _unsortedNetworkPipes As New List(Of PipeRunPipe)
        For Each aPipe As AeccPipe In pipeNetwork.Pipes
            _unsortedNetworkPipes.Add(New PipeRunPipe(aPipe))
        Next
        ' Each pipe is wrapped in a PipeRunPipe first; all grouping into runs happens in
        ' PipeRun.SortProvidedAeccPipesIntoRuns.
        Return PipeRun.SortProvidedAeccPipesIntoRuns(_unsortedNetworkPipes)
    End Function

End Module
