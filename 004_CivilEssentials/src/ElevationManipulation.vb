' Two relationship classes keep the elevation of a drawing item in step with a reference object.
' The first takes it from a surface at the item's X,Y; the second takes a profile or feature line
' elevation and adds offset times slope plus a fixed delta. Each relationship lives as a small XML
' tree rooted at RELATIONSHIP, built from a saved document on load or from live Civil objects on
' creation. WriteRelationShip stores that XML under the relationship key in the ceRelationship
' dictionary and refreshes the ceReference and ceUpdate lists, and Delete removes all three.
' UpdateTarget rebuilds the items from the XML and assigns the new Z, but does nothing once
' construction has flagged the relationship broken; Option Compare Text makes string = comparisons
' ignore case.
Option Compare Text

Imports System.Xml

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


''' <summary>
''' Surface-elevation relationship: the update item's Z becomes the reference surface's elevation
''' sampled at the update item's X,Y.
''' </summary>
Class ceRelationshipSurfaceElevation

    ''' <summary>
    ''' One-element array holding the surface handle, read from the live reference object rather
    ''' than from the cached _ReferenceHandle.
    ''' </summary>
    Public ReadOnly Property ReferenceItems() As String()
        Get
            Return New String() {_ReferenceSurface.ItemHandle}
        End Get

    End Property
    Public ReadOnly Property UpdateItems() As String()
        Get
            Return New String() {_UpdateItem.ItemHandle}
        End Get

    End Property
    Public ReadOnly Property Key() As String
        Get
            Return _RelationShipKey
        End Get
    End Property

    Public ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' Set only by the loading constructor when an item cannot be rebuilt; once true, UpdateTarget
    ''' does nothing.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Each failure appends a " || "-prefixed entry, so if both items fail the text holds the
    ''' update message followed by the reference message.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    Private xmlDoc As XmlDocument
    ''' <summary>
    ''' Root RELATIONSHIP node: the same tree that WriteRelationShip saves and UpdateTarget rereads.
    ''' </summary>
    Private xmlDefinition As XmlNode
    Private _RelationShipKey As String
    Private _UpdateMethod As String
    Private _ReferenceHandle As String
    Private _UpdateHandle As String

    ''' <summary>
    ''' Key and handles as they were when loaded from the saved document, passed alongside the
    ''' current values when the attached lists are rewritten; relationships built from live objects
    ''' leave them Nothing.
    ''' </summary>
    Private OldKey As String
    Private OldRefHandle As String
    Private OldUpdateHandle As String

    Private _ReferenceItemXYZ As Reference_ItemXYZ
    Private _UpdateItem As Update_ItemXYZ
    Private _ReferenceSurface As Reference_Surface

    Private SaveNeeded As Boolean

    ''' <summary>
    ''' Loading path: the key comes from the caller, and each item is rebuilt from its XML element,
    ''' with failures recorded rather than thrown.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As XmlDocument, strRelationshipKey As String)
        ' build relationships from XMLDefinitions when Autocad document opens
        _RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        ' Takes the document's first child as RELATIONSHIP, so the root element must come first; a
        ' leading XML declaration would be picked up instead.
        xmlDefinition = xmlDoc.FirstChild
        ' METHOD must be present: SelectSingleNode returns Nothing otherwise, and reading
        ' InnerText throws here, outside any Try.
        Dim xmlUpdateElement As XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        _UpdateMethod = xmlUpdateElement.InnerText
        Dim xmlUpdateItem As XmlNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")
        ' A missing UPDATE_ITEM leaves the update item Nothing without marking the relationship
        ' broken.
        If Not (xmlUpdateItem Is Nothing) Then
            Try
                _UpdateItem = New Update_ItemXYZ(xmlUpdateItem)
                _UpdateHandle = _UpdateItem.ItemHandle
                OldUpdateHandle = _UpdateItem.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Surface Elevation - Update ItemXYZ is  in error"
            End Try
        End If

        Dim xmlReferenceElement As XmlNode = xmlDefinition.SelectSingleNode("REFERENCE_SURFACE")
        If Not (xmlReferenceElement Is Nothing) Then
            Try
                ' The surface is built at the update item's X,Y, so this depends on the step
                ' above; if _UpdateItem is Nothing, reading X throws and the Catch records the
                ' reference reason.
                _ReferenceSurface = New Reference_Surface(xmlReferenceElement, _UpdateItem.X, _UpdateItem.y)
                _ReferenceHandle = _ReferenceSurface.ItemHandle
                OldRefHandle = _ReferenceSurface.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Surface Elevation - Reference ItemXYZ is  in error"
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Creation path from a Civil point; SuspendEvent is forced True for the whole build and
    ''' restored in Finally even if a helper throws.
    ''' </summary>
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal PointAttribute As String)
        ' this handles when a new relationship is created from a surface
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True
        Try

        Dim xmlString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(xmlString)
        Dim xmlmethod As XmlElement = xmlDoc.CreateElement("METHOD")

        _UpdateItem = New Update_ItemXYZ(UpdatePoint, PointAttribute)
        _UpdateHandle = _UpdateItem.ItemHandle
        ' The relationship key is taken from the update item, not chosen by the caller.
        _RelationShipKey = _UpdateItem.UpdateKey
        Dim xmlUpdateElement As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        ' InnerXml copies the helper's child markup into an element owned by xmlDoc, since a node
        ' belonging to another XmlDocument cannot be appended directly.
        xmlUpdateElement.InnerXml = _UpdateItem.XMLNodeDefinition.InnerXml


        _ReferenceSurface = New Reference_Surface(SurfaceForReference, _UpdateItem.X, _UpdateItem.y)
        _ReferenceHandle = _ReferenceSurface.ItemHandle
        Dim xmlReferenceElement As XmlElement = xmlDoc.CreateElement("REFERENCE_SURFACE")
        xmlReferenceElement.InnerXml = _ReferenceSurface.XMLNodeDefinition.InnerXml

        ' Children end up as METHOD, REFERENCE_SURFACE, UPDATE_ITEM; readers find them by name
        ' with SelectSingleNode, so this order is not relied on.
        xmlDoc.FirstChild.AppendChild(xmlmethod)

        _UpdateMethod = "SURFACEELEVATION"
        xmlmethod.InnerText = "SURFACEELEVATION"

        xmlDoc.FirstChild.AppendChild(xmlReferenceElement)
        xmlDoc.FirstChild.AppendChild(xmlUpdateElement)
        ' Assigned last so xmlDefinition points at the finished root.
        xmlDefinition = xmlDoc.FirstChild
        Finally
            SuspendEvent = save_suspend
        End Try
    End Sub
    ''' <summary>
    ''' Same build as the point version, except the update target is a station on a feature line.
    ''' </summary>
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, ByVal UpdateFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal UpdateStation As Double)
        ' this handles when a new relationship is created from a surface
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True
        Try

        Dim xmlString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(xmlString)
        Dim xmlmethod As XmlElement = xmlDoc.CreateElement("METHOD")

        _UpdateItem = New Update_ItemXYZ(UpdateFeatureLine, UpdateStation)
        _UpdateHandle = _UpdateItem.ItemHandle
        _RelationShipKey = _UpdateItem.UpdateKey
        Dim xmlUpdateElement As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateElement.InnerXml = _UpdateItem.XMLNodeDefinition.InnerXml

        _ReferenceSurface = New Reference_Surface(SurfaceForReference, _UpdateItem.X, _UpdateItem.y)
        _ReferenceHandle = _ReferenceSurface.ItemHandle
        Dim xmlReferenceElement As XmlElement = xmlDoc.CreateElement("REFERENCE_SURFACE")
        xmlReferenceElement.InnerXml = _ReferenceSurface.XMLNodeDefinition.InnerXml

        xmlDoc.FirstChild.AppendChild(xmlmethod)

        _UpdateMethod = "SURFACEELEVATION"
        xmlmethod.InnerText = "SURFACEELEVATION"

        xmlDoc.FirstChild.AppendChild(xmlReferenceElement)
        xmlDoc.FirstChild.AppendChild(xmlUpdateElement)
        xmlDefinition = xmlDoc.FirstChild
        Finally
            SuspendEvent = save_suspend
        End Try
    End Sub
    ''' <summary>
    ''' Removes the key from the reference item's ceReference list and the update item's ceUpdate
    ''' list, then drops the ceRelationship entry; the handles are those cached at construction.
    ''' </summary>
    Public Sub Delete()
        Dim ItemHandle As String = _ReferenceHandle
        DeleteFromAttachedRelationship("ceReference", ItemHandle, _RelationShipKey)

        ItemHandle = _UpdateHandle
        DeleteFromAttachedRelationship("ceUpdate", ItemHandle, _RelationShipKey)

        Remove_From_Dictionary("ceRelationship", _RelationShipKey)
    End Sub
    ''' <summary>
    ''' Rewrites both attached lists first, then the XML itself, with SuspendEvent forced True and
    ''' its previous value restored at the end.
    ''' </summary>
    Public Sub WriteRelationShip()
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        ' Stored as the root's OuterXml string, the form the loading constructor receives back as
        ' an XmlDocument.
        Write_To_Dictionary("ceRelationship", _RelationShipKey, "string", xmlDefinition.OuterXml)

        SuspendEvent = save_suspend

    End Sub
    ''' <summary>
    ''' Hands WriteListOfAttachedRelationships both the loaded and the current reference handle and
    ''' key.
    ''' </summary>
    Private Sub WriteReferenceListOfAttachedRelationships()
        Dim myOldItemKey As String = OldRefHandle
        Dim myItemKey As String = _ReferenceHandle

        WriteListOfAttachedRelationships("ceReference", myOldItemKey, myItemKey, OldKey, _RelationShipKey)
    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()
        Dim myOldItemKey As String = OldUpdateHandle
        Dim myItemKey As String = _UpdateHandle

        WriteListOfAttachedRelationships("ceUpdate", myOldItemKey, myItemKey, OldKey, _RelationShipKey)
    End Sub
    ''' <summary>
    ''' Broken relationships are never recalculated; everything else recalculates from
    ''' xmlDefinition, not from the objects cached at construction.
    ''' </summary>
    Public Sub UpdateTarget()
        If Not _IsRelationshipBroken Then
            UpdateBySurfaceElevation(xmlDefinition)
        End If
    End Sub
    Private Sub UpdateBySurfaceElevation(ByVal RelationshipNode As XmlNode)
        ' First: get the update point, then get the reference surface
        '        then set the elevation

        '                       <RELATIONSHIP>
        '                             <METHOD>SURFACEELEVATION</METHOD>
        '                             <UPDATE_ITEM>
        '                                             <Update_ItemXYZ>...........

        '                             <REFERENCE_SURFACE> 

        Dim xmlRefElement As XmlNode
        Dim xmlUpdateElement As XmlNode

        xmlUpdateElement = RelationshipNode.SelectSingleNode("UPDATE_ITEM")
        ' get the update item
        _UpdateItem = New Update_ItemXYZ(xmlUpdateElement)
        '
        ' Now get the reference surface
        xmlRefElement = RelationshipNode.SelectSingleNode("REFERENCE_SURFACE")

        ' The surface is rebuilt at the update item's current X,Y, so moving the item in plan
        ' changes the elevation sampled.
        Dim ThisSurface As New Reference_Surface(xmlRefElement, _UpdateItem.X, _UpdateItem.y)
        Dim ElevationInSurface As Double = ThisSurface.Elevation

        ' Z is assigned only when the sampled value exceeds -9000; at or below that, Z is left
        ' unchanged. For example, 152.3 sets Z to 152.3.
        If (ElevationInSurface > -9000) Then
            _UpdateItem.Z = ElevationInSurface
        End If
    End Sub
    ''' <summary>
    ''' Single-line summary that substitutes ERROR text for whichever item failed to load.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim workstring As String = "Relationship = Surface Elevation to Point | "
        If _ReferenceSurface Is Nothing Then
            workstring = workstring & "Reference Surface is in ERROR"
        Else
            workstring = workstring & _ReferenceSurface.ToString
        End If

        workstring = workstring & " | "

        If _UpdateItem Is Nothing Then
            workstring = workstring & "Update Point is in ERROR"
        Else
            workstring = workstring & _UpdateItem.ToString
        End If

        Return workstring
    End Function
    ''' <summary>
    ''' Builds the text by assigning to the function name; header lines use Indent spaces and item
    ''' details use Indent+4, so Indent 2 puts headers at 2 spaces and details at 6.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = ""
        Dim workstring As String = Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4

        ToDescription = ToDescription & workstring & "Elevation Relationship Information Follows:" & vbCrLf
        If _IsRelationshipBroken Then
            ToDescription = ToDescription & workstring & "Relationship has error : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        ToDescription = ToDescription & workstring & "Type of Elevation Relationship: Surface Elevation to Point" & vbCrLf

        ToDescription = ToDescription & workstring & "Reference Item Info" & vbCrLf
        ' If an item failed to load, its header line is still written, with nothing beneath it.
        If _ReferenceSurface IsNot Nothing Then ToDescription = ToDescription & _ReferenceSurface.ToDescription(NewIndent) & vbCrLf

        ToDescription = ToDescription & workstring & "Updated Item Item Info" & vbCrLf
        If _UpdateItem IsNot Nothing Then ToDescription = ToDescription & _UpdateItem.ToDescription(NewIndent)

    End Function
    ''' <summary>
    ''' Result buffer with a type string plus nested reference and update buffers; a missing item's
    ''' buffer is simply omitted.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim thisRB As New ResultBuffer

        AddStringToResult(thisRB, "type", "Surface Elevation to Point")

        If _ReferenceSurface IsNot Nothing Then AddResultBufferToResult(thisRB, "reference information", _ReferenceSurface.ToList)
        If _UpdateItem IsNot Nothing Then AddResultBufferToResult(thisRB, "update information", _UpdateItem.ToList)

        Return thisRB
    End Function
End Class
''' <summary>
''' Slope-delta relationship: Z = reference elevation + offset × slope + delta. Profiles and feature
''' lines are both stored under REFERENCE_PROFILE.
''' </summary>
Class ceRelationshipStationOffsetSlopeDelta

    Public ReadOnly Property ReferenceItems() As String()
        Get
            ' One-element array with the reference line's handle, read from the live object.
            Return New String() {_ReferenceLine.Handle}
        End Get
    End Property
    Public ReadOnly Property UpdateItems() As String()
        Get
            Return New String() {_UpdateItem.ItemHandle}
        End Get
    End Property
    Public ReadOnly Property Key() As String
        Get
            Return _RelationShipKey
        End Get
    End Property


    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private xmlDoc As XmlDocument
    Private xmlDefinition As XmlNode
    Private _RelationShipKey As String
    Private _UpdateMethod As String
    Private _ReferenceHandle As String
    Private _UpdateHandle As String

    Private OldKey As String
    Private OldRefHandle As String
    Private OldUpdateHandle As String

    Private _UpdateItem As Update_ItemXYZ
    Private _ReferenceLine As Reference_GenericLine_From_Plan

    ''' <summary>
    ''' Loading path, which also checks that METHOD names this relationship type before rebuilding
    ''' anything.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As XmlDocument, strRelationshipKey As String)
        _RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        xmlDefinition = xmlDoc.FirstChild
        Dim xmlUpdateElement As XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        _UpdateMethod = xmlUpdateElement.InnerText
        ' ToUpper together with Option Compare Text makes the match case-insensitive; any other
        ' method marks the relationship broken and leaves both items Nothing.
        If _UpdateMethod.ToUpper = "STATIONOFFSETSLOPEDELTA" Then

            Dim xmlUpdateItem As XmlNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")
            If Not (xmlUpdateItem Is Nothing) Then
                Try
                    _UpdateItem = New Update_ItemXYZ(xmlUpdateItem)
                    ' A helper can build without throwing yet still report itself broken, so both
                    ' outcomes are recorded, each with its own message.
                    If _UpdateItem.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || StationOffsest - Update ItemXYZ is  in error"
                    End If
                Catch
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || StationOffsest - Update ItemXYZ threw an error"
                End Try

                ' Handles are captured whenever the object exists, even when it reported itself
                ' broken.
                If _UpdateItem IsNot Nothing Then
                    _UpdateHandle = _UpdateItem.ItemHandle
                    OldUpdateHandle = _UpdateItem.ItemHandle
                End If
            End If

            Dim xmlReferenceElement As XmlNode = xmlDefinition.SelectSingleNode("REFERENCE_PROFILE")
            If Not (xmlReferenceElement Is Nothing) Then
                Try
                    ' Uses the update item's X,Y; if _UpdateItem is Nothing this throws and lands
                    ' in the "threw an error" branch.
                    _ReferenceLine = New Reference_GenericLine_From_Plan(xmlReferenceElement, _UpdateItem.X, _UpdateItem.y)
                    If _ReferenceLine.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Reference Profile is in error"
                    End If
                Catch
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Reference Profile threw an error"
                End Try

                If _ReferenceLine IsNot Nothing Then
                    _ReferenceHandle = _ReferenceLine.Handle
                    OldRefHandle = _ReferenceLine.Handle
                End If
            End If
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could Not get method"
        End If

    End Sub
    ''' <summary>
    ''' Creation from a profile; the point attribute is fixed to "ELEV", and SLOPE and DELTA are
    ''' stored as text beside the items.
    ''' </summary>
    Public Sub New(ByVal ProfileForReference As Autodesk.AECC.Interop.Land.AeccProfile, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        ' this handles when a new relationship is created from a profile
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True

        Dim xmlString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(xmlString)
        Dim xmlmethod As XmlElement = xmlDoc.CreateElement("METHOD")

        _UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        _UpdateHandle = _UpdateItem.ItemHandle
        _RelationShipKey = _UpdateItem.UpdateKey
        Dim xmlUpdateElement As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateElement.InnerXml = _UpdateItem.XMLNodeDefinition.InnerXml


        _ReferenceLine = New Reference_GenericLine_From_Plan(ProfileForReference, _UpdateItem.X, _UpdateItem.y)
        _ReferenceHandle = _ReferenceLine.Handle
        Dim xmlReferenceElement As XmlElement = xmlDoc.CreateElement("REFERENCE_PROFILE")
        xmlReferenceElement.InnerXml = _ReferenceLine.XMLNodeDefinition.InnerXml

        xmlDoc.FirstChild.AppendChild(xmlmethod)

        _UpdateMethod = "STATIONOFFSETSLOPEDELTA"
        xmlmethod.InnerText = "STATIONOFFSETSLOPEDELTA"

        Dim xmlSlopeElement As XmlElement = xmlDoc.CreateElement("SLOPE")
        ' Written with the current culture's number format; CDbl reads it back with the current
        ' culture as well.
        xmlSlopeElement.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlSlopeElement)

        Dim xmlDeltaElement As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaElement.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlDeltaElement)


        ' Final child order: METHOD, SLOPE, DELTA, REFERENCE_PROFILE, UPDATE_ITEM.
        xmlDoc.FirstChild.AppendChild(xmlReferenceElement)
        xmlDoc.FirstChild.AppendChild(xmlUpdateElement)
        xmlDefinition = xmlDoc.FirstChild
        SuspendEvent = save_suspend
    End Sub
    ''' <summary>
    ''' Feature-line variant; the reference still goes under REFERENCE_PROFILE, so both kinds load
    ''' through the same element name.
    ''' </summary>
    Public Sub New(ByVal ProfileForReference As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        ' this handles when a new relationship is created from a feature line
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True

        Dim xmlString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(xmlString)
        Dim xmlmethod As XmlElement = xmlDoc.CreateElement("METHOD")

        _UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        _UpdateHandle = _UpdateItem.ItemHandle
        _RelationShipKey = _UpdateItem.UpdateKey
        Dim xmlUpdateElement As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateElement.InnerXml = _UpdateItem.XMLNodeDefinition.InnerXml


        _ReferenceLine = New Reference_GenericLine_From_Plan(ProfileForReference, _UpdateItem.X, _UpdateItem.y)
        _ReferenceHandle = _ReferenceLine.Handle
        Dim xmlReferenceElement As XmlElement = xmlDoc.CreateElement("REFERENCE_PROFILE")
        xmlReferenceElement.InnerXml = _ReferenceLine.XMLNodeDefinition.InnerXml

        xmlDoc.FirstChild.AppendChild(xmlmethod)

        _UpdateMethod = "STATIONOFFSETSLOPEDELTA"
        xmlmethod.InnerText = "STATIONOFFSETSLOPEDELTA"

        Dim xmlSlopeElement As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlSlopeElement.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlSlopeElement)

        Dim xmlDeltaElement As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaElement.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlDeltaElement)


        xmlDoc.FirstChild.AppendChild(xmlReferenceElement)
        xmlDoc.FirstChild.AppendChild(xmlUpdateElement)
        xmlDefinition = xmlDoc.FirstChild
        SuspendEvent = save_suspend
    End Sub

    ''' <summary>
    ''' Same three removals as the surface relationship: the ceReference entry, the ceUpdate entry,
    ''' then the ceRelationship record.
    ''' </summary>
    Public Sub Delete()
        Dim ItemHandle As String = _ReferenceHandle
        DeleteFromAttachedRelationship("ceReference", ItemHandle, _RelationShipKey)

        ItemHandle = _UpdateHandle
        DeleteFromAttachedRelationship("ceUpdate", ItemHandle, _RelationShipKey)

        Remove_From_Dictionary("ceRelationship", _RelationShipKey)
    End Sub
    ''' <summary>
    ''' Lists first, then the XML under ceRelationship, with SuspendEvent forced True until the end.
    ''' </summary>
    Public Sub WriteRelationShip()
        Dim save_suspend As Boolean = SuspendEvent
        SuspendEvent = True
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        Write_To_Dictionary("ceRelationship", _RelationShipKey, "string", xmlDefinition.OuterXml)

        SuspendEvent = save_suspend

    End Sub
    Private Sub WriteReferenceListOfAttachedRelationships()
        Dim myOldItemKey As String = OldRefHandle
        Dim myItemKey As String = _ReferenceHandle

        WriteListOfAttachedRelationships("ceReference", myOldItemKey, myItemKey, OldKey, _RelationShipKey)
    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()
        Dim myOldItemKey As String = OldUpdateHandle
        Dim myItemKey As String = _UpdateHandle

        WriteListOfAttachedRelationships("ceUpdate", myOldItemKey, myItemKey, OldKey, _RelationShipKey)
    End Sub
    ''' <summary>
    ''' Skipped when loading recorded any error, including an unrecognised METHOD.
    ''' </summary>
    Public Sub UpdateTarget()
        If Not _IsRelationshipBroken Then
            UpdateByStationOffsetSlopeDelta(xmlDefinition)
        End If
    End Sub
    Private Sub UpdateByStationOffsetSlopeDelta(ByVal RelationshipNode As XmlNode)
        ' First: get the update point, then get the reference profile
        '        then set the elevation from the offset, slope and delta

        '                       <RELATIONSHIP>
        '                             <METHOD>STATIONOFFSETSLOPEDELTA</METHOD>
        '                             <UPDATE_ITEM>
        '                                             <Update_ItemXYZ>...........

        '                             <REFERENCE_PROFILE> 

        Dim xmlRefElement As XmlNode
        Dim xmlSlopeElement As XmlNode
        Dim xmlDeltaElement As XmlNode
        Dim xmlUpdateElement As XmlNode

        xmlUpdateElement = RelationshipNode.SelectSingleNode("UPDATE_ITEM")
        ' get the update item
        _UpdateItem = New Update_ItemXYZ(xmlUpdateElement)

        xmlSlopeElement = RelationshipNode.SelectSingleNode("SLOPE")

        xmlDeltaElement = RelationshipNode.SelectSingleNode("DELTA")

        ' Now get the reference profile
        xmlRefElement = RelationshipNode.SelectSingleNode("REFERENCE_PROFILE")

        ' The reference line is rebuilt at the update item's current X,Y; its Offset and Elevation
        ' are read from that position.
        Dim ThisFeatureLine As New Reference_GenericLine_From_Plan(xmlRefElement, _UpdateItem.X, _UpdateItem.y)
        Dim Offset As Double = ThisFeatureLine.Offset
        Dim Elevation As Double = ThisFeatureLine.Elevation
        ' A missing SLOPE or DELTA element makes these lines throw, because SelectSingleNode
        ' returned Nothing.
        Dim Grade As Double = CDbl(xmlSlopeElement.InnerText)
        Dim Delta As Double = CDbl(xmlDeltaElement.InnerText)

        ' Example: offset 10, slope 0.02 and elevation 100 give a rise of 0.2; with a delta of
        ' 0.5, Z = 100 + 0.2 + 0.5 = 100.7. A negative offset or slope lowers the result.
        Dim DeltaHeight As Double = Offset * Grade
        Dim New_Z As Double = Elevation + DeltaHeight
        New_Z = New_Z + Delta

        _UpdateItem.Z = New_Z
    End Sub

    ''' <summary>
    ''' Single-line summary; either item that failed to load is replaced by ERROR text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Relationship= Profile Station Offse to Point Slope and Delta | " & If(_ReferenceLine Is Nothing, "Reference Profile is in ERROR", _ReferenceLine.ToString) & " | " & If(_UpdateItem Is Nothing, "Update Point is in ERROR", _UpdateItem.ToString)
    End Function
    ''' <summary>
    ''' Same layout as the surface version, except the first update-detail line is prefixed with
    ''' Indent spaces on top of the item's own NewIndent.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = ""
        Dim workstring As String = Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4

        ToDescription = ToDescription & workstring & "Elevation Relationship Information Follows:" & vbCrLf
        If _IsRelationshipBroken Then
            ToDescription = ToDescription & workstring & "Relationship has error : " & _IsRelationshipBrokenReason & vbCrLf
        End If


        ToDescription = ToDescription & workstring & "Type of Elevation Relationship: Profile Station & Offset updates a Point via Slope and Delta" & vbCrLf

        ToDescription = ToDescription & workstring & "Reference Profile Info" & vbCrLf
        If _ReferenceLine IsNot Nothing Then
            ToDescription = ToDescription & _ReferenceLine.ToDescription(NewIndent) & vbCrLf
        End If

        ToDescription = ToDescription & workstring & "Updated Item Item Info" & vbCrLf
        If _UpdateItem IsNot Nothing Then
            ToDescription = ToDescription & workstring & _UpdateItem.ToDescription(NewIndent)
        End If

    End Function
    ''' <summary>
    ''' Type string plus nested reference and update buffers; both items are dereferenced directly,
    ''' so each must have loaded.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim thisRB As New ResultBuffer

        AddStringToResult(thisRB, "type", "Profile Station & Offset updates a Point via Slope and Delta")

        AddResultBufferToResult(thisRB, "reference information", _ReferenceLine.ToList)
        AddResultBufferToResult(thisRB, "update information", _UpdateItem.ToList)

        Return thisRB
    End Function
End Class
