' Turns a pipe network into runs by wrapping each of its pipes as a PipeRunPipe and letting
' PipeRun sort that list into runs.
Imports Autodesk.AECC.Interop.Pipe

Module AeccPipeNetworkExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetNetworkAsRuns(ByVal pipeNetwork As AeccPipeNetwork) As List(Of PipeRun)
        Dim pruns As New List(Of PipeRun)
        Dim theseRunPipes As New List(Of PipeRunPipe)
        For Each p As AeccPipe In pipeNetwork.Pipes
            theseRunPipes.Add(New PipeRunPipe(p))
        Next

        Return PipeRun.SortProvidedAeccPipesIntoRuns(theseRunPipes)
    End Function

End Module
