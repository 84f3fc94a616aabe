' Links points on Civil 3D feature lines to saved XML records, keeps an elevation point on each
' feature line in step with a requested Z, and maintains per-object dictionary lists of
' relationship keys. FeatureLine_XYZ can be built from a saved XML node or from a feature line and
' a station. Both routes run through CreateObjectFromXML, which resolves the handle and then calls
' SetInternalVariables to compute the location point. Setting Z inserts or updates an elevation
' point and records where it was inserted; each change to that record rebuilds the XML node and
' marks the object dirty. The module functions add and remove relationship keys in dictionary
' entries keyed by handle, and attach an ObjectClosed handler once per handle listed in
' Global_Relationship.dbClosedEvent.
Option Compare Text
Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports System.Security
Imports System.Windows
Imports System.Windows.Forms


''' <summary>
''' Holds a 3D polyline's vertices as separate XYZ triples, together with a start and end station.
''' </summary>
Class Update_Line
    Private _3dpoly As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
    Private _Featureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
    Private _ItemType As String = "3dpoly"
    Private _StartStation As Double
    Private _EndStation As Double
    Private _ElevPoints As New ArrayList
    Private _OrigElevPoints As ArrayList

    Public ReadOnly Property ElevPointCount() As Integer
        Get
            Return _ElevPoints.Count
        End Get
    End Property

    ''' <summary>
    ''' Splits the flat Coordinates array into three-element points, stepping by 3; for example
    ''' {0,0,1, 10,0,2} gives the points (0,0,1) and (10,0,2).
    ''' </summary>
    Sub New(ByVal UpdateLine As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline, ByVal StartStation As Double, ByVal EndStation As Double)
        _StartStation = StartStation
        _EndStation = EndStation
        _3dpoly = UpdateLine
        Dim md As Integer
        For md = 0 To UBound(_3dpoly.Coordinates) Step 3
            Dim testPoint As Double() = New Double() {_3dpoly.Coordinates(md), _3dpoly.Coordinates(md + 1), _3dpoly.Coordinates(md + 2)}
            _ElevPoints.Add(testPoint)
        Next
    End Sub

End Class

''' <summary>
''' One location on a feature line, defined either by a distance along the line (METHOD XYSTATION)
''' or by an XY coordinate snapped onto the line (METHOD XY). Under Option Compare Text, the method
''' checks ignore case.
''' </summary>
Class FeatureLine_XYZ
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String
    ''' <summary>
    ''' Persisted form of this link. CreateXMLDefinition replaces it with a new node each time the
    ''' insertion record changes.
    ''' </summary>
    Private XMLDefinition As Xml.XmlNode
    Private Handle As String
    Private FeatureLineEntity As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
    Private _Method As String
    Private _XYStation As Double
    Private _XValue As Double
    Private _YValue As Double
    Private _LocationPoint As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' Coordinates of the elevation point this object inserted on the feature line. The Z setter
    ''' and Delete treat the record as empty unless all three are nonzero.
    ''' </summary>
    Private _PreviouslyInsertedX As Double
    Private _PreviouslyInsertedY As Double
    Private _PreviouslyInsertedZ As Double
    ''' <summary>
    ''' Raised whenever the XML definition is rebuilt after a change; nothing in this class clears
    ''' it.
    ''' </summary>
    Private _IsDirty As Boolean


    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property


    ''' <summary>
    ''' The broken reason starts empty so that later failures can append " || ..." segments to it.
    ''' </summary>
    Sub New(XMLInfo As Xml.XmlNode)
        _IsRelationshipBrokenReason = ""
        CreateObjectFromXML(XMLInfo)
    End Sub


    ''' <summary>
    ''' Reads HANDLE, METHOD, the method-specific values and INSERTX/Y/Z, converting each InnerText
    ''' implicitly to Double. If the handle cannot be resolved or is not a feature line, the object
    ''' is marked broken, SetInternalVariables is skipped and the location point keeps its default
    ''' value. A method other than XY or XYSTATION reads neither branch.
    ''' </summary>
    Private Sub CreateObjectFromXML(XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo
        Dim HandleNode As Xml.XmlNode
        HandleNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim HandleString As String
        HandleString = HandleNode.InnerText
        Handle = HandleNode.InnerText

        Dim MethodNode = XMLDefinition.SelectSingleNode("METHOD")
        _Method = MethodNode.InnerText
        If _Method = "XYSTATION" Then
            Dim XYStationNode = XMLDefinition.SelectSingleNode("XYSTATION")
            _XYStation = XYStationNode.InnerText
        ElseIf _Method = "XY" Then
            Dim XValueNode = XMLDefinition.SelectSingleNode("XVALUE")
            _XValue = XValueNode.InnerText
            Dim YValueNode = XMLDefinition.SelectSingleNode("YVALUE")
            _YValue = YValueNode.InnerText
        End If

        Dim InsertXNode = XMLDefinition.SelectSingleNode("INSERTX")
        _PreviouslyInsertedX = InsertXNode.InnerText
        Dim InsertYNode = XMLDefinition.SelectSingleNode("INSERTY")
        _PreviouslyInsertedY = InsertYNode.InnerText
        Dim InsertZNode = XMLDefinition.SelectSingleNode("INSERTZ")
        _PreviouslyInsertedZ = InsertZNode.InnerText


        Dim currentDoc As Autodesk.AutoCAD.Interop.AcadDocument
        currentDoc = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim targetObject As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        Try
            targetObject = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(HandleString)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle is not Entity"
            Exit Sub
        End Try
        ' Compares the object name without regard to case, because of Option Compare Text.
        If targetObject.ObjectName = "AeccDbFeatureLine" Then
            FeatureLineEntity = targetObject
            SetInternalVariables()
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle is not AeccDbLandFeatureLine"
        End If
    End Sub

    ''' <summary>
    ''' Writes the XML first, with a zero insertion record, then parses it back through
    ''' CreateObjectFromXML so that both constructors share one resolution path. The station
    ''' therefore passes through ToString and back. The object is marked dirty because its XML is
    ''' new.
    ''' </summary>
    Sub New(ByVal FeatureLineItem As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal XYStation As Double)
        _IsRelationshipBrokenReason = ""
        FeatureLineEntity = FeatureLineItem
        _XYStation = XYStation
        _Method = "XYSTATION"
        _PreviouslyInsertedX = 0.0
        _PreviouslyInsertedY = 0.0
        _PreviouslyInsertedZ = 0.0
        CreateXMLDefinition()
        Dim HandleNode As Xml.XmlNode
        HandleNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = HandleNode.InnerText
        CreateObjectFromXML(XMLDefinition)
        _IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds a detached FEATURELINEXYZ element in a throwaway XmlDocument, using the element names
    ''' CreateObjectFromXML reads. XYSTATION writes the station; any other method writes XVALUE and
    ''' YVALUE.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLobj As Xml.XmlDocument = New Xml.XmlDocument
        XMLDefinition = XMLobj.CreateElement("FEATURELINEXYZ")
        Dim HandleNode As Xml.XmlElement = XMLobj.CreateElement("HANDLE")
        HandleNode.InnerText = FeatureLineEntity.Handle
        XMLDefinition.AppendChild(HandleNode)
        Dim MethodNode As Xml.XmlElement = XMLobj.CreateElement("METHOD")
        MethodNode.InnerText = _Method.ToUpper
        XMLDefinition.AppendChild(MethodNode)

        If _Method = "XYSTATION" Then
            Dim XYStationNode As Xml.XmlElement = XMLobj.CreateElement("XYSTATION")
            XYStationNode.InnerText = _XYStation.ToString
            XMLDefinition.AppendChild(XYStationNode)
        Else
            Dim XValueNode As Xml.XmlElement = XMLobj.CreateElement("XVALUE")
            XValueNode.InnerText = _XValue.ToString
            XMLDefinition.AppendChild(XValueNode)
            Dim YValueNode As Xml.XmlElement = XMLobj.CreateElement("YVALUE")
            YValueNode.InnerText = _YValue.ToString
            XMLDefinition.AppendChild(YValueNode)
        End If


        Dim InsertXNode As Xml.XmlElement = XMLobj.CreateElement("INSERTX")
        InsertXNode.InnerText = _PreviouslyInsertedX.ToString
        XMLDefinition.AppendChild(InsertXNode)
        Dim InsertYNode As Xml.XmlElement = XMLobj.CreateElement("INSERTY")
        InsertYNode.InnerText = _PreviouslyInsertedY.ToString
        XMLDefinition.AppendChild(InsertYNode)
        Dim InsertZNode As Xml.XmlElement = XMLobj.CreateElement("INSERTZ")
        InsertZNode.InnerText = _PreviouslyInsertedZ.ToString
        XMLDefinition.AppendChild(InsertZNode)


    End Sub

    ''' <summary>
    ''' Converts the COM handle's hex text to a Long and opens the entity through the managed API as
    ''' a Curve. A non-curve cast or any other exception marks the link broken.
    ''' </summary>
    Private Sub SetInternalVariables()
        Try
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument().Database

            Dim targetObjectId As ObjectId
            ' Needed to convert a string to hex value.
            Dim strtemp As String
            strtemp = FeatureLineEntity.Handle

            Dim lngDec As Long = Convert.ToInt64(strtemp, 16)
            ' Declare new instance of targetObject handle.
            Dim hd As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(lngDec)
            ' Declare new instance of targetObject ID.
            targetObjectId = db.GetObjectId(False, hd, 0)

            Dim transMgr As TransactionManager = db.TransactionManager
            Using myT As Transaction = transMgr.StartTransaction

            Dim tmpObj As DBObject = transMgr.GetObject(targetObjectId, OpenMode.ForRead)
            Dim myFeatureline As Curve = tmpObj

            ' XYSTATION takes the point at that distance from the curve start. XY snaps (X,Y,0) to
            ' the nearest point on the curve without extending it and derives the station from
            ' there; for example, on a line from (0,0) to (100,0), XY (30,5) snaps to (30,0) with
            ' station 30.
            If _Method = "XYSTATION" Then
                _LocationPoint = myFeatureline.GetPointAtDist(_XYStation)
            ElseIf _Method = "XY" Then
                Dim CoordinateToCheck As New Autodesk.AutoCAD.Geometry.Point3d(_XValue, _YValue, 0.0)
                Dim ClosestPointToCoordinate = myFeatureline.GetClosestPointTo(CoordinateToCheck, False)
                _XYStation = myFeatureline.GetDistAtPoint(ClosestPointToCoordinate)
                _LocationPoint = ClosestPointToCoordinate
            End If
            myT.Commit()
            End Using
        Catch ex As System.Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Location not found on feature line"
        End Try
        Dim MyInsertionPoint(2) As Double
        MyInsertionPoint(0) = _LocationPoint.X
        MyInsertionPoint(1) = _LocationPoint.Y
        MyInsertionPoint(2) = _LocationPoint.Z
        FeatureLineEntity.GetDeflectionAngleAtPoint(MyInsertionPoint)
    End Sub

    ''' <summary>
    ''' Changes only the cached location; the feature line and the XML are untouched.
    ''' </summary>
    Public Property X() As Double
        Get
            Return _LocationPoint.X
        End Get
        Set(ByVal Value As Double)
            Dim tempPoint As Point3d = New Point3d(Value, _LocationPoint.Y, _LocationPoint.Z)
            _LocationPoint = tempPoint
        End Set
    End Property

    ''' <summary>
    ''' Changes only the cached location, as X does.
    ''' </summary>
    Public Property Y() As Double
        Get
            Return _LocationPoint.Y
        End Get
        Set(ByVal Value As Double)
            Dim tempPoint As Point3d = New Point3d(_LocationPoint.X, Value, _LocationPoint.Z)
            _LocationPoint = tempPoint
        End Set
    End Property

    ''' <summary>
    ''' Adds or updates an elevation point at the cached XY with the new Z. The first step removes a
    ''' recorded insertion that no longer matches the current XY.
    ''' </summary>
    Public Property Z() As Double
        Get
            Return _LocationPoint.Z
        End Get
        Set(ByVal Value As Double)
            Dim HasBeenInsertedBefore As Boolean = False
            Dim MyInsertionPoint(2) As Double
            MyInsertionPoint(0) = _LocationPoint.X
            MyInsertionPoint(1) = _LocationPoint.Y
            MyInsertionPoint(2) = Value
            ' Deletes the old insertion only when a record exists and its XY differs from the
            ' current location. The record is then cleared and the XML rebuilt, so a later insert
            ' starts fresh.
            If (AlmostEquals(MyInsertionPoint(0), _PreviouslyInsertedX) And AlmostEquals(MyInsertionPoint(1), _PreviouslyInsertedY)) = False And _PreviouslyInsertedX <> 0.0 And _PreviouslyInsertedY <> 0.0 And _PreviouslyInsertedZ <> 0.0 Then
                Dim OldInsertionLocation(2) As Double
                OldInsertionLocation(0) = _PreviouslyInsertedX
                OldInsertionLocation(1) = _PreviouslyInsertedY
                OldInsertionLocation(2) = _PreviouslyInsertedZ
                FeatureLineEntity.DeleteFeaturePoint(OldInsertionLocation)
                _PreviouslyInsertedX = 0.0
                _PreviouslyInsertedY = 0.0
                _PreviouslyInsertedZ = 0.0
                _IsDirty = True
                CreateXMLDefinition()
            End If



            Dim eFeatureLinePointType As Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType = Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll

            Dim PointIndex As Integer
            Dim OriginalPoints() As Double
            OriginalPoints = FeatureLineEntity.GetPoints(eFeatureLinePointType)

            ' Point count is (UBound+1)/3; nine values give UBound 8 and indices 0 to 2.
            For PointIndex = 0 To CInt((UBound(OriginalPoints) + 1) / 3) - 1

                Dim featureLinePoint(2) As Double
                featureLinePoint(0) = OriginalPoints(PointIndex * 3)
                featureLinePoint(1) = OriginalPoints(PointIndex * 3 + 1)
                featureLinePoint(2) = OriginalPoints(PointIndex * 3 + 2)
                ' Every existing vertex that matches the XY within AlmostEquals tolerance gets the
                ' new elevation; the loop does not stop at the first match.
                If (AlmostEquals(featureLinePoint(0), MyInsertionPoint(0)) And AlmostEquals(featureLinePoint(1), MyInsertionPoint(1))) = True Then
                    FeatureLineEntity.SetPointElevation(MyInsertionPoint)
                    HasBeenInsertedBefore = True
                End If
            Next

            ' No matching vertex means a new elevation point is inserted, and its position is
            ' recorded so a later XY change or Delete can remove it.
            If HasBeenInsertedBefore = False Then
                FeatureLineEntity.InsertFeaturePoint(MyInsertionPoint, Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
                _PreviouslyInsertedX = MyInsertionPoint(0)
                _PreviouslyInsertedY = MyInsertionPoint(1)
                _PreviouslyInsertedZ = MyInsertionPoint(2)
                _IsDirty = True
                CreateXMLDefinition()
            End If
            _LocationPoint = New Point3d(_LocationPoint.X, _LocationPoint.Y, Value)
        End Set
    End Property

    Public ReadOnly Property Angle() As Double
        Get
            Return 0.0
        End Get
    End Property

    Public ReadOnly Property IsBroken() As Boolean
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
    ''' Handle plus the station rounded to six places; handle "2A3" with station 12.3456789 gives
    ''' "2A3-12.345679". Math.Round's default rounding sends exact midpoints to the even digit.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return Handle & "-" & Round(_XYStation, 6).ToString
        End Get
    End Property

    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property



    Public Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = "XXXXXXFeatureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.Coordinate(0).ToString & "," & _LocationPoint.Coordinate(1).ToString & "," & _LocationPoint.Coordinate(2).ToString() & " :: XYStation=" & _XYStation.ToString
    End Function

    Public Overrides Function ToString() As String
        ToString = "Featureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.Coordinate(0).ToString & "," & _LocationPoint.Coordinate(1).ToString & "," & _LocationPoint.Coordinate(2).ToString() & " :: XYStation=" & _XYStation.ToString
    End Function

    ''' <summary>
    ''' Holds the handle and the station (as Decimal) in a ResultBuffer, through the ceResultBuffer
    ''' helpers.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        ToList = New ResultBuffer
        ceResultBuffer.AddStringToResult(ToList, "handle", Handle)
        ceResultBuffer.AddDecimalToResult(ToList, "station", CDec(_XYStation))
    End Function

    ''' <summary>
    ''' Uses the same all-three-nonzero test as the Z setter to decide whether an insertion is
    ''' recorded; the record and the XML are not changed here.
    ''' </summary>
    Public Sub Delete()
        ' This removes only the elevation point this link inserted, if any; the feature line stays.
        If _PreviouslyInsertedX <> 0.0 And _PreviouslyInsertedY <> 0.0 And _PreviouslyInsertedZ <> 0.0 Then FeatureLineEntity.DeleteFeaturePoint(New Double() {_PreviouslyInsertedX, _PreviouslyInsertedY, _PreviouslyInsertedZ})
    End Sub

End Class

Module Relationship_Global_Functions
    ''' <summary>
    ''' Returns i spaces; zero or a negative count gives an empty string.
    ''' </summary>
    Public Function Spaces(ByVal i As Integer) As String
        Dim j As Integer

        Spaces = ""
        For j = 1 To i
            Spaces = Spaces & " "
        Next
    End Function

    ''' <summary>
    ''' Moves a relationship key from one object's dictionary entry to another's and does nothing
    ''' when both the handle and the key are unchanged. Comparisons ignore case because of Option
    ''' Compare Text. For example, same handle "1F" with the key going from "1F-10" to "1F-12": the
    ''' entry {"1F-10","X"} is rewritten as {"X"}, then becomes {"X","1F-12"}.
    ''' </summary>
    Public Sub WriteListOfAttachedRelationships(ByVal ceDatabase As String, ByVal OldHandle As String, ByVal NewHandle As String, ByVal OldRelKey As String, NewRelKey As String)
        Dim NewDictionaryEntry As ResultBuffer = Nothing
        Dim i As Integer
        ' The old entry is rewritten without every value equal to OldRelKey, whatever its type
        ' code.
        If OldHandle <> NewHandle Or OldRelKey <> NewRelKey Then
            If OldHandle IsNot Nothing AndAlso OldHandle <> "" Then
                NewDictionaryEntry = Util.Read_From_Dictionary(ceDatabase, OldHandle)
                If Not NewDictionaryEntry = Nothing Then
                    Dim NewComponent As ResultBuffer = New ResultBuffer
                    For i = LBound(NewDictionaryEntry.AsArray()) To UBound(NewDictionaryEntry.AsArray())
                        ' These are the values we need to write to the database
                        If NewDictionaryEntry.AsArray()(i).Value <> OldRelKey Then
                            NewComponent.Add(New TypedValue(NewDictionaryEntry.AsArray()(i).TypeCode, NewDictionaryEntry.AsArray()(i).Value))
                        End If
                    Next
                    ' Write the Relationship to the targetObject
                    Util.Write_To_Dictionary(ceDatabase, OldHandle, NewComponent)
                    ' On a handle change, the old entry is dropped so that step two reads the new
                    ' handle's own entry. On the same handle, the filtered list is reused instead
                    ' of being read again.
                    If OldHandle <> NewHandle Then
                        NewDictionaryEntry = Nothing
                    Else
                        NewDictionaryEntry = NewComponent
                    End If
                End If
            End If

            ' Appends NewRelKey as DXF text only if it is absent. When the key is already present,
            ' nothing is written and no handler is attached.
            If (NewHandle IsNot Nothing AndAlso NewHandle <> "") Then
                If NewDictionaryEntry Is Nothing Then
                    NewDictionaryEntry = Util.Read_From_Dictionary(ceDatabase, NewHandle)
                End If
                Dim NewComponent As ResultBuffer
                If NewDictionaryEntry Is Nothing Then
                    NewComponent = New ResultBuffer
                Else
                    NewComponent = NewDictionaryEntry
                End If

                ' Check if Target Handle already has New Rel Key
                Dim Kj As Integer
                Dim ComponentAlreadyExists As Boolean = False
                ' Dictionary might have the Relationship Key already
                For Kj = NewComponent.AsArray.GetLowerBound(0) To NewComponent.AsArray.GetUpperBound(0)
                    If NewComponent.AsArray()(Kj).Value = NewRelKey Then
                        ComponentAlreadyExists = True
                    End If
                Next
                If Not ComponentAlreadyExists Then
                    ' Add value of New Relationship Key into Component
                    NewComponent.Add(New TypedValue(CType(DxfCode.Text, Integer), NewRelKey))
                    ' Write Component to targetObject Dictionary
                    Util.Write_To_Dictionary(ceDatabase, NewHandle, NewComponent)
                    ' dbClosedEvent keeps the ObjectClosed handler from being attached more than
                    ' once per handle.
                    If Global_Relationship.dbClosedEvent.Contains(NewHandle) Then
                    Else
                        AddObjectClosedReactor(NewHandle)
                        Global_Relationship.dbClosedEvent.Add(NewHandle)
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Opens the object by its hex handle and attaches Global_Relationship.callback_ObjectClosed to
    ''' its ObjectClosed event. Exceptions are caught and not rethrown, and the transaction is
    ''' disposed in every path.
    ''' </summary>
    Public Sub AddObjectClosedReactor(ByVal my_ObjectHandle As String)
        ' This subroutine causes the ObjectClosed Reactor to run at the appropriate time

        Dim tr As Transaction = Nothing
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument().Database
        Try
            tr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
            Dim lngDec As Long = Convert.ToInt64(my_ObjectHandle, 16)
            Dim myObjectID As ObjectId = db.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(lngDec), 1)
            Dim mySelectedObject As DBObject = tr.GetObject(myObjectID, OpenMode.ForRead)

            AddHandler mySelectedObject.ObjectClosed, New Autodesk.AutoCAD.DatabaseServices.ObjectClosedEventHandler(AddressOf Global_Relationship.callback_ObjectClosed)
            tr.Commit()
            tr.Dispose()
        Catch
            If (tr.IsDisposed = False) Then
                tr.Dispose()
            End If
        Finally
            If (tr.IsDisposed = False) Then
                tr.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the entry without any value equal to the key, removing every occurrence. When the
    ''' handle has no entry, nothing is written.
    ''' </summary>
    Public Sub DeleteFromAttachedRelationship(ByVal ceDatabase As String, ByVal MyHandle As String, ByVal Relationshipkey As String)

        Dim NewComponent As ResultBuffer = New ResultBuffer 'New Component of Relationship
        Dim j As Integer
        Dim OldRelationship As ResultBuffer
        OldRelationship = Util.Read_From_Dictionary(ceDatabase, MyHandle)
        If OldRelationship IsNot Nothing Then
            For j = 0 To OldRelationship.AsArray.GetUpperBound(0)
                If OldRelationship.AsArray()(j).Value <> Relationshipkey Then 'This value needs to be kept
                    NewComponent.Add(New TypedValue(OldRelationship.AsArray()(j).TypeCode, OldRelationship.AsArray()(j).Value))
                End If
            Next
            Util.Write_To_Dictionary(ceDatabase, MyHandle, NewComponent)
        End If

    End Sub

    ''' <summary>
    ''' Relative tolerance of 1e-6 times the larger magnitude. For 1000 against 1000.0009, the
    ''' tolerance is about 0.001 and the difference 0.0009, so the result is true. Against zero, the
    ''' tolerance shrinks to 1e-6 times the other value, so 0 against 1e-9 is false and only 0
    ''' against 0 is equal.
    ''' </summary>
    Public Function AlmostEquals(ByVal d1 As Double, ByVal d2 As Double) As Boolean
        Dim tol As Double
        If Math.Abs(d1) * 0.000001 < Math.Abs(d2) * 0.000001 Then
            tol = Math.Abs(d2) * 0.000001
        Else
            tol = Math.Abs(d1) * 0.000001
        End If
        AlmostEquals = Math.Abs(d1 - d2) <= tol
    End Function


End Module
