''' <summary>
''' Holds a table name and the list of field names that go with it.
''' </summary>
Public Class DefaultFieldObjectDataTable
    Public Property TableName As String
    Public Property Fields As New List(Of String)
End Class
