' Declares what every plan-based line reference must supply: station, offset and elevation, its
' XML definition and entity handle, a broken flag, and text and ResultBuffer renderings of itself.
Imports System.Xml

Friend MustInherit Class Reference_Line_From_Plan_Abstract

    Public MustOverride ReadOnly Property Station() As Double

    Public MustOverride ReadOnly Property Offset() As Double

    Public MustOverride ReadOnly Property Elevation() As Double

    Public MustOverride ReadOnly Property XMLNodeDefinition() As XmlNode

    Public MustOverride ReadOnly Property Handle() As String

    Public MustOverride Function ToDescription(ByVal Indent As Integer) As String

    ''' <summary>
    ''' MustOverride Overrides forces each subclass to replace Object.ToString rather than inherit
    ''' it.
    ''' </summary>
    Public MustOverride Overrides Function ToString() As String

    Public MustOverride Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

    Public MustOverride ReadOnly Property IsBroken() As Boolean

End Class
