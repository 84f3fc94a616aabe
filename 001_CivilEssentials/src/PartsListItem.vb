' Data holders for a pipe network catalog, kept as a three-level tree: a parts list holds
' structure and pipe families, and each family holds its sizes. Each level keeps its ObjectId, and
' ToString returns Name, so anything that formats them as text shows the name. SavedPartSizeItem
' ties a chosen size value to its size, family and list. PartDataFieldInfo holds a field's name,
' context and description.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PartsListItem
    Public Property Name As String
    ''' <summary>
    ''' Both lists start empty, so a new instance can be filled without a null check.
    ''' </summary>
    Public Property StructureList As List(Of PartFamilyItem) = New List(Of PartFamilyItem)
    Public Property PipeList As List(Of PartFamilyItem) = New List(Of PartFamilyItem)
    Public Property ObjId As ObjectId
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
Public Class PartFamilyItem
    Public Property Name As String
    Public Property ObjId As ObjectId
    Public Property Sizes As List(Of PartSizeItem) = New List(Of PartSizeItem)
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
Public Class PartSizeItem
    Public Property Name As String
    Public Property InnerDia As Double
    Public Property Height As Double
    Public Property InnerWidth As Double
    Public Property InnerLength As Double
    Public Property ObjId As ObjectId
    Public Property IsRoundPipeOrStructure As Boolean
    ''' <summary>
    ''' Points back to the owning family, so a size can be traced to its family without walking the
    ''' tree.
    ''' </summary>
    Public Property FamilyObjId As ObjectId
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
Public Class SavedPartSizeItem
    Public Property SizeToUse As Double
    Public Property PartSize As PartSizeItem
    Public Property PartFamily As PartFamilyItem
    Public Property PartList As PartsListItem
End Class
Public Class PartDataFieldInfo
    Public Property Name As String
    Public Property Context As String
    Public Property Description As String
End Class
