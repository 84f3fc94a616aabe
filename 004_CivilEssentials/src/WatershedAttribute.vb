''' <summary>
''' A named value with its unit, displayed by its name alone.
''' </summary>
Public Class WatershedAttribute
    Property Name As String
    Property Value As String
    Property Unit As String

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
