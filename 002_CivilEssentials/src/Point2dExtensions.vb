' Small Point2d helpers that give the direction angle from one point to another and lift a point
' onto the Z = 0 plane.
Imports Autodesk.AutoCAD.Geometry

Module Point2dExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Function AngleFromXAxis(pt1 As Point2d, pt2 As Point2d) As Double
        'Extension: Return the angle from the X Axis

        Dim oVector As Vector2d = pt1.GetVectorTo(pt2)
        ' The vector's angle is measured in radians.
        Dim dirAngle As Double = oVector.Angle

        AngleFromXAxis = dirAngle
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToPoint3d(pt2d As Point2d) As Point3d
        Dim pt As New Point3d(pt2d.X, pt2d.Y, 0)
        ToPoint3d = pt
    End Function

End Module
