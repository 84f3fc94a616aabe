''' <summary>
''' Defines the common contract for a plan reference to a line: a station, offset and elevation,
''' plus its XML definition, handle, broken flag and text and result-buffer renderings.
''' Reference_GenericLine_From_Plan meets that contract by building either a feature-line reference
''' or a profile reference. It keeps that object in RefAbstract and forwards every member to it, so
''' callers use one type for either kind of line.
''' </summary>
Friend MustInherit Class Reference_Line_From_Plan_Abstract

    Public MustOverride ReadOnly Property Station() As Double
    Public MustOverride ReadOnly Property Offset() As Double
    Public MustOverride ReadOnly Property Elevation() As Double
    Public MustOverride ReadOnly Property XMLNodeDefinition() As System.Xml.XmlNode
    Public MustOverride ReadOnly Property Handle() As String
    Public MustOverride Function ToDescription(ByVal Indent As Integer) As String
    Public MustOverride Overrides Function ToString() As String
    Public MustOverride Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    Public MustOverride ReadOnly Property IsBroken() As Boolean
End Class
Friend Class Reference_GenericLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract
    '==== Private Members
    Private RefFeatureLine As Reference_FeatureLine_From_Plan
    ''' <summary>
    ''' RefFeatureLine and RefProfile hold the typed object for whichever kind was built, and each
    ''' constructor sets at most one of them. RefAbstract points to that same object, so the
    ''' overrides delegate without checking the kind.
    ''' </summary>
    Private RefProfile As Reference_Profile_From_Plan
    Private RefAbstract As Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' Builds from a saved definition: the text of the REFERENCE_ITEM_TYPE child picks the concrete
    ''' reference, which receives the whole node and the X, Y point.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As System.Xml.XmlNode, ByVal X As Double, ByVal Y As Double)
        Dim ReferenceItemTypeNode As System.Xml.XmlNode = XMLInfo.SelectSingleNode("REFERENCE_ITEM_TYPE")
        ' Matching is exact and case-sensitive, so only FEATURELINE and PROFILE are recognised;
        ' any other text leaves RefAbstract unset.
        Select Case ReferenceItemTypeNode.InnerText
            Case Is = "FEATURELINE"
                RefFeatureLine = New Reference_FeatureLine_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefFeatureLine
            Case Is = "PROFILE"
                RefProfile = New Reference_Profile_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefProfile
        End Select
    End Sub
    ''' <summary>
    ''' The object constructors skip the XML step and wrap a live profile or feature line at the
    ''' given X, Y point.
    ''' </summary>
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        RefProfile = New Reference_Profile_From_Plan(TheProfile, X, Y)
        RefAbstract = RefProfile
    End Sub

    Public Sub New(ByVal TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        RefFeatureLine = New Reference_FeatureLine_From_Plan(TheFeatureline, X, Y)
        RefAbstract = RefFeatureLine
    End Sub

    ''' <summary>
    ''' Each member from here on returns whatever the wrapped reference returns, including its
    ''' broken state and XML definition.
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

    Public Overrides ReadOnly Property XMLNodeDefinition() As System.Xml.XmlNode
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

    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        Return RefAbstract.ToDescription(Indent)
    End Function
    Public Overrides Function ToString() As String
        Return RefAbstract.ToString()
    End Function
    Public Overrides Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Return RefAbstract.ToList()
    End Function
End Class
