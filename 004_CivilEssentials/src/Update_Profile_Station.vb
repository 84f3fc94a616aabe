' Links a station on a Civil 3D profile to a point. X and Y are the plan location of that station
' on the profile's alignment at zero offset, and Z is the profile elevation there. Writing Z edits
' the profile: it sets the elevation of a PVI already near the station, or adds a new PVI and
' records that PVI's station so it can be found, replaced or removed later. One constructor
' restores the link from a saved XML node and marks it broken when the handle fails; the other
' starts from a live profile and writes the XML.
Option Compare Text
Imports System
Imports System.Xml
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports AE = Autodesk.AECC.Interop.Land
Imports AC = Autodesk.AutoCAD.Interop
Imports ACCOMPONENTS = Autodesk.AutoCAD.Interop.Common

Friend Class Update_Profile_Station
#Region "Class Members"
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode


    Private ReferenceProfile As AE.AeccProfile
    Private Handle As String

    ''' <summary>
    ''' Station along the profile; the getters clamp it in place, so it can change as a side effect
    ''' of reading X, Y or Z.
    ''' </summary>
    Private dStation As Double
    ''' <summary>
    ''' Station of the PVI this item added to the profile, or -999 when none has been added.
    ''' </summary>
    Private dPVIStationAdded As Double
    ''' <summary>
    ''' Last elevation computed by the Z getter; ToDescription reports it, so it stays 0 until Z has
    ''' been read.
    ''' </summary>
    Private dElevation As Double

    Private _IsDirty As Boolean
#End Region
#Region "Constructors"
    'FOR READING
    Sub New(XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        'Get reference profile
        Dim HandleItem As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Handle = HandleItem.InnerText

        'Get profile station
        Dim StationItem As XmlNode = XMLInfo.SelectSingleNode("STATION")
        ' STATION must be present and numeric; the conversion follows the current culture,
        ' matching how CreateXMLDefinition writes it with ToString.
        dStation = CType(StationItem.InnerText, Double)

        Dim PVIStationAddedItem As XmlNode = XMLInfo.SelectSingleNode("PVISTATIONADDED")
        ' Definitions saved without this element load with the -999 "none added" marker.
        If PVIStationAddedItem Is Nothing Then
            Me.dPVIStationAdded = -999
        Else
            Me.dPVIStationAdded = PVIStationAddedItem.InnerText
        End If

        Dim doc As AC.AcadDocument
        doc = CType(ceApp.AcadCOMApp, AC.AcadApplication).ActiveDocument

        Dim ProfileCOMEnt As ACCOMPONENTS.AcadEntity = Nothing
        ' A failed lookup flags the item broken, but construction continues; ReferenceProfile then
        ' stays Nothing and the clamping below is skipped.
        Try
            ProfileCOMEnt = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Me.Handle), ACCOMPONENTS.AcadEntity)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Me.Handle & ")"
        End Try

        If ProfileCOMEnt IsNot Nothing Then
            ' The object name must match the profile object type; any other entity breaks the
            ' relationship and ends construction.
            If ProfileCOMEnt.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
                ReferenceProfile = CType(ProfileCOMEnt, AE.AeccProfile)
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AECCDBVALIGNMENT (" & Me.Handle & ")"
                Exit Sub
            End If
        End If

        ' Clamps the saved station into the profile; for example, a profile running from 0 to 500
        ' turns 520 into 500 and -10 into 0.
        If ReferenceProfile IsNot Nothing Then
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            If dStation > ReferenceProfile.EndingStation Then
                dStation = ReferenceProfile.EndingStation
            End If
        End If

    End Sub

    'For CREATING NEW
    Sub New(TheProfile As AE.AeccProfile, TheStation As Double)

        ' The station is clamped before the XML is written, so the saved STATION lies within the
        ' profile at creation time.
        ReferenceProfile = TheProfile
        Handle = ReferenceProfile.Handle
        Me.dStation = TheStation
        If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
        If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation
        Me.dPVIStationAdded = -999
        _IsDirty = True
        Me.CreateXMLDefinition()

    End Sub

    ''' <summary>
    ''' Builds REFERENCE_PROFILEBYSTATION with REFERENCE_ITEM_TYPE "PROFILE", HANDLE, STATION and
    ''' PVISTATIONADDED, and makes it the root of a fresh document; the reading constructor uses
    ''' every child except the item type. Z calls this again after adding a PVI, so the saved
    ''' added-PVI station stays current.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New XmlDocument
        Dim ProfileItem As XmlElement = XMLDoc.CreateElement("REFERENCE_PROFILEBYSTATION")
        Dim ItemType As XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        ItemType.InnerText = "PROFILE"
        Dim HandleItem As XmlElement = XMLDoc.CreateElement("HANDLE")
        HandleItem.InnerText = ReferenceProfile.Handle

        Dim StationItem As XmlElement = XMLDoc.CreateElement("STATION")
        Dim PVIStationAddedItem As XmlElement = XMLDoc.CreateElement("PVISTATIONADDED")

        StationItem.InnerText = dStation.ToString
        PVIStationAddedItem.InnerText = dPVIStationAdded.ToString

        XMLDoc.AppendChild(ProfileItem)
        ProfileItem.AppendChild(ItemType)
        ProfileItem.AppendChild(HandleItem)
        ProfileItem.AppendChild(StationItem)
        ProfileItem.AppendChild(PVIStationAddedItem)

        XMLDefinition = ProfileItem
    End Sub

#End Region
#Region "Properties"
    ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    ReadOnly Property Station() As Double
        Get
            Return dStation
        End Get
    End Property

    Property X() As Double
        Get
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            If dStation > ReferenceProfile.EndingStation Then
                dStation = ReferenceProfile.EndingStation
            End If
            Dim dX As Double
            Dim dY As Double
            ' PointLocation at offset 0 returns, through its ByRef arguments, the plan coordinates
            ' of the station on the profile's alignment.
            ReferenceProfile.Alignment.PointLocation(dStation, 0.0, dX, dY)
            Return dX
        End Get
        Set(ByVal Value As Double)
            ' Position is fixed by the station, so setting X or Y only shows a message and changes
            ' nothing.
            MsgBox("Error - called set X of Update_Profile_Station")
        End Set
    End Property

    Property Y() As Double
        Get
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            ' The upper bound here is the alignment's ending station, not the profile's as in X
            ' and Z.
            If dStation > ReferenceProfile.Alignment.EndingStation Then
                dStation = ReferenceProfile.Alignment.EndingStation
            End If

            Dim dX As Double
            Dim dY As Double
            ReferenceProfile.Alignment.PointLocation(dStation, 0.0, dX, dY)
            Return dY
        End Get
        Set(ByVal Value As Double)
            MsgBox("Error - called set y of Update_Profile_Station")
        End Set
    End Property

    Property Z() As Double
        Get
            If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
            If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation
            ' ElevationAt gives the profile elevation at the clamped station, and the result is
            ' cached for ToDescription.
            dElevation = ReferenceProfile.ElevationAt(dStation)
            Return dElevation
        End Get
        Set(ByVal value As Double)


            Dim PVIItem As AE.AeccProfilePVI = Nothing
            Dim AddedPVIItem As AE.AeccProfilePVI = Nothing

            Dim PVIcounter As Integer
            ' Scans all PVIs once. A PVI within 0.1 of the station becomes the one to edit, and a
            ' PVI within 0.01 of the recorded added station is the one this item created earlier;
            ' a recorded station of 0 is ignored. When several PVIs match, the last one wins.
            For PVIcounter = 0 To Me.ReferenceProfile.PVIs.Count - 1
                Dim ThisPVI As AE.AeccProfilePVI = Me.ReferenceProfile.PVIs.Item(PVIcounter)
                If Math.Abs(ThisPVI.Station - Me.dStation) < 0.1 Then
                    PVIItem = ThisPVI
                End If
                If Math.Abs(ThisPVI.Station - Me.dPVIStationAdded) < 0.01 And Me.dPVIStationAdded <> 0 Then
                    AddedPVIItem = ThisPVI
                End If
            Next

            If AddedPVIItem IsNot Nothing Then
                ' If the station has moved away from the PVI this item added, that PVI is removed,
                ' so the item keeps at most one PVI of its own on the profile.
                If Not Relationship_Global_Functions.AlmostEquals(Me.dStation, AddedPVIItem.Station) Then
                    Me.ReferenceProfile.PVIs.Remove(AddedPVIItem)
                End If
            End If

            ' For example, with station 150 and the nearest PVI at 149.8, a PVI is added at 150
            ' with the new elevation; its station is recorded, the item is marked dirty and the
            ' XML is rebuilt. With a PVI at 149.95, that PVI's elevation is set instead and
            ' nothing is added.
            If PVIItem Is Nothing Then
                PVIItem = Me.ReferenceProfile.PVIs.Add(Me.dStation, value)
                Me.dPVIStationAdded = Me.dStation
                Me._IsDirty = True
                CreateXMLDefinition()
            Else
                PVIItem.Elevation = value
            End If
        End Set

    End Property

    Sub Delete()
        Dim PVIcounter As Integer
        Dim AddedPVIItem As AE.AeccProfilePVI = Nothing
        ' Removes the PVI within 0.01 of the recorded added station; with the -999 marker this
        ' normally finds nothing, leaving the profile unchanged.
        For PVIcounter = 0 To Me.ReferenceProfile.PVIs.Count - 1
            Dim ThisPVI As AE.AeccProfilePVI = Me.ReferenceProfile.PVIs.Item(PVIcounter)
            If Math.Abs(ThisPVI.Station - Me.dPVIStationAdded) < 0.01 Then
                AddedPVIItem = ThisPVI
            End If
        Next
        If AddedPVIItem IsNot Nothing Then
            Me.ReferenceProfile.PVIs.Remove(AddedPVIItem)
        End If
    End Sub
    ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    ReadOnly Property ItemHandle() As String
        Get
            Return Handle
        End Get
    End Property


    ''' <summary>
    ''' The station part comes from ToString on the current station, so 125.5 gives a key ending
    ''' "|125.5"; the key changes if a getter re-clamps the station after the profile's range
    ''' shrinks.
    ''' </summary>
    ReadOnly Property Key() As String
        Get
            ' Handle and station text are joined with a "|" separator.
            Return Handle & "|" & dStation.ToString
        End Get
    End Property

#End Region
#Region "User Functions"
    Function ToDescription(ByVal Indent As Integer) As String
        Dim result As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim ExtendedIndent As Integer = Indent + 4
        ' Station and added-PVI station are rounded to 2 places, so the "none" marker appears as
        ' -999; the elevation line shows the value cached by the last Z read.
        result = result & Spaces & "Reference is a Profile" & vbCrLf
        result = result & Spaces & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbCrLf
        result = result & Spaces & "Profile Name: " & ReferenceProfile.Name & vbCrLf
        result = result & Spaces & "Station: " & Math.Round(dStation, 2).ToString & vbCrLf
        result = result & Spaces & "Elevation At Station: " & dElevation.ToString & vbCrLf
        result = result & Spaces & "PVI Added: " & Math.Round(dPVIStationAdded, 2).ToString & vbCrLf
        result = result & Spaces & "Handle: " & Handle
        Return result
    End Function
    Overrides Function ToString() As String
        ' Needs a resolved profile, as it reads the alignment and profile names.
        Return "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Math.Round(dStation, 2).ToString
    End Function
    Function ToList() As ResultBuffer
        ' Stations go out as decimal entries through CDec, and the names and handle as strings;
        ' "pvi added" carries -999 when no PVI was added.
        Dim ReturnValue As New ResultBuffer
        ceResultBuffer.AddStringToResult(ReturnValue, "alignment", ReferenceProfile.Alignment.Name)
        ceResultBuffer.AddStringToResult(ReturnValue, "profile", ReferenceProfile.Name)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "station", CDec(dStation))
        ceResultBuffer.AddDecimalToResult(ReturnValue, "pvi added", CDec(dPVIStationAdded))
        ceResultBuffer.AddStringToResult(ReturnValue, "handle", Handle)

        Return ReturnValue
    End Function
#End Region

End Class
