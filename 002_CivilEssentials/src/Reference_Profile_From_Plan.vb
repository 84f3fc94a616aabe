' Links a plan point to a Civil 3D profile by converting the point to station and offset along the
' profile's alignment. The station is held within the profile's range, and the profile elevation
' is read there. The link is saved as a REFERENCE_PROFILE XML node tagged PROFILE with the
' profile's handle; one constructor resolves that handle in the active drawing, and the other
' starts from a live profile and writes the XML. The three values are computed once at
' construction and then served by the base class's read-only overrides. Resolution failures mark
' the link broken, while calculation errors are not caught here.
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Xml

Friend Class Reference_Profile_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' Set only when the saved handle cannot be resolved or names the wrong entity type, and never
    ''' cleared.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode
    Private ReferenceProfile As Land.AeccProfile
    Private _Handle As String

    Private UpdateX As Double
    Private UpdateY As Double

    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

    Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo

        UpdateX = X
        UpdateY = Y

        ' The XML must contain a HANDLE child; otherwise the InnerText read throws.
        Dim HandleNode As XmlNode = XMLInfo.SelectSingleNode("HANDLE")

        _Handle = HandleNode.InnerText
        Dim AcadApp As AcadApplication = ceApp.AcadCOMApp
        Dim AcadDoc As AcadDocument = AcadApp.ActiveDocument

        Dim TheHandleEntity As AcadEntity

        ' A missing handle makes HandleToObject throw; the constructor then returns with no
        ' profile, leaving station, offset and elevation at zero.
        Try
            TheHandleEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & _Handle & ")"
            Exit Sub
        End Try

        ' The entity's object name is compared in upper case against the one type accepted here;
        ' any other type marks the link broken.
        If TheHandleEntity.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
            ReferenceProfile = TheHandleEntity
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a profile (" & _Handle & ")"
            Exit Sub
        End If

        CaclulateStationOffsetElevation()

    End Sub

    ''' <summary>
    ''' Builds a link from a live profile, writes its XML and calculates station, offset and
    ''' elevation from the given point.
    ''' </summary>
    Sub New(ByVal TheProfile As Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        ReferenceProfile = TheProfile
        _Handle = ReferenceProfile.Handle
        UpdateX = X
        UpdateY = Y
        CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub

    Private Sub CreateXMLDefinition()
        '<REFERENCE_PROFILE>
        '    <REFERENCE_ITEM_TYPE>PROFILE</REFERENCE_ITEM_TYPE>
        '    <HANDLE>206B</HANDLE>
        '</REFERENCE_PROFILE>

        Dim XmlDoc As New XmlDocument

        Dim ProfileRoot As XmlElement = XmlDoc.CreateElement("REFERENCE_PROFILE")
        Dim ReferenceType As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
        ReferenceType.InnerText = "PROFILE"
        Dim ReferenceHandle As XmlElement = XmlDoc.CreateElement("HANDLE")
        ReferenceHandle.InnerText = ReferenceProfile.Handle

        XmlDoc.AppendChild(ProfileRoot)
        ProfileRoot.AppendChild(ReferenceType)
        ProfileRoot.AppendChild(ReferenceHandle)

        XMLDefinition = ProfileRoot

    End Sub

    Private Sub CaclulateStationOffsetElevation()
        ' StationOffset fills dStation and dOffset through its ByRef arguments; the offset is
        ' measured from the alignment and is not changed by the clamping below.
        ReferenceProfile.Alignment.StationOffset(UpdateX, UpdateY, dStation, dOffset)

        ' Clamping keeps ElevationAt inside the profile; for a profile from 0 to 1000, a station
        ' of 1250 becomes 1000 and -30 becomes 0, while the offset still reflects the original
        ' point.
        If dStation < ReferenceProfile.StartingStation Then
            dStation = ReferenceProfile.StartingStation
        End If

        If dStation > ReferenceProfile.EndingStation Then
            dStation = ReferenceProfile.EndingStation
        End If

        ' Nothing in this method catches errors, so a failure in the alignment or profile calls
        ' propagates out of the constructor rather than marking the link broken.
        dElevation = ReferenceProfile.ElevationAt(dStation)

    End Sub

    Public Overrides ReadOnly Property Station As Double
        Get
            Return dStation
        End Get
    End Property

    Public Overrides ReadOnly Property Offset As Double
        Get
            Return dOffset
        End Get
    End Property

    Public Overrides ReadOnly Property Elevation As Double
        Get
            Return dElevation
        End Get
    End Property

    Public Overrides ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    Public Overrides ReadOnly Property Handle As String
        Get
            Return _Handle
        End Get
    End Property

    Public Overrides ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property

    Overrides Function ToDescription(Indent As Integer) As String
        Dim ReturnData As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NextIndent As Integer = Indent + 4

        ReturnData = ReturnData & Spaces & "Reference is a Profile" & vbCrLf

        If _IsRelationshipBroken = True Then
            ReturnData = ReturnData & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        If Not ReferenceProfile Is Nothing Then
            ReturnData = ReturnData & Spaces & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbCrLf
            ReturnData = ReturnData & Spaces & "Profile Name: " & ReferenceProfile.Name & vbCrLf
            ReturnData = ReturnData & Spaces & "Station: " & Math.Round(dStation, 2).ToString & vbCrLf
            ReturnData = ReturnData & Spaces & "Elevation At Station: " & dElevation.ToString & vbCrLf
        End If

        ' The handle line has no trailing line break, so a caller adding lines after it must add
        ' its own.
        ReturnData = ReturnData & Spaces & "_Handle: " & _Handle

        Return ReturnData
    End Function

    Overrides Function ToString() As String
        ' With no profile resolved, only the stored handle is reported.
        If ReferenceProfile Is Nothing Then Return "Reference=Profile::Handle=" & _Handle
        Return "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Math.Round(dStation, 2).ToString
    End Function

    Public Overrides Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim ReturnList As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' An unresolved profile gives an empty buffer rather than Nothing.
        If ReferenceProfile Is Nothing Then Return ReturnList
        ceResultBuffer.AddStringToResult(ReturnList, "reference alignment", ReferenceProfile.Alignment.Name)
        ceResultBuffer.AddStringToResult(ReturnList, "reference profile", ReferenceProfile.Name)
        ceResultBuffer.AddDecimalToResult(ReturnList, "reference station", dStation)

        Return ReturnList
    End Function

End Class
