Option Compare Text
Option Explicit On
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO

''' <summary>
''' Option Compare Text makes every "=" string test here, including the "T" flags and attribute
''' tags, case-insensitive.
''' </summary>
Class ceRelationshipSlopeLabel

	'needed for each relationship
	Public _isRelationshipBroken As Boolean
	''' <summary>
	''' Reasons accumulate, each one prefixed by " || ", across loading and IsBroken checks.
	''' </summary>
	Public _isRelationshipBrokenReason As String = ""
	Dim xmlDoc As System.Xml.XmlDocument
	Dim XMLDefinition As System.Xml.XmlNode
	Dim RelationshipMethod As String
	Dim OldRelationshipKey, RelationshipKey As String
	Dim OldReferenceHandle1, OldReferenceHandle2, OldReferenceLineHandle, ReferenceHandle1, ReferenceHandle2, ReferenceLineHandle As String
	Dim UpdateText As Update_Text
	Dim OldUpdateTextHandle, UpdateTextHandle, OldUpdateLeaderHandle, UpdateLeaderHandle, OldUpdateBlockHandle, UpdateBlockHandle As String
	Dim UpdateLeader As AcadLeader
	Dim UpdateBlockCOM As AcadBlockReference
	Dim ReferenceItem1 As Reference_ItemXYZ
	Dim ReferenceItem2 As Reference_ItemXYZ

	'needed for the slope label
	Dim _optBlock, _optText, _optArrow As String
	Dim _optSlope, _optDistance, _optPercent, _optAtSymbol, _optDelta As String
	Dim _TextSize As Double
	''' <summary>
	''' This is where the %GR attribute, or the first point, was when the label was last placed by
	''' code.
	''' </summary>
	Dim _PlacedSlopeLabel_x, _PlacedSlopeLabel_y As Double
	Dim _LeaderLength, _LeaderArrowSize As Double

	''' <summary>
	''' This returns the two reference handles, plus the reference line handle when one is set.
	''' </summary>
	Public ReadOnly Property ReferenceItems() As String()
		Get

			'build the list of items linked to this relation ship
			Dim strCE(1) As String  'this is the list of items linked to this relationship
			strCE(0) = ReferenceItem1.ItemHandle
			strCE(1) = ReferenceItem2.ItemHandle
			If ReferenceLineHandle <> "" Then
				ReDim Preserve strCE(2) : strCE(2) = ReferenceLineHandle
			End If
			Return strCE
		End Get
	End Property

	Public ReadOnly Property UpdateItems() As String()
		Get
			Dim counter As Integer = 1
			Dim strCE() As String
			If _optBlock = "T" Then
				ReDim Preserve strCE(counter) : strCE(counter) = UpdateBlockCOM.Handle
				counter += 1
			End If
			If _optText = "T" Then
				ReDim Preserve strCE(counter) : strCE(counter) = UpdateText.ItemHandle
				counter += 1
			End If
			If _optArrow = "T" Then
				ReDim Preserve strCE(counter) : strCE(counter) = UpdateLeader.Handle
				counter += 1
			End If

			'and return the memory for the new strCE
			Return strCE
		End Get
	End Property

	Function Key() As String
		Return RelationshipKey
	End Function


	''' <summary>
	''' This constructor rebuilds a saved label. Load failures are collected in
	''' _isRelationshipBroken and the reason text instead of being thrown, and every Old value
	''' starts equal to the current one so a later save can move entries.
	''' </summary>
	Public Sub New(ByVal MyXMLDoc As System.Xml.XmlDocument, ByVal strRelationshipKey As String)
		'this is the constructor when the elevation relationship is coming from the database
		'reload the relation ship from the database
		RelationshipKey = strRelationshipKey
		OldRelationshipKey = strRelationshipKey
		xmlDoc = MyXMLDoc

		XMLDefinition = xmlDoc.FirstChild

		'----------Needed for each relationship-------------------
		Dim xNode As System.Xml.XmlNode
		' METHOD must exist, because a missing node leaves xNode as Nothing before InnerText is
		' read.
		xNode = XMLDefinition.SelectSingleNode("METHOD") : RelationshipMethod = xNode.InnerText

		xNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM1")
		If Not xNode Is Nothing Then
			Try
				ReferenceItem1 = New Reference_ItemXYZ(xNode)
			Catch
				_isRelationshipBroken = True
				_isRelationshipBrokenReason += "  ||  Reference Item1 is invalid"
			End Try
			If ReferenceItem1 IsNot Nothing Then ReferenceHandle1 = ReferenceItem1.ItemHandle : OldReferenceHandle1 = ReferenceItem1.ItemHandle
		End If

		xNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM2")
		If Not xNode Is Nothing Then
			Try
				ReferenceItem2 = New Reference_ItemXYZ(xNode)
			Catch
				_isRelationshipBroken = True
				_isRelationshipBrokenReason += "  ||  Reference Item2 is invalid"
			End Try
			If ReferenceItem2 IsNot Nothing Then ReferenceHandle2 = ReferenceItem2.ItemHandle : OldReferenceHandle2 = ReferenceItem2.ItemHandle
		End If

		xNode = XMLDefinition.SelectSingleNode("REFERENCE_LINE")
		If Not xNode Is Nothing Then
			ReferenceLineHandle = xNode.InnerText : OldReferenceLineHandle = xNode.InnerText
		Else : ReferenceLineHandle = "" : OldReferenceLineHandle = ""
		End If

		'needed for the slope label
		Dim acDoc As AcadDocument = ceApp.AcadCOMApp.ActiveDocument

		'Load up the UPDATE_TEXT - if it doesn't exist make it, if it does load it up but it is 
		'probably blank anyway
		UpdateText = Nothing : UpdateTextHandle = "" : OldUpdateTextHandle = ""
		xNode = XMLDefinition.SelectSingleNode("UPDATE_TEXT")
		If Not xNode Is Nothing Then
			Try
				UpdateText = New Update_Text(xNode)
			Catch
				_isRelationshipBroken = True
				_isRelationshipBrokenReason += "  ||  UpdateTextXML is invalid"
			End Try
			If UpdateText IsNot Nothing Then UpdateTextHandle = UpdateText.ItemHandle : OldUpdateTextHandle = UpdateText.ItemHandle
		End If

		'Load up the UPDATE_LEADER - try to get the first one otherwise create one
		'When checking for a broken relationship - check the update_leader for existance
		UpdateLeader = Nothing : UpdateLeaderHandle = "" : OldUpdateLeaderHandle = ""
		xNode = XMLDefinition.SelectSingleNode("UPDATE_LEADER")
		Dim UpdateLeader_XML As System.Xml.XmlNode
		If Not xNode Is Nothing Then
			UpdateLeader_XML = xNode.SelectSingleNode("HANDLE")
			If Not UpdateLeader_XML Is Nothing Then
				UpdateLeaderHandle = UpdateLeader_XML.InnerText
				OldUpdateLeaderHandle = UpdateLeader_XML.InnerText
				'check for broken relationships
				Dim tempEnt As AcadEntity
				Try
					' HandleToObject throws when the handle no longer resolves, which marks the
					' label broken.
					tempEnt = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateLeaderHandle), AcadEntity)
				Catch
					tempEnt = Nothing
					_isRelationshipBroken = True
					_isRelationshipBrokenReason += "  ||  Update Leader Handle can't find entity"
				End Try
				If Not tempEnt Is Nothing Then
					' The type check catches a handle that now names some other kind of entity.
					If tempEnt.ObjectName = "AcDbLeader" Then
						UpdateLeader = CType(tempEnt, AcadLeader)
					Else
						_isRelationshipBroken = True
						_isRelationshipBrokenReason += "  ||  Update Leader Entity isn't a AcDBLeader"
					End If
				End If
			End If
		End If

		'Load up the UPDATE_BLOCK - try to get the first one otherwise create one
		UpdateBlockHandle = "" : OldUpdateBlockHandle = "" : UpdateBlockCOM = Nothing
		Dim UpdateBlock_XML As System.Xml.XmlNode
		UpdateBlock_XML = XMLDefinition.SelectSingleNode("UPDATE_BLOCK")
		If Not UpdateBlock_XML Is Nothing Then
			Dim UpdateBlockHandle_XML As System.Xml.XmlNode
			UpdateBlockHandle_XML = UpdateBlock_XML.SelectSingleNode("HANDLE")
			If Not UpdateBlockHandle_XML Is Nothing Then
				UpdateBlockHandle = UpdateBlockHandle_XML.InnerText : OldUpdateBlockHandle = UpdateBlockHandle_XML.InnerText
				Dim tempEnt As AcadEntity
				Try
					tempEnt = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(UpdateBlockHandle), AcadEntity)
				Catch
					tempEnt = Nothing
					_isRelationshipBroken = True
					_isRelationshipBrokenReason += "  ||  Update Block Handle can't find entity"
				End Try
				If Not tempEnt Is Nothing Then
					If tempEnt.ObjectName = "AcDbBlockReference" Then
						UpdateBlockCOM = CType(tempEnt, AcadBlockReference)
					Else
						_isRelationshipBroken = True
						_isRelationshipBrokenReason += "  ||  Update Block Handle isn't AcDbBlockReference"
					End If
				End If
			End If
		End If

		'needed for slope label
		Dim tempNode As System.Xml.XmlNode

		tempNode = XMLDefinition.SelectSingleNode("OPTION_BLOCK")
		If Not tempNode Is Nothing Then
			_optBlock = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_ARROW")
		If Not tempNode Is Nothing Then
			_optArrow = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_TEXT")
		If Not tempNode Is Nothing Then
			_optText = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_DISTANCE")
		If Not tempNode Is Nothing Then
			_optDistance = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_GRADE")
		If Not tempNode Is Nothing Then
			_optPercent = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_ATSYMBOL")
		If Not tempNode Is Nothing Then
			_optAtSymbol = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_SLOPE")
		If Not tempNode Is Nothing Then
			_optSlope = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("OPTION_DELTA")
		If Not tempNode Is Nothing Then
			_optDelta = tempNode.InnerText
		End If
		tempNode = XMLDefinition.SelectSingleNode("LEADER_LENGTH")
		If Not tempNode Is Nothing Then
			_LeaderLength = CDbl(tempNode.InnerText)
		End If
		tempNode = XMLDefinition.SelectSingleNode("LEADER_ARROWSIZE")
		If Not tempNode Is Nothing Then
			_LeaderArrowSize = CDbl(tempNode.InnerText)
		End If
		tempNode = XMLDefinition.SelectSingleNode("TEXTSIZE")
		If Not tempNode Is Nothing Then
			_TextSize = CDbl(tempNode.InnerText)
		End If
		tempNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_X")
		If Not tempNode Is Nothing Then
			_PlacedSlopeLabel_x = CDbl(tempNode.InnerText)
		End If
		tempNode = XMLDefinition.SelectSingleNode("PLACEDSLOPELABEL_Y")
		If Not tempNode Is Nothing Then
			_PlacedSlopeLabel_y = CDbl(tempNode.InnerText)
		End If

		'Now check for a broken relationship
		If _isRelationshipBroken Then
			'it was already shown to be broken in the above code
			'just leave it as it is
		End If

	End Sub

	Sub New(ByVal ReferencePoint1 As AeccPoint _
			, ByVal ReferencePoint2 As AeccPoint _
			, ByVal optDistance As Boolean _
			, ByVal optPercent As Boolean _
			, ByVal optAtSymbol As Boolean _
			, ByVal optArrow As Boolean _
			, ByVal optSlope As Boolean _
			, ByVal optDelta As Boolean _
			, ByVal LeaderLength As Double _
			, ByVal LeaderArrowSize As Double _
			, ByVal TextSize As Double _
			, ByVal ReferenceLine As AcadEntity)
		'this is the constructor used when users are creating this relationship
		'I do not want to reactivate my reactors!!!! so I need to suspent my event
		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent()
		' The previous SuspendEvent value is saved and restored rather than set to False, so a
		' caller that already suspended the reactors keeps them suspended.
		Global_Relationship.SuspendEvent = True

		'plus set up al the update variables to be null
		'plus set up the oldvariabels (first time around is always a null

		If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
		If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
		If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
		If optSlope = True Then _optSlope = "T" Else _optSlope = "F"
		If optDelta = True Then _optDelta = "T" Else _optDelta = "F"

		If optArrow = True Then _optArrow = "T" Else _optArrow = "F"
		' Point and block constructors that take a leader option always produce text, never a
		' block.
		_optBlock = "F"
		_optText = "T"

		_LeaderLength = LeaderLength
		_LeaderArrowSize = LeaderArrowSize
		_TextSize = TextSize

		' On first creation there is no saved key or handle to pass as the old side in
		' SaveRelationship.
		OldRelationshipKey = Nothing
		OldReferenceHandle1 = Nothing
		OldReferenceHandle2 = Nothing
		OldReferenceLineHandle = Nothing
		OldUpdateTextHandle = Nothing
		OldUpdateLeaderHandle = Nothing
		OldUpdateBlockHandle = Nothing

		'create the text and the leader
		Dim StartPoint As New Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
		Dim EndPoint As New Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)
		' The text or block is created before the reference items because it only needs the two
		' points, and it sets RelationshipKey.
		CreateTextandLeader(StartPoint, EndPoint)

		'then create all the reference variables
		'build the XML Definition for future updates
		RelationshipMethod = "SLOPELABEL"
		'build the XML Definition for future updates
		ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
		ReferenceHandle1 = ReferenceItem1.ItemHandle

		ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
		ReferenceHandle2 = ReferenceItem2.ItemHandle

		If Not ReferenceLine Is Nothing Then
			ReferenceLineHandle = ReferenceLine.Handle
		Else : ReferenceLineHandle = ""
		End If

		'reset the suspend event when done
		Global_Relationship.SuspendEvent = startSuspentEvent

	End Sub

	Sub New(ByVal ReferencePoint1 As AeccPoint _
			, ByVal ReferencePoint2 As AeccPoint _
			, ByVal optDistance As Boolean _
			, ByVal optPercent As Boolean _
			, ByVal optAtSymbol As Boolean _
			, ByVal optDelta As Boolean _
			, ByVal argTextSize As Double _
			, ByVal ReferenceLine As AcadEntity)
		'this is the constructor used when users are creating this relationship using block mode
		'I do not want to reactivate my reactors!!!! so I need to suspent my event
		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent()
		Global_Relationship.SuspendEvent = True

		'plus set up al the update variables to be null
		'plus set up the oldvariabels (first time around is always a null

		If optDistance = True Then _optDistance = "T" Else _optDistance = "F"
		If optPercent = True Then _optPercent = "T" Else _optPercent = "F"
		If optAtSymbol = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
		If optDelta = True Then _optDelta = "T" Else _optDelta = "F"

		' Block-mode constructors force slope on with no text or leader, and both leader sizes are
		' 0.
		_optSlope = "T"
		_optArrow = "F"
		_optText = "F"
		_optBlock = "T"

		_LeaderLength = 0 'default value
		_LeaderArrowSize = 0 'default value
		_TextSize = argTextSize

		OldRelationshipKey = Nothing
		OldReferenceHandle1 = Nothing
		OldReferenceHandle2 = Nothing
		OldReferenceLineHandle = Nothing
		OldUpdateTextHandle = Nothing
		OldUpdateLeaderHandle = Nothing
		OldUpdateBlockHandle = Nothing

		'create the text and the leader
		Dim StartPoint As New Point3d(ReferencePoint1.Easting, ReferencePoint1.Northing, 0)
		Dim EndPoint As New Point3d(ReferencePoint2.Easting, ReferencePoint2.Northing, 0)
		CreateTextandLeader(StartPoint, EndPoint)

		'then create all the reference variables
		'build the XML Definition for future updates
		RelationshipMethod = "SLOPELABEL"
		'build the XML Definition for future updates
		ReferenceItem1 = New Reference_ItemXYZ(ReferencePoint1, "ELEV")
		ReferenceHandle1 = ReferenceItem1.ItemHandle

		ReferenceItem2 = New Reference_ItemXYZ(ReferencePoint2, "ELEV")
		ReferenceHandle2 = ReferenceItem2.ItemHandle

		If Not ReferenceLine Is Nothing Then
			ReferenceLineHandle = ReferenceLine.Handle
		Else : ReferenceLineHandle = ""
		End If

		'reset the suspend event when done
		Global_Relationship.SuspendEvent = startSuspentEvent

	End Sub

	Sub New(ByVal ReferenceBlock1 As AcadBlockReference, ByVal Reference1AttributeName As String _
			, ByVal ReferenceBlock2 As AcadBlockReference, ByVal Reference2AttributeName As String _
			, ByVal optDistance As Boolean _
			, ByVal optPercent As Boolean _
			, ByVal optAtSymbol As Boolean _
			, ByVal optArrow As Boolean _
			, ByVal optSlope As Boolean _
			, ByVal optDelta As Boolean _
			, ByVal LeaderLength As Double _
			, ByVal LeaderArrowSize As Double _
			, ByVal TextSize As Double _
			, ByVal ReferenceLine As AcadEntity)
		'this is the constructor used when users are creating this relationship
		'I do not want to reactivate my reactors!!!! so I need to suspent my event
		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent()
		Global_Relationship.SuspendEvent = True

		'plus set up al the update variables to be null
		'plus set up the oldvariabels (first time around is always a null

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

		'create the text and the leader
		Dim StartPoint As New Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
		Dim EndPoint As New Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)
		CreateTextandLeader(StartPoint, EndPoint)

		'then create all the reference variables
		'build the XML Definition for future updates
		RelationshipMethod = "SLOPELABEL"
		'build the XML Definition for future updates
		ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
		ReferenceHandle1 = ReferenceItem1.ItemHandle

		ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
		ReferenceHandle2 = ReferenceItem2.ItemHandle

		If Not ReferenceLine Is Nothing Then
			ReferenceLineHandle = ReferenceLine.Handle
		Else : ReferenceLineHandle = ""
		End If

		'reset the suspend event when done
		Global_Relationship.SuspendEvent = startSuspentEvent

	End Sub

	Sub New(ByVal ReferenceBlock1 As AcadBlockReference, ByVal Reference1AttributeName As String _
			, ByVal ReferenceBlock2 As AcadBlockReference, ByVal Reference2AttributeName As String _
			, ByVal optDistance As Boolean _
			, ByVal optPercent As Boolean _
			, ByVal optAtSymbol As Boolean _
			, ByVal optDelta As Boolean _
			, ByVal TextSize As Double _
			, ByVal ReferenceLine As AcadEntity)
		'this is the constructor used when users are creating this relationship in block mode
		'I do not want to reactivate my reactors!!!! so I need to suspent my event
		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent()
		Global_Relationship.SuspendEvent = True

		'plus set up al the update variables to be null
		'plus set up the old variabels (first time around is always a null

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

		'create the text and the leader
		Dim StartPoint As New Point3d(ReferenceBlock1.InsertionPoint(0), ReferenceBlock1.InsertionPoint(1), 0)
		Dim EndPoint As New Point3d(ReferenceBlock2.InsertionPoint(0), ReferenceBlock2.InsertionPoint(1), 0)
		CreateTextandLeader(StartPoint, EndPoint)

		'then create all the reference variables
		'build the XML Definition for future updates
		RelationshipMethod = "SLOPELABEL"
		'build the XML Definition for future updates
		ReferenceItem1 = New Reference_ItemXYZ(ReferenceBlock1, Reference1AttributeName)
		ReferenceHandle1 = ReferenceItem1.ItemHandle

		ReferenceItem2 = New Reference_ItemXYZ(ReferenceBlock2, Reference2AttributeName)
		ReferenceHandle2 = ReferenceItem2.ItemHandle

		If Not ReferenceLine Is Nothing Then
			ReferenceLineHandle = ReferenceLine.Handle
		Else : ReferenceLineHandle = ""
		End If

		'reset the suspend event when done
		Global_Relationship.SuspendEvent = startSuspentEvent

	End Sub

	Private Sub CreateXMLDefinition()
		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent
		Global_Relationship.SuspendEvent = True

		'this creates the XMLDefinition whenever we have changed something and we need to write it out again
		'used in the rebuild of the elevation relationship above and the create elevation relationship below
		'also used in the update relationship code to update the relationship after moving stuff around

		Dim strXML, strType, Referencestring1, ReferenceString2, ReferenceLineString, UpdateString As String
		Dim nameNode, objectHandleNode, distanceNode, signNode As System.Xml.XmlElement
		' The whole document is rebuilt from fields on every save. The loader finds nodes by name,
		' so element order here does not matter.
		strXML = "<RELATIONSHIP></RELATIONSHIP>"
		xmlDoc = New System.Xml.XmlDocument
		xmlDoc.LoadXml(strXML)

		signNode = xmlDoc.CreateElement("METHOD") : signNode.InnerText = "SLOPELABEL"

		' Only the inner XML of each item is copied, so the REFERENCE_ITEM1 and REFERENCE_ITEM2
		' names set here are what the loader looks up.
		Referencestring1 = ReferenceItem1.XMLNodeDefinition.InnerXml : ReferenceString2 = ReferenceItem2.XMLNodeDefinition.InnerXml
		ReferenceLineString = ReferenceLineHandle
		nameNode = xmlDoc.CreateElement("REFERENCE_ITEM1") : nameNode.InnerXml = Referencestring1
		objectHandleNode = xmlDoc.CreateElement("REFERENCE_ITEM2") : objectHandleNode.InnerXml = ReferenceString2
		distanceNode = xmlDoc.CreateElement("REFERENCE_LINE") : distanceNode.InnerText = ReferenceLineString
		xmlDoc.FirstChild.AppendChild(signNode) : xmlDoc.FirstChild.AppendChild(nameNode) : xmlDoc.FirstChild.AppendChild(objectHandleNode) : xmlDoc.FirstChild.AppendChild(distanceNode)

		nameNode = xmlDoc.CreateElement("UPDATE_TEXT")
		' UPDATE_TEXT, UPDATE_LEADER and UPDATE_BLOCK are written only when their option is "T"
		' and the object exists. A reload then leaves the missing one as Nothing.
		If _optText = "T" And Not UpdateText Is Nothing Then
			UpdateString = UpdateText.XMLNodeDefinition.InnerXml
			nameNode.InnerXml = UpdateString : xmlDoc.FirstChild.AppendChild(nameNode)
		End If

		Dim nameNode1 As System.Xml.XmlElement
		nameNode = xmlDoc.CreateElement("UPDATE_LEADER")
		If _optArrow = "T" Then
			If Not UpdateLeader Is Nothing Then
				nameNode1 = xmlDoc.CreateElement("HANDLE") : nameNode1.InnerXml = UpdateLeader.Handle : nameNode.AppendChild(nameNode1)
				xmlDoc.FirstChild.AppendChild(nameNode)
			End If
		End If

		nameNode = xmlDoc.CreateElement("UPDATE_BLOCK")
		If _optBlock = "T" Then
			If Not UpdateBlockCOM Is Nothing Then
				nameNode1 = xmlDoc.CreateElement("HANDLE") : nameNode1.InnerXml = UpdateBlockCOM.Handle : nameNode.AppendChild(nameNode1)
				xmlDoc.FirstChild.AppendChild(nameNode)
			End If
		End If


		'needed for labels like blocks, texts and ale's

		Dim OPTION_BLOCK As System.Xml.XmlElement
		Dim optionArrow As System.Xml.XmlElement
		Dim optionText As System.Xml.XmlElement
		Dim optionDistance As System.Xml.XmlElement
		Dim optionGrade As System.Xml.XmlElement
		Dim optionAtSymbol As System.Xml.XmlElement
		Dim optionSlope As System.Xml.XmlElement
		Dim optionDelta As System.Xml.XmlElement
		Dim LeaderLength As System.Xml.XmlElement
		Dim LeaderArrowSize As System.Xml.XmlElement
		Dim TextSize As System.Xml.XmlElement
		Dim PlacedSlopeLabel_x As System.Xml.XmlElement
		Dim PlacedSlopeLabel_y As System.Xml.XmlElement

		'usee name node when adding all the possible combinations
		OPTION_BLOCK = xmlDoc.CreateElement("OPTION_BLOCK")
		optionArrow = xmlDoc.CreateElement("OPTION_ARROW")
		optionText = xmlDoc.CreateElement("OPTION_TEXT")
		optionDistance = xmlDoc.CreateElement("OPTION_DISTANCE")
		optionGrade = xmlDoc.CreateElement("OPTION_GRADE")
		optionAtSymbol = xmlDoc.CreateElement("OPTION_ATSYMBOL")
		optionSlope = xmlDoc.CreateElement("OPTION_SLOPE")
		optionDelta = xmlDoc.CreateElement("OPTION_DELTA")
		LeaderLength = xmlDoc.CreateElement("LEADER_LENGTH")
		LeaderArrowSize = xmlDoc.CreateElement("LEADER_ARROWSIZE")
		TextSize = xmlDoc.CreateElement("TEXTSIZE")
		PlacedSlopeLabel_x = xmlDoc.CreateElement("PLACEDSLOPELABEL_X")
		PlacedSlopeLabel_y = xmlDoc.CreateElement("PLACEDSLOPELABEL_Y")

		OPTION_BLOCK.InnerText = _optBlock
		optionArrow.InnerText = _optArrow
		optionText.InnerText = _optText
		optionDistance.InnerText = _optDistance
		optionGrade.InnerText = _optPercent
		optionAtSymbol.InnerText = _optAtSymbol
		optionSlope.InnerText = _optSlope
		optionDelta.InnerText = _optDelta
		' Doubles are written with the current culture's string conversion, and the loader reads
		' them back with CDbl under the same culture rules.
		LeaderLength.InnerText = _LeaderLength
		LeaderArrowSize.InnerText = _LeaderArrowSize
		TextSize.InnerText = _TextSize
		PlacedSlopeLabel_x.InnerText = _PlacedSlopeLabel_x
		PlacedSlopeLabel_y.InnerText = _PlacedSlopeLabel_y

		xmlDoc.FirstChild.AppendChild(optionArrow) : xmlDoc.FirstChild.AppendChild(OPTION_BLOCK) : xmlDoc.FirstChild.AppendChild(optionText)
		xmlDoc.FirstChild.AppendChild(optionDistance) : xmlDoc.FirstChild.AppendChild(optionGrade) : xmlDoc.FirstChild.AppendChild(optionAtSymbol)
		xmlDoc.FirstChild.AppendChild(optionSlope) : xmlDoc.FirstChild.AppendChild(optionDelta)
		xmlDoc.FirstChild.AppendChild(LeaderLength) : xmlDoc.FirstChild.AppendChild(LeaderArrowSize) : xmlDoc.FirstChild.AppendChild(TextSize) _
		: xmlDoc.FirstChild.AppendChild(PlacedSlopeLabel_x) : xmlDoc.FirstChild.AppendChild(PlacedSlopeLabel_y)

		XMLDefinition = xmlDoc.FirstChild

		Global_Relationship.SuspendEvent = startSuspentEvent

	End Sub

	''' <summary>
	''' This redraws the text and leader at the reference positions when the references are intact
	''' and no block exists. It clears the broken flag but does not save.
	''' </summary>
	Public Sub TryToRecreateSlopeLabel()
		' this is resetting the slope label if it is broken
		If ReferenceItem1 Is Nothing Then Exit Sub

		If ReferenceItem1 Is Nothing OrElse ReferenceItem2 Is Nothing _
				OrElse ReferenceItem1.IsBroken OrElse ReferenceItem2.IsBroken _
				OrElse UpdateBlockCOM IsNot Nothing Then

			Exit Sub

		End If

		'create the text and the leader
		Dim StartPoint As New Point3d(ReferenceItem1.X, ReferenceItem1.y, 0)
		Dim EndPoint As New Point3d(ReferenceItem2.X, ReferenceItem2.y, 0)

		'then create the slope label
		CreateTextandLeader(StartPoint, EndPoint)
		_isRelationshipBroken = False

	End Sub

	Private Sub CreateTextandLeader(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

		'now put the text and leader into position
		_PlacedSlopeLabel_x = StartPoint.X : _PlacedSlopeLabel_y = StartPoint.Y
		If _optBlock = "T" Then
			CreateBlock("lab_gr_u", StartPoint, 0)

			'get the location of the bql block - %GR
			Dim varAttributes() As Object
			Dim GRAttribute As AcadAttributeReference
			varAttributes = If(UpdateBlockCOM Is Nothing, New Object() {}, CType(UpdateBlockCOM.GetAttributes, Object()))
			Dim i As Integer
			For i = 0 To UBound(varAttributes)
				If TypeOf varAttributes(i) Is AcadAttributeReference Then
					GRAttribute = CType(varAttributes(i), AcadAttributeReference)
					If GRAttribute.TagString = "%GR" Then
						_PlacedSlopeLabel_x = GRAttribute.InsertionPoint(0) : _PlacedSlopeLabel_y = GRAttribute.InsertionPoint(1)
					End If
				End If
			Next i
			varAttributes = Nothing : GRAttribute = Nothing

		End If
		If _optText = "T" Then CreateText(StartPoint, EndPoint)
		If _optArrow = "T" Then CreateLeader(StartPoint, EndPoint)

	End Sub

	Private Sub CreateText(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

		' create the text item
		Dim tempDB As Database = Application.DocumentManager.MdiActiveDocument.Database
		Dim tempTrans As Transaction = tempDB.TransactionManager.StartOpenCloseTransaction()
		Dim bt As BlockTable = CType(tempTrans.GetObject(tempDB.BlockTableId, OpenMode.ForRead), BlockTable)
		Dim ms As BlockTableRecord = CType(tempTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
		'also create a text item as well
		Dim objDBText As DBText
		Try
			objDBText = New DBText
			' "0" is the starting text, which the first UpdateRelationship replaces with the
			' computed result.
			objDBText.TextString = "0"
			objDBText.Position = StartPoint
			objDBText.Height = _TextSize
			objDBText.Annotative = AnnotativeStates.False
			objDBText.Height = _TextSize
			ms.AppendEntity(objDBText)
			tempTrans.AddNewlyCreatedDBObject(objDBText, True)
			tempTrans.Commit()
		Catch
			tempTrans.Abort()
		End Try
		tempTrans.Dispose()
		Dim BTR_ObjectID As ObjectId = objDBText.ObjectId 	'the object ID of the new text


		'get the Text - then This part extracts the Text as a AcadText - which is a COM object id for AutoCAD
		Dim testObject As Object = Nothing
		Dim myText As AcadText = Nothing

		Try
			Dim acDoc As AcadApplication = ceApp.AcadCOMApp
			' The new .NET entity is reached as a COM object through its ObjectId pointer, so the
			' rest of the class can drive it through the COM API.
			testObject = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument).ObjectIdToObject(CType(BTR_ObjectID.OldIdPtr, Long))
			If TypeOf testObject Is AcadText Then
				myText = CType(testObject, AcadText)
				myText.Alignment = AcAlignment.acAlignmentBottomCenter
			End If
		Catch
			' If the COM lookup fails, UpdateText and RelationshipKey keep their previous values.
			Return
		End Try

		''then create all the reference variables
		''build the XML Definition for future updates
		UpdateText = New Update_Text(myText)
		UpdateTextHandle = UpdateText.ItemHandle
		RelationshipKey = UpdateText.UpdateKey

	End Sub

	Private Sub CreateLeader(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)

		Dim tempDB As Database = Application.DocumentManager.MdiActiveDocument.Database
		Dim tempTrans As Transaction = tempDB.TransactionManager.StartOpenCloseTransaction()
		Dim bt As BlockTable = CType(tempTrans.GetObject(tempDB.BlockTableId, OpenMode.ForRead), BlockTable)
		Dim ms As BlockTableRecord = CType(tempTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
		'create the leader
		Dim objDBText As Leader
		Try
			objDBText = New Leader
			objDBText.AppendVertex(StartPoint)
			objDBText.AppendVertex(EndPoint)
			ms.AppendEntity(objDBText)
			tempTrans.AddNewlyCreatedDBObject(objDBText, True)
			tempTrans.Commit()
		Catch
			tempTrans.Abort()
		End Try
		tempTrans.Dispose()
		Dim BTR_ObjectID As ObjectId = objDBText.ObjectId 	'the object ID of the new leader

		'then create all the reference variables
		'build the XML Definition for future updates

		Dim testObject As Object = Nothing
		Try
			Dim acDoc As AcadApplication = ceApp.AcadCOMApp
			testObject = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument).ObjectIdToObject(CType(BTR_ObjectID.OldIdPtr, Long))
			If TypeOf testObject Is AcadLeader Then
				UpdateLeader = CType(testObject, AcadLeader)
				UpdateLeader.ArrowheadSize = _LeaderArrowSize
				UpdateLeaderHandle = UpdateLeader.Handle
			End If

		Catch
		End Try

	End Sub

	Public Sub CreateBlock(ByVal BlockName As String, ByVal thePoint As Point3d, ByVal OldLongID As Long)

		Using ADoclock As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
			Dim LSP_Doc As Document = Application.DocumentManager.MdiActiveDocument
			Dim destDb As Database = LSP_Doc.Database
			Dim SrcDB As New Database(False, False)

			'DOWNLOAD THE SOURCE BLOCK 
			Dim trx As Transaction = LSP_Doc.TransactionManager.StartTransaction()
			Dim bt As BlockTable = DirectCast(trx.GetObject(LSP_Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

			Dim btrBlock As Autodesk.AutoCAD.DatabaseServices.ObjectId

			' An existing definition is reused. Otherwise "<name>.dwg" is looked up on the support
			' path and inserted as a new definition.
			If Not bt.Has(BlockName) Then
				Dim fileString As String = BlockName & ".dwg"
				Dim fname As String
				Try
					fname = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile(fileString, LSP_Doc.Database, FindFileHint.Default)
				Catch
					MsgBox("The block " & BlockName & " could not be found. ")
					trx.Dispose()
					Exit Sub
				End Try

				' The file is opened read-shared with code-page conversion allowed and no
				' password.
				SrcDB.ReadDwgFile(fname, System.IO.FileShare.Read, True, "")

				btrBlock = LSP_Doc.Database.Insert(fileString, SrcDB, False)
			Else : btrBlock = bt.Item(BlockName)
			End If
			'have a look to find the file name
			'copy the blob from source drawing into this drawing
			'return the block name back

			'CREATE THE NEW BLOCK REFERENCE
			Dim btr As BlockTableRecord = DirectCast(trx.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
			Dim blkRef As New BlockReference(thePoint, btrBlock)	 'Insert the block

			'' Add scale call
			Dim doc As CivilDocument = CivilApplication.ActiveDocument
			' Block scale follows the Civil drawing scale. Non-metric drawings divide it by 25, so
			' a scale of 50 gives 2.
			Dim Scale As Double = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingScale
			If Not doc.IsMetricDrawing Then Scale /= 25
			Dim blockScale As New Scale3d(Scale, Scale, Scale)
			blkRef.ScaleFactors = blockScale
			' Add reference to the blockReference to ModelSpace and the Transaction Manager

			btr.AppendEntity(blkRef) : trx.TransactionManager.AddNewlyCreatedDBObject(blkRef, True)

			' WORK WITH ATTRIBUTES: Creates the needed attributes in the new block reference
			Dim oBTR As BlockTableRecord = DirectCast(trx.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
			Dim objAttDef As AttributeDefinition
			Dim objAttRef As AttributeReference   ' Determine the block attributes

			For Each oOBj As ObjectId In oBTR
				Dim o As Autodesk.AutoCAD.DatabaseServices.Entity = CType(trx.GetObject(oOBj, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
				If TypeOf o Is AttributeDefinition Then	 ' Add the attribute to the block references collection

					objAttDef = CType(o, AttributeDefinition)
					objAttRef = New AttributeReference
					' The scale factors are set before this point, so BlockTransform places each
					' attribute relative to the scaled reference.
					objAttRef.SetAttributeFromBlock(objAttDef, blkRef.BlockTransform)
					blkRef.AttributeCollection.AppendAttribute(objAttRef) 'set the attribute values
					' "Test" stays in every attribute until UpdateRelationship writes the result
					' into the %GR tag.
					objAttRef.TextString = "Test"

					trx.AddNewlyCreatedDBObject(objAttRef, True)

				End If
			Next

			'next step needed  - swap ids
			If OldLongID <> 0 Then
				Dim lNewLong As Long
				lNewLong = Convert.ToInt64(UpdateBlockHandle, 16)

				Dim oldId, newId As Autodesk.AutoCAD.DatabaseServices.ObjectId
				Dim objectHandle As Autodesk.AutoCAD.DatabaseServices.Handle
				Dim oldId2 As DBObject
				objectHandle = New Autodesk.AutoCAD.DatabaseServices.Handle(lNewLong)

				oldId2 = trx.GetObject(LSP_Doc.Database.GetObjectId(False, objectHandle, 0), OpenMode.ForWrite)
				newId = LSP_Doc.Database.GetObjectId(False, objectHandle, 0)
				blkRef.SwapIdWith(newId, False, False)
				oldId2.Erase()

			End If

			'SHOW THE RESULTS
			trx.Commit()
			trx.Dispose()
			SrcDB.CloseInput(True)
			SrcDB.Dispose()

			' After a swap, blkRef holds the old ObjectId, so the handle and the "-%slope" key
			' below come out the same as before the swap.
			Dim BTR_ObjectID As ObjectId = blkRef.ObjectId 	'the object ID of the new block reference

			'This part extracts the block as a AcadBlockReference - which is a COM object for AutoCAD
			Dim testObject As Object = Nothing
			Dim myBlock As AcadBlockReference

			Try
				Dim acDoc As AcadApplication = ceApp.AcadCOMApp
				testObject = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument).ObjectIdToObject(CType(BTR_ObjectID.OldIdPtr, Long))
				If TypeOf testObject Is AcadBlockReference Then
					myBlock = CType(testObject, AcadBlockReference)
				End If
			Catch
				Exit Sub
			End Try

			'then create all the reference variables
			'build the XML Definition for future updates
			Me.UpdateBlockCOM = myBlock
			Me.UpdateBlockHandle = UpdateBlockCOM.Handle
			' In block mode the dictionary key is the block handle plus "-%slope". In text mode it
			' comes from UpdateText.UpdateKey, set in CreateText.
			Me.RelationshipKey = UpdateBlockHandle & "-%slope"
		End Using 'Autodesk.Civil.DocumentLock


	End Sub

	''' <summary>
	''' LongId1 and LongId2 are handle values. Errors during the swap are ignored, and the
	''' transaction commits either way.
	''' </summary>
	Public Sub SwapEntities(ByVal LongId1 As Long, ByVal LongId2 As Long)

		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim ed As Editor = doc.Editor
		Dim entity1ObjectId, entity2ObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId
		Dim handleOne, handleTwo As Handle

		Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()

			Dim entOneDBObject2, entTwoDBObject2 As DBObject
			handleOne = New Handle(LongId1)
			handleTwo = New Handle(LongId2)
			entity1ObjectId = doc.Database.GetObjectId(False, handleOne, 0)
			entity2ObjectId = doc.Database.GetObjectId(False, handleTwo, 0)

			entOneDBObject2 = tr.GetObject(entity1ObjectId, OpenMode.ForRead)
			entTwoDBObject2 = tr.GetObject(entity2ObjectId, OpenMode.ForRead)

			'This try catch block  can be used to check for state changes only
			Try
				entOneDBObject2.UpgradeOpen()

				entOneDBObject2.SwapIdWith(entity2ObjectId, True, True)
			Catch
			End Try
			tr.Commit()
		End Using	 ' Dispose of the transaction

	End Sub

	Public Sub UpdateBlockGrLabel(ByVal BlockText As String, ByVal LeftV As String, ByVal RightV As String _
					  , ByVal BlockAngle As Double, ByVal thePoint As Point3d)
		Dim blkRefId As ObjectId = GetObjectIDFromHandle(UpdateBlockHandle)

		Using transBr As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
		Dim bref As BlockReference = CType(transBr.GetObject(blkRefId, OpenMode.ForWrite), BlockReference)
		bref.Rotation = BlockAngle : bref.Position = thePoint

		'get the attributes from the block
		Dim objAttRef As AttributeReference
		For Each objID As ObjectId In bref.AttributeCollection
			objAttRef = CType(transBr.GetObject(objID, OpenMode.ForWrite), AttributeReference)
			If objAttRef.Tag = "%grade" Then
				objAttRef.TextString = BlockText
			ElseIf objAttRef.Tag = "RIGHT" Then
				objAttRef.TextString = RightV
			ElseIf objAttRef.Tag = "LEFT" Then
				objAttRef.TextString = LeftV
			End If
		Next

		transBr.Commit()
		End Using
	End Sub

	Private Function GetObjectIDFromHandle(ByVal HandleString As String) As ObjectId 'get the ID from the handle

		Dim db As Autodesk.AutoCAD.DatabaseServices.Database
		db = Application.DocumentManager.MdiActiveDocument.Database
		' Handle strings are hexadecimal, and GetObjectId is called with createIfMissing set to
		' False.
		Dim lNewLong As Long = Convert.ToInt64(HandleString, 16)
		Dim objectHandle As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(lNewLong)
		Dim newId As Autodesk.AutoCAD.DatabaseServices.ObjectId = db.GetObjectId(False, objectHandle, 0)
		Return (newId)
	End Function

	Public Sub UpdateRelationship()

		Dim startSuspentEvent As Boolean = Global_Relationship.SuspendEvent
		'stop all reactor actions while we fix up elevations etc
		Global_Relationship.SuspendEvent = True
		Dim Distance1, Distance2, dx, dy, Distance, z, grade As Double
		Dim Percent As String

		'need to check for pline reference 
		dx = ReferenceItem1.X - ReferenceItem2.X : dx = dx * dx
		dy = ReferenceItem1.y - ReferenceItem2.y : dy = dy * dy
		Distance = Math.Sqrt(dx + dy)

		'work out the distance along the pline if requested to
		If ReferenceLineHandle <> "" Then
			Dim tempAcadEntity As AcadEntity
			Try
				Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
				Dim lNewLong As Long = Convert.ToInt64(ReferenceLineHandle, 16)
				Dim objectHandle As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(lNewLong)
				Dim newId As Autodesk.AutoCAD.DatabaseServices.ObjectId = db.GetObjectId(False, objectHandle, 0)
				Dim transaxLib As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
				Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = transaxLib.StartTransaction()
					Dim IDA As Autodesk.AutoCAD.DatabaseServices.Curve = CType(transaxLib.GetObject(newId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
					Dim refPoint1 As Point3d = New Point3d(ReferenceItem1.X, ReferenceItem1.y, ReferenceItem1.Z)
					Dim refPoint2 As Point3d = New Point3d(ReferenceItem2.X, ReferenceItem2.y, ReferenceItem2.Z)
					Dim closestPoint1, closestPoint2 As Point3d
					closestPoint1 = IDA.GetClosestPointTo(refPoint1, False)
					closestPoint2 = IDA.GetClosestPointTo(refPoint2, False)
					Dim d1, d2 As Double

					d1 = IDA.GetDistAtPoint(closestPoint1) : d2 = IDA.GetDistAtPoint(closestPoint2) : Distance1 = Math.Abs(d2 - d1)
					tr.Commit()
				End Using
			Catch
				_isRelationshipBroken = True
				_isRelationshipBrokenReason += "  ||  Reference Line can't be measured"
				Global_Relationship.SuspendEvent = startSuspentEvent
				Exit Sub
			End Try
		Else : Distance1 = Distance
		End If

		z = (ReferenceItem1.Z - ReferenceItem2.Z)
		' Distance1 is the run along the reference curve when one is set, otherwise the plan
		' distance. For example, z = 1.5 over 30 gives 0.05, shown as 5 after the scaling below.
		grade = z / Distance1  'now calculate the grade in
		' The grade is made unsigned here. Which end is higher is shown only by the leader and
		' block orientation.
		grade = Math.Abs(Math.Round(grade * 100, CEUtil.SlopePrecision()))

		'make a result string

		Dim Result As String = ""
		If _optDistance = "T" Then Result = Result & Math.Round(Distance1, CEUtil.DistancePrecision()) & CEUtil.DistanceUnits()
		' With distance, at-symbol and slope all on, the text reads "<distance><units> @ <grade>".
		' Without the at-symbol, a single space separates the two parts.
		If _optDistance = "T" And _optAtSymbol = "T" And _optSlope = "T" Then
			Result = Result & " @ "
		ElseIf _optDistance = "T" And _optAtSymbol <> "T" And _optSlope = "T" Then
			Result = Result & " "
		End If

		If _optSlope = "T" Then
			' Group digits are off, and trailing zeros are kept to SlopePrecision. For example, 5
			' at precision 2 gives "5.00", while the distance goes through Math.Round and can drop
			' zeros.
			Dim gradeReplace As String = FormatNumber(grade, CEUtil.SlopePrecision(), TriState.UseDefault, TriState.UseDefault, TriState.False)
			Result = Result & gradeReplace
			If _optPercent = "T" Then Result = Result & "%"
		End If
		' Delta alone keeps the sign of Item1.Z minus Item2.Z. Appended after other parts, it is
		' shown as an absolute value after " - ".
		If _optDelta = "T" Then
			If Result <> "" Then
				Result = Result & " - " & Math.Abs(Math.Round(z, CEUtil.DistancePrecision()))
			Else
				Result = Math.Round(z, CEUtil.DistancePrecision())
			End If
		End If

		'-----------------  Modify the Text Property --------------------------
		If UpdateText IsNot Nothing Then UpdateText.Text = Result

		'then create all the other co-ordinates and update the leader and block reference etc
		Dim tempLeaderLength As Double
		' The leader length is clamped to the straight distance. When it is longer, the leader
		' spans the whole chord and LeaderStartDist is 0.
		If _LeaderLength >= Distance Then
			tempLeaderLength = Distance
		Else
			tempLeaderLength = _LeaderLength
		End If
		Dim LeaderStartDist, LeaderMiddle As Double
		' The leader is centred on the straight chord between the points. For example, Distance 20
		' and leader length 8 give a start of 6, an end of 14 and a middle of 10.
		LeaderStartDist = (Distance - tempLeaderLength) / 2   'leader start dist is the distance from pivot  to the start of the leader
		LeaderMiddle = Distance / 2

		'get the points  ----------- && put the slope line in the correct place
		Dim P1(2), P2(2) As Double
		'make sure the slope line at is always with the "arrow" pointing down
		If ReferenceItem1.Z < ReferenceItem2.Z Then
			P1(0) = ReferenceItem1.X : P1(1) = ReferenceItem1.y : P1(2) = 0
			P2(0) = ReferenceItem2.X : P2(1) = ReferenceItem2.y : P2(2) = 0
		Else
			P1(0) = ReferenceItem2.X : P1(1) = ReferenceItem2.y : P1(2) = 0
			P2(0) = ReferenceItem1.X : P2(1) = ReferenceItem1.y : P2(2) = 0
		End If

		Dim acUtil As AcadUtility = ceApp.AcadCOMApp.ActiveDocument.Utility
		Dim angF As Double
		angF = acUtil.AngleFromXAxis(P1, P2)
		Dim PP1(), PP2(), PP3() As Double 'dynamic arrays (zero based)
		PP1 = acUtil.PolarPoint(P1, angF, LeaderStartDist)
		PP2 = acUtil.PolarPoint(P1, angF, LeaderStartDist + tempLeaderLength)
		PP3 = acUtil.PolarPoint(P1, angF, LeaderMiddle)

		'-----------------  Modify the leader Property --------------------------
		'leader_p1 , Leader_p2, leader_p2 = ReferenceLines - leader_p1
		If _optArrow = "T" Then
			Dim Mylines(5) As Double
			Mylines(0) = PP1(0) : Mylines(1) = PP1(1) : Mylines(2) = 0
			Mylines(3) = PP2(0) : Mylines(4) = PP2(1) : Mylines(5) = 0
			' These are two vertices at Z 0, from the leader start to its end along the chord.
			UpdateLeader.Coordinates = Mylines
		End If

		'-----------------  Modify the Angle and below baseline "blabel_subbase" Property --------------------------
		Dim hjust As String = "LEFT"	  'hjust = left (The default is left justification.  All other options are located in the Terminology section of Understanding Blocks in the AutoCAD® Customization Guide.)
		' An angle between 90 and 270 degrees would put text upside down, so it is turned by pi
		' and marked RIGHT. For example, 200 degrees becomes 20 degrees.
		If angF > 0.5 * Math.PI And angF < 1.5 * Math.PI Then
			angF = angF - Math.PI : hjust = "RIGHT"
		End If


		'-----------------  Modify the Text TEXT(X,Y and angle, plus Below Baseline) Property --------------------------
		'X, Y
		'angle
		If _optText = "T" Then
			' The text sits at the chord midpoint and uses the flipped, readable angle.
			UpdateText.X = PP3(0) : UpdateText.y = PP3(1) : UpdateText.Angle = angF
		End If

		'update the block -----!!!!!!!!--- Make sure to keep the block in the correct position
		'first read the location of the block
		'First get the block reference point of the block
		If _optBlock = "T" Then
			Dim GR_PosX As Double = 0
			Dim GR_Posy As Double = 0
			Dim MoveBlock As Boolean = False

			Dim varAttributes() As Object
			Dim LeftAttribute As AcadAttributeReference
			varAttributes = CType(UpdateBlockCOM.GetAttributes, Object())
			Dim i As Integer
			For i = 0 To UBound(varAttributes)
				If TypeOf varAttributes(i) Is AcadAttributeReference Then
					LeftAttribute = CType(varAttributes(i), AcadAttributeReference)
					If LeftAttribute.TagString = "%GR" Then
						GR_PosX = LeftAttribute.InsertionPoint(0) : GR_Posy = LeftAttribute.InsertionPoint(1)
					End If
				End If
			Next i
			varAttributes = Nothing : LeftAttribute = Nothing

			'then work out which block we need in terms of left and right
			If hjust = "LEFT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_U" Then
				Dim tempPoint As New Point3d(UpdateBlockCOM.InsertionPoint)
				CreateBlock("lab_gr_u", tempPoint, 1)

			ElseIf hjust = "RIGHT" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D.DWG" And UpdateBlockCOM.Name.ToUpper <> "LAB_GR_D" Then
				Dim tempPoint As New Point3d(UpdateBlockCOM.InsertionPoint)
				CreateBlock("lab_gr_d", tempPoint, 1)
			End If

			'Now if the block hasn't moved, move it
			If Math.Abs(GR_PosX - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(GR_Posy - _PlacedSlopeLabel_y) < 0.00001 Then
				UpdateBlockCOM.InsertionPoint = PP3 : MoveBlock = True
			End If
			'Then the rotation
			'Then the attribute
			UpdateBlockCOM.Rotation = angF
			varAttributes = CType(UpdateBlockCOM.GetAttributes, Object())
			For i = 0 To UBound(varAttributes)
				If TypeOf varAttributes(i) Is AcadAttributeReference Then
					LeftAttribute = CType(varAttributes(i), AcadAttributeReference)
					If LeftAttribute.TagString = "%GR" Then
						LeftAttribute.TextString = Result
						If MoveBlock Then
							' This records the new %GR position after the move, so the next update
							' still sees the label as unmoved and keeps following the points.
							_PlacedSlopeLabel_x = LeftAttribute.InsertionPoint(0) : _PlacedSlopeLabel_y = LeftAttribute.InsertionPoint(1)
						End If
					End If
				End If
			Next i
		End If

		'then set the new information in the Elevation relationship
		'create the new relationship XML file and install it too


		SaveRelationship()

		'then reset the suspent event back to the start one
		Global_Relationship.SuspendEvent = startSuspentEvent
	End Sub

	''' <summary>
	''' CreateXMLDefinition must run first, because it rebuilds the xmlDoc that is written here.
	''' Each attached-item list is then moved from the old handle and key to the current ones.
	''' </summary>
	Public Sub SaveRelationship()
		CreateXMLDefinition()

		'then write the XML file to the dictionary
		Util.Write_To_Dictionary("ceRelationship", RelationshipKey, "string", xmlDoc.OuterXml)
		'We need to write out all reference and update items
		Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceHandle1, ReferenceHandle1, OldRelationshipKey, RelationshipKey)
		Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceHandle2, ReferenceHandle2, OldRelationshipKey, RelationshipKey)
		If ReferenceLineHandle <> "" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceReference", OldReferenceLineHandle, ReferenceLineHandle, OldRelationshipKey, RelationshipKey)
		If _optArrow = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateLeaderHandle, UpdateLeaderHandle, OldRelationshipKey, RelationshipKey)
		If _optText = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateTextHandle, UpdateTextHandle, OldRelationshipKey, RelationshipKey)
		If _optBlock = "T" Then Relationship_Global_Functions.WriteListOfAttachedRelationships("ceUpdate", OldUpdateBlockHandle, UpdateBlockHandle, OldRelationshipKey, RelationshipKey)
	End Sub

	''' <summary>
	''' Once set, the broken flag stays set, and every later call returns at once. The update text
	''' is only checked when the text option is on.
	''' </summary>
	Public ReadOnly Property IsBroken() As Boolean
		Get

			If _isRelationshipBroken = True Then Return _isRelationshipBroken
			If ReferenceItem1.IsBroken = True Then
				_isRelationshipBroken = True : _isRelationshipBrokenReason += " || Reference Item 1 is broken"
			End If
			If ReferenceItem2.IsBroken = True Then
				_isRelationshipBroken = True : _isRelationshipBrokenReason += " || Reference Item 2 is broken"
			End If
			If _optText = "T" Then
				If UpdateText.IsBroken = True Then
					_isRelationshipBroken = True : _isRelationshipBrokenReason += " || Update Text is broken"
				End If
			End If
			Return _isRelationshipBroken

		End Get
	End Property

	Public Function ToDescription(ByVal Indent As Integer) As String
		'This is used to provides information to users here
		Dim strReturn As String
		strReturn = ""
		Dim strinstruction As String = Relationship_Global_Functions.Spaces(Indent)

		Dim IndentPlus As Integer = Indent + 4

		strReturn = strReturn & strinstruction & "Type of Elevation Relationship: " & "Slope Label" & vbCrLf
		' Reading IsBroken here can itself set the broken flag and add reasons.
		If IsBroken Then strReturn = strReturn & strinstruction & "Relationship is Broken " & _isRelationshipBrokenReason & vbCrLf

		strReturn = strReturn & strinstruction & "Reference1: " & vbCrLf & ReferenceItem1.ToDescription(IndentPlus) & vbCrLf
		strReturn = strReturn & strinstruction & "Reference2: " & vbCrLf & ReferenceItem2.ToDescription(IndentPlus) & vbCrLf

		If _optText = "T" Then strReturn = strReturn & strinstruction & "Updated Text: " & UpdateText.ToDescription(IndentPlus) & vbCrLf
		If _optArrow = "T" Then strReturn = strReturn & strinstruction & "Leader Arrow handle : " & UpdateLeaderHandle & vbCrLf
		If _optBlock = "T" Then
			strReturn = strReturn & strinstruction & "Slope Block: " & UpdateBlockHandle
			If UpdateBlockCOM IsNot Nothing Then
				strReturn += ", Block Name: " & UpdateBlockCOM.Name & vbCrLf
			Else
				strReturn += vbCrLf
			End If
		End If

		If ReferenceLineHandle <> "" Then
			strReturn = strReturn & strinstruction & "Distance Is measured along pline: " & ReferenceLineHandle & vbCrLf
		End If

		'check whether the slope label block has been moved
		If UpdateBlockCOM IsNot Nothing Then
			' remember that these are temp locations - i.e. where the slope label is actually.
			Dim GR_PosX As Double = 0
			Dim GR_Posy As Double = 0
			Dim varAttributes() As Object
			Dim LeftAttribute As AcadAttributeReference
			varAttributes = CType(UpdateBlockCOM.GetAttributes, Object())
			Dim i As Integer
			For i = 0 To UBound(varAttributes)
				If TypeOf varAttributes(i) Is AcadAttributeReference Then
					LeftAttribute = CType(varAttributes(i), AcadAttributeReference)
					If LeftAttribute.TagString = "%GR" Then
						GR_PosX = LeftAttribute.InsertionPoint(0) : GR_Posy = LeftAttribute.InsertionPoint(1)
					End If
				End If
			Next i
			' This uses the same 0.00001 test as UpdateRelationship to report a label the reactor
			' will leave in place.
			If Not (Math.Abs(GR_PosX - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(GR_Posy - _PlacedSlopeLabel_y) < 0.00001) Then
				strReturn = strReturn & strinstruction & "Slope Label has been moved - reactor will NOT move the slope label" & vbCrLf
			End If

		End If

		strReturn = strReturn & strinstruction & "End of Slope Label Information"

		Return strReturn

	End Function

	Public Overrides Function ToString() As String
		'Used to put information in the message bars
		Dim strReturn As String

		' A string that is Nothing concatenates as empty in VB, so strReturn needs no initial
		' value when the label is intact.
		If IsBroken Then
			strReturn = "BROKEN ::"
		End If
		strReturn = strReturn & "Slope Label | " & "Reference1: " & ReferenceItem1.ToString & " | "
		strReturn = strReturn & "Reference2: " & ReferenceItem2.ToString & " | "

		If _optText = "T" Then strReturn = strReturn & " Updated Text: " & UpdateText.ToString & " | "
		If _optArrow = "T" Then strReturn = strReturn & " Leader Arrow : " & UpdateLeaderHandle & " | "
		If _optBlock = "T" Then
			strReturn = strReturn & " Slope Block : " & UpdateBlockHandle
			If UpdateBlockCOM IsNot Nothing Then
				strReturn = strReturn & " Block Name: " & UpdateBlockCOM.Name & " | "
			End If
		End If
		Return strReturn

	End Function

	Public Function ToList() As ResultBuffer

		Dim resBuf As New ResultBuffer

		ceResultBuffer.AddStringToResult(resBuf, "type", "slope label")
		ceResultBuffer.AddResultBufferToResult(resBuf, "reference1", ReferenceItem1.ToList)
		ceResultBuffer.AddResultBufferToResult(resBuf, "reference2", ReferenceItem2.ToList)

		If _optText = "T" Then ceResultBuffer.AddResultBufferToResult(resBuf, "updated text", UpdateText.ToList)

		If _optArrow = "T" Then ceResultBuffer.AddStringToResult(resBuf, "leader arrow handle", UpdateLeaderHandle)

		If _optBlock = "T" Then
			ceResultBuffer.AddStringToResult(resBuf, "slope block", UpdateBlockHandle)
			If UpdateBlockCOM IsNot Nothing Then ceResultBuffer.AddStringToResult(resBuf, "block name", UpdateBlockCOM.Name)
		End If

		If ReferenceLineHandle <> "" Then ceResultBuffer.AddStringToResult(resBuf, "distance pline", ReferenceLineHandle)

		If UpdateBlockCOM IsNot Nothing Then
			'remember that these are temp locations - i.e. where the slope label is actually.
			Dim GR_PosX As Double = 0
			Dim GR_Posy As Double = 0
			Dim varAttributes() As Object
			Dim LeftAttribute As AcadAttributeReference
			varAttributes = CType(UpdateBlockCOM.GetAttributes, Object())
			Dim i As Integer
			For i = 0 To UBound(varAttributes)
				If TypeOf varAttributes(i) Is AcadAttributeReference Then
					LeftAttribute = CType(varAttributes(i), AcadAttributeReference)
					If LeftAttribute.TagString = "%GR" Then
						GR_PosX = LeftAttribute.InsertionPoint(0) : GR_Posy = LeftAttribute.InsertionPoint(1)
					End If
				End If
			Next i
			If Not (Math.Abs(GR_PosX - _PlacedSlopeLabel_x) < 0.00001 And Math.Abs(GR_Posy - _PlacedSlopeLabel_y) < 0.00001) Then
				ceResultBuffer.AddStringToResult(resBuf, "note", "Slope Label has been moved - reactor will NOT move the slope label")
			End If
		End If
		Return resBuf

	End Function

	''' <summary>
	''' This removes this key from each item's attached list, erases the drawn text, leader or
	''' block, and then drops the dictionary entry.
	''' </summary>
	Public Sub Delete()

		Dim strCEName As String = ReferenceHandle1
		'This needs to be done iteratively if there is more than one update item
		''1. first get the XML Records for this key name and read the XML definition

		Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", strCEName, RelationshipKey)
		strCEName = ReferenceHandle2
		Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", strCEName, RelationshipKey)
		If ReferenceLineHandle <> "" Then
			strCEName = ReferenceLineHandle
			Relationship_Global_Functions.DeleteFromAttachedRelationship("ceReference", strCEName, RelationshipKey)
		End If
		If _optText = "T" Then
			strCEName = UpdateTextHandle
			Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", strCEName, RelationshipKey)
			If Not UpdateText Is Nothing Then UpdateText.Delete()
		End If
		If _optArrow = "T" Then
			strCEName = UpdateLeaderHandle
			Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", strCEName, RelationshipKey)
			If Not UpdateLeader Is Nothing Then
				UpdateLeader.Delete()
			End If
		End If
		If _optBlock = "T" Then
			strCEName = UpdateBlockHandle
			Relationship_Global_Functions.DeleteFromAttachedRelationship("ceUpdate", strCEName, RelationshipKey)
			If Not UpdateBlockCOM Is Nothing Then
				UpdateBlockCOM.Delete()
			End If
		End If

		'remove the dictionary entry
		Util.Remove_From_Dictionary("ceRelationship", RelationshipKey)

	End Sub

	''' <summary>
	''' Options are kept as "T" or "F" strings to match the XML. Setting one does not create or
	''' erase any drawing entity.
	''' </summary>
	Public Property OptionDistance() As Boolean
		Get
			If _optDistance = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optDistance = "T" Else _optDistance = "F"
		End Set
	End Property
	Public Property OptionPercent() As Boolean
		Get
			If _optPercent = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optPercent = "T" Else _optPercent = "F"
		End Set
	End Property
	Public Property OptionAtSymbol() As Boolean
		Get
			If _optAtSymbol = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optAtSymbol = "T" Else _optAtSymbol = "F"
		End Set
	End Property
	Public Property OptionDelta() As Boolean
		Get
			If _optDelta = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optDelta = "T" Else _optDelta = "F"
		End Set
	End Property
	Public Property LeaderLength() As Double
		Get
			Return _LeaderLength
		End Get
		Set(ByVal Value As Double)
			_LeaderLength = Value
		End Set
	End Property
	Public Property LeaderArrowSize() As Double
		Get
			Return _LeaderArrowSize
		End Get
		Set(ByVal Value As Double)
			_LeaderArrowSize = Value
		End Set
	End Property
	Public Property TextSize() As Double
		Get
			Return _TextSize
		End Get
		Set(ByVal Value As Double)
			_TextSize = Value
		End Set
	End Property

	Public Property OptionSlope() As Boolean
		Get
			If _optSlope = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optSlope = "T" Else _optSlope = "F"
		End Set
	End Property
	Public Property OptionBlock() As Boolean
		Get
			If _optBlock = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optBlock = "T" Else _optBlock = "F"
		End Set
	End Property
	Public Property OptionArrow() As Boolean
		Get
			If _optArrow = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optArrow = "T" Else _optArrow = "F"
		End Set
	End Property
	Public Property OptionText() As Boolean
		Get
			If _optText = "T" Then Return True Else Return False
		End Get
		Set(ByVal value As Boolean)
			If value = True Then _optText = "T" Else _optText = "F"
		End Set
	End Property

	''' <summary>
	''' This neither saves nor redraws. OldReferenceLineHandle is left unchanged so the next save
	''' moves the link from the old line to the new one.
	''' </summary>
	Public Sub SetPline(ByVal acadEntity As AcadEntity)
		'used to set the reference line to another pline
		If Not acadEntity Is Nothing Then
			ReferenceLineHandle = acadEntity.Handle
		Else : ReferenceLineHandle = ""
		End If

	End Sub

End Class
