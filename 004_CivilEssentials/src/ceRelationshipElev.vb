' Keeps an elevation link between two drawing items: the update item's Z is set to the reference
' item's Z plus horizontal distance times slope plus a delta. Each relationship's definition lives
' in a small XML document whose RELATIONSHIP root holds METHOD, SLOPE, DELTA, REFERENCE_ITEM and
' UPDATE_ITEM children. One constructor reloads that XML from storage; the others build it from
' COGO points, block attributes, profiles or feature lines. UpdateTarget recomputes the elevation
' and, when the update item reports a change, WriteRelationShip stores the XML under the
' relationship key and refreshes the reference and update attachment lists. The shared
' SuspendEvent flag is raised while definitions are built or written, then restored to its earlier
' value.
Option Strict On
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports CivilEssentials.Relationship_Global_Functions
Imports System.Xml
Friend Class ceRelationshipElev

    ''' <summary>
    ''' Set by the XML constructor when an item node cannot be parsed, and by IsBroken; once True,
    ''' IsBroken returns True without checking the items again.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Starts empty so it can be appended to directly; each problem found adds another " || "
    ''' separated entry, and ToDescription prints the whole text.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    Private xmlDoc As XmlDocument
    ''' <summary>
    ''' The RELATIONSHIP root element; SLOPE and DELTA are read from it, and its OuterXml is what
    ''' WriteRelationShip stores.
    ''' </summary>
    Private xmlDefinition As XmlNode

    ''' <summary>
    ''' Taken either from the stored key passed to the XML constructor or from UpdateItem.UpdateKey,
    ''' so a relationship built from items is keyed by its updated item; it names the dictionary
    ''' entry and the entries in both attachment lists.
    ''' </summary>
    Private RelationShipKey As String
    Private UpdateMethod As String
    ''' <summary>
    ''' Handles of the two linked items, copied from the item objects; Delete and the
    ''' attachment-list writers work from these rather than from the item objects.
    ''' </summary>
    Private ReferenceHandle As String
    Private UpdateHandle As String

    Public ReadOnly Property ReferenceItems As String()
        Get
            ' A new one-element array is built on each call, so callers cannot change the field
            ' through it; when no handle was set, the single element is Nothing.
            Return New String() {ReferenceHandle}
        End Get
    End Property

    Public ReadOnly Property UpdateItems As String()
        Get
            Return New String() {UpdateHandle}
        End Get
    End Property

    Public ReadOnly Property Key As String
        Get
            ' Returns through the property name; the value is the same key used for dictionary
            ' storage.
            Key = RelationShipKey
        End Get
    End Property

    'Used to store older values when editing a relationship
    Private OldKey As String
    ''' <summary>
    ''' Only the XML constructor fills these and OldKey, from what was loaded; in relationships
    ''' built from items they stay Nothing, and WriteListOfAttachedRelationships receives Nothing as
    ''' the old values.
    ''' </summary>
    Private OldRefHandle As String
    Private OldUpdateHandle As String

    'Storage members , as needed, for specific elevation relationships
    Private ReferenceItem As Reference_ItemXYZ
    Private UpdateItem As Update_ItemXYZ
    Private ReferenceSurface As Reference_Surface

    Private SaveNeeded As Boolean

    ''' <summary>
    ''' Rebuilds a stored relationship from its XML; SLOPE and DELTA are not parsed here, only later
    ''' by UpdateTarget, ToDescription and ToList.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As XmlDocument, ByVal strRelationshipKey As String)

        'Defined throught XMLDOC
        'Called when loading previously defined classes
        RelationShipKey = strRelationshipKey
        OldKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        ' Assumes the document's first node is the RELATIONSHIP element as written by
        ' WriteRelationShip; a leading XML declaration or comment would become FirstChild instead.
        xmlDefinition = xmlDoc.FirstChild

        ' Get the Method used 
        Dim xnMethod As XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        ' A METHOD child is required: if SelectSingleNode finds none it returns Nothing and
        ' reading InnerText throws.
        UpdateMethod = xnMethod.InnerText
        ' get the Reference_item definition
        Dim xnRefItem As XmlNode = xmlDefinition.SelectSingleNode("REFERENCE_ITEM")

        If xnRefItem IsNot Nothing Then
            ' A failed item rebuild does not stop construction; it is recorded in the broken flag
            ' and reason, and the field stays Nothing, which IsBroken also reports.
            Try
                ReferenceItem = New Reference_ItemXYZ(xnRefItem)
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Slope and Delta Method - Reference ItemXYZ is  in error"
            End Try

            If ReferenceItem IsNot Nothing Then
                ' Old and current handle start equal, so a later write that finds them still equal
                ' passes the same handle as old and new.
                ReferenceHandle = ReferenceItem.ItemHandle
                OldRefHandle = ReferenceItem.ItemHandle
            End If
        End If

        Dim xnUpdateItem As XmlNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")

        If xnUpdateItem IsNot Nothing Then 'Special case of a Fence Relationship
            Try
                UpdateItem = New Update_ItemXYZ(xnUpdateItem)
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Slope and Delta Method-  Update ItemXYZ is  in error"
            End Try
            If UpdateItem IsNot Nothing Then
                ' When UPDATE_ITEM is missing or fails to parse, UpdateHandle stays Nothing and
                ' UpdateItems returns an array holding Nothing.
                UpdateHandle = UpdateItem.ItemHandle
                OldUpdateHandle = UpdateItem.ItemHandle
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a new relationship between two COGO points using their "ELEV" values. Every
    ''' item-based constructor below follows the same steps: raise SuspendEvent, create an empty
    ''' RELATIONSHIP document, build the two item objects, copy their XML, set the key from the
    ''' update item, append the children and restore SuspendEvent.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)

        'Second way to create a relationship , using Points.

        Dim OldSuspend As Boolean = SuspendEvent
        ' The earlier value is kept in OldSuspend so that a constructor called while events are
        ' already suspended does not switch them back on at its end.
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check

        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        ' Parsing a literal gives a document whose FirstChild is the RELATIONSHIP root; every
        ' later AppendChild goes under it.
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML of the item's own definition is copied, so the wrapper element is
        ' always named REFERENCE_ITEM whatever element name the item uses.
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'get Update Item structure
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        ' The key comes from the update item, so two relationships that update the same item would
        ' get the same key and share one dictionary entry.
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        ' The append order fixes the child order METHOD, SLOPE, DELTA, REFERENCE_ITEM,
        ' UPDATE_ITEM; readers use SelectSingleNode by name, so only the names matter to them.
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        ' Double.ToString uses the current culture, and CDbl reads it back with the current
        ' culture, so the stored text parses correctly only under a culture with the same decimal
        ' separator.
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)
        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        ' The root is only captured after all children are appended; UpdateTarget, the description
        ' methods and WriteRelationShip all read through this field.
        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend
    End Sub

    ''' <summary>
    ''' Same construction as the point-to-point form, but the reference elevation is read from the
    ''' named attribute of a block reference.
    ''' </summary>
    Public Sub New(ByVal ReferenceBlock As AcadBlockReference, ByVal ReferenceAttributeName As String, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)

        'Sixth way to create a relationship , using reference with a Block and updating a point


        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferenceBlock, ReferenceAttributeName)
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'get Update Item structure
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend

    End Sub

    ''' <summary>
    ''' Same construction, with a COGO point as reference and the named attribute of a block
    ''' reference as the updated value.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdateBlock As AcadBlockReference, ByVal UpdateAttributeName As String, ByVal Grade As Double, ByVal Delta As Double)


        'Seventh way to create a relationship , using reference with a point and updating a Block


        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'get Update Item structure
        UpdateItem = New Update_ItemXYZ(UpdateBlock, UpdateAttributeName)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend

    End Sub

    ''' <summary>
    ''' Same construction with both ends taken from block attributes, each given by its own block
    ''' reference and attribute name.
    ''' </summary>
    Public Sub New(ByVal ReferenceBlock As AcadBlockReference, ByVal ReferenceAttributeName As String, ByVal UpdateBlock As AcadBlockReference, ByVal UpdateAttributeName As String, ByVal Grade As Double, ByVal Delta As Double)


        'Eighth way to create a relationship , using reference with a Block and updating a Block


        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferenceBlock, ReferenceAttributeName)
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'get Update Item structure
        UpdateItem = New Update_ItemXYZ(UpdateBlock, UpdateAttributeName)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend

    End Sub

#Region "New using profiles"
    'Ninth way to create a relationship , Updating elevation following grade profile reference
    Public Sub New(ByVal ReferenceProfile As AeccProfile, ByVal ReferenceStaton As Double, ByVal UpdateProfile As AeccProfile, ByVal UpdateStation As Double, ByVal Grade As Double, ByVal Delta As Double)

        ' Profile form: both item objects are built from a profile and a station instead of an
        ' object and a field name; the rest matches the point form.
        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferenceProfile, ReferenceStaton)
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        UpdateItem = New Update_ItemXYZ(UpdateProfile, UpdateStation)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend
    End Sub
    ''' <summary>
    ''' Reference is a COGO point's "ELEV"; the updated item is the feature line at the given
    ''' station.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdateFeatureLine As AeccLandFeatureLine, ByVal UpdateStation As Double, ByVal Grade As Double, ByVal Delta As Double)

        'Tenth way to create a relationship , using a reference point and updating a feature line station
        'eleveation of the updating item is defined by a grade (defined in slope field of previous screen)

        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        'Get Reference Item structure
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        ' The feature line and station passed here become the update item, so the key of this
        ' relationship comes from the feature line item.
        UpdateItem = New Update_ItemXYZ(UpdateFeatureLine, UpdateStation)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend

    End Sub
    'Eleventh way to create a relationship , using a reference feature line station and updating a point
    Public Sub New(ByVal ReferenceFeatureLine As AeccLandFeatureLine, ByVal ReferenceStation As Double, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)

        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        'Set to true, otherwise every object that is modified by the 
        'creation of the relationship will trigger a relationship check


        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")

        ' Here the update item is built before the reference item; the XML layout is unchanged
        ' because the child order comes only from the AppendChild calls further down.
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        Dim xmlUpdateItemtag As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlUpdateItemtag.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml

        ReferenceItem = New Reference_ItemXYZ(ReferenceFeatureLine, ReferenceStation)
        ReferenceHandle = ReferenceItem.ItemHandle

        Dim xmlReferenceItemTag As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlReferenceItemTag.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlGradeTag.InnerText = Grade.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xmlReferenceItemTag)
        xmlDoc.FirstChild.AppendChild(xmlUpdateItemtag)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend
    End Sub

#End Region
    ' Fence Relationship

    Public Sub New(ByVal RelationshipInfo As ResultBuffer)

        'RESULTBUFFER DEFINITION 
        'Argument 1 = Relationship type 2= Cogo Point by Number , codes =10 Handle
        'Argument 2 = Information Type , should be 1 for point , 2 for station 
        'Argument 3 = Point Number 
        'Argument 4= Profile id , code = 330 
        'Argument 5= Station or x/y of cogo point , Code = 10 (station ) or 40(X*Y)
        'Argument 6= Slope 
        'Argument 7= Delta 

        Dim iArg As Integer = 0 ' Used in list

        ' The parsing below only checks the type code of each element and builds an error text;
        ' the objects it resolves are held in locals and not passed to any item constructor.
        Dim MyArg As TypedValue
        Dim strErrorMessage As String

        'Process first argument
        'Argument 2 should be an "Entity"  Point (Cogo Point), Block (Attribute), MText ( not yet ), profile , a station number 
        MyArg = RelationshipInfo.AsArray()(iArg)

        Dim Slope As Double, Delta As Double

        ' The first element must carry an entity ObjectId, per the inline comment; any other code
        ' goes to the Else branch with an error text for argument 1.
        If MyArg.TypeCode = 5006 Then ' this is an entity ObjectId
            Dim OID As Autodesk.AutoCAD.DatabaseServices.ObjectId = CType(MyArg.Value, Autodesk.AutoCAD.DatabaseServices.ObjectId)
            ' The AutoCAD ObjectId is turned into its old-style integer id so the COM document can
            ' return the matching COM object, which is then tested against each supported type.
            Dim lngID As Long = OID.OldIdPtr.ToInt64
            Dim myObject As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lngID)

            If TypeOf myObject Is AeccPoint Then
                Dim myRefPoint As AeccPoint = CType(myObject, AeccPoint)
                iArg = iArg + 1
                MyArg = RelationshipInfo.AsArray()(iArg)
                ' For a point or a block the next element has to be a string naming the point
                ' field or attribute; iArg advances past it, so the error text reports the 1-based
                ' position, for example "Argument 2".
                If ((MyArg.TypeCode <> 5005)) Then
                    strErrorMessage = "Argument " & (iArg + 1).ToString & " should be string indicating which part of the CogoPoint is used for elevation reference"
                End If
            End If
            If TypeOf myObject Is AcadBlockReference Then
                Dim myRefBlock As AcadBlockReference = CType(myObject, AcadBlockReference) 'Reference object is an attribute of a block
                iArg = iArg + 1
                MyArg = RelationshipInfo.AsArray()(iArg)
                If ((MyArg.TypeCode <> 5005)) Then
                    strErrorMessage = "Argument " & (iArg + 1).ToString & " should be string indicating which attribute of the Block is used for elevation reference"
                End If
            End If
            ' Text needs no second element, so iArg stays at 0 for that case.
            If TypeOf myObject Is AcadText Then
                Dim myRefText As AcadText = CType(myObject, AcadText)
                'No need for a second argument
            End If

            If TypeOf myObject Is AeccProfile Then
                Dim myRefProfile As AeccProfile = CType(myObject, AeccProfile)
                iArg = iArg + 1
                MyArg = RelationshipInfo.AsArray()(iArg)
                ' A profile accepts a station or a 2D point as the next element; the combined test
                ' builds the error text only when the code matches none of the listed values.
                If Not (MyArg.TypeCode = 5001 Or MyArg.TypeCode = 5003 Or MyArg.TypeCode = 5010) AndAlso (MyArg.TypeCode <> 5002) Then
                    strErrorMessage = "Argument " & (iArg + 1).ToString & " should be either a station or a 2D point (x,y) for the reference profile"
                End If
            End If
        Else
            strErrorMessage = "Argument " & (iArg + 1).ToString & " should be an entity for relationship reference"
        End If

        'Process second argument- Grade
        MyArg = RelationshipInfo.AsArray()(iArg)

        Dim OldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        Dim Mydefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(Mydefinition)

        ' Both item elements are appended empty and the ReferenceItem and UpdateItem fields are
        ' not assigned in this constructor, so IsBroken reports a relationship built this way as
        ' broken.
        Dim xnFence As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        Dim xnUpdateItem As XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")

        'Create the METHOD tag
        Dim xmlMethodTag As XmlElement = xmlDoc.CreateElement("METHOD")
        xmlDoc.FirstChild.AppendChild(xmlMethodTag)

        'Save values and create XML
        UpdateMethod = "SLOPEANDDELTA"
        xmlMethodTag.InnerText = "SLOPEANDDELTA"

        Dim xmlGradeTag As XmlElement = xmlDoc.CreateElement("SLOPE")
        ' SLOPE and DELTA are written from the Slope and Delta locals, so the stored text is
        ' whatever those locals hold at this point.
        xmlGradeTag.InnerText = Slope.ToString()
        xmlDoc.FirstChild.AppendChild(xmlGradeTag)

        Dim xmlDeltaTag As XmlElement = xmlDoc.CreateElement("DELTA")
        xmlDeltaTag.InnerText = Delta.ToString()
        xmlDoc.FirstChild.AppendChild(xmlDeltaTag)

        xmlDoc.FirstChild.AppendChild(xnFence)
        xmlDoc.FirstChild.AppendChild(xnUpdateItem)

        xmlDefinition = xmlDoc.FirstChild

        SuspendEvent = OldSuspend

    End Sub

    ''' <summary>
    ''' Removes this relationship's key from the attachment list of its reference handle and then of
    ''' its update handle, before removing its own definition from the "ceRelationship" dictionary.
    ''' </summary>
    Public Sub Delete()

        Dim sTypeTmp As String
        Dim sKeyTmp As String
        sKeyTmp = ReferenceHandle
        sTypeTmp = "ceReference"
        DeleteFromAttachedRelationship(sTypeTmp, sKeyTmp, RelationShipKey)

        sKeyTmp = UpdateHandle
        sTypeTmp = "ceUpdate"
        DeleteFromAttachedRelationship(sTypeTmp, sKeyTmp, RelationShipKey)

        ' Runs last, so the attachment entries are cleared using the key while the relationship's
        ' definition is still stored.
        Remove_From_Dictionary("ceRelationship", RelationShipKey)

    End Sub

    ''' <summary>
    ''' Persists the relationship: both attachment lists first, then the definition XML under
    ''' RelationShipKey, all with SuspendEvent raised so the dictionary writes do not start
    ''' relationship checks.
    ''' </summary>
    Public Sub WriteRelationShip()
        'Could create then call a write method in the relationship class 
        Dim blnOldSuspend As Boolean = SuspendEvent
        SuspendEvent = True

        ' The attachment lists are given old and new handles and keys, so an edited relationship
        ' can be moved from its previous items to its current ones before the definition is saved.
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        ' The whole RELATIONSHIP element is stored as one string value; the XML constructor reads
        ' it back through FirstChild.
        Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)
        SuspendEvent = blnOldSuspend

    End Sub

    ''' <summary>
    ''' Pairs the handle and key loaded from storage with the current ones for the reference side;
    ''' for relationships built from items the old values are Nothing.
    ''' </summary>
    Private Sub WriteReferenceListOfAttachedRelationships()


        Dim stroldkey As String
        Dim strNewkey As String

        Dim strOldItemHandle As String = OldRefHandle
        Dim strNewItemhandle As String = ReferenceHandle
        stroldkey = OldKey
        strNewkey = RelationShipKey

        WriteListOfAttachedRelationships("ceReference", strOldItemHandle, strNewItemhandle, stroldkey, strNewkey)
    End Sub

    ''' <summary>
    ''' Same pairing as the reference side, written to the "ceUpdate" list.
    ''' </summary>
    Private Sub WriteUpdateListOfAttachedRelationships()
        Dim stroldkey As String
        Dim strNewkey As String

        Dim strOldItemHandle As String = OldUpdateHandle
        Dim strNewItemhandle As String = UpdateHandle
        stroldkey = OldKey
        strNewkey = RelationShipKey

        WriteListOfAttachedRelationships("ceUpdate", strOldItemHandle, strNewItemhandle, stroldkey, strNewkey)
    End Sub
    ''' <summary>
    ''' SLOPE and DELTA are parsed here before the update; a missing node or text that CDbl cannot
    ''' convert throws before any item is touched.
    ''' </summary>
    Public Sub UpdateTarget()

        Dim XnSLope As XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim XnDelta As XmlNode = xmlDefinition.SelectSingleNode("DELTA")
        Dim dblSlope As Double = CDbl(XnSLope.InnerText)
        Dim dblDelta As Double = CDbl(XnDelta.InnerText)

        UpdateBySlopeAndDelta(xmlDefinition)

    End Sub
    ''' <summary>
    ''' Computes the new elevation from the two item positions and writes it to the update item; the
    ''' definition is saved only when that item reports a change.
    ''' </summary>
    Private Sub UpdateBySlopeAndDelta(ByVal XMLDefinition As XmlNode)

        'XMLDefinition could come either from Updating or from Relationship
        'They should created similar objects

        Dim XnRefrenceItem As XmlNode
        Dim XNUpdateItem As XmlNode

        XnRefrenceItem = XMLDefinition.SelectSingleNode("REFERENCE_ITEM")
        ' Both item fields are replaced with objects rebuilt from the XML nodes on each call, so
        ' the values used below come from these new objects.
        ReferenceItem = New Reference_ItemXYZ(XnRefrenceItem)

        XNUpdateItem = XMLDefinition.SelectSingleNode("UPDATE_ITEM")
        UpdateItem = New Update_ItemXYZ(XNUpdateItem)

        Dim xnSlope As XmlNode
        Dim xnDelta As XmlNode
        xnSlope = XMLDefinition.SelectSingleNode("SLOPE")
        xnDelta = XMLDefinition.SelectSingleNode("DELTA")

        Dim dblSlope As Double = CDbl(xnSlope.InnerText)
        Dim dblDelta As Double = CDbl(xnDelta.InnerText)

        ' Plain 2D distance between the items: deltaX and then deltaYSquare are squared in place.
        Dim deltaX As Double = ReferenceItem.X - UpdateItem.X
        Dim deltaXSquare As Double = deltaX * deltaX
        Dim deltaYSquare As Double = ReferenceItem.y - UpdateItem.y
        deltaYSquare *= deltaYSquare

        ' Despite its name this holds the rise: distance times slope. Example: reference at (0,0)
        ' with Z 100, update at (3,4), slope 0.02, delta 0.5 gives distance 5, rise 0.1 and a new
        ' elevation of 100.6.
        Dim HorizontalDistance As Double = ((Sqrt(deltaXSquare + deltaYSquare)) * dblSlope)
        ' A negative slope or delta lowers the updated item; the slope multiplies the unsigned
        ' distance, so the result does not depend on which side of the reference the update item
        ' lies.
        Dim dblNewElevation As Double = ReferenceItem.Z + HorizontalDistance + dblDelta


        UpdateItem.Z = dblNewElevation

        ' Only a change reported by the update item triggers a write; when it is set, its current
        ' definition replaces the UPDATE_ITEM content of the stored XML before WriteRelationShip
        ' saves it.
        If UpdateItem.IsDirty Then
            XNUpdateItem.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
            WriteRelationShip()
        End If

    End Sub

#Region "Relationship to List,Description and Autolisp Code"

    ''' <summary>
    ''' The getter has side effects: each time it finds a missing or broken item it sets the flag
    ''' and appends to the reason text again.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            'First basic check 
            If ReferenceItem Is Nothing Then
                _IsRelationshipBrokenReason &= " || Reference Item is NOTHING"
                _IsRelationshipBroken = True
                Return True
            ElseIf UpdateItem Is Nothing Then
                _IsRelationshipBrokenReason &= " || Update Item is NOTHING"
                _IsRelationshipBroken = True
                Return True
            End If

            ' In theory the relationship should not be broken if we haven t raise a flag on creation or definition read 
            If _IsRelationshipBroken Then Return True
            ' Reached only while no earlier problem was flagged; the item checks are then
            ' delegated to the items themselves, and both are run so that both reasons can be
            ' recorded.
            If ReferenceItem.IsBroken Then

                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Reference Item is broken"
            End If

            If UpdateItem.IsBroken Then

                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Update Item is broken"
            End If
            Return _IsRelationshipBroken

        End Get

    End Property

    ''' <summary>
    ''' Produces a one-line summary; each item is printed through its own ToString, and "BROKEN :: "
    ''' is added in front after both parts are assembled.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strSystemVariables As String = "Relationship= Point to Point Slope and Delta | "

        If ReferenceItem Is Nothing Then
            strSystemVariables &= "Reference is NOTHING"
        Else
            strSystemVariables &= ReferenceItem.ToString()
        End If
        strSystemVariables &= " | "
        If UpdateItem Is Nothing Then
            strSystemVariables &= "Update is NOTHING"
        Else
            strSystemVariables &= UpdateItem.ToString()
        End If

        ' Evaluating IsBroken here can add to the reason text as described on that property.
        If IsBroken Then strSystemVariables = "BROKEN :: " & strSystemVariables
        Return (strSystemVariables)
    End Function

    ''' <summary>
    ''' Builds a multi-line report indented by Indent spaces, with item details indented four more.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String

        Dim strDescription As String = ""
        Dim Sp As String = Spaces(Indent)
        Dim Indent2Part As Integer = Indent + 4
        strDescription &= (Sp & "Elevation Relationship Information Follows:" & vbNewLine)

        ' The reason text is printed only when IsBroken is True, so it shows every reason gathered
        ' so far, including those from earlier calls.
        If IsBroken Then

            strDescription &= (Sp & "Relationship has error : " & _IsRelationshipBrokenReason & vbNewLine)

        End If

        strDescription &= (Sp & "Type of Elevation Relationship: Point to Point via Slope and Delta  " & vbNewLine)

        ' SLOPE and DELTA are parsed from the stored XML, so this throws if either node is missing
        ' or not numeric, even for a relationship already reported as broken.
        Dim xnSlope As XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim xnDelta As XmlNode = xmlDefinition.SelectSingleNode("DELTA")
        Dim dblSlope As Double = CDbl(xnSlope.InnerText)
        Dim dblDelta As Double = CDbl(xnDelta.InnerText)

        strDescription &= (Sp & "Slope: " & dblSlope.ToString & vbNewLine)
        strDescription &= (Sp & "Delta: " & dblDelta.ToString & vbNewLine)


        strDescription &= (Sp & "Reference Item Info" & vbNewLine)
        If ReferenceItem Is Nothing Then
            strDescription &= (Spaces(Indent2Part) & "Reference is NOTHING" & vbNewLine)
        Else
            strDescription &= (ReferenceItem.ToDescription(Indent2Part) & vbNewLine)
        End If

        strDescription &= (Sp & "Updated Item Item Info" & vbNewLine)
        If UpdateItem Is Nothing Then
            ' No line break after the last part, so the caller controls what follows the
            ' description.
            strDescription &= (Spaces(Indent2Part) & "Update is NOTHING")
        Else
            strDescription &= (UpdateItem.ToDescription(Indent2Part))
        End If

        Return strDescription

    End Function

    ''' <summary>
    ''' Returns a result buffer with a type label, slope, delta and, when present, nested lists for
    ''' the reference and update items.
    ''' </summary>
    Public Function ToList() As ResultBuffer

        Dim RelationshipList As ResultBuffer
        RelationshipList = New ResultBuffer()
        AddStringToResult(RelationshipList, "type", "Point to Point via Slope and Delta")


        Dim xnSlope As XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim xnDelta As XmlNode = xmlDefinition.SelectSingleNode("DELTA")

        Dim dblSlope As Double = CDbl(xnSlope.InnerText)
        Dim dblDelta As Double = CDbl(xnDelta.InnerText)

        ' Slope and delta are sent as decimals converted from the parsed doubles; a missing item
        ' simply leaves its nested list out, as the following checks show.
        AddDecimalToResult(RelationshipList, "slope", CDec(dblSlope))
        AddDecimalToResult(RelationshipList, "delta", CDec(dblDelta))


        ' relationship reference elements
        If ReferenceItem IsNot Nothing Then AddResultBufferToResult(RelationshipList, "reference information", ReferenceItem.ToList)

        'relationship updating element
        If UpdateItem IsNot Nothing Then AddResultBufferToResult(RelationshipList, "update information", UpdateItem.ToList)

        ' The buffer is new on each call, so the caller owns it.
        Return RelationshipList
    End Function
#End Region

End Class
