''' <summary>
''' Plain record of one pipe, read by CreateNetworks.CreateNetwork. MH_Start and MH_End must equal
''' structure names from the StructureInformation list, or the pipe is skipped. Each end's height is
''' its invert plus half of PipeSize, and PipeSize also picks the part size, first multiplied by
''' 1000 when a metric drawing gives it below 1. Roughness is written to the part data, and the
''' properties store values without checks.
''' </summary>
Public Class PipeInformation
    Private _Name As String
    Private _InvStart As Double
    Private _InvEnd As Double
    Private _MH_Start As String
    Private _MH_End As String
    Private _PipeSize As Double
    Private _Roughness As Double

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Property InvStart() As Double
        Get
            Return _InvStart
        End Get
        Set(ByVal value As Double)
            _InvStart = value
        End Set
    End Property
    Property InvEnd() As Double
        Get
            Return _InvEnd
        End Get
        Set(ByVal value As Double)
            _InvEnd = value
        End Set
    End Property
    Property MH_Start() As String
        Get
            Return _MH_Start
        End Get
        Set(ByVal value As String)
            _MH_Start = value
        End Set
    End Property
    Property MH_End() As String
        Get
            Return _MH_End
        End Get
        Set(ByVal value As String)
            _MH_End = value
        End Set
    End Property
    Property PipeSize() As Double
        Get
            Return _PipeSize
        End Get
        Set(ByVal value As Double)
            _PipeSize = value
        End Set
    End Property
    Property Roughness() As Double
        Get
            Return _Roughness
        End Get
        Set(ByVal value As Double)
            _Roughness = value
        End Set
    End Property
End Class
