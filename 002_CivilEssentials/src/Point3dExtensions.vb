Imports Autodesk.AutoCAD.Geometry

Module Point3dExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetPoint2d(pt3d As Point3d, metricConversion As Double) As Point2d
        'Extension: Return a 2d pt from a 3d pt
        Dim newPt As New Point2d(pt3d.X * metricConversion, pt3d.Y * metricConversion)
        GetPoint2d = newPt
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToPoint2d(pt3d As Point3d) As Point2d
        'Extension: Return a 2d pt from a 3d pt
        Dim newPt As New Point2d(pt3d.X, pt3d.Y)
        ToPoint2d = newPt
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsEqual2d(pt3d As Point3d, comparePt As Point3d) As Boolean
        Dim isX = pt3d.X.ApproximatelyEquals(comparePt.X)
        Dim isY = pt3d.Y.ApproximatelyEquals(comparePt.Y)

        ' Z is ignored; the tolerance comes from ApproximatelyEquals.
        Return isX And isY
    End Function

End Module
