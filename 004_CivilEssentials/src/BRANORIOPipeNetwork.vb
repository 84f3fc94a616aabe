' Wraps a Civil pipe network, keeping its name for display and loading its pipe runs lazily on
' first read.
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class BRANORIOPipeNetwork
    Public Property Name As String
    Public Property Ntwrk As AeccPipeNetwork
    Private _pipeRuns As List(Of PipeRun)
    Sub New(pipeNtwrk As AeccPipeNetwork)
        Ntwrk = pipeNtwrk
        Name = pipeNtwrk.Name
    End Sub
    Public Property PipeRuns As List(Of PipeRun)
        Get
            ' Runs are fetched from the network once and cached; assigning Nothing to the property
            ' makes the next read fetch them again.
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

        Return Name

    End Function

End Class
