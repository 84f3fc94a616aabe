' Keeps an elevation link between a reference point and an update point as an XML record under the
' RELATIONSHIP root, with METHOD SLOPEANDDELTA, SLOPE, DELTA, REFERENCE_ITEM and UPDATE_ITEM
' elements. One constructor rebuilds the object from a stored XML document and reads both handles.
' The other builds that XML from two points, a grade and a delta. WriteRelationShip records the
' key in each handle's attached-relationship list and then stores the XML under the key in
' "ceRelationship". Delete undoes those same three entries.
#If Not AutocadLT Then
Imports Autodesk.AECC.Interop.Land


Friend Class ceLineElevationtoLineElevation


#Region "Private Fields"

    ''' <summary>
    ''' Root of the record; its first child is the RELATIONSHIP element, which is held in
    ''' xmlDefinition and serialized by WriteRelationShip.
    ''' </summary>
    Private xmlDoc As Xml.XmlDocument
    Private xmlDefinition As Xml.XmlNode
    Private RelationShipKey As String
    Private _Slope As Double
    Private _Delta As Double
    ''' <summary>
    ''' Only the XML-loading constructor sets these, to the values read at load; the point-based
    ''' constructor leaves them Nothing. Both write helpers pass them alongside the current key and
    ''' handles.
    ''' </summary>
    Private OldKey, OldRefHandle, ReferenceHandle As String
    Private OldUpdateHandle, UpdateHandle As String

#End Region

#Region " Constuctor "

    Public ReadOnly Property Key As String
        Get
            Return RelationShipKey
        End Get
    End Property

    ''' <summary>
    ''' The document's first child must be the RELATIONSHIP element with REFERENCE_ITEM and
    ''' UPDATE_ITEM children. The key is taken from the caller rather than from the XML.
    ''' </summary>
    Sub New(ByVal MyXMLDoc As System.Xml.XmlDocument, ByVal strRelationshipKey As String)
        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        xmlDefinition = xmlDoc.FirstChild
        Dim xmlnode As System.Xml.XmlNode
        xmlnode = xmlDefinition.SelectSingleNode("METHOD") 'Labeling method
        ReferenceHandle = New Reference_ItemXYZ(xmlDefinition.SelectSingleNode("REFERENCE_ITEM")).ItemHandle
        OldRefHandle = ReferenceHandle
        UpdateHandle = New Update_ItemXYZ(xmlDefinition.SelectSingleNode("UPDATE_ITEM")).ItemHandle
        OldUpdateHandle = UpdateHandle
    End Sub

    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint,
            ByVal Grade As Double, ByVal Delta As Double)

        ' The incoming flag is saved and restored at the end, so a caller that had already
        ' suspended events keeps them suspended.
        Dim CurrentSuspendEvent As Boolean = False
        CurrentSuspendEvent = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        Dim strBaseString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New System.Xml.XmlDocument
        xmlDoc.LoadXml(strBaseString)

        Dim eleMethod As System.Xml.XmlElement
        eleMethod = xmlDoc.CreateElement("METHOD")

        ' The relationship key comes from the update item.
        Dim RefItem As New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = RefItem.ItemHandle
        Dim UpdItem As New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdItem.ItemHandle
        RelationShipKey = UpdItem.UpdateKey

        eleMethod.InnerText = "SLOPEANDDELTA"
        xmlDoc.FirstChild.AppendChild(eleMethod)

        Dim eleSlope As System.Xml.XmlElement
        eleSlope = xmlDoc.CreateElement("SLOPE")
        ' Both numbers are written with the default ToString formatting of the current culture.
        eleSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(eleSlope)

        Dim eleDelta As System.Xml.XmlElement
        eleDelta = xmlDoc.CreateElement("DELTA")
        eleDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(eleDelta)

        Dim eleReference As System.Xml.XmlElement
        eleReference = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML of each item definition is copied, so each item's own root element is
        ' replaced by REFERENCE_ITEM or UPDATE_ITEM. These are the names the XML-loading
        ' constructor selects.
        eleReference.InnerXml = RefItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(eleReference)

        Dim eleUpdate As System.Xml.XmlElement
        eleUpdate = xmlDoc.CreateElement("UPDATE_ITEM")
        eleUpdate.InnerXml = UpdItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(eleUpdate)

        xmlDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = CurrentSuspendEvent
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Removes the key from the reference handle's list in "ceReference", then from the update
    ''' handle's list in "ceUpdate", and finally drops the relationship record itself.
    ''' </summary>
    Public Sub Delete()
        Dim HandleString As String

        HandleString = ReferenceHandle
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", HandleString, RelationShipKey)

        HandleString = UpdateHandle
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", HandleString, RelationShipKey)
        Util.Remove_From_Dictionary("ceRelationship", RelationShipKey)
    End Sub

    ''' <summary>
    ''' Events stay suspended while both attached lists are written and until the XML record is
    ''' stored under the key.
    ''' </summary>
    Public Sub WriteRelationShip()
        Dim CurrentSuspendEvent As Boolean
        CurrentSuspendEvent = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()
        Util.Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)
        Global_Relationship.SuspendEvent = CurrentSuspendEvent
    End Sub

    Private Sub WriteReferenceListOfAttachedRelationships()
        ' Passes the handle and key captured at load together with the current ones, for the
        ' reference side.
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldRefHandle, ReferenceHandle,
                                                                       OldKey, RelationShipKey)
    End Sub

    Private Sub WriteUpdateListOfAttachedRelationships()
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateHandle, UpdateHandle,
                                                                       OldKey, RelationShipKey)
    End Sub

    Public Sub UpdateTarget()

    End Sub

#End Region

#Region "Overrides"

    Public Overrides Function ToString() As String

    End Function

#End Region

End Class
#End If
