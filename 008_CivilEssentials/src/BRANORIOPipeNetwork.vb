' Wraps a Civil 3D pipe network with its name and a lazily built, cached list of pipe runs, and
' shows that name as its text.
Imports Autodesk.AECC.Interop.Pipe
Public Class BRANORIOPipeNetwork



    Public Property Name As String

    Public Property Ntwrk As AeccPipeNetwork
    Public Sub New(pipeNtwrk As AeccPipeNetwork)
        Me.Ntwrk = pipeNtwrk
        Name = pipeNtwrk.Name


    End Sub


    Private _pipeRuns As List(Of PipeRun)
    Public Property PipeRuns As List(Of PipeRun)
        Get
            ' Runs are fetched on the first read only; assigning Nothing makes the next read
            ' rebuild them.
            If _pipeRuns Is Nothing Then
                _pipeRuns = Ntwrk.GetNetworkAsRuns
            End If
            Return _pipeRuns
        End Get
        Set(value As List(Of PipeRun))
            _pipeRuns = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
