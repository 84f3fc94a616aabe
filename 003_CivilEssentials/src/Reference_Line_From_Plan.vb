' Declares the common contract for a plan-view reference to a line: station, offset, elevation,
' its XML definition, handle, text and result-buffer forms, and a broken flag. It also supplies a
' wrapper that builds either a feature line reference or a profile reference and forwards every
' member to it. The wrapper chooses its target once, in the constructor, from the XML type text or
' from the kind of Civil 3D object it is given. After that, all reads go through the single
' RefAbstract field.
Imports Autodesk.AECC.Interop.Land
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
''' Each concrete reference supplies all of these read-only members, and ToDescription takes an
''' indent count for nested text output.
''' </summary>
Friend MustInherit Class Reference_Line_From_Plan_Abstract
    Public MustOverride ReadOnly Property Station() As Double
    Public MustOverride ReadOnly Property Offset() As Double
    Public MustOverride ReadOnly Property Elevation() As Double
    Public MustOverride ReadOnly Property XMLNodeDefinition() As XmlNode
    Public MustOverride ReadOnly Property Handle() As String
    Public MustOverride Function ToDescription(ByVal Indent As Integer) As String
    Public MustOverride Overrides Function ToString() As String
    Public MustOverride Function ToList() As ResultBuffer
    Public MustOverride ReadOnly Property IsBroken() As Boolean
End Class

Friend Class Reference_GenericLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract
    ''' <summary>
    ''' Only one of RefFeatureLine and RefProfile is set per instance, and RefAbstract points at
    ''' that same object, so the members below need no type check.
    ''' </summary>
    Private RefFeatureLine As Reference_FeatureLine_From_Plan
    Private RefProfile As Reference_Profile_From_Plan
    Private RefAbstract As Reference_Line_From_Plan_Abstract

    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        ' The match is exact and case-sensitive: only FEATURELINE or PROFILE picks a target, and X
        ' and Y are passed through unchanged to the chosen reference.
        Dim ReferenceType As String = XMLInfo.SelectSingleNode("REFERENCE_ITEM_TYPE").InnerText
        Select Case ReferenceType
            Case "FEATURELINE"
                RefFeatureLine = New Reference_FeatureLine_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefFeatureLine
            Case "PROFILE"
                RefProfile = New Reference_Profile_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefProfile
        End Select
    End Sub

    ''' <summary>
    ''' The object constructors skip any XML parsing and take the kind straight from the argument
    ''' type, with the same X and Y pass-through.
    ''' </summary>
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        RefProfile = New Reference_Profile_From_Plan(TheProfile, X, Y)
        RefAbstract = RefProfile
    End Sub
    Public Sub New(ByVal TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        RefFeatureLine = New Reference_FeatureLine_From_Plan(TheFeatureline, X, Y)
        RefAbstract = RefFeatureLine
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Each property and method below returns the wrapped reference's value, so results depend
    ''' entirely on the target chosen at construction.
    ''' </summary>
    Public Overrides ReadOnly Property Station() As Double
        Get
            Return RefAbstract.Station
        End Get
    End Property
    Public Overrides ReadOnly Property Offset() As Double
        Get
            Return RefAbstract.Offset
        End Get
    End Property
    Public Overrides ReadOnly Property Elevation() As Double
        Get
            Return RefAbstract.Elevation
        End Get
    End Property
    Public Overrides ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return RefAbstract.XMLNodeDefinition
        End Get
    End Property
    Public Overrides ReadOnly Property Handle() As String
        Get
            Return RefAbstract.Handle
        End Get
    End Property
    Public Overrides ReadOnly Property IsBroken() As Boolean
        Get
            Return RefAbstract.IsBroken
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        Return RefAbstract.ToDescription(Indent)
    End Function
    Public Overrides Function ToString() As String
        Return RefAbstract.ToString()
    End Function
    Public Overrides Function ToList() As ResultBuffer
        Return RefAbstract.ToList()
    End Function
#End Region

End Class
