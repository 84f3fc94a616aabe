' Ties a position on a Civil 3D feature line to an XML node that can be saved and reloaded. The
' position is either a distance along the line (XYSTATION) or a plan XY point snapped onto it
' (XY). Both constructors end in CreateObjectFromXML, which resolves the handle through COM;
' SetInternalVariables then opens the same entity as a managed Curve to compute the location point
' and station. X and Y only move the cached point. Setting Z writes that elevation into the
' feature line, either on a matching vertex or by inserting one elevation point whose coordinates
' are kept in the XML so a later move or Delete can remove it.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices

Friend Class FeatureLine_XYZ

	'Interface Variables
	Private _IsRelationshipBroken As Boolean
	Private _IsRelationshipBrokenReason As String = ""
	''' <summary>
	''' Rebuilt wholesale each time CreateXMLDefinition runs, so XMLNodeDefinition returns the
	''' latest build.
	''' </summary>
	Private XMLDefinition As Xml.XmlNode

	'General Relationship Variables 
	Private Handle As String

	'Feature Line Relationship Variables
	Private FeatureLineEntity As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
	Private _Method As String
	Private _XYStation As Double

	Private _XValue As Double
	Private _YValue As Double

	Private _LocationPoint As Point3d

	''' <summary>
	''' Coordinates of the elevation point this link inserted; all three at 0.0 means none was
	''' inserted.
	''' </summary>
	Private _PreviouslyInsertedX As Double
	Private _PreviouslyInsertedY As Double
	Private _PreviouslyInsertedZ As Double

	''' <summary>
	''' Set by the creating constructor and whenever the inserted point changes and the XML is
	''' rebuilt; nothing in this class clears it.
	''' </summary>
	Private _IsDirty As Boolean
	Public ReadOnly Property IsDirty As Boolean
		Get
			Return _IsDirty
		End Get
	End Property

	Public Sub New(XMLInfo As Xml.XmlNode)
		'Create FeatureLineRelationship Object From XML Definition
		CreateObjectFromXML(XMLInfo)

	End Sub
	''' <summary>
	''' Every node read here must exist: SelectSingleNode returns Nothing for a missing node and
	''' InnerText then throws. Numeric text is converted implicitly to Double, so non-numeric text
	''' also throws. XYSTATION, or XVALUE and YVALUE, are read according to METHOD.
	''' </summary>
	Private Sub CreateObjectFromXML(XMLInfo As Xml.XmlNode)
		XMLDefinition = XMLInfo

		Dim xnHandle As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
		Dim sHandle As String = xnHandle.InnerText
		Handle = xnHandle.InnerText

		Dim xnFLAttachType As Xml.XmlNode = XMLDefinition.SelectSingleNode("METHOD")
		_Method = xnFLAttachType.InnerText

		If _Method = "XYSTATION" Then
			Dim xnXYStation As Xml.XmlNode = XMLDefinition.SelectSingleNode("XYSTATION")
			_XYStation = xnXYStation.InnerText
		ElseIf _Method = "XY" Then
			Dim xnXValue As Xml.XmlNode = XMLDefinition.SelectSingleNode("XVALUE")
			_XValue = xnXValue.InnerText

			Dim xnYValue As Xml.XmlNode = XMLDefinition.SelectSingleNode("YVALUE")
			_YValue = xnYValue.InnerText
		End If

		Dim xnX As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTX")
		_PreviouslyInsertedX = xnX.InnerText

		Dim xnY As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTY")
		_PreviouslyInsertedY = xnY.InnerText

		Dim xnZ As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTZ")
		_PreviouslyInsertedZ = xnZ.InnerText

		Dim oAcadApplication As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
		Dim oAcadDocument As Autodesk.AutoCAD.Interop.AcadDocument = oAcadApplication.ActiveDocument
		Dim AcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity

		' A handle that does not resolve marks the link broken and returns before the entity and
		' location are set, leaving _LocationPoint at the origin.
		Try
			AcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(sHandle)
		Catch
			_IsRelationshipBroken = True
			_IsRelationshipBrokenReason += " || Handle is not Entity"
			Exit Sub
		End Try

		If AcadEntity.ObjectName = "AeccDbFeatureLine" Then
			FeatureLineEntity = AcadEntity
			SetInternalVariables()
		Else
			_IsRelationshipBroken = True
			_IsRelationshipBrokenReason += " || Handle is not AeccDbLandFeatureLine"
		End If

	End Sub

	''' <summary>
	''' The fields must be set before CreateXMLDefinition, which reads the entity handle and method.
	''' The XML built here is then parsed back through CreateObjectFromXML, so both constructors
	''' compute the location the same way.
	''' </summary>
	Public Sub New(FeatureLineItem As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, XYStation As Double)
		FeatureLineEntity = FeatureLineItem
		_XYStation = XYStation
		_Method = "XYSTATION"
		_PreviouslyInsertedX = 0.0
		_PreviouslyInsertedY = 0.0
		_PreviouslyInsertedZ = 0.0

		CreateXMLDefinition()

		Dim xnHANDLE As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
		Handle = xnHANDLE.InnerText
		CreateObjectFromXML(XMLDefinition)

		_IsDirty = True

	End Sub

	''' <summary>
	''' Builds a FEATURELINEXYZ element, not appended to its document, with children HANDLE, METHOD,
	''' then XYSTATION or XVALUE/YVALUE, then INSERTX/Y/Z, matching the names CreateObjectFromXML
	''' reads. Any method other than XYSTATION writes XVALUE/YVALUE.
	''' </summary>
	Private Sub CreateXMLDefinition()

		Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
		XMLDefinition = xmlDoc.CreateElement("FEATURELINEXYZ")

		Dim EL_Handle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
		EL_Handle.InnerText = FeatureLineEntity.Handle : XMLDefinition.AppendChild(EL_Handle)
		Dim EL_Method As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
		EL_Method.InnerText = _Method.ToUpper : XMLDefinition.AppendChild(EL_Method)

		If _Method = "XYSTATION" Then
			Dim EL_XYStation As Xml.XmlElement = xmlDoc.CreateElement("XYSTATION")
			EL_XYStation.InnerText = _XYStation.ToString
			XMLDefinition.AppendChild(EL_XYStation)

		Else
			Dim EL_XVALUE As Xml.XmlElement = xmlDoc.CreateElement("XVALUE")
			EL_XVALUE.InnerText = _XValue.ToString
			XMLDefinition.AppendChild(EL_XVALUE)

			Dim EL_YVALUE As Xml.XmlElement = xmlDoc.CreateElement("YVALUE")
			EL_YVALUE.InnerText = _YValue.ToString
			XMLDefinition.AppendChild(EL_YVALUE)

		End If

		Dim EL_X As Xml.XmlElement = xmlDoc.CreateElement("INSERTX")
		EL_X.InnerText = _PreviouslyInsertedX.ToString : XMLDefinition.AppendChild(EL_X)
		Dim EL_Y As Xml.XmlElement = xmlDoc.CreateElement("INSERTY")
		EL_Y.InnerText = _PreviouslyInsertedY.ToString : XMLDefinition.AppendChild(EL_Y)
		Dim EL_Z As Xml.XmlElement = xmlDoc.CreateElement("INSERTZ")
		EL_Z.InnerText = _PreviouslyInsertedZ.ToString : XMLDefinition.AppendChild(EL_Z)
	End Sub

	''' <summary>
	''' The hex handle text is parsed to Int64, wrapped in a Handle and mapped to an ObjectId, then
	''' opened read-only as a Curve inside a transaction. Any exception there marks the link broken.
	''' </summary>
	Private Sub SetInternalVariables()

		Try
			Dim AutoCADCurveEntity As Curve
			Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

			Dim ObjectHandle As Int64 = Convert.ToInt64(FeatureLineEntity.Handle, 16)
			Dim AutoCADEntityHandle As Handle = New Handle(ObjectHandle)
			Dim AutoCADEntityID As ObjectId = db.GetObjectId(False, AutoCADEntityHandle, 0)
			Dim tm As TransactionManager = db.TransactionManager
			Using myT As Transaction = tm.StartTransaction

			AutoCADCurveEntity = tm.GetObject(AutoCADEntityID, OpenMode.ForRead)
			If _Method = "XYSTATION" Then
				' Any failure in this block, such as a distance past the end of the curve, marks
				' the link broken and leaves _LocationPoint unchanged.
				_LocationPoint = AutoCADCurveEntity.GetPointAtDist(_XYStation)
			ElseIf _Method = "XY" Then

				' Example: stored (10,5) on a straight curve from (0,0) to (20,0) snaps to (10,0)
				' without extending the curve, giving station 10.
				Dim OrigPoint As Point3d
				OrigPoint = New Point3d(_XValue, _YValue, 0.0)

				OrigPoint = AutoCADCurveEntity.GetClosestPointTo(OrigPoint, False)
				_XYStation = AutoCADCurveEntity.GetDistAtPoint(OrigPoint)
				_LocationPoint = OrigPoint

			End If

			myT.Commit()
			End Using
		Catch
			_IsRelationshipBroken = True
			_IsRelationshipBrokenReason += " || Location not found on feature line"
		End Try

		Dim CoordsIn(2) As Double
		CoordsIn(0) = _LocationPoint.X
		CoordsIn(1) = _LocationPoint.Y
		CoordsIn(2) = _LocationPoint.Z
		Dim RADIAN_ANGLE As Double = FeatureLineEntity.GetDeflectionAngleAtPoint(CoordsIn)

	End Sub

	''' <summary>
	''' Setting X or Y changes only the cached location, not the feature line. The Z setter applies
	''' its elevation at that cached XY, so move the point before setting Z.
	''' </summary>
	Public Property X As Double
		Get
			Return _LocationPoint.X
		End Get
		Set(value As Double)
			Dim NewLocationPoint As Point3d = New Point3d(value, _LocationPoint.Y, _LocationPoint.Z)
			_LocationPoint = NewLocationPoint
		End Set
	End Property
	Public Property Y As Double
		Get
			Return _LocationPoint.Y
		End Get
		Set(value As Double)
			Dim NewLocationPoint As Point3d = New Point3d(_LocationPoint.X, value, _LocationPoint.Z)
			_LocationPoint = NewLocationPoint
		End Set
	End Property
	''' <summary>
	''' The setter first deletes any earlier inserted point at a different XY. It then sets the
	''' elevation on every existing vertex matching in X and Y within AlmostEquals. Only when no
	''' vertex matched is a new elevation point inserted and recorded in a rebuilt XML.
	''' </summary>
	Public Property Z As Double
		Get
			Return _LocationPoint.Z
		End Get
		Set(value As Double)
			Dim Coods(2) As Double
			Dim bDone As Boolean = False

			Dim OriginalPoint(2) As Double
			OriginalPoint(0) = _LocationPoint.X
			OriginalPoint(1) = _LocationPoint.Y
			OriginalPoint(2) = value

			' An earlier insertion counts only when all three recorded coordinates are nonzero.
			' Once it is removed, the record is cleared and the XML rebuilt so the saved form no
			' longer lists it.
			If Not (AlmostEquals(OriginalPoint(0), _PreviouslyInsertedX) = True And AlmostEquals(OriginalPoint(1), _PreviouslyInsertedY) = True) And _PreviouslyInsertedX <> 0.0 And _PreviouslyInsertedY <> 0.0 And _PreviouslyInsertedZ <> 0.0 Then
				Dim PrevInsertedPoint(2) As Double
				PrevInsertedPoint(0) = _PreviouslyInsertedX
				PrevInsertedPoint(1) = _PreviouslyInsertedY
				PrevInsertedPoint(2) = _PreviouslyInsertedZ
				FeatureLineEntity.DeleteFeaturePoint(PrevInsertedPoint)
				_PreviouslyInsertedX = 0.0
				_PreviouslyInsertedY = 0.0
				_PreviouslyInsertedZ = 0.0
				_IsDirty = True
				CreateXMLDefinition()
			End If


			' Read as flat x, y, z triples: for 12 values UBound is 11, so (11+1)/3 = 4 vertices,
			' i = 0 to 3. The loop does not stop at the first match.
			Coods = FeatureLineEntity.GetPoints(3)
			For i As Integer = 0 To CInt((UBound(Coods) + 1) / 3) - 1
				Dim Coords2(2) As Double
				Coords2(0) = Coods(i * 3)
				Coords2(1) = Coods(i * 3 + 1)
				Coords2(2) = Coods(i * 3 + 2)

				If AlmostEquals(Coords2(0), OriginalPoint(0)) = True And AlmostEquals(Coords2(1), OriginalPoint(1)) = True Then
					FeatureLineEntity.SetPointElevation(OriginalPoint)
					bDone = True
				End If

			Next

			' At most one point is inserted per call; its coordinates become the new record.
			If bDone = False Then
				FeatureLineEntity.InsertFeaturePoint(OriginalPoint, Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
				_PreviouslyInsertedX = OriginalPoint(0)
				_PreviouslyInsertedY = OriginalPoint(1)
				_PreviouslyInsertedZ = OriginalPoint(2)

				_IsDirty = True
				CreateXMLDefinition()

			End If
			_LocationPoint = New Point3d(_LocationPoint.X, _LocationPoint.Y, value)
		End Set
	End Property
	Public ReadOnly Property Angle As Double
		Get
			Return 0
		End Get
	End Property

	Public ReadOnly Property IsBroken As Boolean
		Get
			Return _IsRelationshipBroken
		End Get
	End Property
	Public ReadOnly Property XMLNodeDefinition As Xml.XmlNode
		Get
			Return XMLDefinition
		End Get
	End Property
	''' <summary>
	''' Example: handle "2F1" at station 12.3456789 gives "2F1-12.345679".
	''' </summary>
	Public ReadOnly Property Key As String
		Get
			Return Handle + "-" + Round(_XYStation, 6).ToString
		End Get
	End Property

	Public ReadOnly Property ItemHandle As String
		Get
			Return Handle
		End Get
	End Property

	Public Function ToDescription(Indent As Integer) As String
		Return "XXXXXXFeatureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.Coordinate(0).ToString & "," & _LocationPoint.Coordinate(1).ToString & "," & _LocationPoint.Coordinate(2).ToString & " :: XYStation=" & _XYStation.ToString
	End Function

	Public Overrides Function ToString() As String
		Return "Featureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.Coordinate(0).ToString & "," & _LocationPoint.Coordinate(1).ToString & "," & _LocationPoint.Coordinate(2).ToString & " :: XYStation=" & _XYStation.ToString
	End Function

	Public Function ToList() As ResultBuffer
		Dim outBuffer As ResultBuffer = New ResultBuffer

		ceResultBuffer.AddStringToResult(outBuffer, "handle", Handle)
		ceResultBuffer.AddDecimalToResult(outBuffer, "station", _XYStation)

		Return outBuffer
	End Function

	''' <summary>
	''' Removes only the elevation point this link inserted, if any; the feature line stays.
	''' </summary>
	Public Sub Delete()
		' Uses the same all-three-nonzero test the Z setter uses to recognise an earlier
		' insertion.
		If _PreviouslyInsertedX <> 0.0 And _PreviouslyInsertedY <> 0.0 And _PreviouslyInsertedZ <> 0.0 Then FeatureLineEntity.DeleteFeaturePoint(New Double() {_PreviouslyInsertedX, _PreviouslyInsertedY, _PreviouslyInsertedZ})
	End Sub

End Class
