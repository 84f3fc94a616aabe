Imports System.IO
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Friend Class ceRelationshipSlopeLabel

    ''' <summary>
    ''' Once set True, the flag stays True until TryToRecreateSlopeLabel clears it; the IsBroken
    ''' getter can also set it. The reason string starts empty so each failure can append its own
    ''' "||"-separated message.
    ''' </summary>
    Public _isRelationshipBroken As Boolean
    Public _isRelationshipBrokenReason As String = ""

    'global definitions (module level)
    Dim xmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' Root element of xmlDoc; the XML constructor reads every setting from its children and
    ''' CreateXMLDefinition points it at a freshly built root.
    ''' </summary>
    Dim XMLDefinition As Xml.XmlNode

    ''' <summary>
    ''' Set to "SLOPELABEL" by the entity constructors; when loading, it takes whatever the METHOD
    ''' element holds.
    ''' </summary>
    Dim RelationshipMethod As String

    ''' <summary>
    ''' RelationshipKey is the dictionary key the XML is stored under. CreateText replaces it with
    ''' the text's update key, and CreateBlock replaces it with the block handle plus "-%slope".
    ''' OldRelationshipKey keeps the key that was loaded, or Nothing for a new label, so
    ''' SaveRelationship can pass both keys to the attached-relationship lists.
    ''' </summary>
    Dim OldRelationshipKey As String
    Dim RelationshipKey As String   'upper and lower

    ''' <summary>
    ''' Handles as they were when loaded from XML; the entity constructors set them to Nothing.
    ''' SaveRelationship passes them beside the current handles.
    ''' </summary>
    Dim OldReferenceHandle1 As String
    Dim OldReferenceHandle2 As String
    Dim OldReferenceLineHandle As String

    ''' <summary>
    ''' Current handles of the two reference items and of the optional curve used for distance; an
    ''' empty ReferenceLineHandle means straight-line distance.
    ''' </summary>
    Dim ReferenceHandle1 As String
    Dim ReferenceHandle2 As String
    Dim ReferenceLineHandle As String

    ''' <summary>
    ''' Text, leader and block that the label writes to; each handle string is kept even when its
    ''' COM object could not be resolved, so saving and deleting still know it.
    ''' </summary>
    Dim UpdateText As Update_Text
    Dim OldUpdateTextHandle As String
    Dim UpdateTextHandle As String
    Dim OldUpdateLeaderHandle As String
    Dim UpdateLeaderHandle As String
    Dim OldUpdateBlockHandle As String
    Dim UpdateBlockHandle As String

    Dim UpdateLeader As AutoCAD.Interop.Common.AcadLeader
    Dim UpdateBlockCOM As AutoCAD.Interop.Common.AcadBlockReference

    'CREATED ITEMS
    Dim ReferenceItem1 As Reference_ItemXYZ
    ''' <summary>
    ''' The two ends of the slope; each supplies X, y, Z and an item handle, and each is built
    ''' either from its XML node or from a Civil point or block attribute.
    ''' </summary>
    Dim ReferenceItem2 As Reference_ItemXYZ

    ''' <summary>
    ''' Option flags stored as "T" or "F" strings. A flag whose element is missing from the XML
    ''' stays Nothing, and every test compares with "T", so a missing flag acts as off.
    ''' </summary>
    Dim _optBlock As String
    Dim _optText As String
    Dim _optArrow As String
    Dim _optSlope As String
    Dim _optDistance As String
    Dim _optPercent As String
    Dim _optAtSymbol As String
    Dim _optDelta As String

    ''' <summary>
    ''' Height given to the text when CreateText makes it; changing it later does not resize
    ''' existing text.
    ''' </summary>
    Dim _TextSize As Double
    ''' <summary>
    ''' Where the block's %GR attribute sat when the code last placed it. Comparing it with the
    ''' attribute's current position, within 0.00001, tells whether the user has moved the label by
    ''' hand.
    ''' </summary>
    Dim _PlacedSlopeLabel_x As Double
    Dim _PlacedSlopeLabel_y As Double

    ''' <summary>
    ''' Longest leader drawn between the two points, and the arrowhead size applied when the leader
    ''' is created.
    ''' </summary>
    Dim _LeaderLength As Double
    Dim _LeaderArrowSize As Double


    ''' <summary>
    ''' Returns the handles of the entities the label reads from: two entries, or three when a
    ''' reference curve is set. For example, points with handles "1A" and "1B" plus curve "2C" give
    ''' {"1A", "1B", "2C"}.
    ''' </summary>
    Public ReadOnly Property ReferenceItems() As String()
        Get
            ReDim ReferenceItems(1)
            ReferenceItems(0) = ReferenceItem1.ItemHandle
            ReferenceItems(1) = ReferenceItem2.ItemHandle
            If ReferenceLineHandle <> "" Then
                ReDim Preserve ReferenceItems(2)
                ReferenceItems(2) = ReferenceLineHandle
            End If
            Return ReferenceItems
        End Get
    End Property
    ''' <summary>
    ''' Collects handles of the entities the label writes to, appended in the order block, text,
    ''' leader, each only when its option flag is "T".
    ''' </summary>
    Public ReadOnly Property UpdateItems() As String()
        Get
            Dim n As Integer = 1
            If _optBlock = "T" Then
                ReDim Preserve UpdateItems(n)
                UpdateItems(n) = UpdateBlockCOM.Handle
                n = n + 1
            End If
            If _optText = "T" Then
                ReDim Preserve UpdateItems(n)
                UpdateItems(n) = UpdateText.ItemHandle
                n = n + 1
            End If
            If _optArrow = "T" Then
                ReDim Preserve UpdateItems(n)
                UpdateItems(n) = UpdateLeader.Handle
                n = n + 1
            End If

            Return UpdateItems
        End Get
    End Property

    '------------------------------------------------------------------------------
    Function Key() As String   'returns relationship key

        ' The key may differ from the one passed to the XML constructor once CreateText or
        ' CreateBlock has run.
        Key = RelationshipKey

    End Function  'key

    '------------------------------------------------------------------------------
    Sub New(ByVal MyXMLDoc As Xml.XmlDocument, ByVal strRelationshipKey As String)

        ' Rebuilds a saved label from its XML. Both key fields start equal, so a save with no
        ' recreated entities leaves the key unchanged. Missing optional elements leave their
        ' fields at their defaults.
        RelationshipKey = strRelationshipKey
        OldRelationshipKey = strRelationshipKey

        xmlDoc = MyXMLDoc
        ' CreateXMLDefinition writes a document whose first child is the RELATIONSHIP root, so
        ' FirstChild is taken as the root.
        XMLDefinition = xmlDoc.FirstChild

        Dim XMLNode As Xml.XmlNode
        '-------------------------------------------------------------------------------------------------------------------
        XMLNode = XMLDefinition.SelectSingleNode("METHOD")    'defines what type of relationship this is
        ' METHOD must be present: SelectSingleNode returns Nothing when it is absent, and reading
        ' InnerText then throws out of the constructor.
        RelationshipMethod = XMLNode.InnerText


        ' A parse failure marks the relationship broken but lets loading go on. ReferenceItem1 and
        ' its handles then stay Nothing, which the IsBroken getter never reaches because the flag
        ' is already set.
        XMLNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM1")    'critical to create 'subs and grade elements
        If XMLNode IsNot Nothing Then
            Try
                ReferenceItem1 = New Reference_ItemXYZ(XMLNode)  'create the reference item
            Catch ex As Exception
                _isRelationshipBroken = True
                _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Reference Item1 is invalid"
            End Try

            If ReferenceItem1 IsNot Nothing Then
                ReferenceHandle1 = ReferenceItem1.ItemHandle
                OldReferenceHandle1 = ReferenceItem1.ItemHandle
            End If
        End If  'referenceitem1

        ' Same handling as the first reference item, with its own reason text.
        XMLNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM2")    'critical to create 'subs and grade elements
        If XMLNode IsNot Nothing Then
            Try
                ReferenceItem2 = New Reference_ItemXYZ(XMLNode)  'create the reference item
            Catch ex As Exception
                _isRelationshipBroken = True
                _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Reference Item2 is invalid"
            End Try

            If ReferenceItem2 IsNot Nothing Then
                ReferenceHandle2 = ReferenceItem2.ItemHandle
                OldReferenceHandle2 = ReferenceItem2.ItemHandle
            End If
        End If  'referenceitem2


        ' When the element is absent, both handles become the empty string, which
        ' UpdateRelationship, SaveRelationship and Delete read as "no curve".
        XMLNode = XMLDefinition.SelectSingleNode("REFERENCE_LINE")    'this is not required - ie this can be a 3d distance between points
        If XMLNode IsNot Nothing Then 'this is optional
            ReferenceLineHandle = XMLNode.InnerText
            OldReferenceLineHandle = XMLNode.InnerText
        Else
            ReferenceLineHandle = ""
            OldReferenceLineHandle = ""
        End If

        'Get the app document and database
        Dim objAcadDoc As AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        ' Cleared before parsing so a failed Update_Text construction leaves a known Nothing and
        ' empty handles.
        UpdateText = Nothing 'Prepare for an exception
        UpdateTextHandle = ""
        OldUpdateTextHandle = ""
        Dim objEnt As AutoCAD.Interop.Common.AcadEntity
        XMLNode = XMLDefinition.SelectSingleNode("UPDATE_TEXT")  'critical to create update text
        If XMLNode IsNot Nothing Then
            Try
                UpdateText = New Update_Text(XMLNode)  'create the reference item
            Catch ex As Exception
                _isRelationshipBroken = True
                _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  UpdateTextXML is invalid"
            End Try

            If UpdateText IsNot Nothing Then
                UpdateTextHandle = UpdateText.ItemHandle
                OldUpdateTextHandle = UpdateText.ItemHandle
            End If
        End If  'updatetext

        UpdateLeader = Nothing
        UpdateLeaderHandle = ""
        OldUpdateLeaderHandle = ""
        Dim XMLEntity As Xml.XmlNode
        ' The leader handle is resolved through the COM document. A lookup failure or a non-leader
        ' object marks the relationship broken but keeps the handle string.
        XMLNode = XMLDefinition.SelectSingleNode("UPDATE_LEADER")
        If XMLNode IsNot Nothing Then 'important otherwise it crashes
            XMLEntity = XMLNode.SelectSingleNode("HANDLE")
            If XMLEntity IsNot Nothing Then
                UpdateLeaderHandle = XMLEntity.InnerText
                OldUpdateLeaderHandle = XMLEntity.InnerText

                Try
                    objEnt = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateLeaderHandle)
                Catch ex As Exception
                    objEnt = Nothing
                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Update Leader Handle can't find entity"
                End Try

                If objEnt IsNot Nothing Then
                    ' Only an object whose ObjectName is "AcDbLeader" is accepted; any other
                    ' entity type leaves UpdateLeader as Nothing.
                    If objEnt.ObjectName = "AcDbLeader" Then
                        UpdateLeader = CType(objEnt, AutoCAD.Interop.Common.AcadLeader)
                    Else
                        _isRelationshipBroken = True
                        _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Update Leader Entity isn't a AcDBLeader"
                    End If
                End If
            End If  'lwpolyline
        End If  'updateleader

        UpdateBlockHandle = ""
        OldUpdateBlockHandle = ""
        UpdateBlockCOM = Nothing
        ' Same resolution for the grade block; the entity must report "AcDbBlockReference" or the
        ' relationship is marked broken.
        XMLNode = XMLDefinition.SelectSingleNode("UPDATE_BLOCK")
        If XMLNode IsNot Nothing Then   'important otherwise it crashes
            XMLEntity = XMLNode.SelectSingleNode("HANDLE")
            If XMLEntity IsNot Nothing Then
                UpdateBlockHandle = XMLEntity.InnerText
                OldUpdateBlockHandle = XMLEntity.InnerText

                Try
                    objEnt = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateBlockHandle)
                Catch ex As Exception
                    objEnt = Nothing
                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Update Block Handle can't find entity"
                End Try

                If Not objEnt Is Nothing Then
                    If objEnt.ObjectName = "AcDbBlockReference" Then
                        UpdateBlockCOM = CType(objEnt, AutoCAD.Interop.Common.AcadBlockReference)
                    Else
                        _isRelationshipBroken = True
                        _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Update Block Handle isn't AcDbBlockReference"
                    End If
                End If
            End If  'block
        End If  'updateblock

        ' Flags are copied as raw text; CreateXMLDefinition writes back exactly these strings.
        XMLNode = XMLDefinition.SelectSingleNode("OPTION_BLOCK")
        If XMLNode IsNot Nothing Then
            _optBlock = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_ARROW")
        If XMLNode IsNot Nothing Then
            _optArrow = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_TEXT")
        If XMLNode IsNot Nothing Then
            _optText = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_DISTANCE")
        If XMLNode IsNot Nothing Then
            _optDistance = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_GRADE")
        If XMLNode IsNot Nothing Then
            _optPercent = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_ATSYMBOL")
        If XMLNode IsNot Nothing Then
            _optAtSymbol = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_SLOPE")
        If XMLNode IsNot Nothing Then
            _optSlope = XMLNode.InnerText
        End If

        XMLNode = XMLDefinition.SelectSingleNode("OPTION_DELTA")
        If XMLNode IsNot Nothing Then
            _optDelta = XMLNode.InnerText
        End If

        ' CDbl converts the stored text; text that is not numeric throws InvalidCastException out
        ' of the constructor.
        XMLNode = XMLDefinition.SelectSingleNode("LEADER_LENGTH")
        If XMLNode IsNot Nothing Then
            _LeaderLength = CDbl(XMLNode.InnerText)
        End If

        XMLNode = XMLDefinition.SelectSingleNode("LEADER_ARROWSIZE")
        If XMLNode IsNot Nothing Then
            _LeaderArrowSize = CDbl(XMLNode.InnerText)
        End If

        XMLNode = XMLDefinition.SelectSingleNode("TEXTSIZE")
        If XMLNode IsNot Nothing Then
            _TextSize = CDbl(XMLNode.InnerText)
        End If

        ' Restores the last placed %GR position so move detection survives a save and reload.
        XMLNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_X")
        If XMLNode IsNot Nothing Then
            _PlacedSlopeLabel_x = CDbl(XMLNode.InnerText)
        End If

        XMLNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_Y")
        If XMLNode IsNot Nothing Then
            _PlacedSlopeLabel_y = CDbl(XMLNode.InnerText)
        End If

    End Sub   'new

    '------------------------------------------------------------------------------
    Sub New(ByVal ReferencePoint1 As AECC.Interop.Land.AeccPoint, ByVal ReferencePoint2 As AECC.Interop.Land.AeccPoint, _
ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
        ByVal optArrow As Boolean, ByVal optSlope As Boolean, ByVal optDelta As Boolean, _
        ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double,
        ByVal ReferenceLine As AutoCAD.Interop.Common.AcadEntity)

        ' Builds a new label between two Civil points with caller-chosen text content and leader.
        ' The block is turned off and the text on. The options and sizes are set before
        ' CreateTextandLeader runs because it reads them, and the Old* values are Nothing because
        ' nothing has been stored yet.
        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
        If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
        If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
        If optSlope = True Then _optSlope = "T" Else _optSlope = "F"
        If optDelta = True Then _optDelta = "T" Else _optDelta = "F"
        If optArrow = True Then _optArrow = "T" Else _optArrow = "F"
        _optBlock = "F"
        _optText = "T"
        _LeaderLength = LeaderLength
        _LeaderArrowSize = LeaderArrowSize
        _TextSize = TextSize

        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        ' Z is forced to 0 so the placed entities sit on the drawing plane; elevations come later
        ' from the reference items.
        Dim thePoint1 As Point3d = New Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
        Dim thePoint2 As Point3d = New Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)

        ' This runs before the reference items exist, so it uses only the two plane points; it
        ' also sets RelationshipKey through CreateText.
        CreateTextandLeader(thePoint1, thePoint2)

        Me.RelationshipMethod = "SLOPELABEL"
        ' Both points are wrapped with the "ELEV" argument; the handles are copied for
        ' SaveRelationship and Delete.
        Me.ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
        Me.ReferenceHandle1 = Me.ReferenceItem1.ItemHandle
        Me.ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
        Me.ReferenceHandle2 = Me.ReferenceItem2.ItemHandle

        ' A Nothing curve gives the empty handle, which selects straight-line distance.
        If Not IsNothing(ReferenceLine) Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If

        ' Restores the caller's suspend state rather than forcing False, so nested suspensions
        ' stay intact.
        Global_Relationship.SuspendEvent = OldSuspend

    End Sub   'new

    '------------------------------------------------------------------------------

    Sub New(ByVal ReferencePoint1 As AECC.Interop.Land.AeccPoint, ByVal ReferencePoint2 As AECC.Interop.Land.AeccPoint, _
ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
        ByVal optDelta As Boolean, ByVal argTextSize As Double, ByVal ReferenceLine As AutoCAD.Interop.Common.AcadEntity)

        ' Block-only variant for Civil points: slope is always shown, the text and leader are off,
        ' and the leader sizes are zero, so CreateTextandLeader creates only the "lab_gr_u" block.
        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
        If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
        If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
        If optDelta = True Then _optDelta = "T" Else _optDelta = "F"
        _optSlope = "T"
        _optArrow = "F"
        _optText = "F"
        _optBlock = "T"
        _LeaderLength = 0
        _LeaderArrowSize = 0
        ' The text size is kept and saved but not used for the block, which is scaled in
        ' CreateBlock instead.
        _TextSize = argTextSize

        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        Dim thePoint1 As Point3d = New Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
        Dim thePoint2 As Point3d = New Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)

        ' Sets the placed position to the block's %GR attribute and RelationshipKey to the block
        ' handle plus "-%slope".
        CreateTextandLeader(thePoint1, thePoint2)

        Me.RelationshipMethod = "SLOPELABEL"
        Me.ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
        Me.ReferenceHandle1 = Me.ReferenceItem1.ItemHandle
        Me.ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
        Me.ReferenceHandle2 = Me.ReferenceItem2.ItemHandle

        If Not IsNothing(ReferenceLine) Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If

        Global_Relationship.SuspendEvent = OldSuspend

    End Sub   'new

    '------------------------------------------------------------------------------
    Sub New(ByVal ReferenceBlock1 As AutoCAD.Interop.Common.AcadBlockReference, ByVal Reference1AttributeName As String, _
    ByVal ReferenceBlock2 As AutoCAD.Interop.Common.AcadBlockReference, ByVal Reference2AttributeName As String, _
            ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
            ByVal optArrow As Boolean, ByVal optSlope As Boolean, ByVal optDelta As Boolean, _
            ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double, _
           ByVal ReferenceLine As AutoCAD.Interop.Common.AcadEntity)

        ' Same as the Civil-point text and leader constructor, but each end is a block reference
        ' whose named attribute supplies the elevation.
        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
        If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
        If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
        If optSlope = True Then _optSlope = "T" Else _optSlope = "F"
        If optDelta = True Then _optDelta = "T" Else _optDelta = "F"
        If optArrow = True Then _optArrow = "T" Else _optArrow = "F"
        _optBlock = "F"
        _optText = "T"
        _LeaderLength = LeaderLength
        _LeaderArrowSize = LeaderArrowSize
        _TextSize = TextSize
        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        ' Plane positions come from each block's insertion point, with Z again forced to 0.
        Dim thePoint1 As Point3d = New Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
        Dim thePoint2 As Point3d = New Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)

        CreateTextandLeader(thePoint1, thePoint2)

        Me.RelationshipMethod = "SLOPELABEL"
        ' The attribute name tells Reference_ItemXYZ which attribute of the block to read.
        Me.ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
        Me.ReferenceHandle1 = Me.ReferenceItem1.ItemHandle
        Me.ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
        Me.ReferenceHandle2 = Me.ReferenceItem2.ItemHandle

        If Not IsNothing(ReferenceLine) Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If


        Global_Relationship.SuspendEvent = OldSuspend

    End Sub   'new

    '------------------------------------------------------------------------------
    Sub New(ByVal ReferenceBlock1 As AutoCAD.Interop.Common.AcadBlockReference, ByVal Reference1AttributeName As String, _
ByVal ReferenceBlock2 As AutoCAD.Interop.Common.AcadBlockReference, ByVal Reference2AttributeName As String, _
        ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, ByVal optDelta As Boolean, _
        ByVal TextSize As Double, _
       ByVal ReferenceLine As AutoCAD.Interop.Common.AcadEntity)

        ' Block-only variant for block-reference ends; the flags and zero leader sizes match the
        ' Civil-point block-only constructor.
        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True
        If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
        If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
        If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
        If optDelta = True Then _optDelta = "T" Else _optDelta = "F"
        _optSlope = "T"
        _optBlock = "T"
        _optArrow = "F"
        _optText = "F"
        _LeaderLength = 0
        _LeaderArrowSize = 0
        _TextSize = TextSize
        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        ' Plane positions come from the insertion points of the two blocks.
        Dim thePoint1 As Point3d = New Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
        Dim thePoint2 As Point3d = New Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)

        CreateTextandLeader(thePoint1, thePoint2)

        Me.RelationshipMethod = "SLOPELABEL"
        Me.ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
        Me.ReferenceHandle1 = Me.ReferenceItem1.ItemHandle
        Me.ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
        Me.ReferenceHandle2 = Me.ReferenceItem2.ItemHandle

        If Not IsNothing(ReferenceLine) Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If


        Global_Relationship.SuspendEvent = OldSuspend

    End Sub   'new

    '------------------------------------------------------------------------------

    Private Sub CreateXMLDefinition()

        ' Rebuilds xmlDoc from scratch on every save, so the stored XML always mirrors the current
        ' fields. Element order does not matter to the XML constructor, which looks each element
        ' up by name.
        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        Dim strXMLDef As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(strXMLDef)

        '---first time create xml elements for save
        Dim XMLMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        XMLMethod.InnerText = "SLOPELABEL"

        'reference items
        Dim XMLRefItem1 As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM1")
        ' Copies the inner XML of each reference item's own definition; both reference items must
        ' be non-Nothing here.
        XMLRefItem1.InnerXml = ReferenceItem1.XMLNodeDefinition.InnerXml
        Dim XMLRefItem2 As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM2")
        XMLRefItem2.InnerXml = ReferenceItem2.XMLNodeDefinition.InnerXml
        ' REFERENCE_LINE is written even when empty, and the loader then reads back an empty
        ' handle.
        Dim XMLRefLine As Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_LINE")
        XMLRefLine.InnerText = ReferenceLineHandle

        'Append the node to the FirstChild of xmlDoc
        xmlDoc.FirstChild.AppendChild(XMLMethod)
        xmlDoc.FirstChild.AppendChild(XMLRefItem1)
        xmlDoc.FirstChild.AppendChild(XMLRefItem2)
        xmlDoc.FirstChild.AppendChild(XMLRefLine)

        'updated items
        Dim XMLUpdateText As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_TEXT")
        ' The UPDATE_* elements are appended only when their flag is "T" and their object exists,
        ' so a label that failed to create an entity saves without that element.
        If _optText = "T" Then
            If UpdateText IsNot Nothing Then  'it should never be null
                XMLUpdateText.InnerXml = UpdateText.XMLNodeDefinition.InnerXml
                xmlDoc.FirstChild.AppendChild(XMLUpdateText)
            End If
        End If

        Dim XMLUpdateLeader As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_LEADER")
        If _optArrow = "T" Then
            If UpdateLeader IsNot Nothing Then
                Dim XMLHANDLE As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
                ' The handle is a hex string with no markup, so assigning it as InnerXml stores it
                ' as plain text.
                XMLHANDLE.InnerXml = UpdateLeader.Handle
                XMLUpdateLeader.AppendChild(XMLHANDLE)
                xmlDoc.FirstChild.AppendChild(XMLUpdateLeader)
            End If
        End If

        Dim XMLUpdateBlock As Xml.XmlElement = xmlDoc.CreateElement("UPDATE_BLOCK")
        If _optBlock = "T" Then
            If UpdateBlockCOM IsNot Nothing Then
                Dim XMLHANDLE As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
                ' Saves the current block handle, which CreateBlock keeps when it swaps the block
                ' definition.
                XMLHANDLE.InnerXml = UpdateBlockCOM.Handle
                XMLUpdateBlock.AppendChild(XMLHANDLE)
                xmlDoc.FirstChild.AppendChild(XMLUpdateBlock)
            End If
        End If

        'options
        Dim XMLOptBlock As Xml.XmlElement = xmlDoc.CreateElement("OPTION_BLOCK")
        Dim XMLOptArrow As Xml.XmlElement = xmlDoc.CreateElement("OPTION_ARROW")
        Dim XMLOptText As Xml.XmlElement = xmlDoc.CreateElement("OPTION_TEXT")
        Dim XMLOptDistance As Xml.XmlElement = xmlDoc.CreateElement("OPTION_DISTANCE")
        Dim XMLOptPercent As Xml.XmlElement = xmlDoc.CreateElement("OPTION_GRADE")
        Dim XMLOptAtSymbol As Xml.XmlElement = xmlDoc.CreateElement("OPTION_ATSYMBOL")
        Dim XMLOptSlope As Xml.XmlElement = xmlDoc.CreateElement("OPTION_SLOPE")
        Dim XMLOptDelta As Xml.XmlElement = xmlDoc.CreateElement("OPTION_DELTA")
        Dim XMLOptLeaderLength As Xml.XmlElement = xmlDoc.CreateElement("LEADER_LENGTH")
        Dim XMLOptLeaderSize As Xml.XmlElement = xmlDoc.CreateElement("LEADER_ARROWSIZE")
        Dim XMLOptTextSize As Xml.XmlElement = xmlDoc.CreateElement("TEXTSIZE")
        Dim XMLOptPlacedSlopeLabel_x As Xml.XmlElement = xmlDoc.CreateElement("PLACEDSLOPELABEL_X")
        Dim XMLOptPlacedSlopeLabel_y As Xml.XmlElement = xmlDoc.CreateElement("PLACEDSLOPELABEL_Y")

        ' Flags are written back as their raw strings; a flag still Nothing is written as an empty
        ' element.
        XMLOptBlock.InnerText = _optBlock
        XMLOptArrow.InnerText = _optArrow
        XMLOptText.InnerText = _optText
        XMLOptDistance.InnerText = _optDistance
        XMLOptPercent.InnerText = _optPercent
        XMLOptAtSymbol.InnerText = _optAtSymbol
        XMLOptSlope.InnerText = _optSlope
        XMLOptDelta.InnerText = _optDelta
        ' The Doubles are converted implicitly to strings and read back with CDbl by the XML
        ' constructor.
        XMLOptLeaderLength.InnerText = _LeaderLength
        XMLOptLeaderSize.InnerText = _LeaderArrowSize
        XMLOptTextSize.InnerText = _TextSize
        XMLOptPlacedSlopeLabel_x.InnerText = _PlacedSlopeLabel_x
        XMLOptPlacedSlopeLabel_y.InnerText = _PlacedSlopeLabel_y

        'Append the node to the FirstChild of xmlDoc
        xmlDoc.FirstChild.AppendChild(XMLOptArrow)
        xmlDoc.FirstChild.AppendChild(XMLOptBlock)
        xmlDoc.FirstChild.AppendChild(XMLOptText)
        xmlDoc.FirstChild.AppendChild(XMLOptDistance)
        xmlDoc.FirstChild.AppendChild(XMLOptPercent)
        xmlDoc.FirstChild.AppendChild(XMLOptAtSymbol)
        xmlDoc.FirstChild.AppendChild(XMLOptSlope)
        xmlDoc.FirstChild.AppendChild(XMLOptDelta)
        xmlDoc.FirstChild.AppendChild(XMLOptLeaderLength)
        xmlDoc.FirstChild.AppendChild(XMLOptLeaderSize)
        xmlDoc.FirstChild.AppendChild(XMLOptTextSize)
        xmlDoc.FirstChild.AppendChild(XMLOptPlacedSlopeLabel_x)
        xmlDoc.FirstChild.AppendChild(XMLOptPlacedSlopeLabel_y)

        ' Points XMLDefinition at the new root so later reads see the saved state.
        XMLDefinition = xmlDoc.FirstChild

        Global_Relationship.SuspendEvent = OldSuspend


    End Sub   '(CreateXMLDefinition)

    ''' <summary>
    ''' Redraws the label entities only when both references exist and resolve and the block COM
    ''' object is missing. It then clears the broken flag. It does not save: the new handles and key
    ''' reach the dictionary only when SaveRelationship runs, as it does at the end of
    ''' UpdateRelationship.
    ''' </summary>
    Public Sub TryToRecreateSlopeLabel()

        'tries to recreate the slope label (this should be called if slope label is missing but the update block / text still exist and items can be found)

        If Me.ReferenceItem1 IsNot Nothing Then
            If Me.ReferenceItem2 IsNot Nothing Then
                If Me.ReferenceItem1.IsBroken = False Then
                    If Me.ReferenceItem2.IsBroken = False Then
                        If Me.UpdateBlockCOM Is Nothing Then

                            ' Positions come from the reference items' X and y with Z set to 0,
                            ' matching the creating constructors.
                            Dim thePoint1 As Point3d = New Point3d(Me.ReferenceItem1.X, Me.ReferenceItem1.y, 0)
                            Dim thePoint2 As Point3d = New Point3d(Me.ReferenceItem2.X, Me.ReferenceItem2.y, 0)

                            CreateTextandLeader(thePoint1, thePoint2)

                            Me._isRelationshipBroken = False

                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the initial placed position and creates whichever entities the flags select: block
    ''' first, then text, then leader. The placed position starts at StartPoint and is replaced by
    ''' the %GR attribute position when a block is created.
    ''' </summary>
    Private Sub CreateTextandLeader(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

        'first we create a block at the base of the label - this is placed only when created
        Me._PlacedSlopeLabel_x = StartPoint.X
        Me._PlacedSlopeLabel_y = StartPoint.Y
        If _optBlock = "T" Then

            ' OldLongID 0 means a fresh block with no handle swap; the block goes at the start
            ' point and UpdateRelationship later moves it to the midpoint.
            Call Me.CreateBlock("lab_gr_u", StartPoint, 0)   'if the _gr block is moved then the block will not update
            Dim n As Integer
            Dim myAtt As Object()
            Dim cOMAttobj As AutoCAD.Interop.Common.AcadAttributeReference
            ' If CreateBlock exited early, UpdateBlockCOM is Nothing and an empty array is used;
            ' UBound of an empty array is -1, so the loop does not run.
            myAtt = If(UpdateBlockCOM Is Nothing, New Object() {}, UpdateBlockCOM.GetAttributes)
            For n = 0 To UBound(myAtt)
                Dim objEnt = myAtt(n)
                If TypeOf (objEnt) Is AutoCAD.Interop.Common.AcadAttributeReference Then
                    cOMAttobj = objEnt
                    ' Example: a block inserted at (100, 200) whose %GR attribute sits at (100.5,
                    ' 200.2) records (100.5, 200.2), the same point UpdateRelationship compares
                    ' against later.
                    If cOMAttobj.TagString = "%GR" Then
                        Me._PlacedSlopeLabel_x = cOMAttobj.InsertionPoint(0)
                        Me._PlacedSlopeLabel_y = cOMAttobj.InsertionPoint(1)
                    End If
                End If
            Next
            myAtt = Nothing
            cOMAttobj = Nothing

        End If

        ' The text is created at the start point with "0" as its content; UpdateRelationship later
        ' fills it in and moves it to the midpoint. The leader runs from start to end until the
        ' first update repositions it.
        If _optText = "T" Then Call CreateText(StartPoint, EndPoint)  'then we create the text option (slope text is placed at the rh end of the text)
        If _optArrow = "T" Then Call CreateLeader(StartPoint, EndPoint)  'then the elevation arrow

    End Sub  'CreateTextandLeader

    ''' <summary>
    ''' Adds a placeholder DBText to model space in an open-close transaction. It then takes the COM
    ''' AcadText for the same object, sets its alignment, wraps it in Update_Text and takes the
    ''' relationship key from it.
    ''' </summary>
    Private Sub CreateText(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

        'Get the app document and database
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        'Start the transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction()

        ' Open the Block table for read
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId,
                                     OpenMode.ForRead)

        ' Open the Block table record Model space for write
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                        OpenMode.ForWrite)

        'TEXT***************************************************************************************************************************

        Dim acDBText As DBText

        ' Any failure while building or appending the text aborts the transaction; the transaction
        ' is disposed either way before the COM lookup.
        Try

            acDBText = New DBText()
            acDBText.TextString = "0"
            acDBText.Position = StartPoint


            acDBText.Height = Me._TextSize


            ' The height is set again after turning annotation off so the text keeps _TextSize.
            acDBText.Annotative = AnnotativeStates.False  'this disables the annotation property
            acDBText.Height = Me._TextSize

            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acTrans.Commit()
        Catch
            acTrans.Abort()
        End Try
        acTrans.Dispose()

        Dim acObjId As ObjectId = acDBText.ObjectId

        Dim Obj As Object = Nothing
        Dim objTXT As AutoCAD.Interop.Common.AcadText

        Try
            Dim acadApp As AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
            Dim aeccDoc As AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
            ' OldIdPtr turns the managed ObjectId into the form the COM ObjectIdToObject call
            ' accepts, giving the COM view of the same text.
            Obj = aeccDoc.ObjectIdToObject(acDBText.ObjectId.OldIdPtr)

            If (TypeOf (Obj) Is AutoCAD.Interop.Common.AcadText) Then
                objTXT = CType(Obj, AutoCAD.Interop.Common.AcadText)

                'we really need to position the text as moving the label will not move the text
                'the _gr point of the block will allow us to move the text when the label is moved
                objTXT.Alignment = AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomCenter

            End If

        Catch ex As Exception
            ' On a COM failure the method leaves before the text is wrapped, so UpdateText and
            ' RelationshipKey keep their earlier values.
            Exit Sub
        End Try

        ' From here on the relationship is keyed by the text's update key, which SaveRelationship
        ' uses as the dictionary key.
        Me.UpdateText = New Update_Text(objTXT)
        Me.UpdateTextHandle = UpdateText.ItemHandle
        Me.RelationshipKey = UpdateText.UpdateKey

    End Sub   'CreateText


    ''' <summary>
    ''' Adds a two-vertex leader from start to end in model space, then takes its COM object to set
    ''' the arrowhead size and record the handle. Failures leave UpdateLeader as it was.
    ''' </summary>
    Private Sub CreateLeader(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

        'Get the app document and database
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim acLeader As Leader

        'Start the transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction()

        ' Open the Block table for read
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

        ' Open the Block table record Model space for write
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        'leader*****************************************************************************************************************************

        Try
            ' Only two vertices are used; UpdateRelationship later replaces them with six
            ' coordinates describing the same two-point shape.
            acLeader = New Leader()
            acLeader.AppendVertex(StartPoint)
            acLeader.AppendVertex(EndPoint)

            acBlkTblRec.AppendEntity(acLeader)
            acTrans.AddNewlyCreatedDBObject(acLeader, True)

            acTrans.Commit()

        Catch
            acTrans.Abort()
        End Try
        acTrans.Dispose()


        Dim Obj As Object = Nothing
        Try
            Dim acadApp As AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
            Dim aeccDoc As AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

            ' Same managed-to-COM bridge as in CreateText; the arrowhead size can only be set once
            ' the COM leader is available.
            Obj = aeccDoc.ObjectIdToObject(acLeader.ObjectId.OldIdPtr)

            If (TypeOf (Obj) Is AutoCAD.Interop.Common.AcadLeader) Then
                Me.UpdateLeader = CType(Obj, AutoCAD.Interop.Common.AcadLeader)
                Me.UpdateLeader.ArrowheadSize = Me._LeaderArrowSize
                Me.UpdateLeaderHandle = UpdateLeader.Handle
            End If
        Catch ex As Exception
        End Try

    End Sub   'CreateLeader

    ''' <summary>
    ''' Inserts a block reference named BlockName at thePoint, loading the definition from
    ''' "BlockName.dwg" when the block table lacks it. The reference is scaled to the drawing and
    ''' gets one attribute reference for each attribute definition. A non-zero OldLongID makes the
    ''' new reference take over the object id and handle of the block in UpdateBlockHandle.
    ''' UpdateBlockCOM, UpdateBlockHandle and RelationshipKey are set from the result.
    ''' </summary>
    Public Sub CreateBlock(ByVal BlockName As String, ByVal thePoint As Point3d, ByVal OldLongID As Int64)

        'Get a lock on the document
        Using docLock As AutoCAD.ApplicationServices.DocumentLock = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()

            Dim acDoc As AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim acBlkRef As BlockReference
            ' A side database used only to read the block drawing before inserting it into the
            ' active drawing.
            Dim acDb As New Database(False, False)

            Dim ObjectID_NewBlock As ObjectId
            'Start a transaction
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()

            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            ' Check the block name, to see whether it's already in use
            If acBlkTbl.Has(BlockName) = False Then

                ' It is not, so add the block drawing as a new block
                ' In this case to the input database, but we could use
                ' another - the result would be the same
                Dim FileName As String
                Dim BlockFile As String = BlockName & ".dwg"
                Try
                    ' FindFile throws when the drawing cannot be found on the search paths; the
                    ' user is told, the side database is disposed and the method ends, leaving the
                    ' block fields unchanged.
                    FileName = HostApplicationServices.Current.FindFile(BlockFile, acDoc.Database, FindFileHint.Default)
                Catch
                    MsgBox("The block " & BlockName & " could not be found. ")
                    acDb.Dispose()
                    Exit Sub
                End Try

                acDb.ReadDwgFile(FileName, FileShare.Read, True, Nothing)
                ' Copies the whole drawing into the active database as a block definition and
                ' returns its block table record id.
                ObjectID_NewBlock = acDoc.Database.Insert(BlockFile, acDb, False)

            Else
                ObjectID_NewBlock = acBlkTbl(BlockName)
            End If

            ' Open the Block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            acBlkRef = New BlockReference(thePoint, ObjectID_NewBlock)

            'changed the code to civil doc

            Dim ActiveDocCivil As CivilDocument = CivilApplication.ActiveDocument
            ' Scale factor from the Civil drawing scale; non-metric drawings divide it by 25.
            ' Example: a scale of 50 gives a factor of 50 when metric and 2 when not.
            Dim UnitScale As Double = ActiveDocCivil.Settings.DrawingSettings.UnitZoneSettings.DrawingScale
            If ActiveDocCivil.IsMetricDrawing = False Then
                UnitScale = UnitScale / 25
            End If

            acBlkRef.ScaleFactors = New Scale3d(UnitScale, UnitScale, UnitScale)
            ' Add the new block reference to the block table record and transaction.
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.TransactionManager.AddNewlyCreatedDBObject(acBlkRef, True)

            Dim acBlkTblRecInsert As BlockTableRecord
            acBlkTblRecInsert = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)


            ' Loop through this enumerator collection
            Dim entID As ObjectId
            Dim acEnt As Entity


            ' Each attribute definition is copied onto the new reference through the block
            ' transform, so the attributes follow its position and scale. "Test" is a placeholder
            ' until UpdateRelationship writes the %GR text.
            For Each entID In acBlkTblRecInsert
                ' Open each entity in read mode
                acEnt = acTrans.GetObject(entID, OpenMode.ForRead)

                If TypeOf (acEnt) Is AttributeDefinition Then
                    Dim acAttDef As AttributeDefinition
                    acAttDef = CType(acEnt, AttributeDefinition)
                    Dim acAttRef As New AttributeReference

                    acAttRef.SetAttributeFromBlock(acAttDef, acBlkRef.BlockTransform)
                    acBlkRef.AttributeCollection.AppendAttribute(acAttRef)
                    acAttRef.TextString = "Test"
                    acTrans.AddNewlyCreatedDBObject(acAttRef, True)
                End If
            Next

            'check for old entity and swap ids if it exists
            If OldLongID <> 0 Then
                Dim LongID As Int64 = Convert.ToInt64(Me.UpdateBlockHandle, 16)

                Dim objectID1 As ObjectId
                Dim objecthandle1 As Handle
                objecthandle1 = New Handle(LongID)
                objectID1 = acDoc.Database.GetObjectId(False, objecthandle1, 0)
                Dim db1 As DBObject = acTrans.GetObject(objectID1, OpenMode.ForWrite)

                objectID1 = acDoc.Database.GetObjectId(False, objecthandle1, 0)

                acBlkRef.SwapIdWith(objectID1, False, False)
                db1.Erase()

            End If

            ' The transaction commits before the side database is closed and disposed.
            acTrans.Commit()
            End Using
            acDb.CloseInput(True)
            acDb.Dispose()

            Dim acObjId As ObjectId = acBlkRef.ObjectId

            'now the block should be added to the drawing as normal
            Dim txtBlock As AutoCAD.Interop.Common.AcadBlockReference
            Dim Obj As Object = Nothing
            Try
                Dim acadApp As AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
                Dim aeccDoc As AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
                ' The COM wrapper is needed because UpdateRelationship and the reporting methods
                ' read attributes through COM; on failure the method leaves with the old COM
                ' object in place.
                Obj = aeccDoc.ObjectIdToObject(acBlkRef.ObjectId.OldIdPtr)

                If (TypeOf (Obj) Is AutoCAD.Interop.Common.AcadBlockReference) Then
                    txtBlock = CType(Obj, AutoCAD.Interop.Common.AcadBlockReference)
                End If
            Catch ex As Exception
                Exit Sub
            End Try

            Me.UpdateBlockCOM = txtBlock
            Me.UpdateBlockHandle = UpdateBlockCOM.Handle

            ' Example: block handle "3F0" gives the key "3F0-%slope".
            Me.RelationshipKey = Me.UpdateBlockHandle & "-%slope"

        End Using

    End Sub


    ''' <summary>
    ''' Exchanges the object ids of two entities given their handles as Int64 values, such as those
    ''' from Convert.ToInt64(hex, 16). Both are opened for read and only the first is upgraded for
    ''' the swap. A failed swap is ignored and the transaction still commits.
    ''' </summary>
    Public Sub SwapEntities(ByVal LongId1 As Int64, ByVal LongId2 As Int64)
        Dim acDoc As AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim objectID1 As ObjectId
        Dim objectID2 As ObjectId
        Dim objecthandle1 As Handle
        Dim objecthandle2 As Handle

        ' Start a transaction
        Using acTr As Transaction = acDoc.Database.TransactionManager.StartTransaction()

            objecthandle1 = New Handle(LongId1)
            objecthandle2 = New Handle(LongId2)

            objectID1 = acDoc.Database.GetObjectId(False, objecthandle1, 0)
            objectID2 = acDoc.Database.GetObjectId(False, objecthandle2, 0)


            Dim db1 As DBObject = acTr.GetObject(objectID1, OpenMode.ForRead)
            Dim db2 As DBObject = acTr.GetObject(objectID2, OpenMode.ForRead)

            Try
                db1.UpgradeOpen()
                db1.SwapIdWith(objectID2, True, True)

            Catch ex As Exception

            End Try
            ' Commit the changes and end the transaction
            acTr.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' This sets rotation and position directly on the block stored by handle. The RIGHT tag
    ''' receives RightV, and the LEFT tag receives LeftV.
    ''' </summary>
    Public Sub UpdateBlockGrLabel(ByVal BlockText As String, ByVal LeftV As String, ByVal RightV As String, ByVal BlockAngle As Double, ByVal thePoint As Point3d)

        ' Resolves the stored block handle; the object must be a BlockReference or the DirectCast
        ' throws.
        Dim objectID As ObjectId
        objectID = GetObjectIDFromHandle(Me.UpdateBlockHandle)

        Dim acDoc As AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' Start a Transaction
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
        Dim acBlkRef As BlockReference = DirectCast(acTrans.GetObject(objectID, OpenMode.ForWrite), BlockReference)

        acBlkRef.Rotation = BlockAngle
        acBlkRef.Position = thePoint


        Dim attRef As AttributeReference
        Dim att As ObjectId
        For Each att In acBlkRef.AttributeCollection
            attRef = DirectCast(acTrans.GetObject(att, OpenMode.ForWrite), AttributeReference)
            ' Tags are matched exactly: "%grade" receives BlockText, and tags other than the three
            ' named ones are left alone.
            If attRef.Tag = "%grade" Then
                attRef.TextString = BlockText
            ElseIf attRef.Tag = "RIGHT" Then
                attRef.TextString = RightV
            ElseIf attRef.Tag = "LEFT" Then
                attRef.TextString = LeftV
            End If
        Next

        ' Commit the changes and end the transaction
        acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Parses a hex handle string into an ObjectId of the active database. Example: "2A3F" becomes
    ''' 10815. A string that is not hex makes Convert.ToInt64 throw.
    ''' </summary>
    Private Function GetObjectIDFromHandle(ByVal HandleString As String) As ObjectId

        Dim acCurDb As Database
        Dim acDoc As AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database

        Dim objectHandle As Handle
        Dim objectID As ObjectId
        Dim LongID As Int64 = Convert.ToInt64(HandleString, 16)
        objectHandle = New Handle(LongID)
        objectID = acCurDb.GetObjectId(False, objectHandle, 0)
        Return objectID

    End Function

    ''' <summary>
    ''' Recomputes the label from the current reference positions. Example: item1 at (0,0,10), item2
    ''' at (30,40,12), no curve: distance 50, elevation difference -2, slope 4. With distance, slope
    ''' and "@" on and a slope precision of 2, the text becomes "50" plus CEUtil.DistanceUnits()
    ''' plus " @ 4.00", followed by "%" when percent is on. It then positions the leader, text and
    ''' block and saves.
    ''' </summary>
    Public Sub UpdateRelationship()
        'called to update (and draw new slope label)

        Dim loc_DistanceBetween As Double
        Dim loc_DistanceAlongPline As Double
        Dim loc_ElevationDifference As Double
        Dim loc_Slope As Double
        Dim loc_Distance As Double

        Dim OldSuspend = Global_Relationship.SuspendEvent
        Global_Relationship.SuspendEvent = True

        ' Plan distance between the two reference items; Z is ignored here because the elevation
        ' enters only through the slope.
        loc_DistanceBetween = ((ReferenceItem1.X - ReferenceItem2.X) ^ 2 + (ReferenceItem1.y - ReferenceItem2.y) ^ 2) ^ 0.5

        'Is distance measured along polyline?
        If ReferenceLineHandle <> "" Then

            ' On any failure here the relationship is marked broken and the label is left as it is.
            Try

                'handle to entity
                Dim acCurDb As Database
                acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Dim objectID1 As ObjectId
                Dim objectHandle1 As Handle
                ' The curve handle is hex text. Resolving it, casting the object to Curve or
                ' measuring it can fail; any such failure is caught below and ends the update
                ' without saving.
                Dim LongID As Int64 = Convert.ToInt64(ReferenceLineHandle, 16)
                objectHandle1 = New Handle(LongID)
                objectID1 = acCurDb.GetObjectId(False, objectHandle1, 0)

                Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager
                Using acTrans As Transaction = acTransMgr.StartTransaction()

                Dim acPline As Curve = acTransMgr.GetObject(objectID1, OpenMode.ForRead)

                Dim ClosestPoint1 As Point3d
                Dim ClosestPoint2 As Point3d
                Dim thePoint1 As Point3d = New Point3d(ReferenceItem1.X, ReferenceItem1.y, ReferenceItem1.Z)
                Dim thePoint2 As Point3d = New Point3d(ReferenceItem2.X, ReferenceItem2.y, ReferenceItem2.Z)

                ' Each reference point is projected onto the curve without extending it.
                ' GetDistAtPoint gives the length along the curve from its start, so the
                ' difference is the run between the projections in either direction.
                ClosestPoint1 = acPline.GetClosestPointTo(thePoint1, False)
                ClosestPoint2 = acPline.GetClosestPointTo(thePoint2, False)


                Dim PointDistance1 As Double
                Dim PointDistance2 As Double
                PointDistance1 = acPline.GetDistAtPoint(ClosestPoint1)
                PointDistance2 = acPline.GetDistAtPoint(ClosestPoint2)

                loc_DistanceAlongPline = Math.Abs(PointDistance2 - PointDistance1)

                acTrans.Commit()
                End Using

            Catch ex As Exception
                _isRelationshipBroken = True
                _isRelationshipBrokenReason = _isRelationshipBrokenReason & "  ||  Reference Line can't be measured"
                Global_Relationship.SuspendEvent = OldSuspend
                Exit Sub
            End Try

        Else
            ' With no curve, the run is the straight plan distance.
            loc_DistanceAlongPline = loc_DistanceBetween
        End If

        loc_ElevationDifference = ReferenceItem1.Z - ReferenceItem2.Z   '- on next line does the abs
        ' Both points at the same XY with no polyline give a zero divisor here. Double division
        ' then yields infinity or NaN rather than throwing.
        loc_Slope = loc_ElevationDifference / loc_DistanceAlongPline
        ' The slope is scaled to percent, rounded to CEUtil.SlopePrecision() places and made
        ' non-negative, so the label shows magnitude only. Example: -2 / 50 = -0.04, which gives
        ' 4.
        loc_Slope = Math.Abs(Math.Round(loc_Slope * 100, CEUtil.SlopePrecision()))


        'updating the text
        Dim strText As String = ""
        Dim strSlope As String

        ' Distance is rounded to CEUtil.DistancePrecision() places and followed by the distance
        ' units.
        If _optDistance = "T" Then
            strText = strText & CDbl(Math.Round(loc_DistanceAlongPline, CEUtil.DistancePrecision())) & CEUtil.DistanceUnits()
        End If
        ' A separator is added only when both distance and slope are shown: " @ " with the
        ' at-symbol option, otherwise a single space.
        If _optDistance = "T" And _optAtSymbol = "T" And _optSlope = "T" Then
            strText = strText & " @ "
        ElseIf _optDistance = "T" And _optAtSymbol <> "T" And _optSlope = "T" Then
            strText = strText & " "
        End If

        'Slope  - this is positive or negative
        If _optSlope = "T" Then
            ' The fifth FormatNumber argument turns off digit grouping, so 1234.5 at two places
            ' gives "1234.50".
            strSlope = FormatNumber(loc_Slope, CEUtil.SlopePrecision(), , , TriState.False)
            strText = strText & strSlope
            If _optPercent = "T" Then strText = strText & "%"
        End If

        'Elevation
        If _optDelta = "T" Then
            ' After other text the delta is appended as " - " plus its absolute rounded value; on
            ' its own it keeps its sign. Example: -2 alone gives "-2", but after the slope it
            ' gives "... - 2".
            If strText <> "" Then
                strText = strText & " - " & Math.Abs(Math.Round(loc_ElevationDifference, CEUtil.DistancePrecision()))
            Else
                strText = Math.Round(loc_ElevationDifference, CEUtil.DistancePrecision())
            End If

        End If

        If Not UpdateText Is Nothing Then
            UpdateText.Text = strText
        End If

        ' The leader is capped at the plan distance. Example: length 20 with distance 50 gives a
        ' 20-unit leader; length 60 gives 50.
        If _LeaderLength >= loc_DistanceBetween Then
            loc_Distance = loc_DistanceBetween
        Else
            loc_Distance = _LeaderLength
        End If

        ' The leader is centred between the points. Example: distance 50 and leader 20 give a
        ' start offset of 15 and a midpoint offset of 25.
        Dim loc_OffsetStart As Double = (loc_DistanceBetween - loc_Distance) / 2
        Dim loc_OffsetMid As Double = (loc_DistanceBetween) / 2

        'calculate the distance
        Dim varPoint1(2) As Double
        Dim varPoint2(2) As Double

        ' The lower point becomes the origin so the angle points uphill and the leader runs from
        ' low to high. With equal elevations, item2 is the origin.
        If ReferenceItem1.Z < ReferenceItem2.Z Then
            'Referenceitem1 is the lower point
            varPoint1(0) = ReferenceItem1.X
            varPoint1(1) = ReferenceItem1.y
            varPoint1(2) = 0
            varPoint2(0) = ReferenceItem2.X
            varPoint2(1) = ReferenceItem2.y
            varPoint2(2) = 0

        Else
            varPoint1(0) = ReferenceItem2.X
            varPoint1(1) = ReferenceItem2.y
            varPoint1(2) = 0
            varPoint2(0) = ReferenceItem1.X
            varPoint2(1) = ReferenceItem1.y
            varPoint2(2) = 0
        End If

        Dim AcCOMUtil As AutoCAD.Interop.AcadUtility = ceApp.AcadCOMApp.ActiveDocument.Utility
        Dim Angle1 As Double
        ' The angle is in radians from the X axis. Example: from (0,0) to (30,40) it is about
        ' 0.927.
        Angle1 = AcCOMUtil.AngleFromXAxis(varPoint1, varPoint2)

        Dim AvStart() As Double
        Dim AvEnd() As Double
        Dim AvMid() As Double

        ' Continuing the example: start (9,12), end (21,28) and midpoint (15,20) along that angle.
        AvStart = AcCOMUtil.PolarPoint(varPoint1, Angle1, loc_OffsetStart)
        AvEnd = AcCOMUtil.PolarPoint(varPoint1, Angle1, (loc_OffsetStart + loc_Distance))
        AvMid = AcCOMUtil.PolarPoint(varPoint1, Angle1, loc_OffsetMid)

        'update the leader
        If _optArrow = "T" Then
            Dim newCoords(5) As Double
            newCoords(0) = AvStart(0)
            newCoords(1) = AvStart(1)
            newCoords(2) = 0
            newCoords(3) = AvEnd(0)
            newCoords(4) = AvEnd(1)
            newCoords(5) = 0
            ' The leader's vertices are replaced with the start and end at Z 0; UpdateLeader must
            ' be resolved whenever the arrow flag is "T".
            UpdateLeader.Coordinates = newCoords
        End If

        'update the text

        Dim alignment As String = "LEFT"

        ' Angles pointing left are turned by pi so the text and block read upright; "RIGHT" then
        ' selects the "lab_gr_d" block.
        If Angle1 > Math.PI / 2 And Angle1 < 3 * Math.PI / 2 Then
            Angle1 = Angle1 - Math.PI
            alignment = "RIGHT"
        End If

        ' The text is centred on the midpoint and rotated to the adjusted angle; its content was
        ' already set above.
        If _optText = "T" Then

            UpdateText.X = AvMid(0)
            UpdateText.y = AvMid(1)


            UpdateText.Angle = Angle1

        End If

        ' The current %GR position is read before any block swap so that move detection compares
        ' where the label stood before this update.
        If _optBlock = "T" Then
            Dim OldXPoint As Double = 0
            Dim OldYPoint As Double = 0
            Dim PointMatch As Boolean = False
            Dim n As Integer
            Dim myAtt As Object()
            Dim cOMAttobj As AutoCAD.Interop.Common.AcadAttributeReference
            myAtt = UpdateBlockCOM.GetAttributes
            For n = 0 To UBound(myAtt)
                Dim objEnt = myAtt(n)
                If TypeOf (objEnt) Is AutoCAD.Interop.Common.AcadAttributeReference Then
                    cOMAttobj = objEnt

                    If cOMAttobj.TagString = "%GR" Then
                        OldXPoint = cOMAttobj.InsertionPoint(0)
                        OldYPoint = cOMAttobj.InsertionPoint(1)
                    End If
                End If
            Next
            myAtt = Nothing
            cOMAttobj = Nothing

            'check to see if block needs to be swapped
            If alignment = "LEFT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U" Then
                Dim pt As Point3d = New Point3d(UpdateBlockCOM.InsertionPoint)


                ' Passing 1 makes CreateBlock swap the new reference into the old one's id, so the
                ' handle and key stay the same while UpdateBlockCOM becomes the new block.
                Me.CreateBlock("lab_gr_u", pt, 1)

            ElseIf alignment = "RIGHT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D" Then
                Dim pt As Point3d = New Point3d(UpdateBlockCOM.InsertionPoint)

                Me.CreateBlock("lab_gr_d", pt, 1)
            End If


            'if the block was placed at the original point then move back it to the update location
            If Math.Abs(OldXPoint - Me._PlacedSlopeLabel_x) < 0.00001 And Math.Abs(OldYPoint - _PlacedSlopeLabel_y) < 0.00001 Then

                UpdateBlockCOM.InsertionPoint = AvMid
                PointMatch = True

            End If
            ' The rotation is applied even to a block the user has moved.
            UpdateBlockCOM.Rotation = Angle1

            myAtt = UpdateBlockCOM.GetAttributes
            Dim i As Integer
            For i = 0 To UBound(myAtt)
                Dim objEnt = myAtt(i)
                If TypeOf (objEnt) Is AutoCAD.Interop.Common.AcadAttributeReference Then
                    cOMAttobj = objEnt

                    If cOMAttobj.TagString = "%GR" Then

                        ' The %GR attribute carries the whole label text built above.
                        cOMAttobj.TextString = strText

                        ' The placed position is refreshed only when the code moved the block, so
                        ' a user move remains detectable on later updates.
                        If PointMatch = True Then
                            Me._PlacedSlopeLabel_x = cOMAttobj.InsertionPoint(0)
                            Me._PlacedSlopeLabel_y = cOMAttobj.InsertionPoint(1)
                        End If


                    End If
                End If
            Next

        End If

        ' Every successful update writes the relationship back before the suspend state is
        ' restored.
        SaveRelationship()
        Global_Relationship.SuspendEvent = OldSuspend

    End Sub  'updatelabel

    '------------------------------------------------------------------------------

    Public Sub SaveRelationship()

        ' The XML is rebuilt from the fields first so the dictionary entry matches the current
        ' state.
        CreateXMLDefinition()

        ' Stored under the current key; a key changed by CreateText or CreateBlock gives a new
        ' dictionary entry name.
        Util.Write_To_Dictionary("ceRelationship", RelationshipKey, "string", xmlDoc.OuterXml)
        ' Each reference handle is passed with its old value and both keys under "ceReference";
        ' the curve is included only when set.
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", Me.OldReferenceHandle1, Me.ReferenceHandle1, Me.OldRelationshipKey, Me.RelationshipKey)
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", Me.OldReferenceHandle2, Me.ReferenceHandle2, Me.OldRelationshipKey, Me.RelationshipKey)
        If ReferenceLineHandle <> "" Then
            Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", Me.OldReferenceLineHandle, Me.ReferenceLineHandle, Me.OldRelationshipKey, Me.RelationshipKey)
        End If
        ' Update entities are listed under "ceUpdate", each only when its flag is "T".
        If _optArrow = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", Me.OldUpdateLeaderHandle, Me.UpdateLeaderHandle, Me.OldRelationshipKey, Me.RelationshipKey)
        If _optText = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", Me.OldUpdateTextHandle, Me.UpdateTextHandle, Me.OldRelationshipKey, Me.RelationshipKey)
        If _optBlock = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", Me.OldUpdateBlockHandle, Me.UpdateBlockHandle, Me.OldRelationshipKey, Me.RelationshipKey)

    End Sub  'save

    '------------------------------------------------------------------------------
    ReadOnly Property IsBroken() As Boolean  'if the relationship is broken returns true otherwise false
        Get
            ' Checks run only while the flag is still False, so each reason is appended at most
            ' once. The check covers the two reference items and, with the text option on, the
            ' text; the leader and block are checked only when loading.
            If _isRelationshipBroken = False Then
                If ReferenceItem1.IsBroken = True Then
                    Me._isRelationshipBroken = True
                    _isRelationshipBrokenReason = _isRelationshipBrokenReason & " || Reference Item 1 is broken"
                End If
                If ReferenceItem2.IsBroken = True Then
                    Me._isRelationshipBroken = True
                    _isRelationshipBrokenReason = _isRelationshipBrokenReason & " || Reference Item 2 is broken"
                End If
                If _optText = "T" Then
                    If Me.UpdateText.IsBroken = True Then
                        Me._isRelationshipBroken = True
                        _isRelationshipBrokenReason = _isRelationshipBrokenReason & " || Update Text is broken"
                    End If
                End If

            End If
            Return _isRelationshipBroken
        End Get
    End Property   'isbroken

    '------------------------------------------------------------------------------
    Function ToDescription(ByVal Indent As Integer) As String

        ' Builds a multi-line report indented by Indent spaces, with nested items indented four
        ' more.
        ToDescription = ""
        Dim istr As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4

        ToDescription = ToDescription & istr & "Type of Elevation Relationship: Slope Label" & vbCrLf

        ' Reading IsBroken can itself mark the relationship broken and add reasons before they are
        ' printed.
        If Me.IsBroken = True Then
            ToDescription = ToDescription & istr & "Relationship is Broken " & Me._isRelationshipBrokenReason & vbCrLf
        End If

        ToDescription = ToDescription & istr & "Reference1: " & vbCrLf & ReferenceItem1.ToDescription(NewIndent) & vbCrLf
        ToDescription = ToDescription & istr & "Reference2: " & vbCrLf & ReferenceItem2.ToDescription(NewIndent) & vbCrLf

        If _optText = "T" Then ToDescription = ToDescription & istr & "Updated Text: " & UpdateText.ToDescription(NewIndent) & vbCrLf
        If _optArrow = "T" Then ToDescription = ToDescription & istr & "Leader Arrow handle : " & Me.UpdateLeaderHandle & vbCrLf
        If _optBlock = "T" Then
            ToDescription = ToDescription & istr & "Slope Block: " & Me.UpdateBlockHandle
            If Me.UpdateBlockCOM IsNot Nothing Then ToDescription = ToDescription & ", Block Name: " & UpdateBlockCOM.Name & vbCrLf Else ToDescription = ToDescription & vbCrLf
        End If
        If Me.ReferenceLineHandle <> "" Then ToDescription = ToDescription & istr & "Distance Is measured along pline: " & Me.ReferenceLineHandle & vbCrLf

        ' Uses the same %GR move test as UpdateRelationship. If no %GR attribute is found, the
        ' position stays (0,0) and is compared with the placed position.
        If Me.UpdateBlockCOM IsNot Nothing Then
            'See if the block has been moved
            Dim OldXPoint As Double = 0
            Dim OldYPoint As Double = 0

            Dim n As Integer
            Dim myAtt As Object()
            Dim cOMAttobj As AutoCAD.Interop.Common.AcadAttributeReference
            myAtt = UpdateBlockCOM.GetAttributes
            For n = 0 To UBound(myAtt)
                Dim objEnt = myAtt(n)
                If TypeOf (objEnt) Is AutoCAD.Interop.Common.AcadAttributeReference Then
                    cOMAttobj = objEnt

                    If cOMAttobj.TagString = "%GR" Then
                        OldXPoint = cOMAttobj.InsertionPoint(0)
                        OldYPoint = cOMAttobj.InsertionPoint(1)
                    End If
                End If
            Next

            If Math.Abs(OldXPoint - Me._PlacedSlopeLabel_x) < 0.00001 And Math.Abs(OldYPoint - Me._PlacedSlopeLabel_y) < 0.00001 Then
            Else
                ToDescription = ToDescription & istr & "Slope Label has been moved - reactor will NOT move the slope label" & vbCrLf
            End If
        End If

        ToDescription = ToDescription & istr & "End of Slope Label Information"
    End Function

    '------------------------------------------------------------------------------
    Public Overrides Function ToString() As String

        'note - this is used for displaying error messages etc - if it is broken then the relationship key cannot be trusted (should always refrain from using the relationship key if it is broken as it cannot be trusted)

        If Me.IsBroken = True Then ToString = "BROKEN ::"
        ' When not broken, ToString is still Nothing here, and VB string concatenation treats it
        ' as empty.
        ToString = ToString & "Slope Label | Reference1: " & ReferenceItem1.ToString & " | "
        ToString = ToString & "Reference2: " & ReferenceItem2.ToString & " | "
        If _optText = "T" Then ToString = ToString & " Updated Text: " & UpdateText.ToString & " | "
        If _optArrow = "T" Then ToString = ToString & " Leader Arrow : " & Me.UpdateLeaderHandle & " | "
        If _optBlock = "T" Then
            ToString = ToString & " Slope Block : " & Me.UpdateBlockHandle
            If Me.UpdateBlockCOM IsNot Nothing Then ToString = ToString & " Block Name: " & UpdateBlockCOM.Name & " | "
        End If

    End Function

    '------------------------------------------------------------------------------
    Function ToList() As ResultBuffer

        ' Returns the same information as ToDescription as labelled entries in a ResultBuffer.
        Dim TheResultBuffer As ResultBuffer = New ResultBuffer


        ceResultBuffer.AddStringToResult(TheResultBuffer, "type", "slope label")

        ceResultBuffer.AddResultBufferToResult(TheResultBuffer, "reference1", Me.ReferenceItem1.ToList)
        ceResultBuffer.AddResultBufferToResult(TheResultBuffer, "reference2", Me.ReferenceItem2.ToList)
        If _optText = "T" Then ceResultBuffer.AddResultBufferToResult(TheResultBuffer, "updated text", UpdateText.ToList)
        If _optArrow = "T" Then ceResultBuffer.AddStringToResult(TheResultBuffer, "leader arrow handle", Me.UpdateLeaderHandle)
        If _optBlock = "T" Then
            ceResultBuffer.AddStringToResult(TheResultBuffer, "slope block", Me.UpdateBlockHandle)
            If Me.UpdateBlockCOM IsNot Nothing Then ceResultBuffer.AddStringToResult(TheResultBuffer, "block name", Me.UpdateBlockCOM.Name)
        End If
        If Me.ReferenceLineHandle <> "" Then ceResultBuffer.AddStringToResult(TheResultBuffer, "distance pline", Me.ReferenceLineHandle)

        If Me.UpdateBlockCOM IsNot Nothing Then
            'See if the block has been moved
            Dim OldXPoint As Double = 0
            Dim OldYPoint As Double = 0

            Dim n As Integer
            Dim myAtt As Object()
            Dim cOMAttobj As AutoCAD.Interop.Common.AcadAttributeReference
            myAtt = UpdateBlockCOM.GetAttributes
            For n = 0 To UBound(myAtt)
                Dim objEnt = myAtt(n)
                If TypeOf (objEnt) Is AutoCAD.Interop.Common.AcadAttributeReference Then
                    cOMAttobj = objEnt

                    If cOMAttobj.TagString = "%GR" Then
                        OldXPoint = cOMAttobj.InsertionPoint(0)
                        OldYPoint = cOMAttobj.InsertionPoint(1)
                    End If
                End If
            Next

            ' Adds a "note" entry only when the %GR attribute has left its placed position.
            If Math.Abs(OldXPoint - Me._PlacedSlopeLabel_x) < 0.00001 And Math.Abs(OldYPoint - Me._PlacedSlopeLabel_y) < 0.00001 Then
            Else
                ceResultBuffer.AddStringToResult(TheResultBuffer, "note", "Slope Label has been moved - reactor will NOT move the slope label")
            End If
        End If

        Return TheResultBuffer

    End Function

    '------------------------------------------------------------------------------
    Public Sub Delete()

        ' Removes this key from every attached list, erases the text, leader and block it created,
        ' then removes the relationship's dictionary entry. The reference entities themselves are
        ' not erased.
        Dim ItemHandle As String

        'Delete from Attached Handles
        ItemHandle = ReferenceHandle1
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ItemHandle, Me.RelationshipKey)
        ItemHandle = ReferenceHandle2
        Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ItemHandle, Me.RelationshipKey)

        If Me.ReferenceLineHandle <> "" Then
            ItemHandle = ReferenceLineHandle
            Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ItemHandle, Me.RelationshipKey)
        End If

        ' The text is detached first and then deleted through Update_Text.
        If _optText = "T" Then
            ItemHandle = UpdateTextHandle
            Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", ItemHandle, Me.RelationshipKey)
            'Remove the update text dictionary listing because it won't happen automatically because the text still exists (only detaches but is deleted by this process anyway)

            If Me.UpdateText IsNot Nothing Then Me.UpdateText.Delete()
        End If

        If _optArrow = "T" Then
            ItemHandle = UpdateLeaderHandle
            Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", ItemHandle, Me.RelationshipKey)
            If Me.UpdateLeader IsNot Nothing Then
                Me.UpdateLeader.Delete()
            End If
        End If

        If _optBlock = "T" Then
            ItemHandle = UpdateBlockHandle
            Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", ItemHandle, Me.RelationshipKey)
            If Me.UpdateBlockCOM IsNot Nothing Then
                Me.UpdateBlockCOM.Delete()
            End If
        End If

        'This removes the relationship from the dictionary
        Call Util.Remove_From_Dictionary("ceRelationship", RelationshipKey)

    End Sub  'delete

    '------------------------------------------------------------------------------
    Property OptionDistance As Boolean
        Get
            ' The Option* properties convert between Boolean and the "T"/"F" strings. Setters only
            ' change the flag; UpdateRelationship and SaveRelationship apply it.
            If _optDistance = "T" Then OptionDistance = True Else OptionDistance = False
        End Get
        Set(value As Boolean)
            If value = True Then _optDistance = "T" Else _optDistance = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionPercent As Boolean
        Get
            If _optPercent = "T" Then OptionPercent = True Else OptionPercent = False
        End Get
        Set(value As Boolean)
            If value = True Then _optPercent = "T" Else _optPercent = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionAtSymbol As Boolean
        Get
            If _optAtSymbol = "T" Then OptionAtSymbol = True Else OptionAtSymbol = False
        End Get
        Set(value As Boolean)
            If value = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
        End Set

    End Property

    '------------------------------------------------------------------------------
    Property OptionDelta As Boolean
        Get
            If _optDelta = "T" Then OptionDelta = True Else OptionDelta = False
        End Get
        Set(value As Boolean)
            If value = True Then _optDelta = "T" Else _optDelta = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property LeaderLength As Double
        Get
            ' Read by UpdateRelationship to cap the leader; changing it reshapes the leader on the
            ' next update.
            Return _LeaderLength
        End Get
        Set(value As Double)
            Me._LeaderLength = value
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property LeaderArrowSize As Double
        Get
            ' Applied only when CreateLeader builds a leader, so existing leaders keep their
            ' arrowhead size.
            Return _LeaderArrowSize
        End Get
        Set(value As Double)
            Me._LeaderArrowSize = value
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property TextSize As Double
        Get
            ' Used only by CreateText when a text is created.
            Return _TextSize
        End Get
        Set(value As Double)
            Me._TextSize = value
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionSlope As Boolean
        Get
            If _optSlope = "T" Then OptionSlope = True Else OptionSlope = False
        End Get
        Set(value As Boolean)
            If value = True Then _optSlope = "T" Else _optSlope = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionBlock As Boolean
        Get
            If _optBlock = "T" Then OptionBlock = True Else OptionBlock = False
        End Get
        Set(value As Boolean)
            If value = True Then _optBlock = "T" Else _optBlock = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionArrow As Boolean
        Get
            If _optArrow = "T" Then OptionArrow = True Else OptionArrow = False
        End Get
        Set(value As Boolean)
            If value = True Then _optArrow = "T" Else _optArrow = "F"
        End Set
    End Property

    '------------------------------------------------------------------------------
    Property OptionText As Boolean
        Get
            If _optText = "T" Then OptionText = True Else OptionText = False
        End Get
        Set(value As Boolean)
            If value = True Then _optText = "T" Else _optText = "F"
        End Set
    End Property

    ''' <summary>
    ''' Sets the curve used to measure distance; Nothing clears it and restores straight-line
    ''' distance. OldReferenceLineHandle is left as it was, so the next SaveRelationship passes both
    ''' the old and the new curve handles.
    ''' </summary>
    Public Sub SetPline(ByVal acadEntity As AutoCAD.Interop.Common.AcadEntity)

        If Not IsNothing(acadEntity) Then
            ReferenceLineHandle = acadEntity.Handle
        Else
            ReferenceLineHandle = ""
        End If

    End Sub


End Class
