' Keeps an elevation link between two drawing objects: the update item's elevation is set to the
' reference item's elevation, plus slope times the horizontal distance between them, plus a fixed
' delta. Each link is held as a small XML document whose RELATIONSHIP root has METHOD, SLOPE,
' DELTA, REFERENCE_ITEM and UPDATE_ITEM children. One constructor rebuilds an instance from stored
' XML. The others build that XML from COGO points, block attributes, profiles at a station or
' feature lines at a station. WriteRelationShip stores the XML under the key in the ceRelationship
' dictionary and records the key in the ceReference and ceUpdate lists of the two handles, and
' Delete removes all three entries.
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


''' <summary>
''' Holds one relationship's parsed items, their current handles and key, and the handles and key as
''' first loaded. The Old* values are passed next to the current ones whenever the attached lists
''' are written.
''' </summary>
Friend Class ceRelationshipElev

    ''' <summary>
    ''' Broken flag and accumulated reason text. Every assignment in this class sets the flag to
    ''' True and none clears it. Reasons are appended with a " || " separator, so several failures
    ''' read as one line.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""

    ''' <summary>
    ''' xmlDefinition is the RELATIONSHIP root of xmlDoc. UpdateBySlopeAndDelta edits its
    ''' UPDATE_ITEM child in place, so the OuterXml written by WriteRelationShip carries the latest
    ''' item state.
    ''' </summary>
    Private xmlDoc As Xml.XmlDocument
    Private xmlDefinition As Xml.XmlNode

    ''' <summary>
    ''' UpdateMethod is read from METHOD when loading and set to SLOPEANDDELTA when building;
    ''' UpdateTarget does not branch on it.
    ''' </summary>
    Private RelationShipKey, UpdateMethod As String
    Private ReferenceHandle, UpdateHandle As String
    Private OldKey As String 'OldKey is used for renames
    ''' <summary>
    ''' These are captured only by the XML-loading constructor. The building constructors leave them
    ''' and OldKey as Nothing, so the first write of a new relationship passes Nothing as the old
    ''' handle and key.
    ''' </summary>
    Private OldRefHandle, OldUpdateHandle As String
    Private ReferenceItem As Reference_ItemXYZ
    Private UpdateItem As Update_ItemXYZ
    Private ReferenceSurface As Reference_Surface
    Private SaveNeeded As Boolean

    ''' <summary>
    ''' Returns a one-element array holding the reference handle. The element is Nothing when the
    ''' stored XML had no REFERENCE_ITEM or when building the item threw before the handle was
    ''' assigned.
    ''' </summary>
    Public ReadOnly Property ReferenceItems() As String()
        Get
            Dim s(0) As String
            s(0) = ReferenceHandle
            Return s
        End Get
    End Property

    Public ReadOnly Property UpdateItems() As String()
        Get
            Dim s(0) As String
            s(0) = UpdateHandle
            Return s
        End Get
    End Property


    ''' <summary>
    ''' Key under which WriteRelationShip stores the XML. For newly built relationships it comes
    ''' from the update item's UpdateKey.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return RelationShipKey
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds a relationship from its stored XML. A missing or failing reference or update item
    ''' does not throw; it is recorded in the broken flag and reason instead, and the item stays
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal MyXMLDoc As Xml.XmlDocument, ByVal strRelationshipKey As String)
        RelationShipKey = strRelationshipKey
        ' Old and new key start equal here, so a later write passes the same key as both the old
        ' and the new value.
        OldKey = strRelationshipKey

        Me.xmlDoc = MyXMLDoc
        ' The document's first child must be the RELATIONSHIP element, because FirstChild returns
        ' whatever node comes first, including an XML declaration.
        Me.xmlDefinition = xmlDoc.FirstChild

        'Get the Update Method
        Dim xmlNode, xmlNodeReference As Xml.XmlNode
        ' METHOD is required: if it is absent, reading InnerText on Nothing throws a
        ' NullReferenceException and no instance is created.
        Dim xmlnodeMethod As Xml.XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        UpdateMethod = xmlnodeMethod.InnerText
        ' A bare element name in SelectSingleNode matches direct children only, so these nodes
        ' must sit directly under RELATIONSHIP.
        xmlNodeReference = xmlDefinition.SelectSingleNode("REFERENCE_ITEM")

        If xmlNodeReference IsNot Nothing Then
            ' Any exception from building the item or reading its handle is caught and recorded as
            ' broken. Whatever was not yet assigned stays Nothing, so the relationship can still
            ' be described and listed.
            Try
                ReferenceItem = New Reference_ItemXYZ(xmlNodeReference)
                ReferenceHandle = ReferenceItem.ItemHandle
                OldRefHandle = ReferenceItem.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason += " || Slope and Delta Method - Reference ItemXYZ is  in error"
            End Try
        End If
        xmlNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")
        If xmlNode IsNot Nothing Then
            Try
                UpdateItem = New Update_ItemXYZ(xmlNode)
                UpdateHandle = UpdateItem.ItemHandle
                OldUpdateHandle = UpdateItem.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason += " || Slope and Delta Method-  Update ItemXYZ is  in error"
            End Try
        End If

        'Exit due to error
        If _IsRelationshipBroken Then Exit Sub


    End Sub


    ''' <summary>
    ''' Builds a new relationship between two COGO points, both using their ELEV part, and composes
    ''' the XML in memory. Nothing is stored until WriteRelationShip is called.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        ' The shared suspend flag is forced True while the items are created, then restored to its
        ' previous value rather than to False. A caller that had already suspended events
        ' therefore keeps them suspended.
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        ' Every built document starts as an empty RELATIONSHIP root. Its children are then
        ' appended in the order METHOD, SLOPE, DELTA, REFERENCE_ITEM, UPDATE_ITEM.
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        ' Only the inner XML of the item's definition is copied, so the item's own outer element
        ' is replaced by the REFERENCE_ITEM wrapper. The XML-loading constructor finds the item by
        ' that wrapper name.
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        ' The relationship key is taken from the update item rather than generated here.
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        ' Grade is saved under the name SLOPE and later multiplies the horizontal distance, so
        ' 0.02 means a rise of 0.02 per unit of distance. Values are stored with Double.ToString
        ' and parsed back with CDbl, both in the current culture.
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents

    End Sub

    ''' <summary>
    ''' Same layout as the point-to-point builder, but the reference elevation comes from the named
    ''' attribute of a block reference.
    ''' </summary>
    Public Sub New(ByVal ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
              ByVal ReferenceAttributeName As String, _
              ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
              ByVal Grade As Double, _
              ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferenceBlock, ReferenceAttributeName)
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub

    ''' <summary>
    ''' The reference is a COGO point's ELEV part, and the update target is the named attribute of a
    ''' block reference.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
            ByVal UpdateBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
            ByVal UpdateAttributeName As String, _
              ByVal Grade As Double, _
              ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdateBlock, UpdateAttributeName)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub


    ''' <summary>
    ''' Both ends are block attributes, each chosen by its own attribute name.
    ''' </summary>
    Public Sub New(ByVal ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
               ByVal ReferenceAttributeName As String, _
               ByVal UpdateBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
               ByVal UpdateAttributeName As String, _
              ByVal Grade As Double, _
              ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferenceBlock, ReferenceAttributeName)
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdateBlock, UpdateAttributeName)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub

    ''' <summary>
    ''' Both ends are profiles taken at a station, and the two stations may differ.
    ''' UpdateBySlopeAndDelta still measures distance from the X and Y values each item reports.
    ''' </summary>
    Public Sub New(ByVal ReferenceProfile As Autodesk.AECC.Interop.Land.AeccProfile, _
             ByVal ReferenceStaton As Double, _
             ByVal UpdateProfile As Autodesk.AECC.Interop.Land.AeccProfile, _
             ByVal UpdateStation As Double, _
              ByVal Grade As Double, _
              ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferenceProfile, ReferenceStaton)
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdateProfile, UpdateStation)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub


    ''' <summary>
    ''' The reference is a COGO point's ELEV part, and the update target is a feature line at a
    ''' station.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal UpdateFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal UpdateStation As Double, ByVal Grade As Double, _
              ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferencePoint, "ELEV")
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdateFeatureLine, UpdateStation)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml


        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub

    ''' <summary>
    ''' The reference is a feature line at a station, and the update target is a COGO point's ELEV
    ''' part. The update item is created before the reference item here, but the XML children are
    ''' still appended in the usual order.
    ''' </summary>
    Public Sub New(ByVal ReferenceFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal ReferenceStation As Double, _
          ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
           ByVal Grade As Double, _
          ByVal Delta As Double)
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        'Create the update method
        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")


        'UPDATE_ITEM
        UpdateItem = New Update_ItemXYZ(UpdatePoint, "ELEV")
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")
        xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml

        'REFERENCE_ITEM
        ReferenceItem = New Reference_ItemXYZ(ReferenceFeatureLine, ReferenceStation)
        ReferenceHandle = ReferenceItem.ItemHandle
        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        xmlNodeReference.InnerXml = ReferenceItem.XMLNodeDefinition.InnerXml

        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Grade.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = SuspendOfEvents


    End Sub
    ''' <summary>
    ''' Reads arguments from a ResultBuffer, walking them with index i. The first argument must be
    ''' an entity, which is converted to its COM object, and the entity's type decides whether one
    ''' more argument is checked.
    ''' </summary>
    Public Sub New(ByVal RelationshipInfo As ResultBuffer)
        _IsRelationshipBrokenReason = ""
        Dim tv As TypedValue
        Dim ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint
        Dim ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        Dim ReferenceText As Autodesk.AutoCAD.Interop.Common.AcadText

        Dim ReferenceProfile As Autodesk.AECC.Interop.Land.AeccProfile

        Dim OddError As Boolean = False
        Dim strOddError As String
        Dim i As Integer = 0

        'First argument should be the object, Point, ReferenceBlock, ReferenceText or ReferenceProfile
        tv = RelationshipInfo.AsArray(i)
        ' 5006 is the code the error message below pairs with an entity argument. Any other code
        ' leaves i at 0 and records the error for argument 1.
        If tv.TypeCode = 5006 Then
            Dim oId As ObjectId = tv.Value
            ' The COM document resolves objects by the old integer id, so the managed ObjectId is
            ' first turned into its native pointer value.
            Dim lID As Long = oId.OldIdPtr.ToInt64
            Dim o As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lID)

            'Check if Reference Object is a point
            If TypeOf (o) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                ReferencePoint = o
                'get the key
                i += 1  'go to the next argument
                ' If the buffer has no further argument, indexing past the end of the returned
                ' array throws an IndexOutOfRangeException.
                tv = RelationshipInfo.AsArray(i)
                ' 5005 is the code the message pairs with a string. Any other code records the
                ' argument's number counted from 1; for example, a point followed by a number
                ' leaves i at 1, and the message names argument 2.
                If tv.TypeCode = 5005 Then

                Else
                    OddError = True
                    strOddError = "Argument " & (i + 1).ToString & " should be string indicating which part of the CogoPoint is used for elevation reference"
                End If
            End If
            'Check if Reference Object is a Block
            If TypeOf (o) Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
                ReferenceBlock = o
                'get the AttributeName
                i += 1  'go to the next argument
                tv = RelationshipInfo.AsArray(i)
                If tv.TypeCode = 5005 Then
                Else
                    OddError = True
                    strOddError = "Argument " & (i + 1).ToString & " should be string indicating which attribute of the Block is used for elevation reference"
                End If
            End If
            'Check if Reference Object is a Text
            If TypeOf (o) Is Autodesk.AutoCAD.Interop.Common.AcadText Then
                ' Text takes no extra argument, so i stays 0.
                ReferenceText = o
            End If
            'Check if Reference Object is a Profile
            If TypeOf (o) Is Autodesk.AECC.Interop.Land.AeccProfile Then
                ReferenceProfile = o
                'get the station
                i += 1  'go to the next argument
                tv = RelationshipInfo.AsArray(i)
                ' Three numeric codes and the 2D point code 5002 are all accepted, matching the
                ' message's "a station or a 2D point". Anything else records the error for
                ' argument i + 1.
                If tv.TypeCode = 5001 Or tv.TypeCode = 5003 Or tv.TypeCode = 5010 Then

                ElseIf tv.TypeCode = 5002 Then

                Else
                    OddError = True
                    strOddError = "Argument " & (i + 1).ToString & " should be either a station or a 2D point (x,y) for the reference profile"
                End If
            End If
        Else
            OddError = True
            strOddError = "Argument " & (i + 1).ToString & " should be an entity for relationship reference"
        End If

        Dim Slope As Double
        Dim Delta As Double

        ' After the branches, tv holds the argument at index i again. That is the entity itself
        ' when no extra argument was consumed, and otherwise the second argument.
        tv = RelationshipInfo.AsArray(i)

        'Create the update method
        Dim suspendOfEvents As Boolean = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Dim initXML As String = "<RELATIONSHIP></RELATIONSHIP>"
        'Load XmlDoc and create the nodes
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(initXML)

        Dim xmlNodeReference As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        Dim xmlNodeUpdate As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_ITEM")

        Dim xmlNode As Xml.XmlElement = xmlDoc.CreateElement("METHOD")

        'Attach the xmlNodeMethod and its value into xmlDefintion
        xmlDoc.FirstChild.AppendChild(xmlNode)
        UpdateMethod = "SLOPEANDDELTA"
        xmlNode.InnerText = "SLOPEANDDELTA"

        'Save Slope
        Dim xmlNodeSlope As Xml.XmlElement = xmlDoc.CreateElement("SLOPE")
        xmlNodeSlope.InnerText = Slope.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeSlope)

        '  Save Delta 
        Dim xmlNodeDelta As Xml.XmlElement = xmlDoc.CreateElement("DELTA")
        xmlNodeDelta.InnerText = Delta.ToString
        xmlDoc.FirstChild.AppendChild(xmlNodeDelta)

        'Store Reference and Update information
        xmlDoc.FirstChild.AppendChild(xmlNodeReference)
        xmlDoc.FirstChild.AppendChild(xmlNodeUpdate)

        'Set the xmlDefinition
        Me.xmlDefinition = xmlDoc.FirstChild
        Global_Relationship.SuspendEvent = suspendOfEvents

    End Sub

    ''' <summary>
    ''' Detaches this relationship in three steps, using the current handles and key. It removes the
    ''' key from the ceReference entry of the reference handle and from the ceUpdate entry of the
    ''' update handle, then removes the XML from ceRelationship.
    ''' </summary>
    Public Sub Delete()
        Dim strHandle As String = ReferenceHandle
        Dim strNodeGroup As String = "ceReference"
        DeleteFromAttachedRelationship(strNodeGroup, strHandle, RelationShipKey)

        strHandle = UpdateHandle
        strNodeGroup = "ceUpdate"
        DeleteFromAttachedRelationship(strNodeGroup, strHandle, RelationShipKey)
        'delete the relationship itself from the dictionary
        Remove_From_Dictionary("ceRelationship", RelationShipKey)

    End Sub

    ''' <summary>
    ''' Writes both attached lists first and the relationship XML last, with events suspended for
    ''' all three writes. The caller's flag is restored at the end. The XML is stored as a string
    ''' under ceRelationship with the current key.
    ''' </summary>
    Public Sub WriteRelationShip()
        Dim SuspendOfEvents As Boolean
        SuspendOfEvents = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)
        Global_Relationship.SuspendEvent = SuspendOfEvents
    End Sub
    ''' <summary>
    ''' Hands WriteListOfAttachedRelationships the handle and key both as loaded and as they are
    ''' now, under the ceReference group. For a newly built relationship the loaded values are
    ''' Nothing.
    ''' </summary>
    Private Sub WriteReferenceListOfAttachedRelationships()
        Dim strOldHandle As String = OldRefHandle
        Dim strNewHandle As String = ReferenceHandle
        Dim strNodeGroup As String = "ceReference"
        Dim strOldRelationshipKey As String = OldKey
        Dim strNewRelationshipKey As String = RelationShipKey
        WriteListOfAttachedRelationships(strNodeGroup, strOldHandle, strNewHandle, strOldRelationshipKey, strNewRelationshipKey)
    End Sub

    ''' <summary>
    ''' Same as the reference side, but for the update handle under the ceUpdate group.
    ''' </summary>
    Private Sub WriteUpdateListOfAttachedRelationships()
        Dim strOldHandle As String = OldUpdateHandle
        Dim strNewHandle As String = UpdateHandle
        Dim strNodeGroup As String = "ceUpdate"
        Dim strOldRelationshipKey As String = OldKey
        Dim strNewRelationshipKey As String = RelationShipKey
        WriteListOfAttachedRelationships(strNodeGroup, strOldHandle, strNewHandle, strOldRelationshipKey, strNewRelationshipKey)
    End Sub

    ''' <summary>
    ''' Public entry point for recomputing the update elevation. A missing SLOPE or DELTA node, or
    ''' text that CDbl cannot parse, throws here before any item is rebuilt.
    ''' </summary>
    Public Sub UpdateTarget()
        Dim boolUpdateReference As Boolean = False
        Dim Slope As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim Delta As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("DELTA")
        Dim dSlope As Double = CDbl(Slope.InnerText)
        Dim dDelta As Double = CDbl(Delta.InnerText)
        Me.UpdateBySlopeAndDelta(xmlDefinition)
    End Sub

    ''' <summary>
    ''' Rebuilds both items from the current XML instead of reusing the fields, so each update
    ''' starts from the stored definitions. It then sets the update item's Z and rewrites storage
    ''' only if the item reports a change.
    ''' </summary>
    Private Sub UpdateBySlopeAndDelta(ByVal XMLDefinition As Xml.XmlNode)
        Dim xmlNodeReference As Xml.XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM")
        ReferenceItem = New Reference_ItemXYZ(xmlNodeReference)
        Dim xmlNodeUpdate As Xml.XmlNode = XMLDefinition.SelectSingleNode("UPDATE_ITEM")
        UpdateItem = New Update_ItemXYZ(xmlNodeUpdate)
        Dim Slope As System.Xml.XmlNode = XMLDefinition.SelectSingleNode("SLOPE")
        Dim Delta As System.Xml.XmlNode = XMLDefinition.SelectSingleNode("DELTA")
        Dim dSlope As Double = CDbl(Slope.InnerText)
        Dim dDelta As Double = CDbl(Delta.InnerText)


        ' The distance is horizontal and ignores Z. Example: a reference at (0, 0, 100) and an
        ' update at (3, 4) with slope 0.02 and delta 0.5 give a distance of 5, a rise of 0.1 and a
        ' new elevation of 100.6; slope -0.02 gives 100.4.
        Dim dX2 As Double = ReferenceItem.X - UpdateItem.X
        dX2 *= dX2
        Dim dY2 As Double = ReferenceItem.y - UpdateItem.y
        dY2 *= dY2
        Dim dXY As Double = System.Math.Sqrt(dX2 + dY2)
        ' The distance is never negative, so the sign of the slope alone decides whether the
        ' target rises or falls before delta is added. A zero slope makes the target exactly the
        ' reference Z plus delta.
        Dim dBase As Double = dXY * dSlope
        Dim NewElev As Double = ReferenceItem.Z + dBase + dDelta

        'Call the set Z which will set the Z dirty flag 
        UpdateItem.Z = NewElev
        ' When called from UpdateTarget, the parameter is the xmlDefinition field itself.
        ' Refreshing the UPDATE_ITEM inner XML before WriteRelationShip is therefore what puts the
        ' new value into the stored OuterXml, and skipping unchanged values avoids a rewrite on
        ' every update.
        If UpdateItem.IsDirty Then
            xmlNodeUpdate.InnerXml = UpdateItem.XMLNodeDefinition.InnerXml
            WriteRelationShip()
        End If
    End Sub

    ''' <summary>
    ''' A missing item returns True at once, and also sets the flag and appends a reason on every
    ''' read. Otherwise each item's own IsBroken is checked only while the flag is still False, so
    ''' once the relationship is broken the items are not checked again.
    ''' </summary>
    Public ReadOnly Property IsBroken() As Boolean
        Get
            If ReferenceItem Is Nothing Then
                _IsRelationshipBrokenReason += " || Reference Item is NOTHING"
                _IsRelationshipBroken = True
                Return True
            ElseIf UpdateItem Is Nothing Then
                _IsRelationshipBrokenReason += " || Update Item is NOTHING"
                _IsRelationshipBroken = True
                Return True
            Else
                'Update _IsRelationshipBroken
                If Not _IsRelationshipBroken Then  'if the _IsRelationshipBroken is already true, this routine will not reset it to False
                    If ReferenceItem.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason += " || Reference Item is broken"
                    End If
                    If UpdateItem.IsBroken Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason += " || Update Item is broken"
                    End If
                End If


                Return _IsRelationshipBroken
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a one-line summary, with "NOTHING" for a missing item. IsBroken is read last and adds
    ''' the "BROKEN :: " prefix; because it can append to the reason text, calling ToString can also
    ''' extend that text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = "Relationship= Point to Point Slope and Delta | "
        If ReferenceItem Is Nothing Then
            s = s & "Reference is NOTHING"
        Else
            s = s & ReferenceItem.ToString
        End If
        s = s & " | "
        If UpdateItem Is Nothing Then
            s = s & "Update is NOTHING"
        Else
            s = s & UpdateItem.ToString
        End If
        If Me.IsBroken Then
            s = "BROKEN :: " & s
        End If
        Return s
    End Function


    ''' <summary>
    ''' Builds multi-line text indented by Indent spaces, with item detail indented four more.
    ''' IsBroken is read before the reason is printed, so any reason it appends during this call is
    ''' included.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim s As String = ""
        Dim strSpaces As String = Spaces(Indent)
        Dim IndentMore As Integer = Indent + 4
        s = s & strSpaces & "Elevation Relationship Information Follows:" & vbNewLine
        If Me.IsBroken Then
            s = s & strSpaces & "Relationship has error : " & _IsRelationshipBrokenReason & vbNewLine
        End If
        s = s & strSpaces & "Type of Elevation Relationship: Point to Point via Slope and Delta  " & vbNewLine

        Dim Slope As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim Delta As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("DELTA")
        ' Slope and delta are parsed again from the XML, so a missing node throws here just as in
        ' UpdateTarget.
        Dim dSlope As Double = CDbl(Slope.InnerText)
        Dim dDelta As Double = CDbl(Delta.InnerText)
        s = s & strSpaces & "Slope: " & dSlope.ToString & vbNewLine
        s = s & strSpaces & "Delta: " & dDelta.ToString & vbNewLine

        s = s & strSpaces & "Reference Item Info" & vbNewLine
        ' As in ToString, a missing item is reported as NOTHING.
        If ReferenceItem Is Nothing Then
            s = s & Spaces(IndentMore) & "Reference is NOTHING" & vbNewLine
        Else
            s = s & ReferenceItem.ToDescription(IndentMore) & vbNewLine
        End If
        s = s & strSpaces & "Updated Item Item Info" & vbNewLine
        If UpdateItem Is Nothing Then
            s = s & Spaces(IndentMore) & "Update is NOTHING"
        Else
            ' The update part ends without a trailing newline, unlike the reference part.
            s = s & UpdateItem.ToDescription(IndentMore)
        End If

        Return s
    End Function


    ''' <summary>
    ''' Returns tagged values for type, slope and delta, plus a nested buffer for each item that is
    ''' present; a missing item is left out rather than reported. Converting to Decimal throws an
    ''' OverflowException for values outside the Decimal range and for NaN or infinity.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim rb As New ResultBuffer
        AddStringToResult(rb, "type", "Point to Point via Slope and Delta")
        Dim Slope As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim Delta As System.Xml.XmlNode = xmlDefinition.SelectSingleNode("DELTA")
        Dim dSlope As Double = CDbl(Slope.InnerText)
        Dim dDelta As Double = CDbl(Delta.InnerText)
        AddDecimalToResult(rb, "slope", CType(dSlope, Decimal))
        AddDecimalToResult(rb, "delta", CType(dDelta, Decimal))

        If ReferenceItem IsNot Nothing Then AddResultBufferToResult(rb, "reference information", ReferenceItem.ToList)
        If UpdateItem IsNot Nothing Then AddResultBufferToResult(rb, "update information", UpdateItem.ToList)


        Return rb
    End Function

End Class
