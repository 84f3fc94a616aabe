''' <summary>
''' Wraps each pipe of a network in a PipeRunPipe, then returns the runs that
''' PipeRun.SortProvidedAeccPipesIntoRuns builds from the whole list.
''' </summary>
Module AeccPipeNetworkExtensions
  Public Function GetNetworkAsRuns(pipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork) As List(Of PipeRun)
    Dim prs As New List(Of PipeRun)
    Dim allPipes As New List(Of PipeRunPipe)
    For Each AeccPipe As Autodesk.AECC.Interop.Pipe.AeccPipe In pipeNetwork.Pipes
      allPipes.Add(New PipeRunPipe(AeccPipe))
    Next
    prs = PipeRun.SortProvidedAeccPipesIntoRuns(allPipes)
    Return prs
  End Function
End Module
