' Pairs a pipe point location with its bulge and structure details, and flattens a list of these
' records into an AutoCAD Point3dCollection in list order.
Imports Autodesk.AutoCAD.Geometry

Public Class PipePointData
    Public Property PipeName As String
    Public Property Location As Point3d
    Public Property Bulge As Double
    Public Property IsNullStructure As Boolean
    Public Property StructureName As String

    Public Sub New(ByVal pipeNm As String, ByVal pt3d As Point3d, ByVal blge As Double,
                   ByVal isNullStrct As Boolean, ByVal strName As String)
        Location = pt3d
        Bulge = blge
        PipeName = pipeNm
        IsNullStructure = isNullStrct
        StructureName = strName
    End Sub


    ''' <summary>
    ''' Only Location is copied into the result, so bulge and structure data are dropped, and an
    ''' empty list yields an empty collection.
    ''' </summary>
    Public Shared Function Get3dPointColl(ByVal pipePointDatas As List(Of PipePointData)) As Point3dCollection
        Dim pt3Coll As New Point3dCollection
        For Each pipePoint As PipePointData In pipePointDatas
            pt3Coll.Add(pipePoint.Location)
        Next
        Return pt3Coll
    End Function
End Class
