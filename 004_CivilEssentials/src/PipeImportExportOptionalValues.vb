''' <summary>
''' Groups an area name with three Double values: People, Coeff and Ppha.
''' </summary>
Public Class PipeImportExportOptionalValues
    Public Property AreaName As String
    Public Property People As Double
    Public Property Coeff As Double
    Public Property Ppha As Double
End Class
