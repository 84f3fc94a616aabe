Imports Autodesk.AutoCAD.Geometry

Module Point3dExtensions

    ''' <summary>
    ''' Scales X and Y by metricConversion and drops Z. For example, (10, 20, 5) with 0.3048 gives
    ''' (3.048, 6.096).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPoint2d(pt3d As Point3d, ByVal metricConversion As Double) As Point2d
        Return New Point2d(pt3d.X * metricConversion, pt3d.Y * metricConversion)
    End Function

    ''' <summary>
    '''     A new Point2d is returned with the X and Y values of the parent.
    '''     The Z value is discarded.
    ''' </summary>
    ''' <returns>Point2d</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPoint2d(pt3d As Point3d) As Point2d
        Return New Point2d(pt3d.X, pt3d.Y)
    End Function

    ''' <summary>
    ''' Z is ignored. X and Y are each compared within the ApproximatelyEquals tolerance.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsEqual2d(pt3d As Point3d, comparePt As Point3d) As Boolean
        Return pt3d.X.ApproximatelyEquals(comparePt.X) And pt3d.Y.ApproximatelyEquals(comparePt.Y)
    End Function

    ''' <summary>
    ''' A new Point3d is returned with the X and Y values of the parent and the Z value samem as 'elev'.
    ''' </summary>
    ''' <param name="pt3d"></param>
    ''' <param name="elev">The elevation of the new Point3d</param>
    ''' <returns>Point3d</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToPoint3d(pt3d As Point3d, ByVal elev As Double) As Point3d
        Return New Point3d(pt3d.X, pt3d.Y, elev)
    End Function

End Module
