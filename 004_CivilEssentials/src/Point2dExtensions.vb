Imports Autodesk.AutoCAD.Geometry

Friend Module Point2dExtensions

    ''' <summary>
    ''' Angle in radians, measured counterclockwise, of the vector from pt1 to pt2. For example,
    ''' (0,0) to (0,1) gives π/2.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function AngleFromXAxis(ByVal pt1 As Point2d, ByVal pt2 As Point2d) As Double
        Return pt1.GetVectorTo(pt2).Angle
    End Function

    ''' <summary>
    '''     A new Point3d is returned with the X and Y values copied from the pt2d param.  The Z
    '''     value is set to zero.
    ''' </summary>
    ''' <param name="pt2d"></param>
    ''' <returns>A Point3d with the Z component set to 0.0</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPoint3d(pt2d As Point2d) As Point3d
        Return New Point3d(pt2d.X, pt2d.Y, 0.0)
    End Function

End Module
