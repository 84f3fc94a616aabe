' Describes a relationship between two COGO points, a reference item and an update item, that
' records a slope and a delta, and keeps it as XML under a RELATIONSHIP root. One constructor
' rebuilds the object from stored XML and reads both handles from the REFERENCE_ITEM and
' UPDATE_ITEM nodes. The other builds new XML from two points and the grade and delta values.
' WriteRelationShip registers the key on both items before it stores the XML under the key in the
' ceRelationship dictionary, and Delete removes all three entries.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.Land
Friend Class ceLineElevationtoLineElevation
    Private xmlDoc As Xml.XmlDocument
    Private xmlDefinition As Xml.XmlNode
    Private RelationShipKey As String
    Private _Slope As Double
    Private _Delta As Double
    ''' <summary>
    ''' The Old* fields keep the key and handles as they were when the relationship was rebuilt, so
    ''' the writers can pass both the previous and the current values; only the rebuild constructor
    ''' assigns them.
    ''' </summary>
    Private OldKey As String
    Private OldRefHandle As String
    Private ReferenceHandle As String
    Private OldUpdateHandle As String
    Private UpdateHandle As String

    Public ReadOnly Property Key() As String

        Get
            'GET KEY
            Key = RelationShipKey
        End Get

    End Property

    Public Sub New(ByVal MyXMLDoc As Xml.XmlDocument, ByVal strRelationshipKey As String)

        'REBUILD RELATIONSHIP

        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        ' FirstChild is taken as the RELATIONSHIP element, so the stored text must start with that
        ' element and have no XML declaration before it.
        xmlDefinition = xmlDoc.FirstChild
        Dim myInnerNode As Xml.XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        ReferenceHandle = New Reference_ItemXYZ(xmlDefinition.SelectSingleNode("REFERENCE_ITEM")).ItemHandle
        OldRefHandle = ReferenceHandle
        UpdateHandle = New Update_ItemXYZ(xmlDefinition.SelectSingleNode("UPDATE_ITEM")).ItemHandle
        OldUpdateHandle = UpdateHandle

    End Sub

    Public Sub New(ReferencePoint As AeccPoint, UpdatePoint As AeccPoint, Grade As Double, Delta As Double)

        ' The caller's SuspendEvent value is saved here and restored at the end instead of being
        ' reset to False, so a caller that had already suspended relationship events keeps them
        ' suspended.
        Dim BR_Suspend_CRM_Changed As Boolean = Global_Relationship.SuspendEvent

        'CREATE RELATIONSHIP

        Global_Relationship.SuspendEvent = True

        'CREATE BLANK DOC AND EMPTY RELATIONSHIP

        Dim str_XMLDefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New Xml.XmlDocument

        xmlDoc.LoadXml(str_XMLDefinition)

        'CREATE INTIAL NODE - BUT ELEMENT CANNOT BE INCLUDED IN DOCUMENT UNTIL IT HAS A CHILD ELEMENTS

        Dim myMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")

        'REFERENCE AND UPDATE ITEMS - THE KEY COMES FROM THE UPDATE ITEM

        Dim myReference As New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = myReference.ItemHandle
        Dim myUpdate As New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = myUpdate.ItemHandle
        ' The key comes from the update item, so it is tied to the update point rather than to the
        ' reference point.
        RelationShipKey = myUpdate.UpdateKey

        myMethod.InnerText = "SLOPEANDDELTA"
        ' Children are appended as METHOD, SLOPE, DELTA, REFERENCE_ITEM, UPDATE_ITEM; the rebuild
        ' constructor finds its nodes by name, not by position.
        xmlDoc.FirstChild.AppendChild(myMethod)

        Dim mySlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        mySlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(mySlope)

        Dim myDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        myDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(myDelta)

        Dim myReferenceNode As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML of each item definition is copied, so its content sits under
        ' REFERENCE_ITEM or UPDATE_ITEM, the node that the rebuild constructor hands back to the
        ' item wrapper.
        myReferenceNode.InnerXml = myReference.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(myReferenceNode)

        Dim myUpdateNode As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        myUpdateNode.InnerXml = myUpdate.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(myUpdateNode)

        xmlDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = BR_Suspend_CRM_Changed

    End Sub

    Public Sub Delete()

        'DELETE RELATIONSHIP

        'GET LIST OF REFERENCE ITEMS
        Dim _Handle As String = ReferenceHandle
        ' Delete uses the current handles and key, not the Old* values, and drops the stored
        ' definition only after both attached lists are handled.
        DeleteFromAttachedRelationship("ceReference", _Handle, RelationShipKey)

        'GET LIST OF UPDATE ITEMS
        _Handle = UpdateHandle
        DeleteFromAttachedRelationship("ceUpdate", _Handle, RelationShipKey)

        'REMOVE RELATIONSHIP FROM DICTIONARY

        Remove_From_Dictionary("ceRelationship", RelationShipKey)

    End Sub

    ''' <summary>
    ''' Events are suspended during the writes so that the dictionary changes do not set off
    ''' relationship handling; the two attached lists are written before the definition itself.
    ''' </summary>
    Public Sub WriteRelationShip()

        Dim BR_Suspend_CRM_Changed = Global_Relationship.SuspendEvent

        Global_Relationship.SuspendEvent = True

        WriteReferenceListOfAttachedRelationships()

        WriteUpdateListOfAttachedRelationships()

        'WRITE RELATIONSHIP TO DICTIONARY

        Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)

        Global_Relationship.SuspendEvent = BR_Suspend_CRM_Changed

    End Sub

    Private Sub WriteReferenceListOfAttachedRelationships()

        'ADD RELATIONSHIP DICTIONARY KEY TO REFERENCE HANDLE EXTENSION DICTIONARY

        Dim _OldHandle As String = OldRefHandle
        Dim _NewHandle As String = ReferenceHandle
        Dim DictionaryName As String = "ceReference"
        Dim _OldKey As String = OldKey
        Dim _NewKey As String = RelationShipKey
        WriteListOfAttachedRelationships(DictionaryName, _OldHandle, _NewHandle, _OldKey, _NewKey)

    End Sub

    ''' <summary>
    ''' Same as the reference variant but for the update item under ceUpdate; for a relationship
    ''' made by the creating constructor, the Old* values passed here are Nothing.
    ''' </summary>
    Private Sub WriteUpdateListOfAttachedRelationships()

        'ADD RELATIONSHIP DICTIONARY KEY TO UPDATE HANDLE EXTENSION DICTIONARY

        Dim _OldHandle As String = OldUpdateHandle
        Dim _NewHandle As String = UpdateHandle
        Dim DictionaryName As String = "ceUpdate"
        Dim _OldKey As String = OldKey
        Dim _NewKey As String = RelationShipKey
        WriteListOfAttachedRelationships(DictionaryName, _OldHandle, _NewHandle, _OldKey, _NewKey)

    End Sub

    Public Sub UpdateTarget()

    End Sub

    Public Overrides Function ToString() As String

    End Function

End Class
