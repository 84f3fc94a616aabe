Imports Autodesk.AutoCAD.Geometry

Public Class PointInformation
    ''' <summary>
    ''' Elevation of this point
    ''' </summary>
    Property Elevation As Double
    ''' <summary>
    ''' Description for this point (Profile View Display Component name)
    ''' </summary>
    Property Description As String
    ''' <summary>
    ''' Location of this point
    ''' </summary>
    Property Location As Point3d

    ''' <summary>
    ''' Returns the first non-NaN elevation, or 0.0 when the list is empty or all NaN. For example,
    ''' ("a", NaN), ("b", 12.5) gives 12.5.
    ''' </summary>
    Public Shared Function GetFirstElevation(profElevInfos As List(Of Tuple(Of String, Double))) As Double
        Dim firstElev As Double = 0.0
        If profElevInfos.Any Then
            For Each item In profElevInfos
                If Not Double.IsNaN(item.Item2) Then
                    firstElev = item.Item2
                    Exit For
                End If
            Next
        End If
        Return firstElev
    End Function
End Class
