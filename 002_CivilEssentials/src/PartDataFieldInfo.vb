''' <summary>
''' Holds a name, a context and a description as plain string properties.
''' </summary>
Public Class PartDataFieldInfo
    Public Property Name As String
    Public Property Context As String
    Public Property Description As String
End Class
