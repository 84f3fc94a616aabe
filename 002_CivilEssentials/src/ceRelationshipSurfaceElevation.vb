Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml
''' <summary>
''' Links one updated item's elevation to a terrain surface sampled at that item's X and Y. The
''' definition is a RELATIONSHIP root holding METHOD, REFERENCE_SURFACE and UPDATE_ITEM, and it is
''' stored in the ceRelationship dictionary under the relationship key.
''' </summary>
Friend Class ceRelationshipSurfaceElevation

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

    Dim ReferenceItem As Reference_ItemXYZ
    Dim UpdateItem As Update_ItemXYZ
    Dim ReferenceSurface As Reference_Surface

    Dim SaveNeeded As Boolean

   
    Public ReadOnly Property ReferenceItems As String()
        Get
            Dim ReferenceItemList(0) As String
            ReferenceItemList(0) = ReferenceSurface.ItemHandle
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
    Public ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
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
        ' FirstChild must be the RELATIONSHIP root. An XML declaration or comment placed before it
        ' would be picked instead, and the node lookups below would find nothing.
        xmlDefinition = xmlDoc.FirstChild

        Dim XMLMethodNode As XmlNode
        Dim XMLUpdateNode As XmlNode
        Dim XMLReferenceSurface As XmlNode

        ' A missing METHOD node makes this throw outside any Try, so the constructor fails instead
        ' of marking the link broken. The method text is kept but never checked in this class.
        XMLMethodNode = xmlDefinition.SelectSingleNode("METHOD")
        UpdateMethod = XMLMethodNode.InnerText
        XMLUpdateNode = xmlDefinition.SelectSingleNode("UPDATE_ITEM")
        If XMLUpdateNode IsNot Nothing Then
            Try
                UpdateItem = New Update_ItemXYZ(XMLUpdateNode)
                UpdateHandle = UpdateItem.ItemHandle
                OldUpdateHandle = UpdateItem.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Surface Elevation - Update ItemXYZ is  in error"
            End Try
        End If
       
        XMLReferencesurface = xmlDefinition.SelectSingleNode("REFERENCE_SURFACE")
        If XMLReferenceSurface IsNot Nothing Then
            Try
                ' The surface is sampled at the update item's X and Y. If the update item failed
                ' to load just above, UpdateItem is Nothing and this line throws, so the link is
                ' marked broken on the reference side too.
                ReferenceSurface = New Reference_Surface(XMLReferencesurface, UpdateItem.X, UpdateItem.y)
                ReferenceHandle = ReferenceSurface.ItemHandle
                OldRefHandle = ReferenceSurface.ItemHandle
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Surface Elevation - Reference ItemXYZ is  in error"
            End Try
        End If

    End Sub

    'This constructor is when we are making a new relationship from Object references
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, ByVal PointAttribute As String)
     
        ' The suspend flag is restored to its earlier value, not to False, so a suspension already
        ' set by a caller is left in place.
        Dim SuspendInProgress As Boolean
        SuspendInProgress = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Try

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
        UpdateItem = New Update_ItemXYZ(UpdatePoint, PointAttribute)
        UpdateHandle = UpdateItem.ItemHandle
        ' The relationship key is taken from the update item, so it is bound to the updated object
        ' rather than to the surface.
        RelationShipKey = UpdateItem.UpdateKey

        'create the XML node for the update
        XmlUpdateNode = xmlDoc.CreateElement("UPDATE_ITEM")
        ' Copying the markup as an InnerXml string builds new nodes owned by xmlDoc. AppendChild
        ' only accepts nodes from the same document.
        Temp1 = UpdateItem.XMLNodeDefinition.InnerXml
        XmlUpdateNode.InnerXml = Temp1

        'Create the reference listand the handle to the reference list
        ReferenceSurface = New Reference_Surface(SurfaceForReference, UpdateItem.X, UpdateItem.y)
        ReferenceHandle = ReferenceSurface.ItemHandle

        'Create the XML Node in the XML Definition for this
        XmlReferenceNode = xmlDoc.CreateElement("REFERENCE_SURFACE")
        Temp1 = ReferenceSurface.XMLNodeDefinition.InnerXml
        XmlReferenceNode.InnerXml = Temp1


        'now add all of this to the XMLDocument Definition
        xmlDoc.FirstChild.AppendChild(XmlMethodNode)
        UpdateMethod = "SURFACEELEVATION"
        XmlMethodNode.InnerText = "SURFACEELEVATION"

        xmlDoc.FirstChild.AppendChild(XmlReferenceNode)
        xmlDoc.FirstChild.AppendChild(XmlUpdateNode)
        xmlDefinition = xmlDoc.FirstChild

        Finally
            Global_Relationship.SuspendEvent = SuspendInProgress
        End Try


    End Sub

      'This constructor is when we are making a new relationship from Object references
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, ByVal UpdateFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal UpdateStation As Double)
     
        Dim SuspendInProgress As Boolean
        SuspendInProgress = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        Try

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
        UpdateItem = New Update_ItemXYZ(UpdateFeatureLine, UpdateStation)
        UpdateHandle = UpdateItem.ItemHandle
        RelationShipKey = UpdateItem.UpdateKey

        'create the XML node for the update
        XmlUpdateNode = xmlDoc.CreateElement("UPDATE_ITEM")
        Temp1 = UpdateItem.XMLNodeDefinition.InnerXml
        XmlUpdateNode.InnerXml = Temp1

        'Create the reference listand the handle to the reference list
        ReferenceSurface = New Reference_Surface(SurfaceForReference, UpdateItem.X, UpdateItem.y)
        ReferenceHandle = ReferenceSurface.ItemHandle

        'Create the XML Node in the XML Definition for this
        XmlReferenceNode = xmlDoc.CreateElement("REFERENCE_SURFACE")
        Temp1 = ReferenceSurface.XMLNodeDefinition.InnerXml
        XmlReferenceNode.InnerXml = Temp1


        'now add all of this to the XMLDocument Definition
        xmlDoc.FirstChild.AppendChild(XmlMethodNode)
        UpdateMethod = "SURFACEELEVATION"
        XmlMethodNode.InnerText = "SURFACEELEVATION"

        xmlDoc.FirstChild.AppendChild(XmlReferenceNode)
        xmlDoc.FirstChild.AppendChild(XmlUpdateNode)
        xmlDefinition = xmlDoc.FirstChild

        Finally
            Global_Relationship.SuspendEvent = SuspendInProgress
        End Try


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

        ' Attached lists are moved from the old handles and key to the current ones before the
        ' definition is stored under the current key.
        WriteReferenceListOfAttachedRelationships()
        WriteUpdateListOfAttachedRelationships()

        Util.Write_To_Dictionary("ceRelationship", RelationShipKey, "string", xmlDefinition.OuterXml)

        Global_Relationship.SuspendEvent = previous
    End Sub

    ' -------------------- Write List of Attached Relationships ---------------------
    Private Sub WriteReferenceListOfAttachedRelationships()

        ' Objects built from references never set OldRefHandle, OldUpdateHandle or OldKey. On
        ' their first write the helper gets Nothing for the old values.
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldRefHandle, _
                                                                          ReferenceHandle, OldKey, RelationShipKey)

    End Sub
    Private Sub WriteUpdateListOfAttachedRelationships()

        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateHandle, _
                                                                          UpdateHandle, OldKey, RelationShipKey)

    End Sub

    'Call this method to make the update
    Public Sub UpdateTarget()
        ' A link marked broken at load time is never evaluated.
        If _IsRelationshipBroken Then
            Return
        End If
        UpdateBySurfaceElevation(xmlDefinition)

    End Sub

    Private Sub UpdateBySurfaceElevation(ByVal XMLDefinition As XmlNode)

        Dim XmlUpdateNode As XmlNode
        Dim XmlReferenceNode As XmlNode
        Dim TempReferenceSurface As Reference_Surface
        Dim SurfaceElevation As Double
        Dim tempdouble As Double

        'convenenice variables.
        'pull the information to use in the methods from the XML data.

        XmlUpdateNode = XMLDefinition.SelectSingleNode("UPDATE_ITEM")
        ' The update item is rebuilt from the stored XML on each update, which replaces the field
        ' loaded by the constructor.
        UpdateItem = New Update_ItemXYZ(XmlUpdateNode)


        XmlReferenceNode = XMLDefinition.SelectSingleNode("REFERENCE_SURFACE")
        TempReferenceSurface = New Reference_Surface(XmlReferenceNode, UpdateItem.X, UpdateItem.y)

        SurfaceElevation = TempReferenceSurface.Elevation

        tempdouble = SurfaceElevation

        ' Elevations of -9000 or below are not written, so the point keeps its current Z.
        If tempdouble > -9000 Then
            UpdateItem.Z = tempdouble
        End If

    End Sub

  
    Public Overrides Function toString() As String
        Dim temp As String
        temp = "Relationship = Surface Elevation to Point | "
        ' This check lets a broken link still be described. The item
        ' properties do not check, and they throw when either part failed to load.
        If ReferenceSurface Is Nothing Then
            temp = temp & "Reference Surface is in ERROR"
        Else
            temp = temp & ReferenceSurface.toString
        End If

        temp = temp & " | "
        If UpdateItem Is Nothing Then
            temp = temp & "Update Point is in ERROR"
        Else
            temp = temp & UpdateItem.toString
        End If

        Return temp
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

        strDesc = strDesc & d1 & "Type of Elevation Relationship: Surface Elevation to Point" & vbNewLine
        strDesc = strDesc & d1 & "Reference Item Info" & vbNewLine
        If ReferenceSurface IsNot Nothing Then strDesc = strDesc & ReferenceSurface.ToDescription(i2) & vbNewLine
        strDesc = strDesc & d1 & "Updated Item Item Info" & vbNewLine
        If UpdateItem IsNot Nothing Then strDesc = strDesc & UpdateItem.ToDescription(i2)

        Return strDesc
    End Function

    Public Function ToList() As ResultBuffer
        Dim MyResult As ResultBuffer = New ResultBuffer

        ceResultBuffer.AddStringToResult(MyResult, "type", "Surface Elevation to Point")
        If ReferenceSurface IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(MyResult, "reference information", ReferenceSurface.ToList)
        If UpdateItem IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(MyResult, "update information", UpdateItem.ToList)

        Return MyResult
    End Function

End Class
