' Keeps a link between the elevations of a reference point and an update point, defined by a slope
' and a delta and stored as an XML definition. One constructor rebuilds the object from a stored
' XML document; the other builds a new definition from two points, a grade and a delta, taking the
' key from the update item. WriteRelationShip adds the key to the attached-relationship lists of
' both item handles before it stores the XML under the key in the "ceRelationship" dictionary.
' Delete undoes both of those writes. The event-suspension flag is saved and restored around the
' work that builds or writes the definition.
Option Explicit On

Imports AeccDb = Autodesk.AECC.Interop.Land
Imports acapp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports AeccUiLand = Autodesk.AECC.Interop.UiLand
Imports AcadGe = Autodesk.AutoCAD.Geometry
Class ceLineElevationtoLineElevation
    Private xmlDoc As Xml.XmlDocument
    Private xmlDefinition As Xml.XmlNode
    Private RelationShipKey As String
    Private _Slope As Double
    Private _Delta As Double


    ''' <summary>
    ''' The Old* fields hold the key and handles as they were loaded, so the writers can pass both
    ''' old and new values to WriteListOfAttachedRelationships; the constructor that builds from
    ''' points leaves them unset.
    ''' </summary>
    Private OldKey As String
    Private OldRefHandle As String
    Private ReferenceHandle As String

    Private OldUpdateHandle As String
    Private UpdateHandle As String
    Public ReadOnly Property Key As String
        Get
            Return RelationShipKey
        End Get
    End Property

    ''' <summary>
    ''' Expects a document whose first child is the RELATIONSHIP element with REFERENCE_ITEM and
    ''' UPDATE_ITEM children; old and new values start out equal.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As Xml.XmlDocument, strRelationshipKey As String)

        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc

        xmlDefinition = xmlDoc.FirstChild
        Dim xmlNodeMethod As Xml.XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        ReferenceHandle = New Reference_ItemXYZ(xmlDefinition.SelectSingleNode("REFERENCE_ITEM")).ItemHandle
        OldRefHandle = ReferenceHandle
        UpdateHandle = New Update_ItemXYZ(xmlDefinition.SelectSingleNode("UPDATE_ITEM")).ItemHandle
        OldUpdateHandle = UpdateHandle

    End Sub
    Public Sub New(ByVal ReferencePoint As AeccDb.AeccPoint, ByVal UpdatePoint As AeccDb.AeccPoint, ByVal Grade As Double, ByVal Delta As Double)


        ' Restoring the earlier value, not False, keeps events suspended when the caller had
        ' already suspended them.
        Dim oldCheckEvent = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        Dim sXMLDefinition = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(sXMLDefinition)

        Dim xmlNodeMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")

        ' The key comes from the update item, as in the other point-to-point relationships.
        Dim referenceItem As New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = referenceItem.ItemHandle
        Dim updateItem As New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = updateItem.ItemHandle
        RelationShipKey = updateItem.UpdateKey

        ' Children are appended in this order: METHOD, SLOPE, DELTA, REFERENCE_ITEM, UPDATE_ITEM.
        xmlNodeMethod.InnerText = "SLOPEANDDELTA"
        xmlDoc.FirstChild.AppendChild(xmlNodeMethod)
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML of each item definition is copied, so the wrapper element is always
        ' named REFERENCE_ITEM or UPDATE_ITEM, as the loading constructor expects.
        xmlNodeReference.InnerXml = referenceItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = updateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        xmlDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = oldCheckEvent
    End Sub
    Public Sub [Delete]()
        Dim strHandle As String
        strHandle = ReferenceHandle
        ' Removes the key from each handle's list under the same dictionary names that the write
        ' methods use, then drops the stored definition.
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", strHandle, RelationShipKey)
        strHandle = UpdateHandle
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", strHandle, RelationShipKey)
        Util.Remove_From_Dictionary("ceRelationship", RelationShipKey)

    End Sub


    Public Sub WriteRelationShip()
        Dim oldCheckEvent = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        ' Both lists are written before the definition itself is stored.
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        Util.Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)
        Global_Relationship.SuspendEvent = oldCheckEvent
    End Sub

    Private Sub WriteReferenceListOfAttachedRelationships()

        Dim oldHandle = OldRefHandle
        Dim newHandle = ReferenceHandle

        ' Passing old and new handle and key lets the shared function move the entry when either
        ' has changed since loading.
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", oldHandle, newHandle, OldKey, RelationShipKey)
    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()


        Dim oldHandle = OldUpdateHandle
        Dim newHandle = UpdateHandle


        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", oldHandle, newHandle, OldKey, RelationShipKey)
    End Sub

    Public Sub UpdateTarget()

    End Sub
    Public Overrides Function ToString() As String


    End Function
End Class
