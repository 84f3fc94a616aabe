Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' One block (or cogo point) of the grade tool: its id, location and elevation as the tool holds
''' them, and whether it stays where it is.
''' </summary>
Public Class GT_Block

    Public Property ObjId As ObjectId
    Public Property Location As Point3d
    Public Property Elevation As Double
    Public Property IsFixed As Boolean

    Public Sub New()
        ObjId = ObjectId.Null
    End Sub

    Public Sub New(objId As ObjectId)
        Me.ObjId = objId
    End Sub

    ''' <summary>
    ''' Rounds the elevation to the given decimals and writes it to the drawing object: the Z of a
    ''' block reference or the elevation of a cogo point. Needs an open transaction.
    ''' </summary>
    Public Sub SetElevation(rounding As Integer)
        Elevation = Math.Round(Elevation, rounding)
        Location = New Point3d(Location.X, Location.Y, Elevation)
        Dim obj As DBObject = ObjId.GetObject(OpenMode.ForWrite)
        If TypeOf obj Is BlockReference Then
            Dim blkRef As BlockReference = obj
            blkRef.Position = New Point3d(blkRef.Position.X, blkRef.Position.Y, Elevation)
        ElseIf TypeOf obj Is Autodesk.Civil.DatabaseServices.CogoPoint Then
            Dim pt As Autodesk.Civil.DatabaseServices.CogoPoint = obj
            pt.Elevation = Elevation
        End If
    End Sub

End Class
