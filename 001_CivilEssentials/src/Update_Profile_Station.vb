' Links a station on a Civil 3D profile to a point that can be read in plan and given an
' elevation, and persists the link as an XML node. A link is loaded from XML or created from a
' profile and station, and both paths clamp the station into the profile's range. Reading X and Y
' places the station on the profile's alignment at zero offset, and reading Z takes the profile
' elevation. Setting Z edits a PVI near the station or adds one, tracking the added PVI's station
' so it can later be moved or removed by Delete.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Friend Class Update_Profile_Station

    ''' <summary>
    ''' Set when the handle fails to resolve or resolves to something other than a profile; each
    ''' reason includes the handle.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As Xml.XmlNode
    Private ReferenceProfile As AeccProfile
    Private Handle As String
    Private dStation As Double
    ''' <summary>
    ''' Station of the PVI this link added, or -999 when none has been added; persisted as
    ''' PVISTATIONADDED.
    ''' </summary>
    Private dPVIStationAdded As Double
    ''' <summary>
    ''' Last elevation read through Z; ToDescription prints this cached value, which stays 0 until Z
    ''' is read.
    ''' </summary>
    Private dElevation As Double
    Private _IsDirty As Boolean

    ''' <summary>
    ''' STATION text is converted to Double implicitly, and a missing PVISTATIONADDED element means
    ''' no PVI has been added.
    ''' </summary>
    Public Sub New(XMLInfo As Xml.XmlNode)

        XMLDefinition = XMLInfo

        Dim profilenode As Xml.XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Dim stationnode As Xml.XmlNode = XMLInfo.SelectSingleNode("STATION")

        Handle = profilenode.InnerText
        dStation = stationnode.InnerText
        Dim APVIStationAddedNode As Xml.XmlNode = XMLInfo.SelectSingleNode("PVISTATIONADDED")
        If APVIStationAddedNode Is Nothing Then
            dPVIStationAdded = -999
        Else
            dPVIStationAdded = APVIStationAddedNode.InnerText
        End If

        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        Dim TheEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            TheEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
        End Try

        If Not TheEntity Is Nothing Then
            If TheEntity.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
                ReferenceProfile = TheEntity
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Entity is not a AECCDBVALIGNMENT (" & Handle & ")"
                Exit Sub
            End If
        End If

        ' Reached with ReferenceProfile still Nothing only when the handle did not resolve; the
        ' station is then left unclamped.
        If ReferenceProfile Is Nothing Then
            Exit Sub
        End If

        ' Clamping example: a profile running 0 to 500 turns a stored station of 520 into 500 and
        ' -10 into 0.
        If dStation < ReferenceProfile.StartingStation Then
            dStation = ReferenceProfile.StartingStation
        End If

        If dStation > ReferenceProfile.EndingStation Then
            dStation = ReferenceProfile.EndingStation
        End If

    End Sub
    Public Sub New(TheProfile As AeccProfile, TheStation As Double)

        ReferenceProfile = TheProfile
        Handle = TheProfile.Handle
        dStation = TheStation

        If dStation < ReferenceProfile.StartingStation Then
            dStation = ReferenceProfile.StartingStation
        End If

        If dStation > ReferenceProfile.EndingStation Then
            dStation = ReferenceProfile.EndingStation
        End If

        dPVIStationAdded = -999
        _IsDirty = True
        CreateXMLDefinition()

    End Sub
    ''' <summary>
    ''' Builds a fresh REFERENCE_PROFILEBYSTATION element with item type PROFILE, handle, clamped
    ''' station and added-PVI station, and replaces XMLDefinition with it.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim XMLDoc As New Xml.XmlDocument
        Dim BaseXMLNode As Xml.XmlElement = XMLDoc.CreateElement("REFERENCE_PROFILEBYSTATION")
        Dim ReferenceItemTypeNode As Xml.XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        ReferenceItemTypeNode.InnerText = "PROFILE"
        Dim HandleNode As Xml.XmlElement = XMLDoc.CreateElement("HANDLE")
        HandleNode.InnerText = ReferenceProfile.Handle
        Dim StationNode As Xml.XmlElement = XMLDoc.CreateElement("STATION")
        StationNode.InnerText = dStation.ToString
        Dim AddedPVINode As Xml.XmlElement = XMLDoc.CreateElement("PVISTATIONADDED")
        AddedPVINode.InnerText = dPVIStationAdded.ToString

        XMLDoc.AppendChild(BaseXMLNode)
        BaseXMLNode.AppendChild(ReferenceItemTypeNode)
        BaseXMLNode.AppendChild(HandleNode)
        BaseXMLNode.AppendChild(StationNode)
        BaseXMLNode.AppendChild(AddedPVINode)
        XMLDefinition = BaseXMLNode

    End Sub
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public ReadOnly Property Station As Double
        Get
            Return dStation
        End Get
    End Property
    ''' <summary>
    ''' Clamps the station again, then asks the alignment for the plan point at that station with
    ''' zero offset; the setter only shows a message and changes nothing.
    ''' </summary>
    Public Property X() As Double
        Get
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            If dStation > ReferenceProfile.EndingStation Then
                dStation = ReferenceProfile.EndingStation
            End If

            Dim dReturnX, dReturnY As Double

            ReferenceProfile.Alignment.PointLocation(dStation, 0, dReturnX, dReturnY)

            Return dReturnX
        End Get
        Set(value As Double)
            MsgBox("Error - called set X of Update_Profile_Station")
        End Set
    End Property

    Public Property Y() As Double
        Get
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            If dStation > ReferenceProfile.Alignment.EndingStation Then
                dStation = ReferenceProfile.Alignment.EndingStation
            End If

            Dim dReturnX, dReturnY As Double

            ReferenceProfile.Alignment.PointLocation(dStation, 0, dReturnX, dReturnY)

            Return dReturnY
        End Get
        Set(value As Double)
            MsgBox("Error - called set y of Update_Profile_Station")
        End Set
    End Property
    Public Property Z() As Double

        Get
            If dStation < ReferenceProfile.StartingStation Then
                dStation = ReferenceProfile.StartingStation
            End If

            If dStation > ReferenceProfile.EndingStation Then
                dStation = ReferenceProfile.EndingStation
            End If

            dElevation = ReferenceProfile.ElevationAt(dStation)

            Return dElevation
        End Get
        Set(value As Double)

            ' A PVI within 0.1 of the station is edited in place; a PVI within 0.01 of the
            ' recorded added station is removed once the station has moved away from it, and no
            ' such match is sought while that record is 0.
            Dim profilepvi As AeccProfilePVI = Nothing
            Dim ExtraPVI As AeccProfilePVI = Nothing
            For i = 0 To ReferenceProfile.PVIs.Count - 1
                Dim APVI As AeccProfilePVI = ReferenceProfile.PVIs.Item(i)
                If Math.Abs(APVI.Station - dStation) < 0.1 Then
                    profilepvi = APVI
                End If
                If Math.Abs(APVI.Station - dPVIStationAdded) < 0.01 And dPVIStationAdded <> 0 Then
                    ExtraPVI = APVI
                End If
            Next

            If Not ExtraPVI Is Nothing Then
                If AlmostEquals(dStation, ExtraPVI.Station) = False Then
                    ReferenceProfile.PVIs.Remove(ExtraPVI)
                End If
            End If

            ' Example: with a PVI added earlier at 100 and the station now 120 with none near it,
            ' the PVI at 100 is removed, a tangent PVI is added at 120, the record becomes 120 and
            ' the XML is rebuilt.
            If profilepvi Is Nothing Then
                profilepvi = ReferenceProfile.PVIs.Add(dStation, value, AeccProfilePVICurveType.aeccProfileTangent)
                dPVIStationAdded = dStation
                _IsDirty = True
                CreateXMLDefinition()
            Else
                profilepvi.Elevation = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Removes the PVI within 0.01 of the recorded added station, the last match in PVI order if
    ''' several; the profile itself stays.
    ''' </summary>
    Public Sub Delete()
        Dim ExtraPVI As AeccProfilePVI = Nothing
        For i = 0 To ReferenceProfile.PVIs.Count - 1
            Dim APVI As AeccProfilePVI = ReferenceProfile.PVIs.Item(i)
            If Math.Abs(APVI.Station - dPVIStationAdded) < 0.01 Then
                ExtraPVI = APVI
            End If
        Next

        If Not ExtraPVI Is Nothing Then
            ReferenceProfile.PVIs.Remove(ExtraPVI)
        End If

    End Sub

    Public ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' The handle and station are joined with a "|" separator. Handle "2A" at station 150 gives
    ''' "2A|150".
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return Handle & "|" & dStation.ToString
        End Get
    End Property


    ''' <summary>
    ''' Each line is prefixed with Indent spaces; station and added-PVI values are rounded to two
    ''' decimals, so -999 shows when no PVI was added.
    ''' </summary>
    Public Function ToDescription(Indent As Integer) As String

        Dim sReturn As String = ""

        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim MoreSpaces As String = Relationship_Global_Functions.Spaces(Indent + 4)

        sReturn &= Spaces & "Reference is a Profile" & vbCrLf
        sReturn &= Spaces & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbCrLf
        sReturn &= Spaces & "Profile Name: " & ReferenceProfile.Name & vbCrLf
        sReturn &= Spaces & "Station: " & Math.Round(dStation, 2).ToString & vbCrLf
        sReturn &= Spaces & "Elevation At Station: " & dElevation.ToString & vbCrLf
        sReturn &= Spaces & "PVI Added: " & Math.Round(dPVIStationAdded, 2).ToString & vbCrLf
        sReturn &= Spaces & "Handle: " & Handle

        Return sReturn
    End Function

    Public Overrides Function ToString() As String

        Return "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Math.Round(dStation, 2).ToString

    End Function

    ''' <summary>
    ''' The -999 marker for no added PVI is passed into the result buffer unchanged.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim TheResultBuffer As New ResultBuffer

        Call AddStringToResult(TheResultBuffer, "alignment", CType(ReferenceProfile.Alignment, AeccAlignment).Name)
        Call AddStringToResult(TheResultBuffer, "profile", ReferenceProfile.Name)
        Call AddDecimalToResult(TheResultBuffer, "station", CDec(dStation))
        Call AddDecimalToResult(TheResultBuffer, "pvi added", CDec(dPVIStationAdded))
        Call AddStringToResult(TheResultBuffer, "handle", Handle)

        Return TheResultBuffer

    End Function

End Class
