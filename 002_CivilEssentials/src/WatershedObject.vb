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
    ''' Adds to the Attributes list itself, not a copy, so each call appends another "Name" entry.
    ''' </summary>
    Public Function GetAttributes() As List(Of WatershedAttribute)
        Dim watershedAttributes As List(Of WatershedAttribute) = Attributes
        Dim attr As New WatershedAttribute
        attr.Name = "Name"
        attr.Unit = "String"
        attr.Value = Name
        watershedAttributes.Add(attr)
        Return watershedAttributes
    End Function
End Class
