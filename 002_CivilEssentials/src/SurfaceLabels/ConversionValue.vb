' Carries three string values: a source name, a destination name and a conversion type.
Namespace SurfaceLabels
Public Class ConversionValue
    Public Property SourceName As String
    Public Property DestinationName As String
    Public Property ConversionType As String
End Class
End Namespace
