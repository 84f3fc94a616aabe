Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Wraps a 3D polyline together with the station range it covers. _ItemType starts as "3dpoly".
''' </summary>
Class Update_Line

    Private _3dpoly As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
    Private _Featureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
    Private _ItemType As String = "3dpoly" 'could be 3dpoly, 2dpoly, profile, featureline
    Private _StartStation As Double
    Private _EndStation As Double
    Private _ElevPoints As New ArrayList ' of Update_ElevationPoint
    Private _OrigElevPoints As ArrayList ' of Update_ElevationPoint

    ''' <summary>
    ''' Stores the station range as given, with no check that the start is less than the end.
    ''' </summary>
    Public Sub New(UpdateLine As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline, StartStation As Double, EndStation As Double)

        _StartStation = StartStation
        _EndStation = EndStation
        _3dpoly = UpdateLine

        ' Each read of Coordinates returns the whole array, so it is read once.
        Dim coords As Object = _3dpoly.Coordinates
        For i = 0 To UBound(coords) Step 3
            Dim ThePoint() As Double = New Double() {coords(i), coords(i + 1), coords(i + 2)}
            _ElevPoints.Add(ThePoint)
        Next

    End Sub
    Public ReadOnly Property ElevPointCount() As Integer
        Get
            Return _ElevPoints.Count
        End Get
    End Property

End Class
