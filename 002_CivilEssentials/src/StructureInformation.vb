''' <summary>
''' One structure's name, plan position, sump and rim elevations, used to place network structures.
''' </summary>
Public Class StructureInformation
    Public Property Name As String
    Public Property dX As Double
    Public Property dY As Double
    Public Property Sump As Double
    Public Property Rim As Double
End Class
