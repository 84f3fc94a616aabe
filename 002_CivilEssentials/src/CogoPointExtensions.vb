Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Module CogoPointExtensions

    ''' <summary>
    ''' Drags a label to a new location, offset from the point location by the given vector.  
    ''' </summary>
    ''' <param name="cogoPt"></param>
    ''' <param name="offset">Offset amount as a Vector3d</param>
    ''' <remarks></remarks>
    Public Sub DragLabel(ByRef cogoPt As CogoPoint, offset As Vector3d)
        ' The offset is measured from the point location, not the current label position, so
        ' repeated calls do not add up.
        Dim newPt As Point3d = cogoPt.Location + offset
        cogoPt.LabelLocation = newPt

    End Sub

End Module
