Imports Autodesk.Civil.DatabaseServices

Module AlignmentExtensions

    ''' <summary>
    ''' Version of the built in function with some sane error checking. Default will return 0 o 0 on error
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function StationOffsetWithCheck(ByVal align As Alignment, ByVal easting As Double, ByVal northing As Double,
                            ByRef station As Double, ByRef offset As Double) As Boolean
        Try
            ' On False, the station and offset outputs must not be used.
            align.StationOffset(easting, northing, station, offset)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Version of the built in function with some sane error checking. May need to employ some fuzzy logic here.
    ''' PointLocation() returns 0 north 0 east when it's over one of the imaginary-line circles. Since these won't work
    ''' to plot the location, this is an issue that must be addressed. 
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointLocationWithCheck(ByVal align As Alignment, ByVal station As Double, ByVal offset As Double, ByRef easting As Double, ByRef northing As Double) As Boolean
        Try
            ' Stations within ApproximatelyEquals of either end are snapped exactly to that end,
            ' so rounding just outside the range does not make PointLocation fail. The caller's
            ' station is not changed.
            If station.ApproximatelyEquals(align.StartingStation) Then
                station = align.StartingStation
            ElseIf station.ApproximatelyEquals(align.EndingStation) Then
                station = align.EndingStation
            End If

            align.PointLocation(station, offset, easting, northing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
