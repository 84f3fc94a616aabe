''' <summary>
''' One pipe's name, inverts, size and roughness; MH_Start and MH_End are matched against structure
''' names when pipes are connected.
''' </summary>
Public Class PipeInformation
    Public Property Name As String
    Public Property InvStart As Double
    Public Property InvEnd As Double
    Public Property MH_Start As String
    Public Property MH_End As String
    Public Property PipeSize As Double
    Public Property Roughness As Double
End Class
