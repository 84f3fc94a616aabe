''' <summary>
''' Pairs one field name with an object data column name; both start empty.
''' </summary>
Public Class FieldObjectDataMapping
    Public Sub New()
        FieldName = ""
        DataTableFieldName = ""
    End Sub
    Public Property FieldName As String
    Public Property DataTableFieldName As String
End Class
