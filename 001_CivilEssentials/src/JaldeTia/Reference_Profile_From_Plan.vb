' Ties a plan point, given as X and Y, to a Civil 3D profile. It finds the station and offset of
' that point along the profile's parent alignment, then the profile elevation at that station. The
' profile is either found from a stored XML node's HANDLE, looked up through the COM document and
' checked by object name, or taken directly from a live profile, for which a new XML node is
' written. Handle lookup problems are kept as a broken flag and reason, but errors inside the
' calculation itself are not caught here and reach the caller.
Imports CivilEssentials
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Geometry

Imports JaldeTia.SharedCOMObjects

Namespace Global.JaldeTia
Friend Class Reference_Profile_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' X and Y are plan coordinates, which the profile's alignment turns into a station and an
    ''' offset.
    ''' </summary>
    Sub New(XMLInfo As Xml.XmlNode, X As Double, Y As Double)
        _IsRelationshipBrokenReason = ""

        XMLDefinition = XMLInfo

        UpdateX = X
        UpdateY = Y

        '******** Confirm the definition is a profile
        Dim AttributeItem As Xml.XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        _Handle = AttributeItem.InnerText

        Dim AeccAcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim ReferenceItem As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ReferenceItem = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.AcadDocument).HandleToObject(_Handle)
        Catch
            'Item no longer exists 
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & _Handle & ")"
            ' Leaving here keeps station, offset and elevation at zero and leaves ReferenceProfile
            ' unset.
            Exit Sub 'NO LINE
        End Try
        ' Profiles carry the object name AECCDBVALIGNMENT, and the test ignores letter case. Any
        ' other entity leaves ReferenceProfile as Nothing and skips the calculation.
        If ReferenceItem.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
            ReferenceProfile = ReferenceItem
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a profile (" & _Handle & ")"
            Exit Sub
        End If

        CaclulateStationOffsetElevation()
    End Sub

    Sub New(TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, X As Double, Y As Double)
        _IsRelationshipBrokenReason = ""

        ReferenceProfile = TheProfile
        _Handle = ReferenceProfile.Handle
        UpdateX = X
        UpdateY = Y
        ' Station, offset and elevation are calculated from the given point.
        CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub

    ''' <summary>
    ''' Same REFERENCE_PROFILE shape as the feature line reference, with REFERENCE_ITEM_TYPE set to
    ''' PROFILE.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XDocument As Xml.XmlDocument = New Xml.XmlDocument()
        Dim XRoot As Xml.XmlElement = XDocument.CreateElement("REFERENCE_PROFILE")

        Dim XItem As Xml.XmlElement = XDocument.CreateElement("REFERENCE_ITEM_TYPE")
        XItem.InnerText = "PROFILE"

        Dim XHandle As Xml.XmlElement = XDocument.CreateElement("HANDLE")
        XHandle.InnerText = ReferenceProfile.Handle

        XDocument.AppendChild(XRoot)
        XRoot.AppendChild(XItem)
        XRoot.AppendChild(XHandle)

        XMLDefinition = XRoot
    End Sub

    Private Sub CaclulateStationOffsetElevation()
        Dim ThisAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = ReferenceProfile.Alignment
        ' The station and offset come from the alignment the profile belongs to. dStation and
        ' dOffset are passed in as output arguments and filled by the call.
        Call ThisAlignment.StationOffset(UpdateX, UpdateY, dStation, dOffset)
        ' The station is clamped to the profile's range so that ElevationAt gets a station the
        ' profile covers. For a profile running from 100 to 500, a computed station of 620 becomes
        ' 500 and the elevation is taken there.
        If dStation < ReferenceProfile.StartingStation Then dStation = ReferenceProfile.StartingStation
        If dStation > ReferenceProfile.EndingStation Then dStation = ReferenceProfile.EndingStation
        ' dOffset is not recomputed after clamping, so it still refers to the unclamped station.
        dElevation = ReferenceProfile.ElevationAt(dStation)
    End Sub

#Region "Properties"
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String

    Private XMLDefinition As Xml.XmlNode

    Private ReferenceProfile As Autodesk.AECC.Interop.Land.AeccProfile
    Private _Handle As String
    Private UpdateX As Double
    Private UpdateY As Double

    'Store as double because STR is converted to 1+23.45 which is not usable for math
    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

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
    Public Overrides ReadOnly Property XMLNodeDefinition As Xml.XmlNode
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
    ''' <summary>
    ''' Same layout as the feature line description, naming the alignment and the profile when one
    ''' is bound.
    ''' </summary>
    Public Overrides Function ToDescription(Indent As Integer) As String
        Dim Results As String = ""
        Dim istr As String = Spaces(Indent)
        Dim ExtraSpace As String = Spaces(Indent + 4)

        Results &= istr & "Reference is a Profile" & vbNewLine

        If _IsRelationshipBroken Then
            Results &= istr & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        If Not ReferenceProfile Is Nothing Then
            Results &= istr & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbNewLine
            Results &= istr & "Profile Name: " & ReferenceProfile.Name & vbNewLine
            Results &= istr & "Station: " & Math.Round(dStation, 2).ToString & vbNewLine
            Results &= istr & "Elevation At Station: " & dElevation.ToString & vbNewLine
        End If

        Results &= istr & "_Handle: " & _Handle

        Return Results
    End Function
    Public Overrides Function ToString() As String
        ' ReferenceProfile is Nothing when the handle lookup failed, so only the handle is given
        ' then.
        If ReferenceProfile Is Nothing Then Return "Reference=Profile::Handle=" & _Handle
        ' Gives text such as "Reference=Profile::AlignName=A1,Profile=P1,Station=250.5".
        Return "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Math.Round(dStation, 2).ToString
    End Function
    Public Overrides Function ToList() As ResultBuffer
        Dim Results As New ResultBuffer

        ' Returns an empty buffer rather than Nothing when no profile is bound. Offset and
        ' elevation are not included in either case.
        If ReferenceProfile Is Nothing Then Return Results
        Call AddStringToResult(Results, "reference alignment", ReferenceProfile.Alignment.Name)
        Call AddStringToResult(Results, "reference profile", ReferenceProfile.Name)
        Call AddDecimalToResult(Results, "reference station", dStation)

        Return Results
    End Function
#End Region

End Class
End Namespace
