' Puts a feature-line reference and a profile reference behind one object, so callers can read
' station, offset, elevation and the rest without knowing which kind they hold. Each constructor
' builds exactly one concrete reference and points RefAbstract at it. Every property and method
' then forwards to RefAbstract. If the XML type text is neither FEATURELINE nor PROFILE,
' RefAbstract stays Nothing, and any later member access raises NullReferenceException.
Imports System.Xml
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports AeccPressurePipesMgd
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway

''' <summary>
''' Calculates the location and associated properies of a line from a profile or a feature line along a civil plan alignment.
''' </summary>
''' <remarks>Tightly coupled to some other classes</remarks>
Friend Class Reference_GenericLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' Only the field matching the constructed kind is set; the other stays Nothing.
    ''' </summary>
    Private RefFeatureLine As Reference_FeatureLine_From_Plan
    Private RefProfile As Reference_Profile_From_Plan
    ''' <summary>
    ''' This is the one every member forwards to.
    ''' </summary>
    Private RefAbstract As Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' The XML node's REFERENCE_ITEM_TYPE text picks the concrete class. The match is exact and
    ''' case-sensitive, so "Profile" matches neither case.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        Dim XMLNode_Type As String = XMLInfo.SelectSingleNode("REFERENCE_ITEM_TYPE").InnerText
        Select Case XMLNode_Type
            Case "FEATURELINE"
                RefFeatureLine = New Reference_FeatureLine_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefFeatureLine
            Case "PROFILE"
                RefProfile = New Reference_Profile_From_Plan(XMLInfo, X, Y)
                RefAbstract = RefProfile
        End Select
    End Sub

    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        RefProfile = New Reference_Profile_From_Plan(TheProfile, X, Y)
        RefAbstract = RefProfile
    End Sub

    Public Sub New(ByVal TheFeatureline As AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        RefFeatureLine = New Reference_FeatureLine_From_Plan(TheFeatureline, X, Y)
        RefAbstract = RefFeatureLine
    End Sub

    ''' <summary>
    ''' Station, offset and elevation come straight from the wrapped reference; no value is computed
    ''' here.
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
            Return Me.RefAbstract.Handle
        End Get
    End Property

    Public Overrides ReadOnly Property IsBroken() As Boolean
        Get
            ' Assigning to the property name returns the value just as Return would.
            IsBroken = RefAbstract.IsBroken
        End Get
    End Property

    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        Return RefAbstract.ToDescription(Indent)
    End Function

    Public Overrides Function ToString() As String
        Return RefAbstract.ToString
    End Function

    Public Overrides Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Return RefAbstract.ToList
    End Function

End Class
