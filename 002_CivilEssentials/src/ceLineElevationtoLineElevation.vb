' Models one elevation relationship between a reference point and an update point, held as an XML
' definition under a key. An instance is built either from an existing XML document and key, or
' from two AeccPoint items plus a grade and delta, which produces a new SLOPEANDDELTA definition.
' Each item handle is kept beside an "old" value, so that WriteRelationShip can pass old and new
' handle and key pairs to the "ceReference" and "ceUpdate" lists. After those two lists are
' written, the definition's outer XML is stored under the key in "ceRelationship". Delete removes
' the key from both lists and then the relationship entry.
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
''' <summary>
''' Holds a relationship key and its XML definition, written to "ceRelationship".
''' </summary>
Class ceLineElevationtoLineElevation
#Region "Private Constant"
    ''' <summary>
    ''' xmlDefinition is the root RELATIONSHIP element of xmlDoc, and its OuterXml is what
    ''' WriteRelationShip stores.
    ''' </summary>
    Private xmlDoc As Xml.XmlDocument
    Private xmlDefinition As Xml.XmlNode


#End Region

    ''' <summary>
    ''' Key of the "ceRelationship" entry; for a newly built relationship it comes from the update
    ''' item's UpdateKey.
    ''' </summary>
    Private RelationShipKey As String
    Private _Slope As Double
    Private _Delta As Double
#Region "Ineterface Function"
    Public ReadOnly Property Key() As String
        Get
            Return RelationShipKey
        End Get
    End Property

#End Region

    ''' <summary>
    ''' OldKey equals the new key, so rewriting the attached lists keeps the same key.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As Xml.XmlDocument, ByVal strRelationshipKey As String)
        'This constructor is for Error Correcting system only
        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        xmlDefinition = xmlDoc.FirstChild

        Dim xmlChildNode = xmlDefinition.SelectSingleNode("METHOD")
        ' The root must contain REFERENCE_ITEM and UPDATE_ITEM children, which is the shape the
        ' second constructor writes.
        ReferenceHandle = New Reference_ItemXYZ(xmlDefinition.SelectSingleNode("REFERENCE_ITEM")).ItemHandle
        ' Old handles start equal to the current ones, so a later write replaces each handle with
        ' itself.
        OldRefHandle = ReferenceHandle
        UpdateHandle = New Update_ItemXYZ(xmlDefinition.SelectSingleNode("UPDATE_ITEM")).ItemHandle
        OldUpdateHandle = UpdateHandle

    End Sub

    ''' <summary>
    ''' Restores the caller's SuspendEvent value, so calls nested inside a suspended section stay
    ''' suspended.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        Dim ReactorStatus As Boolean = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim MyRelString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(MyRelString)
        Dim xmlelement_Method As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        ' Both items are created with "ELEV", tying the relationship to point elevations.
        Dim RefItem As New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = RefItem.ItemHandle
        Dim UpdItem As New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdItem.ItemHandle
        ' The key is set only after the update item exists, since it is taken from that item.
        RelationShipKey = UpdItem.UpdateKey
        xmlelement_Method.InnerText = "SLOPEANDDELTA"
        ' Children are appended in the order METHOD, SLOPE, DELTA, REFERENCE_ITEM, UPDATE_ITEM.
        xmlDoc.FirstChild.AppendChild(xmlelement_Method)
        Dim xmlelement_Slope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        ' ToString uses the current culture, so a grade of 0.02 is written as "0.02" where the
        ' decimal separator is a period.
        xmlelement_Slope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlelement_Slope)
        Dim xmlelement_Delta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlelement_Delta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlelement_Delta)
        Dim xmlelement_Reference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML is copied, so the item's own wrapper element is replaced by
        ' REFERENCE_ITEM.
        xmlelement_Reference.InnerXml = RefItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlelement_Reference)
        Dim xmlelement_Update As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlelement_Update.InnerXml = UpdItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlelement_Update)

        ' The root is captured after every child is appended.
        xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = ReactorStatus
    End Sub
    ''' <summary>
    ''' Detaches the key from the reference and update lists before removing the relationship entry
    ''' itself.
    ''' </summary>
    Public Sub Delete()
        ' The key is removed from the reference list and the update list before the relationship
        ' entry is removed.
        Dim strHandle As String = ReferenceHandle
        Dim strDictionaryName As String = "ceReference"
        DeleteFromAttachedRelationship(strDictionaryName, strHandle, RelationShipKey)
        strHandle = UpdateHandle
        strDictionaryName = "ceUpdate"
        DeleteFromAttachedRelationship(strDictionaryName, strHandle, RelationShipKey)
        Remove_From_Dictionary("ceRelationship", RelationShipKey)
    End Sub

    ''' <summary>
    ''' Events stay suspended while the three writes run, then return to their prior state.
    ''' </summary>
    Public Sub WriteRelationShip()
        Dim ReactorStatus As Boolean = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        ' Both attached lists are updated before the definition itself is stored.
        Me.WriteReferenceListOfAttachedRelationships()
        Me.WriteUpdateListOfAttachedRelationships()
        Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)
        Global_Relationship.SuspendEvent = ReactorStatus
    End Sub

    ''' <summary>
    ''' The first constructor fills these old values from the loaded XML; the second leaves them
    ''' Nothing.
    ''' </summary>
    Private OldKey As String
    Private OldRefHandle As String
    Private ReferenceHandle As String
    Private OldUpdateHandle As String
    Private UpdateHandle As String
    Private Sub WriteReferenceListOfAttachedRelationships()
        ' Passes the old and current reference handle, plus the old and current key, so the list
        ' entry can be moved or rewritten.
        WriteListOfAttachedRelationships("ceReference", OldRefHandle, ReferenceHandle, OldKey, RelationShipKey)

    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()
        ' Same as the reference list, but using the update handles and the "ceUpdate" dictionary.
        WriteListOfAttachedRelationships("ceUpdate", OldUpdateHandle, UpdateHandle, OldKey, RelationShipKey)
    End Sub




    Public Sub UpdateTarget()
    End Sub

   
    Public Overrides Function ToString() As String

    End Function
End Class
