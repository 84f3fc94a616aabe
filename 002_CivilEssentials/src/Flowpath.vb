' Holds the data for one flow path segment of a watershed model: its kind, length, top and bottom
' elevations, contributing area and development type, plus street, pipe and channel dimensions.
' The constructor tags the object as a flowpath and gives it the defaults of an undeveloped
' overland path named "Overland" with an empty attribute list.
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices


Imports Autodesk.GIS.MapApi

Imports Autodesk.AutoCAD.Geometry


Public Class Flowpath
    Inherits WatershedObject

    ''' <summary>
    ''' Explicit values fix the integer each kind maps to, so reordering members does not change the
    ''' number that stands for an existing kind.
    ''' </summary>
    Public Enum FlowpathType As Integer
        Overland = 0
        NaturalChannel = 1
        Street = 2
        Pipe = 3
        Channel = 4


    End Enum

    Public Property FlowType As FlowpathType
    Public Property Length As Double
    Public Property TopElev As Double
    Public Property BottomElev As Double
    Public Property ContributingArea As Double
    Public Property DevelType As SubArea.DevelopmentType
    Public Property StreetCurb As Double
    Public Property StreetWidth As Double
    Public Property PipeDia As Double
    Public Property PipeMannings As Double

    'channel
    Public Property ChannelWidth As Double
    Public Property ChannelSideSlope As Double
    Public Property ChannelMannings As Double


    Public Sub New()
        WatershedObjType = WatershedObjectType.Flowpath
        Name = "Overland"
        FlowType = FlowpathType.Overland
        DevelType = SubArea.DevelopmentType.Undeveloped
        ' A fresh list is created so callers can add attributes without a null check.
        Attributes = New List(Of WatershedAttribute)
    End Sub
End Class
