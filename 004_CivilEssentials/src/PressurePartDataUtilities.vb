' Data holders for a parts-list catalog: each PartsListItem owns separate structure and pipe
' families, and each PartFamilyItem owns its sizes. Constructors create the child lists so callers
' can add to them at once, and ToString returns Name so items display by name. SavedPartSizeItem
' bundles one chosen size with its family, its list and the value to use.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PartDataFieldInfo
    Public Property Name As String
    Public Property Context As String
    Public Property Description As String
End Class



Public Class PartsListItem
    Public Property Name As String
    Public Property StructureList As List(Of PartFamilyItem)
    Public Property PipeList As List(Of PartFamilyItem)
    Public Property ObjId As ObjectId
    Public Overrides Function toString() As String
        Return Name
    End Function
    Sub New()
        Me.StructureList = New List(Of PartFamilyItem)
        Me.PipeList = New List(Of PartFamilyItem)
    End Sub
End Class
Public Class PartFamilyItem
    Public Property Name As String
    Public Property ObjId As ObjectId
    Public Property Sizes As List(Of PartSizeItem)
    Sub New()
        Me.Sizes = New List(Of PartSizeItem)
    End Sub
    Public Overrides Function toString() As String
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
    ''' Links the size back to the family that owns it.
    ''' </summary>
    Public Property FamilyObjId As ObjectId
    Public Overrides Function toString() As String
        Return Name
    End Function
End Class
Public Class SavedPartSizeItem
    Public Property SizeToUse As Double
    Public Property PartSize As PartSizeItem
    Public Property PartFamily As PartFamilyItem
    Public Property PartList As PartsListItem
End Class
