' Holds the inputs for one drainage sub-area: its flow paths, flood zone, rainfall zone and storm
' frequency, development type, soil type and impervious fraction. The constructor tags the object
' as a sub-area and sets working defaults, and ToString returns the name so the object shows by
' name wherever it is turned into text.
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices


Imports Autodesk.GIS.MapApi

Imports Autodesk.AutoCAD.Geometry


Public Class SubArea
    Inherits WatershedObject

    Public Enum RainfallZone As Integer
        J = 0
        J2 = 1
        K = 2
        L = 3

    End Enum

    Public Enum DevelopmentType As Integer
        Undeveloped = 0
        Residential = 1
        Commercial = 2
        Industrial = 3
    End Enum

    ''' <summary>
    ''' All is 0 and the named return periods follow, so a default-initialised value means All.
    ''' </summary>
    Public Enum StormFrequency As Integer
        All = 0
        yr100 = 1
        yr50 = 2
        yr25 = 3
        yr10 = 4
    End Enum


    ''' <summary>
    ''' The constructor does not create this list, so it is Nothing until a caller assigns it.
    ''' </summary>
    Public Property Flowpaths As List(Of Flowpath)
    Public Property FloodZone As String
    Public Property RainfallZne As RainfallZone
    Public Property RainfallFrequency As StormFrequency
    Public Property DevelopType As DevelopmentType
    Public Property SoilType As String
    Public Property PercImpervious As Double

    Public Sub New()
        WatershedObjType = WatershedObjectType.SubArea
        Name = "SubArea"
        FloodZone = "3"
        RainfallZne = RainfallZone.K
        DevelopType = DevelopmentType.Undeveloped
        SoilType = "4.6"
        ' Stored as a fraction, so 0.7 means seventy percent impervious.
        PercImpervious = 0.7
        Attributes = New List(Of WatershedAttribute)

    End Sub

    Public Overrides Function ToString() As String
        Return Me.Name

    End Function
End Class
