' Wraps a Civil 3D pipe network. It keeps the network's name from construction and builds its list
' of pipe runs only when that list is first read.
Imports Autodesk.AECC.Interop.Pipe

Public Class BRANORIOPipeNetwork
    Public Property Name As String
    Public Property Ntwrk As AeccPipeNetwork
    Public Sub New(pipeNtwrk As AeccPipeNetwork)
        Me.Ntwrk = pipeNtwrk
        Me.Name = pipeNtwrk.Name
    End Sub

    Private _pipeRuns As List(Of PipeRun)
    Public Property PipeRuns As List(Of PipeRun)
        Get
            ' GetNetworkAsRuns runs once and its result is cached. Setting the property to Nothing
            ' makes the next read build the runs again.
            If Me._pipeRuns Is Nothing Then
                Me._pipeRuns = Ntwrk.GetNetworkAsRuns
            End If
            Return Me._pipeRuns
        End Get
        Set(value As List(Of PipeRun))
            Me._pipeRuns = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
