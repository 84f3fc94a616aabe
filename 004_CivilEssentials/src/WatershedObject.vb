Public Class WatershedObject

    Enum WatershedObjectType
        Watershed
        SubArea
        Flowpath
    End Enum

    Property WatershedObjType As WatershedObjectType
    Property Name As String
    Property Attributes As List(Of WatershedAttribute)

    Public Function GetAttributes() As List(Of WatershedAttribute)
        ' attribs is a copy of Attributes, so the Name entry is not added to the stored attributes.
        Dim attribs As New List(Of WatershedAttribute)(Attributes)
        Dim watersheAttribute As New WatershedAttribute
        watersheAttribute.Name = "Name"
        watersheAttribute.Unit = "String"
        watersheAttribute.Value = Name
        attribs.Add(watersheAttribute)
        Return attribs
    End Function

End Class
