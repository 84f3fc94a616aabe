''' <summary>
''' Shapes the Elevation API JSON that CreateSurface deserializes: Rootobject holds results and
''' status, and each Result gives an elevation, a resolution and a lat/lng Location.
''' </summary>
Public Class GoogleMapsPathResult

    Public Class Rootobject
        Public Property results As List(Of Result)
        Public Property status As String
    End Class

    Public Class Result
        Public Property elevation As Double
        Public Property location As Location
        Public Property resolution As Double
    End Class

    Public Class Location
        Public Property lat As Double
        Public Property lng As Double
    End Class
End Class
