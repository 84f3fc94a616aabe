' Links a station on a Civil 3D profile to a point whose plan position comes from the profile's
' alignment and whose elevation comes from the profile. A link is built either from a saved XML
' node or from a profile and station, and both paths clamp the station into the profile's range.
' Setting Z edits the profile: it either changes a nearby PVI's elevation or adds one tangent PVI.
' The added PVI's station is kept in dPVIStationAdded and in the XML, so a later edit or Delete
' can remove it.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices

Friend Class Update_Profile_Station

	'Interface Variables
	Private _IsRelationshipBroken As Boolean
	Private _IsRelationshipBrokenReason As String = ""
	Private XMLDefinition As Xml.XmlNode

	'Internal variables 
	Private ReferenceProfile As Autodesk.AECC.Interop.Land.AeccProfile
	Private Handle As String
	Private dStation As Double
	''' <summary>
	''' -999.0 means no PVI was added.
	''' </summary>
	Private dPVIStationAdded As Double
	''' <summary>
	''' Refreshed only by the Z getter, so ToDescription shows the elevation last read.
	''' </summary>
	Private dElevation As Double
	Private _IsDirty As Boolean

	''' <summary>
	''' A missing PVISTATIONADDED reads as -999.0. If the handle does not resolve or is not an
	''' AECCDBVALIGNMENT, the link is broken and the station stays unclamped.
	''' </summary>
	Public Sub New(XMLInfo As Xml.XmlNode)

		XMLDefinition = XMLInfo

		Dim xnHandle As Xml.XmlNode = XMLInfo.SelectSingleNode("HANDLE")
		Handle = xnHandle.InnerText

		Dim xnStation As Xml.XmlNode = XMLInfo.SelectSingleNode("STATION")
		dStation = xnStation.InnerText

		Dim xnPVIAdded As Xml.XmlNode = XMLInfo.SelectSingleNode("PVISTATIONADDED")
		If xnPVIAdded Is Nothing Then
			dPVIStationAdded = -999.0
		Else
			dPVIStationAdded = xnPVIAdded.InnerText
		End If

		Dim oAcadApplication As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
		Dim oAcadDocument As Autodesk.AutoCAD.Interop.AcadDocument = oAcadApplication.ActiveDocument
		Dim AcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity

		Try
			AcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
		Catch
			_IsRelationshipBroken = True
			_IsRelationshipBrokenReason += " || Handle does not point to an entity (" & Handle & ")"
		End Try

		If AcadEntity IsNot Nothing Then
			If AcadEntity.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
				ReferenceProfile = AcadEntity
			Else
				_IsRelationshipBroken = True
				_IsRelationshipBrokenReason += " || Entity is not a AECCDBVALIGNMENT (" & Handle & ")"
				Exit Sub
			End If
		Else
			Exit Sub
		End If

		' Example: a profile running 0 to 500 with a saved station of 620 is clamped to 500.
		If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
		If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation

	End Sub

	''' <summary>
	''' Starts dirty with no PVI added, and its XML is generated immediately.
	''' </summary>
	Public Sub New(TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, TheStation As Double)
		ReferenceProfile = TheProfile
		Handle = ReferenceProfile.Handle
		dStation = TheStation
		If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
		If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation
		dPVIStationAdded = -999.0

		_IsDirty = True
		CreateXMLDefinition()

	End Sub

	''' <summary>
	''' Uses the same node names the XML constructor reads; the -999.0 marker is written too.
	''' </summary>
	Private Sub CreateXMLDefinition()

		Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument

		Dim xmlRoot As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_PROFILEBYSTATION")
		Dim EL_ItemType As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
		EL_ItemType.InnerText = "PROFILE"
		Dim EL_Handle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
		EL_Handle.InnerText = ReferenceProfile.Handle
		Dim EL_Station As Xml.XmlElement = xmlDoc.CreateElement("STATION")
		EL_Station.InnerText = dStation.ToString
		Dim EL_PVIAdded As Xml.XmlElement = xmlDoc.CreateElement("PVISTATIONADDED")
		EL_PVIAdded.InnerText = dPVIStationAdded.ToString

		xmlDoc.AppendChild(xmlRoot)
		xmlRoot.AppendChild(EL_ItemType)
		xmlRoot.AppendChild(EL_Handle)
		xmlRoot.AppendChild(EL_Station)
		xmlRoot.AppendChild(EL_PVIAdded)


		XMLDefinition = xmlRoot

	End Sub

	Public ReadOnly Property IsDirty As Boolean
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
	''' Re-clamps the station, then returns X of the alignment point at that station with zero
	''' offset. The setter only shows an error message.
	''' </summary>
	Public Property X As Double
		Get
			If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
			If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation

			Dim ptX, ptY As Double
			ReferenceProfile.Alignment.PointLocation(dStation, 0.0, ptX, ptY)
			X = ptX
		End Get
		Set(value As Double)
			MsgBox("Error - called set X of Update_Profile_Station")
		End Set
	End Property
	Public Property Y As Double
		Get
			If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
			If dStation > ReferenceProfile.Alignment.EndingStation Then dStation = ReferenceProfile.Alignment.EndingStation

			Dim ptX, ptY As Double
			ReferenceProfile.Alignment.PointLocation(dStation, 0.0, ptX, ptY)
			Y = ptY
		End Get
		Set(value As Double)
			MsgBox("Error - called set y of Update_Profile_Station")
		End Set
	End Property
	''' <summary>
	''' The getter returns the profile elevation at the clamped station and caches it.
	''' </summary>
	Public Property Z As Double
		Get
			If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
			If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation

			dElevation = ReferenceProfile.ElevationAt(dStation)
			Z = dElevation

		End Get
		Set(value As Double)
			Dim i As Integer

			Dim CurvePVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = Nothing
			Dim PreviouslyAddedPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = Nothing

			' One pass finds a PVI within 0.1 of the station to reuse and the PVI within 0.01 of
			' the recorded added station. When several match, the last in index order wins.
			' Removal and addition happen after the pass.
			For i = 0 To ReferenceProfile.PVIs.Count - 1

				Dim CurrentPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = ReferenceProfile.PVIs.Item(i)
				If Abs(CurrentPVI.Station - dStation) < 0.1 Then
					CurvePVI = CurrentPVI
				End If
				If Abs(CurrentPVI.Station - dPVIStationAdded) < 0.01 And dPVIStationAdded <> 0.0 Then
					PreviouslyAddedPVI = CurrentPVI
				End If

			Next

			' The added PVI is kept when it sits at the current station, so repeated sets there
			' reuse it.
			If PreviouslyAddedPVI IsNot Nothing Then
				If AlmostEquals(dStation, PreviouslyAddedPVI.Station) = False Then
					ReferenceProfile.PVIs.Remove(PreviouslyAddedPVI)
				End If
			End If

			' Example: PVIs at 0 and 500 plus an added one at 240, with station 250. The 240 PVI
			' is removed; none lies within 0.1 of 250, so a tangent PVI is added at 250 and
			' recorded. Had a PVI been at 249.95, only its elevation would change.
			If CurvePVI Is Nothing Then
				CurvePVI = ReferenceProfile.PVIs.Add(dStation, value, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
				dPVIStationAdded = dStation
				_IsDirty = True
				CreateXMLDefinition()
			Else
				CurvePVI.Elevation = value
			End If

		End Set
	End Property
	''' <summary>
	''' Removes the PVI within 0.01 of the recorded added station, if one is found.
	''' </summary>
	Public Sub Delete()
		Dim i As Integer

		Dim PreviouslyAddedPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = Nothing

		For i = 0 To ReferenceProfile.PVIs.Count - 1
			Dim CurrentPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = ReferenceProfile.PVIs.Item(i)
			If Abs(CurrentPVI.Station - dPVIStationAdded) < 0.01 Then
				PreviouslyAddedPVI = CurrentPVI
			End If
		Next

		If PreviouslyAddedPVI IsNot Nothing Then
			ReferenceProfile.PVIs.Remove(PreviouslyAddedPVI)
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
	''' No separator: handle "3F" at 100.5 gives "3F100.5".
	''' </summary>
	Public ReadOnly Property Key As String
		Get
			Return Handle + dStation.ToString
		End Get
	End Property
	Public Function ToDescription(Indent As Integer) As String
		Dim s As String
		Dim Ind As String = Spaces(Indent)
		Dim iXTRA As Integer = Indent + 4

		s = ""
		s = s & Ind & "Reference is a Profile" & vbNewLine
		s = s & Ind & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbNewLine
		s = s & Ind & "Profile Name: " & ReferenceProfile.Name & vbNewLine
		s = s & Ind & "Station: " & Round(dStation, 2).ToString & vbNewLine

		s = s & Ind & "Elevation At Station: " & dElevation.ToString & vbNewLine
		s = s & Ind & "PVI Added: " & Round(dPVIStationAdded, 2).ToString & vbNewLine

		s = s & Ind & "Handle: " & Handle

		Return s
	End Function
	Public Overrides Function ToString() As String
		Return "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Round(dStation, 2).ToString
	End Function
	''' <summary>
	''' Returns alignment name, profile name, station, added PVI station and handle as named
	''' entries.
	''' </summary>
	Public Function ToList() As ResultBuffer
		Dim outBuffer As ResultBuffer = New ResultBuffer

		ceResultBuffer.AddStringToResult(outBuffer, "alignment", ReferenceProfile.Alignment.Name)
		ceResultBuffer.AddStringToResult(outBuffer, "profile", ReferenceProfile.Name)
		ceResultBuffer.AddDecimalToResult(outBuffer, "station", dStation)
		ceResultBuffer.AddDecimalToResult(outBuffer, "pvi added", dPVIStationAdded)
		ceResultBuffer.AddStringToResult(outBuffer, "handle", Handle)

		Return outBuffer

	End Function

End Class
