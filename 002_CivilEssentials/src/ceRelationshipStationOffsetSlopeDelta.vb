Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml
''' <summary>
''' Sets a point's elevation from a profile or feature line: line elevation, plus offset times
''' SLOPE, plus DELTA. The definition is a RELATIONSHIP root holding METHOD, SLOPE, DELTA,
''' REFERENCE_PROFILE and UPDATE_ITEM.
''' </summary>
Friend Class ceRelationshipStationOffsetSlopeDelta
    'these variables come from the readfromXMlString or readfromdictionary
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private xmlDoc As XmlDocument
    Private xmlDefinition As XmlNode

    Private RelationShipKey As String
    Private UpdateMethod As String
    Private ReferenceHandle As String
    Private UpdateHandle As String
    Private OldKey As String
    Private OldRefHandle As String
    Private OldUpdateHandle As String

    Dim UpdateItem As Update_ItemXYZ
    Dim ReferenceLine As Reference_GenericLine_From_Plan

    Public ReadOnly Property ReferenceItems As String()
        Get
            Dim ReferenceItemList(0) As String
            ReferenceItemList(0) = ReferenceLine.Handle
            Return ReferenceItemList
        End Get
    End Property

    Public ReadOnly Property UpdateItems As String()
        Get
            Dim UpdateItemList(0) As String
            UpdateItemList(0) = UpdateItem.ItemHandle
            Return UpdateItemList
        End Get
    End Property

    Public ReadOnly Property Key As String
        Get
            Return RelationShipKey
        End Get
    End Property

    'There are two kinds of constructors for this relationship
    'One constructor is from an XML definition
    'Then other constructors for when a user selects the objects
    'and we just have references

    'This constructor is for when we are reading an xml definition of the relationship
    Public Sub New(ByVal MyXMLDoc As XmlDocument, ByVal strRelationshipKey As String)

        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        xmlDefinition = xmlDoc.FirstChild

        Dim XMLMethodNode As XmlNode
        Dim XMLUpdateNode As XmlNode
        Dim XMLReferenceProfile As XmlNode


        XMLMethodNode = xmlDefinition.SelectSingleNode("METHOD")

        UpdateMethod = XMLMethodNode.InnerText
        ' The method name is compared without regard to case. Any other value marks the link
        ' broken and leaves both items Nothing.
        If UpdateMethod.ToUpper = "STATIONOFFSETSLOPEDELTA" Then
            XMLUpdateNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")
            If XMLUpdateNode IsNot Nothing Then
                Try
                    UpdateItem = New Update_ItemXYZ(XMLUpdateNode)
                    If UpdateItem.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || StationOffsest - Update ItemXYZ is  in error"
                    End If
                Catch
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || StationOffsest - Update ItemXYZ threw an error"
                End Try
                If UpdateItem IsNot Nothing Then
                    UpdateHandle = UpdateItem.ItemHandle
                    OldUpdateHandle = UpdateItem.ItemHandle
                End If
            End If

            XMLReferenceProfile = xmlDefinition.SelectSingleNode("REFERENCE_PROFILE")
            If XMLReferenceProfile IsNot Nothing Then
                Try
                    ReferenceLine = New Reference_GenericLine_From_Plan(XMLReferenceProfile, UpdateItem.X, UpdateItem.y)
                    If ReferenceLine.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Reference Profile is in error"
                    End If
                Catch
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Reference Profile threw an error"
                End Try
                If ReferenceLine IsNot Nothing Then
                    ReferenceHandle = ReferenceLine.Handle
                    OldRefHandle = ReferenceLine.Handle
                End If
            End If
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could Not get method"
        End If

    End Sub

    'This constructor is when we are making a new relationship from Object references
    Public Sub New(ByVal ProfileForReference As Autodesk.AECC.Interop.Land.AeccProfile, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal Grade As Double, ByVal Delta As Double)

     

        ' The suspend flag is restored to its earlier value, not to False, so a suspension already
        ' set by a caller is left in place.
        Dim SuspendInProgress As Boolean
        SuspendInProgress = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True


        Dim temp As String
        temp = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(temp)

        Dim XmlMethodNode As XmlElement
        Dim XmlUpdateNode As XmlElement
        Dim XmlReferenceNode As XmlElement
        Dim Temp1 As String
        XmlMethodNode = xmlDoc.CreateElement("METHOD")
       
        'Create the update item and add the key and update item handle to this object
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        ' The relationship key comes from the update item, so it is bound to the point rather than
        ' to the profile.
        RelationShipKey = UpdateItem.UpdateKey

        'create the XML node for the update
        XmlUpdateNode = xmlDoc.CreateElement("UPDATE_ITEM")
        ' Copying the markup as an InnerXml string builds new nodes owned by xmlDoc, which
        ' AppendChild requires.
        Temp1 = UpdateItem.XMLNodeDefinition.InnerXml
        XmlUpdateNode.InnerXml = Temp1

        'Create the reference listand the handle to the reference list
        ReferenceLine = New Reference_GenericLine_From_Plan(ProfileForReference, UpdateItem.X, UpdateItem.y)
        ReferenceHandle = ReferenceLine.Handle


        'Create the XML Node in the XML Definition for this
        XmlReferenceNode = xmlDoc.CreateElement("REFERENCE_PROFILE")
        Temp1 = ReferenceLine.XMLNodeDefinition.InnerXml
        XmlReferenceNode.InnerXml = Temp1


        'now add all of this to the XMLDocument Definition
        xmlDoc.FirstChild.AppendChild(XmlMethodNode)
        UpdateMethod = "STATIONOFFSETSLOPEDELTA"
        XmlMethodNode.InnerText = "STATIONOFFSETSLOPEDELTA"

        ' SLOPE and DELTA sit directly under the root. They are found by name on update, so their
        ' position among the children does not matter.
        Dim xmlSlope1 As XmlElement
        xmlSlope1 = xmlDoc.CreateElement("SLOPE")
        xmlSlope1.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlSlope1)

        Dim xmlDelta1 As XmlElement
        xmlDelta1 = xmlDoc.CreateElement("DELTA")
        xmlDelta1.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlDelta1)


        xmlDoc.FirstChild.AppendChild(XmlReferenceNode)
        xmlDoc.FirstChild.AppendChild(XmlUpdateNode)
        xmlDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = SuspendInProgress
    End Sub

    'This constructor is when we are making a new relationship from Object references
    Public Sub New(ByVal ProfileForReference As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        Dim SuspendInProgress As Boolean
        SuspendInProgress = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True


        Dim temp As String
        temp = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(temp)

        Dim XmlMethodNode As XmlElement
        Dim XmlUpdateNode As XmlElement
        Dim XmlReferenceNode As XmlElement
        Dim Temp1 As String
        XmlMethodNode = xmlDoc.CreateElement("METHOD")
 
        'Create the update item and add the key and update item handle to this object
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        'create the XML node for the update
        XmlUpdateNode = xmlDoc.CreateElement("UPDATE_ITEM")
        Temp1 = UpdateItem.XMLNodeDefinition.InnerXml
        XmlUpdateNode.InnerXml = Temp1

        'Create the reference listand the handle to the reference list
        ReferenceLine = New Reference_GenericLine_From_Plan(ProfileForReference, UpdateItem.X, UpdateItem.y)
        ReferenceHandle = ReferenceLine.Handle


        'Create the XML Node in the XML Definition for this
        XmlReferenceNode = xmlDoc.CreateElement("REFERENCE_PROFILE")
        Temp1 = ReferenceLine.XMLNodeDefinition.InnerXml
        XmlReferenceNode.InnerXml = Temp1


        'now add all of this to the XMLDocument Definition
        xmlDoc.FirstChild.AppendChild(XmlMethodNode)
        UpdateMethod = "STATIONOFFSETSLOPEDELTA"
        XmlMethodNode.InnerText = "STATIONOFFSETSLOPEDELTA"

        Dim xmlSlope1 As XmlElement
        xmlSlope1 = xmlDoc.CreateElement("SLOPE")
        xmlSlope1.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlSlope1)

        Dim xmlDelta1 As XmlElement
        xmlDelta1 = xmlDoc.CreateElement("DELTA")
        xmlDelta1.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlDelta1)


        xmlDoc.FirstChild.AppendChild(XmlReferenceNode)
        xmlDoc.FirstChild.AppendChild(XmlUpdateNode)
        xmlDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = SuspendInProgress
    End Sub

    'We do not have the delete this object that references this one
    'We just remove the link between the two.
    '("THIS DOES NOT DELETE THE REFERENCE OBJECT THEMSELVES")
    Public Sub Delete()

        Dim temphandle As String
        Dim tempKeyName As String

        'here, first remove this from the list of attached relationship of the
        'reference object
        temphandle = ReferenceHandle
        tempKeyName = "ceReference"
        Relationship_Global_Functions.DeleteFromAttachedRelationship(tempKeyName, temphandle, RelationShipKey)

        'remove this from the list of attached relationship of the update object 
        temphandle = UpdateHandle
        tempKeyName = "ceUpdate"
        Relationship_Global_Functions.DeleteFromAttachedRelationship(tempKeyName, temphandle, RelationShipKey)

        'now delete this whole object from the dictionary
        Util.Remove_From_Dictionary("ceRelationship", RelationShipKey)

    End Sub

    Public Sub WriteRelationShip()
        Dim previous As Boolean

        previous = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        ' Attached lists are moved to the current handles and key before the definition is stored
        ' under the current key.
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()
 
        Util.Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)

        Global_Relationship.SuspendEvent = previous

    End Sub

    ' -------------------- Write List of Attached Relationships ---------------------
    Private Sub WriteReferenceListOfAttachedRelationships()

        ' For links built from references, the old handles and key are Nothing on the first write.
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldRefHandle, _
                                                                          ReferenceHandle, OldKey, RelationShipKey)
    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()

        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateHandle, _
                                                                          UpdateHandle, OldKey, RelationShipKey)

    End Sub

    'Call this method to make the update
    Public Sub UpdateTarget()
        Dim IsChanged As Boolean = False
        ' A link marked broken at load time is never evaluated.
        If _IsRelationshipBroken Then
            Return
        End If
        UpdateByStationOffsetSlopeDelta(xmlDefinition)

    End Sub

    Private Sub UpdateByStationOffsetSlopeDelta(ByVal XMLDefinition As XmlNode)
        Dim XmlUpdateNode As XmlNode
        Dim XmlReferenceNode As XmlNode
        Dim XmlSlopeNode As XmlNode
        Dim XMLDeltaNode As XmlNode
        Dim TempProfileLine As Reference_GenericLine_From_Plan
        Dim ProfileElevation As Double
        Dim ProfileSlope As Double
        Dim ProfileElevDelta As Double
        Dim ProfileOffset As Double
        Dim newElevation As Double
        Dim tempdouble As Double
        Dim tempdouble1 As Double

        'convenenice variables.
        'pull the information to use in the methods from the XML data.

        XmlUpdateNode = XMLDefinition.SelectSingleNode("UPDATE_ITEM")
        ' The update item and the reference line are rebuilt from the stored XML on each update.
        ' The offset and elevation are taken at the point's present X and Y.
        UpdateItem = New Update_ItemXYZ(XmlUpdateNode)
      

        XmlSlopeNode = XMLDefinition.SelectSingleNode("SLOPE")
        XMLDeltaNode = XMLDefinition.SelectSingleNode("DELTA")

        XmlReferenceNode = XMLDefinition.SelectSingleNode("REFERENCE_PROFILE")
    
        ' The line is sampled at the point's own X and Y. If the point moves, the offset and
        ' profile elevation change with it.
        TempProfileLine = New Reference_GenericLine_From_Plan(XmlReferenceNode, UpdateItem.X, UpdateItem.y)

        ProfileOffset = TempProfileLine.Offset

        ProfileElevation = TempProfileLine.elevation
       
        ' CDbl reads with the current culture, and the values were written with Double.ToString in
        ' the current culture. A definition saved under a culture with a different decimal
        ' separator may not parse. A missing SLOPE or DELTA node makes this throw.
        ProfileSlope = CDbl(XmlSlopeNode.InnerText)
        ProfileElevDelta = CDbl(XMLDeltaNode.InnerText)

        ' Slope multiplies the offset directly, so it acts as a rise-per-run ratio. Example:
        ' profile elevation 100, offset 10, slope 0.02, delta 0.5 gives 100 + 0.2 + 0.5 = 100.7. A
        ' slope entered as 2 would give 120.5.
        tempdouble1 = ProfileOffset * ProfileSlope
        newElevation = ProfileElevation + tempdouble1
        newElevation = newElevation + ProfileElevDelta
        tempdouble = newElevation
        UpdateItem.Z = tempdouble

    End Sub

    
    Public Overrides Function toString() As String
        Return "Relationship= Profile Station Offse to Point Slope and Delta | " & _
                ReferenceLine.toString & " | " & _
                UpdateItem.toString

    End Function

    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim strDesc As String = ""

        Dim d1 As String
        Dim i2 As Integer
        d1 = Relationship_Global_Functions.Spaces(Indent)
        i2 = Indent + 4

        strDesc = strDesc & d1 & "Elevation Relationship Information Follows:" & vbNewLine
        If _IsRelationshipBroken Then
            strDesc = strDesc & d1 & "Relationship has error : " & _IsRelationshipBrokenReason & vbNewLine
        End If

        strDesc = strDesc & d1 & "Type of Elevation Relationship: Profile Station & Offset updates a Point via Slope and Delta" & vbNewLine
        strDesc = strDesc & d1 & "Reference Profile Info" & vbNewLine
        If ReferenceLine IsNot Nothing Then
            strDesc = strDesc & ReferenceLine.ToDescription(i2) & vbNewLine
        End If
        strDesc = strDesc & d1 & "Updated Item Item Info" & vbNewLine
        If UpdateItem IsNot Nothing Then
            strDesc = strDesc & d1 & UpdateItem.ToDescription(i2)
        End If

        Return strDesc
    End Function

    Public Function ToList() As ResultBuffer
        Dim MyResult As ResultBuffer = New ResultBuffer

        ceResultBuffer.AddStringToResult(MyResult, "type", "Profile Station & Offset updates a Point via Slope and Delta")
        ceResultBuffer.AddResultBufferToResult(MyResult, "reference information", ReferenceLine.ToList)
        ceResultBuffer.AddResultBufferToResult(MyResult, "update information", UpdateItem.ToList)

        Return MyResult
    End Function

End Class
