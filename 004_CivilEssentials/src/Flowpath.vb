' Holds the data for one watershed flow path: its kind, length, top and bottom elevations,
' contributing area and development type, plus the street, pipe and channel shape values. The
' constructor starts every new path as undeveloped overland flow named "Overland" with an empty
' attribute list.
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class Flowpath
    Inherits WatershedObject
    'Flowpath Class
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

    Public Property ChannelWidth As Double
    Public Property ChannelSideSlope As Double
    Public Property ChannelMannings As Double

#Region "SubClasses"
    ''' <summary>
    ''' The member order fixes the stored integers, Overland 0 through Channel 4, so reordering the
    ''' members changes the number behind each existing value.
    ''' </summary>
    Public Enum FlowpathType As Integer
        Overland
        NaturalChannel
        Street
        Pipe
        Channel
    End Enum

    Public Sub New()
        WatershedObjType = WatershedObjectType.Flowpath
        Name = "Overland"
        FlowType = FlowpathType.Overland
        DevelType = SubArea.DevelopmentType.Undeveloped
        Attributes = New List(Of WatershedAttribute)
    End Sub

#End Region

End Class
