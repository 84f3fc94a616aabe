' Describes one watershed sub-area: its flow paths, flood zone, rainfall zone and frequency,
' development type, soil type and impervious share. The constructor fills defaults for most of
' these, but Flowpaths stays Nothing and RainfallFrequency keeps the first member, All.
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices


Public Class SubArea
    Inherits WatershedObject
    ''' <summary>
    ''' The constructor does not create this list, so it is Nothing until a caller assigns one; code
    ''' that adds flow paths must create the list first.
    ''' </summary>
    Public Property Flowpaths As List(Of Flowpath)

    Public Property FloodZone As String
    Public Property RainfallZne As RainfallZone
    Public Property RainfallFrequency As StormFrequency
    Public Property DevelopType As DevelopmentType
    Public Property SoilType As String
    Public Property PercImpervious As Double

#Region "Subclasses"
    Public Enum RainfallZone As Integer
        J
        J2
        K
        L
    End Enum
    ''' <summary>
    ''' All is 0, so a new sub-area whose frequency is never set reads as All.
    ''' </summary>
    Public Enum StormFrequency As Integer
        All
        yr100
        yr50
        yr25
        yr10
    End Enum
    Public Enum DevelopmentType As Integer
        Undeveloped
        Residential
        Commercial
        Industrial
    End Enum


    Public Sub New()
        WatershedObjType = WatershedObjectType.SubArea
        Name = "SubArea"
        FloodZone = "3"
        RainfallZne = RainfallZone.K
        DevelopType = DevelopmentType.Undeveloped
        SoilType = "4.6"
        PercImpervious = 0.7
        Attributes = New List(Of WatershedAttribute)
    End Sub

    ''' <summary>
    ''' Returns Name, so a sub-area shows as its name wherever it is turned into text, such as in a
    ''' list control.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#End Region

End Class
