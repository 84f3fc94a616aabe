Imports Autodesk.AutoCAD.DatabaseServices
Public Class WatershedObject
    Public Enum WatershedObjectType
        Watershed
        SubArea
        Flowpath
    End Enum
    Public Property WatershedObjType As WatershedObjectType
    Public Property Name As String
    Public Property Attributes As List(Of WatershedAttribute)
    ''' <summary>
    ''' Returns a copy of the Attributes list with a "Name" entry appended; the Attributes list itself is not changed.
    ''' </summary>
    Public Function GetAttributes() As List(Of WatershedAttribute)
        Dim watershedAttributes As New List(Of WatershedAttribute)(Attributes)
        Dim attr As New WatershedAttribute
        attr.Name = "Name"
        attr.Unit = "String"
        attr.Value = Name
        watershedAttributes.Add(attr)
        Return watershedAttributes
    End Function
End Class
