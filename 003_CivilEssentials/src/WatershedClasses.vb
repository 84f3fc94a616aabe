''' <summary>
''' Defines watershed model objects. Flowpath describes one flow segment by kind, length, elevations
''' and fields for street, pipe or channel geometry, and SubArea carries rainfall, soil and
''' development settings along with a list of flowpaths. Both inherit WatershedObject, and their
''' constructors set its object-type tag and Name and give each instance its own empty Attributes
''' list.
''' </summary>
Public Class Flowpath
    Inherits WatershedObject
    Public Enum FlowpathType
        Overland
        NaturalChannel
        Street
        Pipe
        Channel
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
    Public Property ChannelWidth As Double
    Public Property ChannelSideSlope As Double
    Public Property ChannelMannings As Double
    ''' <summary>
    ''' A new flowpath is an undeveloped overland segment, and its numeric properties start at zero
    ''' until set.
    ''' </summary>
    Public Sub New()
        Me.WatershedObjType = WatershedObject.WatershedObjectType.Flowpath
        Me.Name = "Overland"
        Me.FlowType = FlowpathType.Overland
        Me.DevelType = SubArea.DevelopmentType.Undeveloped
        Attributes = New List(Of WatershedAttribute)
    End Sub
End Class
Public Class SubArea
    Inherits WatershedObject
    Public Enum StormFrequency
        All
        yr100
        yr50
        yr25
        yr10
    End Enum
    Public Enum RainfallZone
        J
        J2
        K
        L
    End Enum
    Public Enum DevelopmentType
        Undeveloped
        Residential
        Commercial
        Industrial
    End Enum
#Region "Properties"
    Public Property Flowpaths As List(Of Flowpath)
    Public Property FloodZone As String
    Public Property RainfallZne As RainfallZone
    Public Property RainfallFrequency As StormFrequency
#End Region
#Region "Functions"
    Public Property DevelopType As SubArea.DevelopmentType
    Public Property SoilType As String
    Public Property PercImpervious As Double
    ''' <summary>
    ''' Flowpaths is not created here, so it stays Nothing until a caller assigns a list; adding to
    ''' it before then throws.
    ''' </summary>
    Public Sub New()
        Me.WatershedObjType = WatershedObject.WatershedObjectType.SubArea
        Me.Name = "SubArea"
        Me.FloodZone = "3"
        Me.RainfallZne = RainfallZone.K
        Me.DevelopType = DevelopmentType.Undeveloped
        Me.SoilType = "4.6"
        Me.PercImpervious = 0.7
        Attributes = New List(Of WatershedAttribute)
    End Sub
    ''' <summary>
    ''' Returns Name, so string conversions and list controls show a subarea by its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#End Region
End Class
