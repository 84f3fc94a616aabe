' Sets a COGO point's label location to the point's own location plus the given offset vector.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module CogoPointExtensions
    <Runtime.CompilerServices.Extension()>
    Public Sub DragLabel(ByRef cogoPt As CogoPoint, ByVal offset As Vector3d)
        Dim pt3d As Point3d = cogoPt.Location + offset
        cogoPt.LabelLocation = pt3d
    End Sub
End Module
