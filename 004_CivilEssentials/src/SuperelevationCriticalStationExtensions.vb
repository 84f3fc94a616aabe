' Wrappers around the slope and smoothing-length lookups of a superelevation critical station. On
' any exception they return -99999.0 instead of throwing, so callers must treat that value as no
' data for the requested cross segment type.
Imports Autodesk.Civil.DatabaseServices

Module SuperelevationCriticalStationExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSlopeWithCheck(ByVal superElevCrtclSta As SuperelevationCriticalStation, ByVal segType As Autodesk.Civil.SuperelevationCrossSegmentType) As Double
        Try
            Return superElevCrtclSta.GetSlope(segType)
        Catch ex As Exception
            Return -99999.0
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSmoothingLengthWithCheck(ByVal superElevCrtclSta As SuperelevationCriticalStation, ByVal segType As Autodesk.Civil.SuperelevationCrossSegmentType) As Double
        Try
            Return superElevCrtclSta.GetSmoothingLength(segType)
        Catch ex As Exception
            Return -99999.0
        End Try
    End Function

End Module
