''' <summary>
''' Holds one named value with its unit; ToString shows only Name.
''' </summary>
Public Class WatershedAttribute
    Public Property Name As String
    Public Property Value As String
    Public Property Unit As String
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
