''' <summary>
''' Plain public fields holding pipe point options: where points go, whether runs merge, output and
''' segment mode, elevation location, and two numeric factors. Nothing sets defaults here, so an
''' unset SegmentType is Continuous and PipeElevationLocation is Top, their zero values.
''' </summary>
Public Class Pipe3DPolySettings
    Public ShouldAddAtCenter As Boolean
    Public ShouldAddAtInsideWall As Boolean
    Public ShouldAddAtOutsideWall As Boolean
    Public ShouldMergePipeRuns As Boolean
    Public ShouldOutput3DPolyline As Boolean
    Public SegmentType As SegmentTypes
    Public ShouldIgnoreNullStructures As Boolean
    Public ElevationFactor As Double
    Public CurvePipeDistance As Double
    Public PipeElevationLocation As PipeLocation

    Public Enum PipeLocation
        Top
        Crown
        Center
        Invert
        Bottom
    End Enum

    Public Enum SegmentTypes
        Continuous
        BreakAtStructures
    End Enum
End Class
