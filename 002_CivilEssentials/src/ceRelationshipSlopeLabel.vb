' Maintains a live slope label between two elevation references: it draws the label, either as
' text with an optional leader or as a grade block, computes distance and grade from the
' references, and stores its settings as XML. An instance is built in one of two ways. It can be
' rebuilt from stored XML, which turns saved handles back into drawing objects. It can also be
' made from picked Civil points or blocks, which draw new objects through CreateTextandLeader.
' UpdateRelationship recomputes the text, moves the drawn objects and ends in SaveRelationship.
' SaveRelationship rewrites the XML under RelationshipKey and moves handle registrations from the
' Old values to the current ones. The "T"/"F" option strings steer drawing, updating, saving and
' reporting alike, and the shared SuspendEvent flag is raised during drawing edits and then
' restored to the caller's value.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.Civil.ApplicationServices
Imports System.Runtime.InteropServices.Marshal

''' <summary>
''' One instance per stored slope label. Fields prefixed Old keep the values known when the instance
''' was loaded or created, and the unprefixed ones keep the current values. Both are passed to
''' WriteListOfAttachedRelationships so registrations follow a changed handle or key.
''' </summary>
Class ceRelationshipSlopeLabel
    ''' <summary>
    ''' Broken flag, set by the XML constructor, by the Catch in UpdateRelationship and by IsBroken.
    ''' In this class it is cleared only by TryToRecreateSlopeLabel.
    ''' </summary>
    Public _isRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons are appended behind a separator, so several failures read as one line of text;
    ''' nothing in this class resets it.
    ''' </summary>
    Public _isRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' XMLDefinition is the RELATIONSHIP root element of xmlDoc; CreateXMLDefinition replaces both
    ''' with a new document on every save.
    ''' </summary>
    Private xmlDoc As System.Xml.XmlDocument
    Private XMLDefinition As System.Xml.XmlNode
    ''' <summary>
    ''' Read from METHOD by the XML constructor and set to "SLOPELABEL" by the picking constructors;
    ''' CreateXMLDefinition writes "SLOPELABEL" as a literal either way.
    ''' </summary>
    Private RelationshipMethod As String
    ''' <summary>
    ''' RelationshipKey names the XML entry in the ceRelationship dictionary. CreateText sets it to
    ''' the text's update key and CreateBlock sets it to the block handle plus "-%slope", so it
    ''' follows whichever of them ran last.
    ''' </summary>
    Private OldRelationshipKey, RelationshipKey As String
    ''' <summary>
    ''' Handles of the two references and of the optional measuring line as first loaded; Nothing
    ''' for a relationship that has never been saved.
    ''' </summary>
    Private OldReferenceHandle1, OldReferenceHandle2, OldReferenceLineHandle As String
    Private ReferenceHandle1, ReferenceHandle2, ReferenceLineHandle As String
    ''' <summary>
    ''' Wrapper around the label text; used only when the text option is "T".
    ''' </summary>
    Private UpdateText As Update_Text
    ''' <summary>
    ''' Handle pairs for the drawn objects; the current values change whenever CreateText,
    ''' CreateLeader or CreateBlock draws a new object.
    ''' </summary>
    Private OldUpdateTextHandle, UpdateTextHandle As String
    Private OldUpdateLeaderHandle, UpdateLeaderHandle As String
    Private OldUpdateBlockHandle, UpdateBlockHandle As String
    ''' <summary>
    ''' Live COM objects for the leader and the grade block; UpdateBlockCOM is swapped for the new
    ''' reference whenever CreateBlock redraws the block.
    ''' </summary>
    Private UpdateLeader As AcadLeader
    Private UpdateBlockCOM As AcadBlockReference
    ''' <summary>
    ''' The two elevation references; UpdateRelationship reads their X, y and Z for every distance,
    ''' grade and direction it computes.
    ''' </summary>
    Private ReferenceItem1, ReferenceItem2 As Reference_ItemXYZ
    ''' <summary>
    ''' Options are kept as the strings "T" or "F", the same form written to and read from the XML.
    ''' Any other value, including Nothing when an element was missing, counts as off everywhere in
    ''' this class.
    ''' </summary>
    Private _optBlock, _optText, _optArrow As String
    Private _optSlope, _optDistance, _optPercent, _optAtSymbol, _optDelta As String
    ''' <summary>
    ''' Text height used when new text is drawn.
    ''' </summary>
    Private _TextSize As Double
    ''' <summary>
    ''' Position of the block's %GR attribute as last placed by this code. UpdateRelationship,
    ''' ToDescription and ToList compare the attribute against it to tell whether the user has moved
    ''' the label.
    ''' </summary>
    Private _PlacedSlopeLabel_x, _PlacedSlopeLabel_y As Double
    ''' <summary>
    ''' LeaderLength caps the drawn leader span; LeaderArrowSize is applied when a leader is
    ''' created.
    ''' </summary>
    Private _LeaderLength, _LeaderArrowSize As Double

    ''' <summary>
    ''' Returns the two reference handles, with the measuring-line handle added as a third element
    ''' when one is set.
    ''' </summary>
    ReadOnly Property ReferenceItems As String()
        Get
            Dim strReferenceHandles(1) As String
            strReferenceHandles(0) = ReferenceItem1.ItemHandle
            strReferenceHandles(1) = ReferenceItem2.ItemHandle
            If ReferenceLineHandle <> "" Then
                ReDim Preserve strReferenceHandles(2)
                strReferenceHandles(2) = ReferenceLineHandle
            End If
            Return strReferenceHandles
        End Get
    End Property

    ''' <summary>
    ''' Gathers handles of the drawn objects in the order block, text, leader, adding each only when
    ''' its option is "T". The array is grown with ReDim Preserve each time an object is added.
    ''' </summary>
    ReadOnly Property UpdateItems As String()
        Get
            Dim IndexCount As Integer = 1
            Dim CalcHandles() As String
            If _optBlock = "T" Then
                ReDim Preserve CalcHandles(IndexCount)
                CalcHandles(IndexCount) = UpdateBlockCOM.Handle
                IndexCount += 1
            End If
            If _optText = "T" Then
                ReDim Preserve CalcHandles(IndexCount)
                CalcHandles(IndexCount) = UpdateText.ItemHandle
                IndexCount += 1
            End If
            If _optArrow = "T" Then
                ReDim Preserve CalcHandles(IndexCount)
                CalcHandles(IndexCount) = UpdateLeader.Handle
                IndexCount += 1
            End If
            Return CalcHandles
        End Get
    End Property

    ''' <summary>
    ''' Current dictionary key; it changes when CreateText or CreateBlock draws a new object.
    ''' </summary>
    Function Key() As String
        Return RelationshipKey
    End Function

    ''' <summary>
    ''' Rebuilds a relationship from stored XML whose first child is the RELATIONSHIP element. Each
    ''' part is loaded on its own. An invalid reference, text, leader or block marks the
    ''' relationship broken and appends a reason, but loading goes on, so the options and sizes are
    ''' still filled. The object can then still be described, saved or recreated.
    ''' </summary>
    Sub New(ByVal MyXMLDoc As System.Xml.XmlDocument, ByVal strRelationshipKey As String)

        RelationshipKey = strRelationshipKey
        ' The old key starts equal to the current one, so a later save that produces a new key can
        ' move the registrations away from the loaded key.
        OldRelationshipKey = strRelationshipKey
        xmlDoc = MyXMLDoc
        XMLDefinition = xmlDoc.FirstChild

        Dim oNode As System.Xml.XmlNode
        oNode = XMLDefinition.SelectSingleNode("METHOD")
        ' METHOD is read without a Nothing check, unlike every other element here, so stored
        ' definitions are expected to contain it.
        RelationshipMethod = oNode.InnerText

        oNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM1")
        If oNode IsNot Nothing Then
            Try
                ' Reference_ItemXYZ parses its own node; any exception it throws is caught and
                ' recorded as an invalid reference.
                ReferenceItem1 = New Reference_ItemXYZ(oNode)
            Catch

                _isRelationshipBroken = True
                _isRelationshipBrokenReason &= "  ||  Reference Item1 is invalid"
            End Try
            ' Handles are copied only when parsing succeeded; otherwise both stay Nothing.
            If ReferenceItem1 IsNot Nothing Then
                ReferenceHandle1 = ReferenceItem1.ItemHandle
                OldReferenceHandle1 = ReferenceItem1.ItemHandle
            End If
        End If

        oNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM2")
        If oNode IsNot Nothing Then
            Try
                ReferenceItem2 = New Reference_ItemXYZ(oNode)
            Catch

                _isRelationshipBroken = True
                _isRelationshipBrokenReason &= "  ||  Reference Item2 is invalid"
            End Try
            If ReferenceItem2 IsNot Nothing Then
                ReferenceHandle2 = ReferenceItem2.ItemHandle
                OldReferenceHandle2 = ReferenceItem2.ItemHandle
            End If
        End If

        oNode = XMLDefinition.SelectSingleNode("REFERENCE_LINE")
        If oNode IsNot Nothing Then
            ' The measuring line is stored as a bare handle string. An empty value, like an absent
            ' element, means distances are measured in a straight line.
            ReferenceLineHandle = oNode.InnerText
            OldReferenceLineHandle = oNode.InnerText
        Else
            ReferenceLineHandle = ""
            OldReferenceLineHandle = ""
        End If

        Dim acadApp = ceApp.AcadCOMApp
        Dim acadDoc = acadApp.ActiveDocument
        ' The update fields are cleared first, so an absent UPDATE_TEXT element leaves no text
        ' object and empty handles.
        UpdateText = Nothing : UpdateTextHandle = "" : OldUpdateTextHandle = ""
        oNode = XMLDefinition.SelectSingleNode("UPDATE_TEXT")
        If oNode IsNot Nothing Then
            Try
                UpdateText = New Update_Text(oNode)
            Catch
                _isRelationshipBroken = True
                _isRelationshipBrokenReason &= "  ||  UpdateTextXML is invalid"
            End Try
            If UpdateText IsNot Nothing Then
                UpdateTextHandle = UpdateText.ItemHandle
                OldUpdateTextHandle = UpdateText.ItemHandle
            End If
        End If

        UpdateLeader = Nothing : UpdateLeaderHandle = "" : OldUpdateLeaderHandle = ""
        oNode = XMLDefinition.SelectSingleNode("UPDATE_LEADER")
        If oNode IsNot Nothing Then
            ' The leader is stored as a HANDLE child and resolved to a live entity through the
            ' Civil COM document. A handle that cannot be resolved, or an entity of another type,
            ' breaks the relationship and leaves UpdateLeader as Nothing.
            Dim oNode_LeaderHandle As System.Xml.XmlNode = oNode.SelectSingleNode("HANDLE")
            If oNode_LeaderHandle IsNot Nothing Then
                UpdateLeaderHandle = oNode_LeaderHandle.InnerText
                OldUpdateLeaderHandle = oNode_LeaderHandle.InnerText
                Dim entMy As AcadEntity
                Try
                    entMy = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateLeaderHandle)
                Catch
                    entMy = Nothing
                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason &= "  ||  Update Leader Handle can't find entity"
                End Try
                If entMy IsNot Nothing Then
                    ' The ObjectName test comes before the assignment because the field is typed
                    ' AcadLeader.
                    If entMy.ObjectName = "AcDbLeader" Then
                        UpdateLeader = entMy
                    Else
                        _isRelationshipBroken = True
                        _isRelationshipBrokenReason &= "  ||  Update Leader Entity isn't a AcDBLeader"
                    End If
                End If
            End If
        End If

        UpdateBlockHandle = "" : OldUpdateBlockHandle = "" : UpdateBlockCOM = Nothing
        oNode = XMLDefinition.SelectSingleNode("UPDATE_BLOCK")
        If oNode IsNot Nothing Then
            ' The block is resolved the same way as the leader, by its HANDLE child, and is
            ' accepted only when ObjectName is AcDbBlockReference.
            Dim oNode_BlockHandle As System.Xml.XmlNode = oNode.SelectSingleNode("HANDLE")
            If oNode_BlockHandle IsNot Nothing Then
                UpdateBlockHandle = oNode_BlockHandle.InnerText
                OldUpdateBlockHandle = oNode_BlockHandle.InnerText
                Dim entMy As AcadEntity
                Try
                    entMy = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateBlockHandle)
                Catch
                    entMy = Nothing

                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason &= "  ||  Update Block Handle can't find entity"
                End Try
                If entMy IsNot Nothing Then
                    If entMy.ObjectName = "AcDbBlockReference" Then
                        UpdateBlockCOM = entMy

                    Else

                        _isRelationshipBroken = True
                        _isRelationshipBrokenReason &= "  ||  Update Block Handle isn't AcDbBlockReference"
                    End If
                End If
            End If
        End If

        ' Each option is read only when its element exists; a missing one keeps Nothing, which the
        ' Option properties and every "T" test treat as off.
        oNode = XMLDefinition.SelectSingleNode("OPTION_BLOCK")
        If oNode IsNot Nothing Then _optBlock = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_ARROW")
        If oNode IsNot Nothing Then _optArrow = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_TEXT")
        If oNode IsNot Nothing Then _optText = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_DISTANCE")
        If oNode IsNot Nothing Then _optDistance = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_GRADE")
        If oNode IsNot Nothing Then _optPercent = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_ATSYMBOL")
        If oNode IsNot Nothing Then _optAtSymbol = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_SLOPE")
        If oNode IsNot Nothing Then _optSlope = oNode.InnerText
        oNode = XMLDefinition.SelectSingleNode("OPTION_DELTA")
        If oNode IsNot Nothing Then _optDelta = oNode.InnerText

        ' Numbers are parsed with CDbl, which follows the current culture. This matches the
        ' implicit Double-to-String conversion CreateXMLDefinition uses when it writes them.
        oNode = XMLDefinition.SelectSingleNode("LEADER_LENGTH")
        If oNode IsNot Nothing Then _LeaderLength = CDbl(oNode.InnerText)
        oNode = XMLDefinition.SelectSingleNode("LEADER_ARROWSIZE")
        If oNode IsNot Nothing Then _LeaderArrowSize = CDbl(oNode.InnerText)

        oNode = XMLDefinition.SelectSingleNode("TEXTSIZE")
        If oNode IsNot Nothing Then _TextSize = CDbl(oNode.InnerText)
        oNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_X")
        If oNode IsNot Nothing Then _PlacedSlopeLabel_x = CDbl(oNode.InnerText)
        oNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_Y")
        If oNode IsNot Nothing Then _PlacedSlopeLabel_y = CDbl(oNode.InnerText)


        If _isRelationshipBroken Then
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Creates a new text-style label between two Civil points. The text is always drawn, the
    ''' leader only when optArrow is set, and no block is used.
    ''' </summary>
    Sub New(ByVal ReferencePoint1 As AeccPoint, ByVal ReferencePoint2 As AeccPoint, _
            ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
            ByVal optArrow As Boolean, ByVal optSlope As Boolean, ByVal optDelta As Boolean, _
            ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double, _
            ByVal ReferenceLine As AcadEntity)

        ' The caller's SuspendEvent value is kept in R and restored at the end, so this
        ' constructor leaves the flag as it found it.
        Dim R As Boolean = SuspendEvent
        SuspendEvent = True


        If optDistance = True Then
            _optDistance = "T"
        Else
            _optDistance = "F"
        End If
        If optPercent = True Then
            _optPercent = "T"
        Else
            _optPercent = "F"
        End If
        If optAtSymbol = True Then
            _optAtSymbol = "T"
        Else
            _optAtSymbol = "F"
        End If
        If optSlope = True Then
            _optSlope = "T"
        Else
            _optSlope = "F"
        End If
        If optDelta = True Then
            _optDelta = "T"
        Else
            _optDelta = "F"
        End If
        If optArrow = True Then
            _optArrow = "T"
        Else
            _optArrow = "F"
        End If
        ' All options must be set before the CreateTextandLeader call below, because that call
        ' chooses what to draw from them.
        _optBlock = "F"
        _optText = "T"

        _LeaderLength = LeaderLength
        _LeaderArrowSize = LeaderArrowSize

        _TextSize = TextSize

        ' Old values are Nothing to mark a relationship that has never been saved.
        ' SaveRelationship passes them to WriteListOfAttachedRelationships as the previous handles
        ' and key.
        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        ' Points are flattened to Z = 0 for drawing; elevations are taken later from the reference
        ' items, not from these points.
        Dim acStartPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
        Dim acEndPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)

        ' Drawing comes before the references are built. It needs only the points and options, and
        ' it sets RelationshipKey, the update handles and the placement fields.
        Call CreateTextandLeader(acStartPoint, acEndPoint)

        RelationshipMethod = "SLOPELABEL"

        ' Each reference is built from its point with "ELEV". Later updates read X, y and Z from
        ' these items.
        ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
        ReferenceHandle1 = ReferenceItem1.ItemHandle
        ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
        ReferenceHandle2 = ReferenceItem2.ItemHandle
        ' A line of Nothing leaves an empty handle, which makes UpdateRelationship use the
        ' straight distance.
        If Not ReferenceLine Is Nothing Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If
        SuspendEvent = R

    End Sub

    ''' <summary>
    ''' Creates a block-style label between two Civil points. Slope is forced on, text and leader
    ''' are off, and the leader sizes are zero, so only the grade block is drawn and updated.
    ''' </summary>
    Sub New(ByVal ReferencePoint1 As AeccPoint, ByVal ReferencePoint2 As AeccPoint, _
            ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
             ByVal optDelta As Boolean, ByVal argTextSize As Double, ByVal ReferenceLine As AcadEntity)

        Dim R As Boolean = SuspendEvent
        SuspendEvent = True

        If optDistance = True Then
            _optDistance = "T"
        Else
            _optDistance = "F"
        End If
        If optPercent = True Then
            _optPercent = "T"
        Else
            _optPercent = "F"
        End If
        If optAtSymbol = True Then
            _optAtSymbol = "T"
        Else
            _optAtSymbol = "F"
        End If

        If optDelta = True Then
            _optDelta = "T"
        Else
            _optDelta = "F"
        End If

        ' In block mode the slope is always on, since the %GR attribute of the block is the only
        ' place the label string is written.
        _optSlope = "T"

        _optArrow = "F"
        _optText = "F"
        _optBlock = "T"

        ' Leader sizes are zeroed because no leader is drawn in block mode.
        _LeaderLength = 0
        _LeaderArrowSize = 0

        _TextSize = argTextSize

        OldRelationshipKey = Nothing
        OldReferenceHandle1 = Nothing
        OldReferenceHandle2 = Nothing
        OldReferenceLineHandle = Nothing
        OldUpdateTextHandle = Nothing
        OldUpdateLeaderHandle = Nothing
        OldUpdateBlockHandle = Nothing

        Dim acStartPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
        Dim acEndPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)

        ' With the block option on, CreateTextandLeader inserts lab_gr_u at the first point and
        ' takes the placement from its %GR attribute.
        Call CreateTextandLeader(acStartPoint, acEndPoint)

        RelationshipMethod = "SLOPELABEL"

        ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
        ReferenceHandle1 = ReferenceItem1.ItemHandle
        ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
        ReferenceHandle2 = ReferenceItem2.ItemHandle
        If Not ReferenceLine Is Nothing Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If
        SuspendEvent = R

    End Sub

    ''' <summary>
    ''' Same text-style label as the first picking constructor, but the references read attribute
    ''' values of two block references named by the attribute arguments. Drawing positions come from
    ''' each block's insertion point.
    ''' </summary>
    Sub New(ByVal ReferenceBlock1 As AcadBlockReference, ByVal Reference1AttributeName As String, _
        ByVal ReferenceBlock2 As AcadBlockReference, ByVal Reference2AttributeName As String, _
        ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
            ByVal optArrow As Boolean, ByVal optSlope As Boolean, ByVal optDelta As Boolean, _
            ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double, _
            ByVal ReferenceLine As AcadEntity)

        Dim R As Boolean = SuspendEvent
        SuspendEvent = True


        If optDistance = True Then
            _optDistance = "T"
        Else
            _optDistance = "F"
        End If
        If optPercent = True Then
            _optPercent = "T"
        Else
            _optPercent = "F"
        End If
        If optAtSymbol = True Then
            _optAtSymbol = "T"
        Else
            _optAtSymbol = "F"
        End If
        If optSlope = True Then
            _optSlope = "T"
        Else
            _optSlope = "F"
        End If
        If optDelta = True Then
            _optDelta = "T"
        Else
            _optDelta = "F"
        End If
        If optArrow = True Then
            _optArrow = "T"
        Else
            _optArrow = "F"
        End If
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

        ' InsertionPoint is a COM array of X, Y and Z; only X and Y are used, and Z is set to 0.
        Dim acStartPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
        Dim acEndPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)

        Call CreateTextandLeader(acStartPoint, acEndPoint)

        RelationshipMethod = "SLOPELABEL"

        ' The references keep the block and attribute name, so later updates read the elevation
        ' from the attribute rather than from a Civil point.
        ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
        ReferenceHandle1 = ReferenceItem1.ItemHandle
        ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
        ReferenceHandle2 = ReferenceItem2.ItemHandle
        If Not ReferenceLine Is Nothing Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If

        SuspendEvent = R

    End Sub

    ''' <summary>
    ''' Block-style label between two block references. As with the block-style point constructor,
    ''' slope and block are on, text and leader are off, and both leader sizes are zero.
    ''' </summary>
    Sub New(ByVal ReferenceBlock1 As AcadBlockReference, ByVal Reference1AttributeName As String, _
            ByVal ReferenceBlock2 As AcadBlockReference, ByVal Reference2AttributeName As String, _
             ByVal optDistance As Boolean, ByVal optPercent As Boolean, ByVal optAtSymbol As Boolean, _
             ByVal optDelta As Boolean, ByVal TextSize As Double, ByVal ReferenceLine As AcadEntity)

        Dim R As Boolean = SuspendEvent
        SuspendEvent = True


        If optDistance = True Then
            _optDistance = "T"
        Else
            _optDistance = "F"
        End If
        If optPercent = True Then
            _optPercent = "T"
        Else
            _optPercent = "F"
        End If
        If optAtSymbol = True Then
            _optAtSymbol = "T"
        Else
            _optAtSymbol = "F"
        End If
        If optDelta = True Then
            _optDelta = "T"
        Else
            _optDelta = "F"
        End If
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

        Dim acStartPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
        Dim acEndPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)

        ' Draws lab_gr_u at the first block's insertion point, and sets UpdateBlockCOM and the key
        ' from the new block.
        Call CreateTextandLeader(acStartPoint, acEndPoint)

        RelationshipMethod = "SLOPELABEL"

        ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
        ReferenceHandle1 = ReferenceItem1.ItemHandle
        ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
        ReferenceHandle2 = ReferenceItem2.ItemHandle
        If Not ReferenceLine Is Nothing Then
            ReferenceLineHandle = ReferenceLine.Handle
        Else
            ReferenceLineHandle = ""
        End If

        SuspendEvent = R

    End Sub

    ''' <summary>
    ''' Builds a new XML document from the current state instead of editing the loaded one, so an
    ''' element for an option that was switched off disappears on the next save. Update elements are
    ''' written only when their option is "T" and their object exists, while options, sizes and
    ''' placement are always written. The element order differs from the order the XML constructor
    ''' reads in, which does not matter because it looks each element up by name.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim R As Boolean = SuspendEvent
        SuspendEvent = True

        Dim strXML_def As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New System.Xml.XmlDocument
        xmlDoc.LoadXml(strXML_def)

        Dim XMLnode_METHOD As System.Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        XMLnode_METHOD.InnerText = "SLOPELABEL"

        Dim XMLnode_Reference_Item1 As System.Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM1")
        ' Copies the inner XML of the reference's own node definition, so its content follows the
        ' format Reference_ItemXYZ reads back in its constructor.
        XMLnode_Reference_Item1.InnerXml = ReferenceItem1.XMLNodeDefinition.InnerXml

        Dim XMLnode_Reference_Item2 As System.Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM2")
        XMLnode_Reference_Item2.InnerXml = ReferenceItem2.XMLNodeDefinition.InnerXml

        Dim XMLnode_Reference_Line As System.Xml.XmlElement = xmlDoc.CreateElement("REFERENCE_LINE")
        ' An empty handle is still written, giving an empty REFERENCE_LINE element that reads back
        ' as no line.
        XMLnode_Reference_Line.InnerText = ReferenceLineHandle

        xmlDoc.FirstChild.AppendChild(XMLnode_METHOD)
        xmlDoc.FirstChild.AppendChild(XMLnode_Reference_Item1)
        xmlDoc.FirstChild.AppendChild(XMLnode_Reference_Item2)
        xmlDoc.FirstChild.AppendChild(XMLnode_Reference_Line)

        Dim XMLnode_UpdateText As System.Xml.XmlElement = xmlDoc.CreateElement("UPDATE_TEXT")
        If _optText = "T" Then
            If UpdateText IsNot Nothing Then
                XMLnode_UpdateText.InnerXml = UpdateText.XMLNodeDefinition.InnerXml
                xmlDoc.FirstChild.AppendChild(XMLnode_UpdateText)

            End If
        End If

        Dim XMLnode_Update_Leader As System.Xml.XmlElement = xmlDoc.CreateElement("UPDATE_LEADER")
        If _optArrow = "T" Then
            If UpdateLeader IsNot Nothing Then
                Dim XMLnode_leader_Handle As System.Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
                ' The leader handle goes in through InnerXml. Handles are hexadecimal strings, so
                ' they contain no markup characters.
                XMLnode_leader_Handle.InnerXml = UpdateLeader.Handle
                XMLnode_Update_Leader.AppendChild(XMLnode_leader_Handle)

                xmlDoc.FirstChild.AppendChild(XMLnode_Update_Leader)

            End If
        End If

        Dim XMLnode_Update_Block As System.Xml.XmlElement = xmlDoc.CreateElement("UPDATE_BLOCK")
        If _optBlock = "T" Then
            If UpdateBlockCOM IsNot Nothing Then
                Dim XMLnode_Block_Handle As System.Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
                ' The block handle is stored the same way as the leader handle, so the XML
                ' constructor can resolve both with HandleToObject.
                XMLnode_Block_Handle.InnerXml = UpdateBlockCOM.Handle
                XMLnode_Update_Block.AppendChild(XMLnode_Block_Handle)
                xmlDoc.FirstChild.AppendChild(XMLnode_Update_Block)
            End If
        End If

        Dim XMLnode_optBlock As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_BLOCK")
        Dim XMLnode_optArrow As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_ARROW")
        Dim XMLnode_optText As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_TEXT")
        Dim XMLnode_optDistance As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_DISTANCE")
        Dim XMLnode_optPercent As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_GRADE")
        Dim XMLnode_optAtSymbol As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_ATSYMBOL")
        Dim XMLnode_optSlope As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_SLOPE")
        Dim XMLnode_optDelta As System.Xml.XmlElement = xmlDoc.CreateElement("OPTION_DELTA")
        Dim XMLnode_LeaderLength As System.Xml.XmlElement = xmlDoc.CreateElement("LEADER_LENGTH")
        Dim XMLnode_LeaderArrowSize As System.Xml.XmlElement = xmlDoc.CreateElement("LEADER_ARROWSIZE")
        Dim XMLnode_TextSize As System.Xml.XmlElement = xmlDoc.CreateElement("TEXTSIZE")

        Dim XMLnode_PlacedSlopeLabel_x As System.Xml.XmlElement = xmlDoc.CreateElement("PLACEDSLOPELABEL_X")
        Dim XMLnode_PlacedSlopeLabel_y As System.Xml.XmlElement = xmlDoc.CreateElement("PLACEDSLOPELABEL_Y")

        ' Option strings are written as held; a Nothing option is written as an empty element,
        ' which reads back as off.
        XMLnode_optBlock.InnerText = _optBlock
        XMLnode_optArrow.InnerText = _optArrow
        XMLnode_optText.InnerText = _optText
        XMLnode_optDistance.InnerText = _optDistance
        XMLnode_optPercent.InnerText = _optPercent
        XMLnode_optAtSymbol.InnerText = _optAtSymbol
        XMLnode_optSlope.InnerText = _optSlope
        XMLnode_optDelta.InnerText = _optDelta
        ' Doubles convert implicitly to strings here, and the XML constructor parses them back
        ' with CDbl.
        XMLnode_LeaderLength.InnerText = _LeaderLength
        XMLnode_LeaderArrowSize.InnerText = _LeaderArrowSize
        XMLnode_TextSize.InnerText = _TextSize
        XMLnode_PlacedSlopeLabel_x.InnerText = _PlacedSlopeLabel_x
        XMLnode_PlacedSlopeLabel_y.InnerText = _PlacedSlopeLabel_y

        xmlDoc.FirstChild.AppendChild(XMLnode_optArrow)
        xmlDoc.FirstChild.AppendChild(XMLnode_optBlock)
        xmlDoc.FirstChild.AppendChild(XMLnode_optText)
        xmlDoc.FirstChild.AppendChild(XMLnode_optDistance)
        xmlDoc.FirstChild.AppendChild(XMLnode_optPercent)
        xmlDoc.FirstChild.AppendChild(XMLnode_optAtSymbol)
        xmlDoc.FirstChild.AppendChild(XMLnode_optSlope)
        xmlDoc.FirstChild.AppendChild(XMLnode_optDelta)
        xmlDoc.FirstChild.AppendChild(XMLnode_LeaderLength)
        xmlDoc.FirstChild.AppendChild(XMLnode_LeaderArrowSize)
        xmlDoc.FirstChild.AppendChild(XMLnode_TextSize)
        xmlDoc.FirstChild.AppendChild(XMLnode_PlacedSlopeLabel_x)
        xmlDoc.FirstChild.AppendChild(XMLnode_PlacedSlopeLabel_y)

        ' XMLDefinition is pointed at the new root so that later reads see the state that was just
        ' saved.
        XMLDefinition = xmlDoc.FirstChild
        SuspendEvent = R

    End Sub

    ''' <summary>
    ''' Redraws the text and leader from the reference items, but only when both references are
    ''' present and not broken. It returns early when a block object is already resolved, so a block
    ''' label whose block could not be found gets a new block. On success it clears the broken flag.
    ''' Nothing is saved here; the new handles reach the dictionary only through a following
    ''' SaveRelationship or UpdateRelationship.
    ''' </summary>
    Sub TryToRecreateSlopeLabel()
        If ReferenceItem1 Is Nothing Then
            Exit Sub
        End If
        If ReferenceItem2 Is Nothing Then
            Exit Sub
        End If
        If ReferenceItem1.IsBroken Then
            Exit Sub
        End If
        If ReferenceItem2.IsBroken Then
            Exit Sub
        End If
        If UpdateBlockCOM IsNot Nothing Then
            Exit Sub
        End If


        ' New objects are drawn from the stored reference positions at Z = 0, the same way the
        ' picking constructors draw from their points.
        Dim acStartPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceItem1.X, ReferenceItem1.y, 0)
        Dim acEndPoint As New Autodesk.AutoCAD.Geometry.Point3d(ReferenceItem2.X, ReferenceItem2.y, 0)
        Call CreateTextandLeader(acStartPoint, acEndPoint)
        _isRelationshipBroken = False

    End Sub

    ''' <summary>
    ''' Draws whatever the options select, in the order block, text, leader, all starting from
    ''' StartPoint. The placement fields first take StartPoint. When a block is drawn, they are
    ''' replaced by the position of its %GR attribute, which is what UpdateRelationship later
    ''' compares against.
    ''' </summary>
    Private Sub CreateTextandLeader(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d)

        _PlacedSlopeLabel_x = StartPoint.X
        _PlacedSlopeLabel_y = StartPoint.Y

        If _optBlock = "T" Then
            ' OldLongID 0 makes CreateBlock insert a new reference rather than replace an existing
            ' one.
            Call CreateBlock("lab_gr_u", StartPoint, 0)

            Dim myObjectAttribRef As AcadAttributeReference
            ' When CreateBlock could not produce a block, UpdateBlockCOM stays Nothing; the empty
            ' array then has UBound -1 and the loop does not run.
            Dim myObjects() As Object = If(UpdateBlockCOM Is Nothing, New Object() {}, CType(UpdateBlockCOM.GetAttributes, Object()))
            Dim idx As Integer = UBound(myObjects)
            For i As Integer = 0 To idx
                If TypeOf myObjects(i) Is AcadAttributeReference Then
                    myObjectAttribRef = CType(myObjects(i), AcadAttributeReference)
                    If myObjectAttribRef.TagString = "%GR" Then
                        _PlacedSlopeLabel_x = myObjectAttribRef.InsertionPoint(0)
                        _PlacedSlopeLabel_y = myObjectAttribRef.InsertionPoint(1)
                    End If
                End If
            Next
            Erase myObjects
            myObjectAttribRef = Nothing

        End If

        ' With both text and block options on, CreateText runs after CreateBlock, so the key taken
        ' from the text wins.
        If _optText = "T" Then
            Call CreateText(StartPoint, EndPoint)
        End If

        If _optArrow = "T" Then
            Call CreateLeader(StartPoint, EndPoint)
        End If

    End Sub

    ''' <summary>
    ''' Adds a DBText reading "0" at StartPoint in model space through an open-close transaction. It
    ''' then gets the COM wrapper to set the alignment and wraps the text in Update_Text. The "0" is
    ''' a placeholder that UpdateRelationship replaces with the computed label.
    ''' </summary>
    Private Sub CreateText(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d)

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Start a transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction

        ' Open the Block table for read
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

        ' Open the Block table record Model space for write
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        Dim acText As DBText = Nothing
        Dim acObjId As ObjectId

        ' Add the new object to the block table record and the transaction
        Try

            acText = New DBText()
            acText.TextString = "0"
            acText.Position = StartPoint
            acText.Height = _TextSize
            ' Annotative is switched off, so _TextSize is used as a plain drawing height.
            acText.Annotative = AnnotativeStates.False
            acText.Height = _TextSize
            acObjId = acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            ' The transaction is committed before the COM lookup below, because the COM document
            ' can only find the text once it is in the database.
            acTrans.Commit()


        Catch
            acTrans.Abort()
        End Try
        acTrans.Dispose()
        Dim acObjId_DB As ObjectId
        acObjId_DB = acText.ObjectId


        Dim acadObject = Nothing
        Dim acadtext As AcadText = Nothing
        Try
            Dim acadApp = ceApp.AcadCOMApp
            Dim acadAppa = ceApp.AeccCOMApp
            Dim acadDoc = CType(acadAppa.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
            ' The COM document looks objects up by the old-style id pointer value; this is how the
            ' .NET text created above becomes an AcadText.
            acadObject = acadDoc.ObjectIdToObject(acObjId_DB.OldIdPtr.ToInt64)
            If TypeOf acadObject Is AcadText Then
                acadtext = acadObject
                ' Bottom-center alignment is set through COM after the commit. UpdateRelationship
                ' later places the text at the midpoint between the references.
                acadtext.Alignment = AcAlignment.acAlignmentBottomCenter
            End If
        Catch
            ' When the COM lookup fails, UpdateText, its handle and the key keep their previous
            ' values.
            Exit Sub
        End Try
        UpdateText = New Update_Text(acadtext)
        UpdateTextHandle = UpdateText.ItemHandle
        ' For text labels the dictionary key comes from the text's update key, so it changes
        ' whenever the text is redrawn.
        RelationshipKey = UpdateText.UpdateKey

    End Sub

    ''' <summary>
    ''' Draws a two-vertex leader from StartPoint to EndPoint in model space. It then resolves the
    ''' COM wrapper to set the arrowhead size and record the handle. These vertices are provisional,
    ''' because UpdateRelationship rewrites the coordinates to the computed span.
    ''' </summary>
    Private Sub CreateLeader(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Start a transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction

        ' Open the Block table for read
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

        ' Open the Block table record Model space for write
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        Dim acLeader As Leader = Nothing
        Dim acObjId As ObjectId

        ' Add the new object to the block table record and the transaction
        Try

            acLeader = New Leader()
            acLeader.AppendVertex(StartPoint)
            acLeader.AppendVertex(EndPoint)
            acObjId = acBlkTblRec.AppendEntity(acLeader)
            acTrans.AddNewlyCreatedDBObject(acLeader, True)
            acTrans.Commit()

        Catch
            acTrans.Abort()
        End Try
        acTrans.Dispose()

        Dim acadObject = Nothing
        Try
            Dim acadApp = ceApp.AcadCOMApp
            Dim acadAppa = ceApp.AeccCOMApp
            Dim acadDoc = CType(acadAppa.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
            ' The same old-id lookup as in CreateText turns the committed Leader into an
            ' AcadLeader.
            acadObject = acadDoc.ObjectIdToObject(acLeader.ObjectId.OldIdPtr.ToInt64)
            If TypeOf acadObject Is AcadLeader Then
                UpdateLeader = CType(acadObject, AcadLeader)
                ' The arrowhead size is set only here, so changing LeaderArrowSize later affects
                ' only leaders drawn afterward.
                UpdateLeader.ArrowheadSize = _LeaderArrowSize
                UpdateLeaderHandle = UpdateLeader.Handle
            End If
        Catch
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a reference to BlockName at thePoint in model space. When the drawing lacks the
    ''' definition, it first loads BlockName.dwg from the support path. The reference is scaled from
    ''' the Civil drawing scale and given attribute references built from the definition. With a
    ''' nonzero OldLongID it takes the place of the block at UpdateBlockHandle, so the new reference
    ''' keeps the old handle. Afterward UpdateBlockCOM, UpdateBlockHandle and RelationshipKey
    ''' describe the new block.
    ''' </summary>
    Sub CreateBlock(ByVal BlockName As String, ByVal thePoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal OldLongID As Long)

        ' first find the block


        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acBlkRef As BlockReference = Nothing

        ' The active document is locked with ProtectedAutoWrite for the whole insertion; the lock
        ' is released when the Using block ends.
        Using DocumentLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, True)
            Dim acCurDoc = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb = acCurDoc.Database

            ' A side database receives the DWG file when the definition has to be loaded; the
            ' Using disposes it on every path.
            Using acDbDblTemp As Database = New Database(False, False)
                Try
                    ' Start a transaction
                    Using acTrans As Transaction = acCurDoc.TransactionManager.StartTransaction()

                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDoc.Database.BlockTableId, _
                                                               OpenMode.ForRead)

                    Dim acObjId As ObjectId

                    ' The table is searched for BlockName, but a definition loaded below is
                    ' inserted under the file name with ".dwg". This is why UpdateRelationship
                    ' checks the block name in both forms.
                    If acBlkTbl.Has(BlockName) = False Then
                        Dim myfilename As String = BlockName & ".dwg"
                        Dim myFullFileName As String

                        Try 'find the block file
                            ' FindFile searches the host's support paths and throws when the file
                            ' is not found. That case shows a message and leaves the method
                            ' without drawing anything.
                            myFullFileName = HostApplicationServices.Current.FindFile(myfilename, _
                                                                 acCurDoc.Database, _
                                                                 FindFileHint.Default)

                        Catch
                            ' block can not be found - exit
                            MsgBox("The block " & BlockName & " could not be found. ")
                            Exit Sub
                        End Try
                        'read the dwg file
                        acDbDblTemp.ReadDwgFile(myFullFileName, System.IO.FileShare.Read, True, Nothing)
                        ' Database.Insert copies the side database into the current one as a block
                        ' definition named myfilename and returns the new definition's id.
                        acObjId = acCurDoc.Database.Insert(myfilename, _
                                                           acDbDblTemp, _
                                                           False)
                    Else
                        acObjId = acBlkTbl(BlockName)
                    End If
                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                    OpenMode.ForWrite)
                    acBlkRef = New BlockReference(thePoint, acObjId)
                    Dim Anndoc As CivilDocument = CivilDocument.GetCivilDocument(HostApplicationServices.WorkingDatabase)
                    ' Scale comes from the Civil drawing scale and is divided by 25.0 for drawings
                    ' that are not metric. For example, a drawing scale of 50 gives 50 in a metric
                    ' drawing and 2 otherwise.
                    Dim defaultScale As Double = Anndoc.Settings.DrawingSettings.UnitZoneSettings.DrawingScale
                    If Not Anndoc.IsMetricDrawing Then
                        defaultScale = defaultScale / 25.0
                    End If
                    Dim bScale = New Scale3d(defaultScale, defaultScale, defaultScale)
                    ' The same factor is used on all three axes.
                    acBlkRef.ScaleFactors = bScale


                    Try
                        ' Add to the Database
                        acBlkTblRec.AppendEntity(acBlkRef)
                        acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    Catch

                    End Try

                    Dim acBlkTblRecInto As BlockTableRecord
                    acBlkTblRecInto = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)

                    ' Each attribute definition in the block definition gets an attribute
                    ' reference placed with the block's transform. All of them start as "Test"
                    ' until UpdateRelationship writes the label into the %GR attribute.
                    For Each objId As ObjectId In acBlkTblRecInto
                        Dim dbObj As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)

                        If TypeOf dbObj Is AttributeDefinition Then
                            Dim acAttDef As AttributeDefinition = dbObj

                            Dim acAttRef As AttributeReference = New AttributeReference

                            acAttRef.SetAttributeFromBlock(acAttDef, acBlkRef.BlockTransform)

                            Dim att As ObjectId = acBlkRef.AttributeCollection.AppendAttribute(acAttRef)
                            acAttRef.TextString = "Test"
                            acTrans.AddNewlyCreatedDBObject(acAttRef, True)

                        End If

                    Next

                    ' When an existing block is being replaced, the old block is opened by its
                    ' hexadecimal handle, and the new reference swaps ids with it. The old object
                    ' is then erased. The new reference therefore carries the old handle, and
                    ' handle-keyed registrations stay valid across a change between the up and
                    ' down blocks.
                    If OldLongID <> 0 Then
                        ' erase the old block

                        Dim i As Long = Convert.ToInt64(UpdateBlockHandle, 16)
                        Dim lngHandVal As Int64 = i
                        Dim objID_Old As ObjectId

                        Dim hTT2 As Handle = New Handle(lngHandVal)
                        objID_Old = acCurDoc.Database.GetObjectId(False, hTT2, 0)
                        ' The old block is opened for write before the swap, and the opened object
                        ' remains the one that is erased afterward.
                        Dim myDbObject As DBObject = acTrans.GetObject(objID_Old, OpenMode.ForWrite)

                        objID_Old = acCurDoc.Database.GetObjectId(False, hTT2, 0)
                        acBlkRef.SwapIdWith(objID_Old, False, False)

                        myDbObject.Erase()
                    End If

                    acTrans.Commit()
                    End Using
                    ' Closing input releases the side database's hold on the DWG file before
                    ' disposal.
                    acDbDblTemp.CloseInput(True)
                    acDbDblTemp.Dispose()

                Catch
                    ' Any failure inside the transaction shows this message and returns, leaving
                    ' the previous block fields untouched.
                    MsgBox("The block " & BlockName & " could not be created. ")
                    Exit Sub
                End Try
            End Using

            Dim acObjId_DB As ObjectId
            ' After the transaction, the new reference is looked up through COM to fill
            ' UpdateBlockCOM. A failed lookup or an unexpected type leaves the previous block
            ' fields.
            acObjId_DB = acBlkRef.ObjectId
            Dim acadObject = Nothing

            Try
                Dim acadApp = ceApp.AcadCOMApp
                Dim acadAppa = ceApp.AeccCOMApp
                Dim acadDoc = CType(acadAppa.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
                acadObject = acadDoc.ObjectIdToObject(acObjId_DB.OldIdPtr.ToInt64)
                If TypeOf acadObject Is AcadBlockReference Then
                    UpdateBlockCOM = CType(acadObject, AcadBlockReference)
                Else
                    Exit Sub

                End If
            Catch
                Exit Sub
            End Try
            UpdateBlockHandle = UpdateBlockCOM.Handle
            ' For block labels the key is the block handle plus "-%slope"; after a swap the handle
            ' is the old one, so the key does not change.
            RelationshipKey = UpdateBlockHandle & "-%slope"

        End Using
    End Sub

    ''' <summary>
    ''' Swaps the identities of two entities given as numeric handles. Both are opened even if
    ''' erased, and the first is upgraded for write. An exception from the swap is swallowed and the
    ''' transaction still commits.
    ''' </summary>
    Sub SwapEntities(ByVal LongId1 As Long, ByVal LongId2 As Long)

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurEditor As Editor = acDoc.Editor
        Dim objID_a As ObjectId
        Dim objID_b As ObjectId
        Dim thandleA As Handle
        Dim thandleB As Handle

        Dim myDoc = acDoc
        Dim acTrans As Transaction = myDoc.Database.TransactionManager.StartTransaction
        Using myTrans As Transaction = acTrans

            thandleA = New Handle(LongId1)
            thandleB = New Handle(LongId2)
            ' GetObjectId with createIfNotFound False looks up handles that already exist in the
            ' drawing.
            objID_a = acDoc.Database.GetObjectId(False, thandleA, 0)
            objID_b = acDoc.Database.GetObjectId(False, thandleB, 0)

            Dim myDbObject1 As DBObject = acTrans.GetObject(objID_a, OpenMode.ForRead, True)
            Dim myDbObject2 As DBObject = acTrans.GetObject(objID_b, OpenMode.ForRead, True)

            myDbObject1.UpgradeOpen()

            Try
                myDbObject1.SwapIdWith(objID_b, True, True)
            Catch

            End Try

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Moves and rotates the block found by UpdateBlockHandle. It writes BlockText into the
    ''' "%grade" attribute and the side values into "RIGHT" and "LEFT", and leaves other attributes
    ''' unchanged. The Finally disposes the transaction on every exit, while an exception still
    ''' reaches the caller.
    ''' </summary>
    Sub UpdateBlockGrLabel(ByVal BlockText As String, ByVal LeftV As String, ByVal RightV As String, ByVal BlockAngle As Double, ByVal thePoint As Autodesk.AutoCAD.Geometry.Point3d)

        ' The block is found through its stored hexadecimal handle, so UpdateBlockHandle must hold
        ' the handle of the current block.
        Dim BlockReferenceID As ObjectId = GetObjectIDFromHandle(UpdateBlockHandle)

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim myTrans As Transaction = Nothing
        Try
            ' Start a transaction
            myTrans = acDoc.TransactionManager.StartTransaction()

            Dim acBlkRef As BlockReference
            acBlkRef = myTrans.GetObject(BlockReferenceID, OpenMode.ForWrite)
            ' BlockAngle is in radians, the unit BlockReference.Rotation uses.
            acBlkRef.Rotation = BlockAngle

            acBlkRef.Position = thePoint

            Dim arObjectIds As ObjectId
            Dim attRef As AttributeReference
            For Each arObjectIds In acBlkRef.AttributeCollection
                attRef = myTrans.GetObject(arObjectIds, OpenMode.ForWrite)
                If attRef.Tag = "%grade" Then
                    attRef.TextString = BlockText
                ElseIf attRef.Tag = "RIGHT" Then
                    attRef.TextString = RightV
                ElseIf attRef.Tag = "LEFT" Then
                    attRef.TextString = LeftV
                End If
            Next

            myTrans.Commit()

        Finally
            If myTrans IsNot Nothing Then myTrans.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Turns a hexadecimal handle string into an ObjectId in the active drawing. A string that is
    ''' not hexadecimal makes Convert throw a FormatException.
    ''' </summary>
    Private Function GetObjectIDFromHandle(ByVal HandleString As String) As ObjectId

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim I As Long = Convert.ToInt64(HandleString, 16) 'gets the string "12ef" and converts it to an int64
        Dim lngHandVal As Int64 = I
        Dim objID As ObjectId
        Dim hTT2 As Handle = New Handle(lngHandVal)
        objID = acCurDb.GetObjectId(False, hTT2, 0)

        Return objID

    End Function

    ''' <summary>
    ''' Recomputes the label from the references: the run (straight or along the measuring line),
    ''' then the grade and the label string. It then positions the leader, text and block according
    ''' to the options and saves. Example with reference 1 at (0,0,10), reference 2 at (30,40,8) and
    ''' no line: the run is 50, dZ is 2 and the grade is 4 percent.
    ''' </summary>
    Sub UpdateRelationship()

        ' take reference items
        ' get height
        ' get distance along pline
        ' determine the slope
        ' determine text value  (slope - distance)
        ' draw arrow
        ' update text

        Dim R As Boolean = SuspendEvent
        ' Events stay suspended for the whole update. Each exit path puts back the caller's value
        ' held in R.
        SuspendEvent = True
        ' distance A 
        Dim dX As Double
        ' Only X and Y enter the distance, so the grade is rise over plan run. For (0,0) and
        ' (30,40) the squares are 900 and 1600 and the distance is 50.
        dX = Me.ReferenceItem1.X - ReferenceItem2.X
        dX = dX * dX
        Dim dY As Double
        dY = Me.ReferenceItem1.y - ReferenceItem2.y
        dY = dY * dY

        Dim LineADistance, StraightDistance As Double
        StraightDistance = Math.Sqrt(dX + dY)

        ' With a measuring line, the run is the length along the curve between the points on it
        ' that lie closest to each reference. A bending line therefore gives a longer run, and a
        ' flatter grade, than the straight distance.
        If ReferenceLineHandle <> "" Then
            Try
                Dim myDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                ' The stored handle is hexadecimal text, converted to a number before it can
                ' become a Handle.
                Dim i As Long = Convert.ToInt64(ReferenceLineHandle, 16) 'gets the string "12ef" and converts it to an int64
                Dim lngHandVal As Int64 = i
                Dim myObjIDLine As ObjectId
                Dim hThandLeLine As Handle = New Handle(lngHandVal)
                myObjIDLine = myDb.GetObjectId(False, hThandLeLine, 0)
                Dim acDbTransactionManagerLine As Autodesk.AutoCAD.DatabaseServices.TransactionManager = myDb.TransactionManager
                Using MyTransactionLine As Transaction = acDbTransactionManagerLine.StartTransaction()


                ' An entity that is not a Curve, or a handle not in the drawing, throws here; the
                ' Catch marks the relationship broken and leaves the label as it is.
                Dim myDbObjLine As Curve = acDbTransactionManagerLine.GetObject(myObjIDLine, OpenMode.ForRead)


                Dim pClosestPoint1 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pClosestPoint2 As Autodesk.AutoCAD.Geometry.Point3d
                Dim Reference2D1, Reference2D2 As Autodesk.AutoCAD.Geometry.Point3d
                Reference2D1 = New Autodesk.AutoCAD.Geometry.Point3d(ReferenceItem1.X, ReferenceItem1.y, ReferenceItem1.Z)
                Reference2D2 = New Autodesk.AutoCAD.Geometry.Point3d(ReferenceItem2.X, ReferenceItem2.y, ReferenceItem2.Z)

                ' With extend set to False, a reference beyond either end of the curve projects
                ' onto that end.
                pClosestPoint1 = myDbObjLine.GetClosestPointTo(Reference2D1, False)
                pClosestPoint2 = myDbObjLine.GetClosestPointTo(Reference2D2, False)
                Dim LineStartDistance, LineEndDistance As Double

                LineStartDistance = myDbObjLine.GetDistAtPoint(pClosestPoint1)
                LineEndDistance = myDbObjLine.GetDistAtPoint(pClosestPoint2)

                ' Abs makes the run independent of the curve's direction; distances of 120 and 80
                ' along the curve give 40 whichever reference comes first.
                LineADistance = Math.Abs(LineEndDistance - LineStartDistance)
                MyTransactionLine.Commit()
                End Using
            Catch
                _isRelationshipBroken = True
                _isRelationshipBrokenReason &= "  ||  Reference Line can't be measured"
                ' The flag is restored here because Exit Sub skips the restore at the end of the
                ' method.
                SuspendEvent = R
                Exit Sub
            End Try
        Else

            ' Without a line, the run is the straight plan distance computed above.
            LineADistance = StraightDistance
        End If
        ' Grade
        Dim dZ As Double
        ' dZ keeps its sign, reference 1 minus reference 2; the delta text below depends on that
        ' sign.
        dZ = ReferenceItem1.Z - ReferenceItem2.Z
        Dim SlopeA As Double
        ' When LineADistance is 0 (both references at the same X and Y), the Double division
        ' yields Infinity or NaN rather than throwing.
        SlopeA = dZ / LineADistance


        ' The grade becomes a percentage, is rounded to CEUtil.SlopePrecision and is made
        ' positive. The direction of fall is shown by the leader and the block choice instead.
        ' Example: dZ 2 over a run of 50 gives 0.04, and then 4.
        SlopeA = Math.Abs(Math.Round(SlopeA * 100, CEUtil.SlopePrecision))

        Dim myText As String = ""

        ' Text parts are appended in the order distance, separator, slope with an optional percent
        ' sign, then delta.
        If _optDistance = "T" Then
            myText &= Math.Round(LineADistance, CEUtil.DistancePrecision) & CEUtil.DistanceUnits
        End If

        ' A separator is added only when both distance and slope are shown: " @ " with the
        ' at-symbol option, a single space without it. Example: a run of 50 and a grade of 4 at
        ' slope precision 2 give the rounded distance and its units followed by " @ 4.00%".
        If _optDistance = "T" And _optAtSymbol = "T" And _optSlope = "T" Then
            myText &= " @ "
        ElseIf _optDistance = "T" And _optAtSymbol <> "T" And _optSlope = "T" Then
            myText &= " "
        End If



        If _optSlope = "T" Then
            ' FormatNumber pads the grade to SlopePrecision decimal places, and the final
            ' TriState.False turns off digit grouping, so a grade of 1250 shows as 1250.00 rather
            ' than 1,250.00.
            Dim strslope = FormatNumber(SlopeA, CEUtil.SlopePrecision, TriState.UseDefault, TriState.UseDefault, TriState.False)
            myText &= strslope

            If _optPercent = "T" Then
                myText &= "%"
            End If
        End If

        ' Delta is the elevation difference. After other text it is appended after " - " as an
        ' absolute value, but shown alone it keeps its sign. For reference 1 at 8 and reference 2
        ' at 10, it gives " - 2" after other text and "-2" alone.
        If _optDelta = "T" Then
            If myText <> "" Then
                myText &= " - " & Math.Abs(Math.Round(dZ, CEUtil.DistancePrecision))
            Else
                myText = Math.Round(dZ, CEUtil.DistancePrecision)
            End If
        End If

        If Not UpdateText Is Nothing Then
            ' Text labels receive the string here; block labels get it through the %GR attribute
            ' further down.
            UpdateText.Text = myText
        End If

        Dim LeaderSpan, LeaderStartEnd, HalfLength As Double

        ' The leader span is the configured length capped at the distance between the references,
        ' and it is centered on the midpoint. Example: a distance of 50 with a leader length of 20
        ' gives a span from 15 to 35 measured from the lower reference.
        If _LeaderLength >= StraightDistance Then
            LeaderSpan = StraightDistance
        Else
            LeaderSpan = _LeaderLength
        End If

        LeaderStartEnd = (StraightDistance - LeaderSpan) / 2
        HalfLength = StraightDistance / 2

        Dim tP(2), fP(2) As Double
        ' tP is the lower reference and fP the higher, and on equal elevations reference 2 becomes
        ' tP. Because distances are measured from tP, the leader's first vertex, where AutoCAD
        ' draws the arrowhead, is the one nearer the lower end.
        If ReferenceItem1.Z < ReferenceItem2.Z Then
            tP(0) = ReferenceItem1.X : tP(1) = ReferenceItem1.y : tP(2) = 0
            fP(0) = ReferenceItem2.X : fP(1) = ReferenceItem2.y : fP(2) = 0
        Else
            tP(0) = ReferenceItem2.X : tP(1) = ReferenceItem2.y : tP(2) = 0
            fP(0) = ReferenceItem1.X : fP(1) = ReferenceItem1.y : fP(2) = 0
        End If

        Dim uti As AcadUtility = ceApp.AcadCOMApp.ActiveDocument.Utility
        ' AngleFromXAxis returns the direction from tP to fP in radians, from 0 up to 2π.
        Dim Angle As Double = uti.AngleFromXAxis(tP, fP)

        Dim Void1, Void2, VoidHalf As Double()
        ' PolarPoint steps along that direction from tP. Void1 and Void2 bound the leader span,
        ' and VoidHalf is the midpoint where the text or block is placed.
        Void1 = uti.PolarPoint(tP, Angle, LeaderStartEnd)
        Void2 = uti.PolarPoint(tP, Angle, LeaderStartEnd + LeaderSpan)
        VoidHalf = uti.PolarPoint(tP, Angle, HalfLength)

        If _optArrow = "T" Then
            Dim arrPoint(5) As Double
            arrPoint(0) = Void1(0) : arrPoint(1) = Void1(1) : arrPoint(2) = 0
            arrPoint(3) = Void2(0) : arrPoint(4) = Void2(1) : arrPoint(5) = 0
            ' The leader's vertex list is replaced by the two span points at Z = 0.
            UpdateLeader.Coordinates = arrPoint
        End If

        Dim AngleTest As String
        ' Directions strictly between 90 and 270 degrees are turned by 180 degrees so the label
        ' reads left to right, and they are recorded as RIGHT. Example: from (30,40) to (0,0) the
        ' angle is about 233 degrees, which becomes about 53 and selects lab_gr_d.
        If (Angle > 90 / 180 * Math.PI) And (Angle < 270 / 180 * Math.PI) Then
            Angle = Angle - Math.PI
            AngleTest = "RIGHT"

        Else
            AngleTest = "LEFT"
        End If

        If _optText = "T" Then
            ' The text sits at the plan midpoint with the corrected angle, so it runs along the
            ' line between the references.
            UpdateText.X = VoidHalf(0) : UpdateText.y = VoidHalf(1)

            UpdateText.Angle = Angle
        End If

        If _optBlock = "T" Then
            Dim TestVoid1 As Double = 0
            Dim TestVoid2 As Double = 0
            Dim attFlipped As Boolean = False

            Dim myObjectAttribRef As AcadAttributeReference
            ' The current position of the %GR attribute is read before any redraw, so it can be
            ' compared with where this code last placed the label.
            Dim myObjects() As Object = CType(UpdateBlockCOM.GetAttributes, Object())
            Dim idx As Integer = UBound(myObjects)
            For i As Integer = 0 To idx
                If TypeOf myObjects(i) Is AcadAttributeReference Then
                    myObjectAttribRef = CType(myObjects(i), AcadAttributeReference)
                    If myObjectAttribRef.TagString = "%GR" Then
                        TestVoid1 = myObjectAttribRef.InsertionPoint(0)
                        TestVoid2 = myObjectAttribRef.InsertionPoint(1)
                    End If
                End If
            Next
            Erase myObjects
            myObjectAttribRef = Nothing

            ' LEFT needs the up block and RIGHT the down block. Each name is checked both bare and
            ' with ".dwg", because a definition loaded by CreateBlock is named after its file.
            ' CreateBlock with OldLongID 1 replaces the current block in place, keeping its
            ' handle, and updates UpdateBlockCOM.
            If AngleTest = "LEFT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U" Then
                Dim myPoint As New Autodesk.AutoCAD.Geometry.Point3d(CType(UpdateBlockCOM.InsertionPoint, Double()))
                Call CreateBlock("lab_gr_u", myPoint, 1)

            ElseIf AngleTest = "RIGHT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D" Then
                Dim myPoint As New Autodesk.AutoCAD.Geometry.Point3d(CType(UpdateBlockCOM.InsertionPoint, Double()))
                Call CreateBlock("lab_gr_d", myPoint, 1)

            End If

            ' The block is moved to the midpoint only while its %GR attribute is within 0.00001 of
            ' the stored placement in both X and Y. A label the user has dragged stays where it
            ' is, but it is still rotated and its text rewritten.
            If Math.Abs(TestVoid1 - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(TestVoid2 - _PlacedSlopeLabel_y) < 0.00001 Then
                UpdateBlockCOM.InsertionPoint = VoidHalf
                attFlipped = True
            End If
            ' Rotation is applied whether or not the block was moved.
            UpdateBlockCOM.Rotation = Angle

            ' Attributes are read again because a redraw above may have replaced the block, and
            ' the label string must go to the block now held in UpdateBlockCOM.
            myObjects = CType(UpdateBlockCOM.GetAttributes, Object())
            idx = UBound(myObjects)
            For i As Integer = 0 To idx
                If TypeOf myObjects(i) Is AcadAttributeReference Then
                    myObjectAttribRef = CType(myObjects(i), AcadAttributeReference)
                    If myObjectAttribRef.TagString = "%GR" Then
                        myObjectAttribRef.TextString = myText
                        ' After a move, the stored placement is refreshed from the attribute's new
                        ' position, so the next update still finds the label where this code put
                        ' it.
                        If attFlipped = True Then
                            _PlacedSlopeLabel_x = myObjectAttribRef.InsertionPoint(0)
                            _PlacedSlopeLabel_y = myObjectAttribRef.InsertionPoint(1)
                        End If
                    End If
                End If
            Next

        End If

        ' Every update that reaches this point ends by saving, which rebuilds and stores the XML
        ' and registers the current handles.
        Me.SaveRelationship()
        SuspendEvent = R
    End Sub

    ''' <summary>
    ''' Stores the rebuilt XML under RelationshipKey in the ceRelationship dictionary. Then, for
    ''' each reference, it passes the old and new handle and key to WriteListOfAttachedRelationships
    ''' under ceReference, and does the same for each drawn object under ceUpdate. The measuring
    ''' line is registered only when set, and each drawn object only when its option is "T".
    ''' </summary>
    Sub SaveRelationship()
        ' The XML is rebuilt first so that the dictionary entry reflects the current options,
        ' handles and placement.
        Call CreateXMLDefinition()
        Call Util.Write_To_Dictionary("ceRelationship", RelationshipKey, "string", xmlDoc.OuterXml)

        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceHandle1, ReferenceHandle1, OldRelationshipKey, RelationshipKey)
        Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceHandle2, ReferenceHandle2, OldRelationshipKey, RelationshipKey)

        If ReferenceLineHandle <> "" Then
            Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceLineHandle, ReferenceLineHandle, OldRelationshipKey, RelationshipKey)
        End If


        If _optArrow = "T" Then
            Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateLeaderHandle, UpdateLeaderHandle, OldRelationshipKey, RelationshipKey)
        End If
        If _optText = "T" Then
            Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateTextHandle, UpdateTextHandle, OldRelationshipKey, RelationshipKey)
        End If
        If _optBlock = "T" Then
            Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateBlockHandle, UpdateBlockHandle, OldRelationshipKey, RelationshipKey)
        End If
    End Sub

    ''' <summary>
    ''' Once broken, the property returns True without checking again. Otherwise it checks both
    ''' references and, in text mode, the text object, setting the flag and appending a reason for
    ''' each failure. The leader and the block are checked only when the XML constructor loads them.
    ''' </summary>
    ReadOnly Property IsBroken() As Boolean
        Get
            If _isRelationshipBroken = False Then
                ' If parsing of either reference failed in the XML constructor, the flag is
                ' already set, so this block is skipped.
                If Me.ReferenceItem1.IsBroken Then
                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason &= " || Reference Item 1 is broken"
                End If

                If Me.ReferenceItem2.IsBroken Then
                    _isRelationshipBroken = True
                    _isRelationshipBrokenReason &= " || Reference Item 2 is broken"
                End If

                If _optText = "T" Then
                    If Me.UpdateText.IsBroken Then
                        _isRelationshipBroken = True
                        _isRelationshipBrokenReason &= " || Update Text is broken"
                    End If
                End If
            End If
            Return _isRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' Builds a multi-line report indented by Indent spaces, with the reference and text reports
    ''' nested four spaces deeper. It also reports when the block's %GR attribute no longer sits at
    ''' the stored placement, which means UpdateRelationship will leave the label where it is.
    ''' </summary>
    Function ToDescription(Indent As Integer) As String

        Dim msg As String = ""
        Dim strSpace As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Space2ND As Integer = Indent + 4
        msg &= strSpace & "Type of Elevation Relationship: Slope Label" & vbNewLine
        ' IsBroken may set the flag and add reasons as a side effect, so it runs before the reason
        ' text is printed.
        If Me.IsBroken Then
            msg &= strSpace & "Relationship is Broken " & _isRelationshipBrokenReason & vbNewLine
        End If

        msg &= strSpace & "Reference1: " & vbNewLine & ReferenceItem1.ToDescription(Space2ND) & vbNewLine
        msg &= strSpace & "Reference2: " & vbNewLine & ReferenceItem2.ToDescription(Space2ND) & vbNewLine
        If _optText = "T" Then
            msg &= strSpace & "Updated Text: " & UpdateText.ToDescription(Space2ND) & vbNewLine
        End If
        If _optArrow = "T" Then
            msg &= strSpace & "Leader Arrow handle : " & UpdateLeaderHandle & vbNewLine

        End If
        If _optBlock = "T" Then
            msg &= strSpace & "Slope Block: " & UpdateBlockHandle
            If UpdateBlockCOM IsNot Nothing Then
                msg &= ", Block Name: " & UpdateBlockCOM.Name & vbNewLine
            Else
                msg &= vbNewLine
            End If

        End If
        If ReferenceLineHandle <> "" Then
            msg &= strSpace & "Distance Is measured along pline: " & ReferenceLineHandle & vbNewLine
        End If
        If UpdateBlockCOM IsNot Nothing Then

            Dim TestVoid1 As Double = 0
            Dim TestVoid2 As Double = 0
            Dim myObjectAttribRef As AcadAttributeReference
            Dim myObjects() As Object = CType(UpdateBlockCOM.GetAttributes, Object())
            Dim idx As Integer = UBound(myObjects)
            For i As Integer = 0 To idx
                If TypeOf myObjects(i) Is AcadAttributeReference Then
                    myObjectAttribRef = CType(myObjects(i), AcadAttributeReference)
                    If myObjectAttribRef.TagString = "%GR" Then

                        TestVoid1 = myObjectAttribRef.InsertionPoint(0)
                        TestVoid2 = myObjectAttribRef.InsertionPoint(1)
                    End If
                End If
            Next

            ' The tolerance test is the same as in UpdateRelationship, so the report matches what
            ' the next update will do with the block.
            If Math.Abs(TestVoid1 - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(TestVoid2 - _PlacedSlopeLabel_y) < 0.00001 Then

            Else
                msg &= strSpace & "Slope Label has been moved - reactor will NOT move the slope label" & vbNewLine
            End If

        End If
        msg &= strSpace & "End of Slope Label Information"
        Return msg
    End Function

    ''' <summary>
    ''' One-line summary whose parts are separated by " | ", prefixed with "BROKEN ::" when IsBroken
    ''' returns True.
    ''' </summary>
    Overrides Function ToString() As String
        Dim msg As String = Nothing
        If Me.IsBroken Then
            msg = "BROKEN ::"
        End If
        msg &= "Slope Label | Reference1: " & ReferenceItem1.ToString & " | "
        msg &= "Reference2: " & ReferenceItem2.ToString & " | "
        If _optText = "T" Then
            msg &= " Updated Text: " & UpdateText.ToString & " | "
        End If
        If _optArrow = "T" Then
            msg &= " Leader Arrow : " & UpdateLeaderHandle & " | "
        End If
        If _optBlock = "T" Then
            msg &= " Slope Block : " & UpdateBlockHandle
            If UpdateBlockCOM IsNot Nothing Then
                msg &= " Block Name: " & UpdateBlockCOM.Name & " | "
            End If
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Returns the same content as ToDescription as named entries in a ResultBuffer. References and
    ''' text are nested buffers, and a moved block label adds a note entry.
    ''' </summary>
    Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim rlist As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddStringToResult(rlist, "type", "slope label")



        ceResultBuffer.AddResultBufferToResult(rlist, "reference1", ReferenceItem1.ToList)
        ceResultBuffer.AddResultBufferToResult(rlist, "reference2", ReferenceItem2.ToList)
        If _optText = "T" Then
            ceResultBuffer.AddResultBufferToResult(rlist, "updated text", UpdateText.ToList)

        End If
        If _optArrow = "T" Then
            ceResultBuffer.AddStringToResult(rlist, "leader arrow handle", UpdateLeaderHandle)
        End If
        If _optBlock = "T" Then
            ceResultBuffer.AddStringToResult(rlist, "slope block", UpdateBlockHandle)
            If UpdateBlockCOM IsNot Nothing Then ceResultBuffer.AddStringToResult(rlist, "block name", UpdateBlockCOM.Name)

        End If
        If ReferenceLineHandle <> "" Then
            ceResultBuffer.AddStringToResult(rlist, "distance pline", ReferenceLineHandle)
        End If

        If UpdateBlockCOM IsNot Nothing Then
            Dim TestVoid1 As Double = 0
            Dim TestVoid2 As Double = 0
            Dim myObjectAttribRef As AcadAttributeReference
            Dim myObjects() As Object = CType(UpdateBlockCOM.GetAttributes, Object())
            Dim idx As Integer = UBound(myObjects)
            For i As Integer = 0 To idx
                If TypeOf myObjects(i) Is AcadAttributeReference Then
                    myObjectAttribRef = CType(myObjects(i), AcadAttributeReference)
                    If myObjectAttribRef.TagString = "%GR" Then

                        TestVoid1 = myObjectAttribRef.InsertionPoint(0)
                        TestVoid2 = myObjectAttribRef.InsertionPoint(1)
                    End If
                End If
            Next

            ' A note is added only when the %GR attribute has drifted past the 0.00001 tolerance
            ' from the stored placement.
            If Math.Abs(TestVoid1 - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(TestVoid2 - _PlacedSlopeLabel_y) < 0.00001 Then

            Else

                ceResultBuffer.AddStringToResult(rlist, "note", "Slope Label has been moved - reactor will NOT move the slope label")
            End If

        End If
        Return rlist
    End Function

    ''' <summary>
    ''' Removes this key from the attachment lists of every reference and every enabled drawn
    ''' object, deletes the drawn text, leader and block, and then removes the XML entry. It uses
    ''' the current handles and key, which match what SaveRelationship last stored.
    ''' </summary>
    Sub Delete()

        Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ReferenceHandle1, RelationshipKey)
        Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ReferenceHandle2, RelationshipKey)

        If ReferenceLineHandle <> "" Then
            Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", ReferenceLineHandle, RelationshipKey)
        End If

        If _optText = "T" Then
            Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", UpdateTextHandle, RelationshipKey)
            If UpdateText IsNot Nothing Then
                UpdateText.Delete()
            End If
        End If
        If _optArrow = "T" Then
            Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", UpdateLeaderHandle, RelationshipKey)
            If UpdateLeader IsNot Nothing Then
                UpdateLeader.Delete()
            End If
        End If
        If _optBlock = "T" Then
            Call Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", UpdateBlockHandle, RelationshipKey)
            If UpdateBlockCOM IsNot Nothing Then
                UpdateBlockCOM.Delete()
            End If
        End If
        Call Util.Remove_From_Dictionary("ceRelationship", RelationshipKey)
    End Sub

    ''' <summary>
    ''' Boolean view of the option string, in which any value other than "T", including Nothing,
    ''' reads as False. Setting it does not redraw anything; UpdateRelationship applies it and its
    ''' save stores it.
    ''' </summary>
    Property OptionDistance() As Boolean
        Get
            If _optDistance = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optDistance = "T"
            Else
                _optDistance = "F"
            End If
        End Set
    End Property

    Property OptionPercent() As Boolean
        Get
            If _optPercent = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optPercent = "T"
            Else
                _optPercent = "F"
            End If
        End Set
    End Property
    Property OptionAtSymbol() As Boolean
        Get
            If _optAtSymbol = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optAtSymbol = "T"
            Else
                _optAtSymbol = "F"
            End If
        End Set
    End Property

    Property OptionDelta() As Boolean
        Get
            If _optDelta = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optDelta = "T"
            Else
                _optDelta = "F"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read by UpdateRelationship to size the leader span; a value at or above the distance between
    ''' the references makes the leader span that full distance.
    ''' </summary>
    Property LeaderLength() As Double
        Get
            Return _LeaderLength
        End Get
        Set(ByVal value As Double)
            _LeaderLength = value
        End Set
    End Property
    ''' <summary>
    ''' Applied only when CreateLeader draws a leader, so changing it does not resize an existing
    ''' leader.
    ''' </summary>
    Property LeaderArrowSize() As Double
        Get
            Return _LeaderArrowSize
        End Get
        Set(ByVal value As Double)
            _LeaderArrowSize = value
        End Set
    End Property
    ''' <summary>
    ''' Used as the height only when CreateText draws new text; existing text keeps its height.
    ''' </summary>
    Property TextSize() As Double
        Get
            Return _TextSize
        End Get
        Set(ByVal value As Double)
            _TextSize = value
        End Set
    End Property

    Property OptionSlope() As Boolean
        Get
            If _optSlope = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optSlope = "T"
            Else
                _optSlope = "F"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes only the flag. No block is drawn or deleted here, and UpdateRelationship expects
    ''' UpdateBlockCOM to exist whenever this is True.
    ''' </summary>
    Property OptionBlock() As Boolean
        Get
            If _optBlock = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optBlock = "T"
            Else
                _optBlock = "F"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes only the flag. No leader is drawn or deleted here, and UpdateRelationship writes to
    ''' UpdateLeader whenever this is True.
    ''' </summary>
    Property OptionArrow() As Boolean
        Get
            If _optArrow = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optArrow = "T"
            Else
                _optArrow = "F"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes only the flag. No text is drawn or deleted here, and UpdateRelationship positions
    ''' UpdateText whenever this is True.
    ''' </summary>
    Property OptionText() As Boolean
        Get
            If _optText = "T" Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _optText = "T"
            Else
                _optText = "F"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the measuring line by handle, or clears it when given Nothing. OldReferenceLineHandle
    ''' is left unchanged, so the next save passes it as the previous line handle when registering
    ''' the new one. An empty handle returns UpdateRelationship to the straight distance.
    ''' </summary>
    Sub SetPline(ByVal acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        If Not acadEntity Is Nothing Then
            ReferenceLineHandle = acadEntity.Handle()
        Else
            ReferenceLineHandle = ""
        End If
    End Sub
End Class
