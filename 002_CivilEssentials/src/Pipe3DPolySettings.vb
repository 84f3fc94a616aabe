''' <summary>
''' Bundles pipe-to-polyline options as plain public fields that callers set directly; nothing here
''' validates them.
''' </summary>
Public Class Pipe3DPolySettings
    Public ShouldAddAtCenter As Boolean
    Public ShouldAddAtInsideWall As Boolean
    Public ShouldAddAtOutsideWall As Boolean
    Public ShouldMergePipeRuns As Boolean
    Public ShouldOutput3DPolyline As Boolean
    ''' <summary>
    ''' Left unset, this defaults to Continuous, and PipeElevationLocation defaults to Top, since
    ''' each enum's first member is its zero value.
    ''' </summary>
    Public SegmentType As SegmentTypes
    Public ShouldIgnoreNullStructures As Boolean
    Public ElevationFactor As Double
    Public CurvePipeDistance As Double
    Public PipeElevationLocation As PipeLocation

    Enum SegmentTypes
        Continuous
        BreakAtStructures
    End Enum

    Enum PipeLocation
        Top
        Crown
        Center
        Invert
        Bottom
    End Enum
End Class
