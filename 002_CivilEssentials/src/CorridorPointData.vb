''' <summary>
''' Holds one corridor point's code and station with its location and SOE location.
''' </summary>
Public Class CorridorPointData
    Public Property SectionStation As Double
    Public Property PointCode As String
    Public Property PointLocation As Autodesk.AutoCAD.Geometry.Point3d
    Public Property PointLocationSOE As Autodesk.AutoCAD.Geometry.Point3d
End Class
