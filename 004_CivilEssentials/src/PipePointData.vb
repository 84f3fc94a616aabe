' Records one pipe point with its bulge, pipe and structure names and a null-structure flag, and
' flattens a list of such records into a Point3dCollection.
Imports Autodesk.AutoCAD.Geometry

Public Class PipePointData
    Public Property PipeName As String
    Public Property Location As Point3d
    Public Property Bulge As Double
    Public Property IsNullStructure As Boolean
    Public Property StructureName As String

    Public Sub New(pipeNm As String, pt3d As Point3d, blge As Double, isNullStrct As Boolean, strName As String)
        Location = pt3d
        Bulge = blge
        PipeName = pipeNm
        IsNullStructure = isNullStrct
        StructureName = strName
    End Sub

    ''' <summary>
    ''' Keeps list order and copies only Location, dropping bulge, names and flags; an empty list
    ''' gives an empty collection.
    ''' </summary>
    Public Shared Function Get3dPointColl(pipePointDatas As List(Of PipePointData)) As Point3dCollection
        Dim pts As New Point3dCollection

        For Each pipeDat As PipePointData In pipePointDatas
            pts.Add(pipeDat.Location)
        Next

        Return pts
    End Function
End Class
