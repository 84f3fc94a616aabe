' Wraps two superelevation critical-station lookups so that any exception from a lookup becomes
' the return value -99999 instead of propagating.
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Module SuperelevationCriticalStationExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSlopeWithCheck(superElevCrtclSta As Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation, segType As Autodesk.Civil.SuperelevationCrossSegmentType) As Double
        Try
            Return superElevCrtclSta.GetSlope(segType)
        Catch ex As Exception
            ' Callers must test for -99999 before using the result as a slope; the same holds for
            ' the smoothing length below.
            Return -99999
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSmoothingLengthWithCheck(superElevCrtclSta As Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation, segType As Autodesk.Civil.SuperelevationCrossSegmentType) As Double
        Try
            Return superElevCrtclSta.GetSmoothingLength(segType)
        Catch ex As Exception
            Return -99999
        End Try
    End Function

End Module
