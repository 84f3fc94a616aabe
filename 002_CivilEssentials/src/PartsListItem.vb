' Plain data classes for a parts list, its structure and pipe families, and each family's sizes,
' with database ids kept for later lookups. ToString returns Name so items show by name wherever
' they are listed.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PartsListItem
    Public Property Name As String
    ''' <summary>
    ''' The lists are created inline, so a new item starts with empty collections rather than
    ''' Nothing.
    ''' </summary>
    Public Property StructureList As New List(Of PartFamilyItem)
    Public Property PipeList As New List(Of PartFamilyItem)
    Public Property ObjId As ObjectId

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Public Class PartFamilyItem
    Public Property Name As String
    Public Property ObjId As ObjectId
    Public Property Sizes As New List(Of PartSizeItem)

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Holds a size's dimensions and its own id. FamilyObjId points back to the family that owns the
''' size.
''' </summary>
Public Class PartSizeItem
    Public Property Name As String
    Public Property InnerDia As Double
    Public Property Height As Double
    Public Property InnerWidth As Double
    Public Property InnerLength As Double
    Public Property ObjId As ObjectId
    Public Property IsRoundPipeOrStructure As Boolean
    Public Property FamilyObjId As ObjectId

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Bundles a chosen size with its family and parts list, plus the numeric value to use.
''' </summary>
Public Class SavedPartSizeItem
    Public Property SizeToUse As Double
    Public Property PartSize As PartSizeItem
    Public Property PartFamily As PartFamilyItem
    Public Property PartList As PartsListItem
End Class
