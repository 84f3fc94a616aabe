Imports Autodesk.Civil.DatabaseServices

Module AlignmentExtensions

    ''' <summary>Wraps the method StationOffset(easting, northing, station, offset) so that if the method generates an error, False is returned instead.</summary>
    ''' <param name="align"></param>
    ''' <param name="easting"></param>
    ''' <param name="northing"></param>
    ''' <param name="station"></param>
    ''' <param name="offset"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function StationOffsetWithCheck(align As Alignment, easting As Double, northing As Double, ByRef station As Double, ByRef offset As Double) As Boolean
        ' Any error, such as a point that cannot be projected onto the alignment, gives False
        ' instead of an exception.
        Try
            align.StationOffset(easting, northing, station, offset)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Wraps the method PointLocation(station, offset, easting, northing) so that if the method generates an error, False is returned instead. A station approximately equal to the alignment's start or end station is snapped to it.</summary>
    ''' <param name="align"></param>
    ''' <param name="station"></param>
    ''' <param name="offset"></param>
    ''' <param name="easting"></param>
    ''' <param name="northing"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function PointLocationWithCheck(align As Alignment, station As Double, offset As Double, ByRef easting As Double, ByRef northing As Double) As Boolean
        Try
            ' A station that is only a rounding difference from either end is set exactly to that
            ' end, so PointLocation gets the alignment's own limit. Only the local copy of station
            ' changes.
            If DoubleExtensions.ApproximatelyEquals(station, align.StartingStation) Then
                station = align.StartingStation
            ElseIf DoubleExtensions.ApproximatelyEquals(station, align.EndingStation) Then
                station = align.EndingStation
            End If
            align.PointLocation(station, offset, easting, northing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
