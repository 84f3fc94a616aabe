''' <summary>
''' Holds one corridor point: its code, the station of its section, and its position both in drawing
''' coordinates and in the station, offset, elevation form also used by CorridorLinkData. The
''' properties store values without checks, and an unset location stays the default Point3d at the
''' origin.
''' </summary>
Public Class CorridorPointData
    Private _SectionStation As Double
    Private _PointCode As String
    Private _PointLocation As Autodesk.AutoCAD.Geometry.Point3d
    Private _PointLocationSOE As Autodesk.AutoCAD.Geometry.Point3d ' same level as AXIS (Station,  Offset, Elevation)

    Public Property SectionStation() As Double
        Get
            Return _SectionStation
        End Get
        Set(ByVal value As Double)
            _SectionStation = value
        End Set
    End Property
    Public Property PointCode() As String
        Get
            Return _PointCode
        End Get
        Set(ByVal value As String)
            _PointCode = value
        End Set
    End Property
    Public Property PointLocation() As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return _PointLocation
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Geometry.Point3d)
            _PointLocation = value
        End Set
    End Property
    Public Property PointLocationSOE() As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return _PointLocationSOE
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Geometry.Point3d)
            _PointLocationSOE = value
        End Set
    End Property

End Class
