''' <summary>
''' Holds four pipe and four structure numeric totals, a pipe run name and a COM interop structure
''' reference, with no logic; totals start at zero and the others at Nothing.
''' </summary>
Public Class UDPTotals
    Public Property UDPTotalPipeUDPValue1 As Double
    Public Property UDPTotalPipeUDPValue2 As Double
    Public Property UDPTotalPipeUDPValue3 As Double
    Public Property UDPTotalPipeUDPValue4 As Double
    Public Property UDPTotalStructureUDPValue1 As Double
    Public Property UDPTotalStructureUDPValue2 As Double
    Public Property UDPTotalStructureUDPValue3 As Double
    Public Property UDPTotalStructureUDPValue4 As Double
    Public Property PipeRunName As String
    Public Property LastStructure As Autodesk.AECC.Interop.Pipe.AeccStructure


End Class
