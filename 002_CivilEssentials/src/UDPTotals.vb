' Carries four pipe totals and four structure totals as doubles, together with a pipe run name and
' a reference to that run's last structure, with no logic of its own.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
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
    ''' <summary>
    ''' Typed as a COM interop structure, not a .NET Civil object, and Nothing until a caller sets
    ''' it.
    ''' </summary>
    Public Property LastStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
End Class
