' Ties a point to a Civil 3D land feature line, located either by distance along the line or by
' projecting a stored X,Y onto it, and persists that link as an XML node. Both constructors go
' through CreateObjectFromXML, which resolves the handle and calls SetInternalVariables to compute
' the location point and station. Setting Z writes an elevation onto the feature line, either by
' changing a vertex at the same X,Y or by inserting a new elevation point whose coordinates are
' remembered so a later move or Delete can remove it. Changes to persisted values set IsDirty and
' rebuild the XML, while failed handle or location lookups set IsBroken with an appended reason.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices

Friend Class FeatureLine_XYZ

    ''' <summary>
    ''' Set when the handle does not resolve, resolves to another object type, or the location
    ''' lookup fails; the reason text collects each cause behind a " || " separator.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As Xml.XmlNode
    Private Handle As String
    Private FeatureLineEntity As AeccLandFeatureLine
    ''' <summary>
    ''' Either "XYSTATION" (point found by distance along the line) or "XY" (stored X,Y projected
    ''' onto the line); any other value computes no location.
    ''' </summary>
    Private _Method As String
    Private _XYStation As Double
    Private _XValue As Double
    Private _YValue As Double
    Private _LocationPoint As Geometry.Point3d
    ''' <summary>
    ''' Coordinates of the elevation point this object inserted on the feature line; all three at
    ''' zero mean none is recorded, and they are persisted as INSERTX/Y/Z so the point can be found
    ''' again after reloading.
    ''' </summary>
    Private _PreviouslyInsertedX As Double
    Private _PreviouslyInsertedY As Double
    Private _PreviouslyInsertedZ As Double
    Private _IsDirty As Boolean

    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public Sub New(XMLInfo As Xml.XmlNode)
        CreateObjectFromXML(XMLInfo)

    End Sub
    ''' <summary>
    ''' Element text is converted to Double implicitly, so a missing element or non-numeric text
    ''' raises here rather than marking the link broken.
    ''' </summary>
    Private Sub CreateObjectFromXML(XMLInfo As Xml.XmlNode)

        XMLDefinition = XMLInfo

        Dim HandleNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim AHandle As String = HandleNode.InnerText
        Handle = HandleNode.InnerText

        Dim MethodNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("METHOD")
        _Method = MethodNode.InnerText

        If _Method = "XYSTATION" Then
            Dim XYStationNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("XYSTATION")
            _XYStation = XYStationNode.InnerText
        ElseIf _Method = "XY" Then
            Dim XValueNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("XVALUE")
            _XValue = XValueNode.InnerText
            Dim YValueNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("YVALUE")
            _YValue = YValueNode.InnerText
        End If

        Dim InsertXNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTX")
        _PreviouslyInsertedX = InsertXNode.InnerText

        Dim InsertYNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTY")
        _PreviouslyInsertedY = InsertYNode.InnerText

        Dim InsertZNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("INSERTZ")
        _PreviouslyInsertedZ = InsertZNode.InnerText

        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        Dim TheEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' When HandleToObject throws, TheEntity stays Nothing and the method returns with
            ' FeatureLineEntity unset and no location computed.
            TheEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(AHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle is not Entity"
        End Try

        If TheEntity Is Nothing Then
            Exit Sub
        End If

        If TheEntity.ObjectName = "AeccDbFeatureLine" Then
            FeatureLineEntity = TheEntity

            SetInternalVariables()
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle is not AeccDbLandFeatureLine"

        End If

    End Sub
    ''' <summary>
    ''' Writes the XML first and then feeds it back through CreateObjectFromXML, so the handle
    ''' lookup and location calculation follow the same path as a reloaded link; IsDirty is set last
    ''' to mark the definition as new.
    ''' </summary>
    Public Sub New(FeatureLineItem As AeccLandFeatureLine, XYStation As Double)

        FeatureLineEntity = FeatureLineItem
        _XYStation = XYStation
        _Method = "XYSTATION"
        _PreviouslyInsertedX = 0
        _PreviouslyInsertedY = 0
        _PreviouslyInsertedZ = 0

        Call CreateXMLDefinition()
        Dim XMLNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Me.Handle = XMLNode.InnerText
        CreateObjectFromXML(XMLDefinition)
        _IsDirty = True

    End Sub
    ''' <summary>
    ''' Rebuilds XMLDefinition from scratch; any method other than "XYSTATION" writes the XVALUE and
    ''' YVALUE pair instead of a station.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim XMLDoc As New Xml.XmlDocument
        XMLDefinition = XMLDoc.CreateElement("FEATURELINEXYZ")

        Dim HandleNode As Xml.XmlElement = XMLDoc.CreateElement("HANDLE")
        HandleNode.InnerText = FeatureLineEntity.Handle
        XMLDefinition.AppendChild(HandleNode)

        Dim MethodNode As Xml.XmlElement = XMLDoc.CreateElement("METHOD")
        MethodNode.InnerText = _Method.ToUpper
        XMLDefinition.AppendChild(MethodNode)

        If _Method = "XYSTATION" Then
            Dim XYStationNode As Xml.XmlElement = XMLDoc.CreateElement("XYSTATION")
            XYStationNode.InnerText = _XYStation.ToString
            XMLDefinition.AppendChild(XYStationNode)
        Else
            Dim XValueNode As Xml.XmlElement = XMLDoc.CreateElement("XVALUE")
            XValueNode.InnerText = _XValue.ToString
            XMLDefinition.AppendChild(XValueNode)
            Dim YValueNode As Xml.XmlElement = XMLDoc.CreateElement("YVALUE")
            YValueNode.InnerText = _YValue.ToString
            XMLDefinition.AppendChild(YValueNode)
        End If

        Dim InsertXNode As Xml.XmlElement = XMLDoc.CreateElement("INSERTX")
        InsertXNode.InnerText = _PreviouslyInsertedX.ToString
        XMLDefinition.AppendChild(InsertXNode)
        Dim InsertYNode As Xml.XmlElement = XMLDoc.CreateElement("INSERTY")
        InsertYNode.InnerText = _PreviouslyInsertedY.ToString
        XMLDefinition.AppendChild(InsertYNode)
        Dim InsertZNode As Xml.XmlElement = XMLDoc.CreateElement("INSERTZ")
        InsertZNode.InnerText = _PreviouslyInsertedZ.ToString
        XMLDefinition.AppendChild(InsertZNode)

    End Sub

    ''' <summary>
    ''' Resolves the feature line as a database Curve to find the point's location. Any failure in
    ''' the Try block marks the link broken, and _LocationPoint keeps its earlier value, which is the
    ''' origin for a new object.
    ''' </summary>
    Private Sub SetInternalVariables()

        Try
            Dim CurrentDatabase As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            ' Feature line handles are hexadecimal strings, so they are parsed in base 16 to build
            ' a database Handle; "2A" gives 42.
            Dim acHandle As Int64 = Convert.ToInt64(FeatureLineEntity.Handle, 16)
            Dim ahandle2 As New Autodesk.AutoCAD.DatabaseServices.Handle(acHandle)
            Dim objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = CurrentDatabase.GetObjectId(False, ahandle2, 0)

            Dim DbManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = CurrentDatabase.TransactionManager

            Using ActiveTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = DbManager.StartTransaction

            ' Opening the feature line as a managed Curve gives access to the distance and
            ' closest-point queries used below.
            Dim acCurve As Autodesk.AutoCAD.DatabaseServices.Curve = DbManager.GetObject(objectId, OpenMode.ForRead)

            If _Method = "XYSTATION" Then
                _LocationPoint = acCurve.GetPointAtDist(_XYStation)

            ElseIf _Method = "XY" Then
                Dim LocationPoint As New Geometry.Point3d(_XValue, _YValue, 0)
                ' A stored X,Y off the line moves to the nearest point on the line, and the
                ' station is recomputed as the distance along the curve to that point on each
                ' load.
                LocationPoint = acCurve.GetClosestPointTo(LocationPoint, False)
                _XYStation = acCurve.GetDistAtPoint(LocationPoint)
                _LocationPoint = LocationPoint
            End If

            ActiveTransaction.Commit()
            End Using

        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Location not found on feature line"
        End Try

        Dim PointRaw(2) As Double
        PointRaw(0) = _LocationPoint.X
        PointRaw(1) = _LocationPoint.Y
        PointRaw(2) = _LocationPoint.Z
        FeatureLineEntity.GetDeflectionAngleAtPoint(PointRaw)

    End Sub
    ''' <summary>
    ''' Setting X or Y changes only the cached location; nothing is written to the feature line
    ''' until Z is set.
    ''' </summary>
    Public Property X() As Double
        Get
            Return _LocationPoint.X
        End Get
        Set(value As Double)

            Dim NewPoint As New Geometry.Point3d(value, _LocationPoint.Y, _LocationPoint.Z)
            _LocationPoint = NewPoint

        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _LocationPoint.Y
        End Get
        Set(value As Double)

            Dim NewPoint As New Geometry.Point3d(_LocationPoint.X, value, _LocationPoint.Z)
            _LocationPoint = NewPoint

        End Set
    End Property
    Public Property Z() As Double
        Get
            Return _LocationPoint.Z
        End Get
        Set(value As Double)

            Dim BIsPreviouslyInserted As Boolean = False
            Dim PointRaw(2) As Double
            PointRaw(0) = _LocationPoint.X
            PointRaw(1) = _LocationPoint.Y
            PointRaw(2) = value

            'if the revious XY of the point is not the same then delete the revious point (for the line via insert point method)
            If Not (AlmostEquals(PointRaw(0), _PreviouslyInsertedX) And AlmostEquals(PointRaw(1), _PreviouslyInsertedY)) _
                And _PreviouslyInsertedX <> 0 _
                And _PreviouslyInsertedY <> 0 _
                And _PreviouslyInsertedZ <> 0 Then

                ' Zero in any recorded coordinate counts as no insertion, so this block runs only
                ' for a recorded insertion whose X,Y differs from the current location.
                Dim Point2(2) As Double
                Point2(0) = _PreviouslyInsertedX
                Point2(1) = _PreviouslyInsertedY
                Point2(2) = _PreviouslyInsertedZ

                FeatureLineEntity.DeleteFeaturePoint(Point2)
                _PreviouslyInsertedX = 0
                _PreviouslyInsertedY = 0
                _PreviouslyInsertedZ = 0
                _IsDirty = True
                CreateXMLDefinition()

            End If

            ' GetPoints returns a flat array of X,Y,Z triples; with 12 values UBound is 11, so the
            ' loop covers points 0 to 3.
            Dim PointRaw2() As Double = FeatureLineEntity.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll)

            For i = 0 To CInt((UBound(PointRaw2) + 1) / 3) - 1

                Dim FeaturelinePoint(2) As Double
                FeaturelinePoint(0) = PointRaw2(i * 3)
                FeaturelinePoint(1) = PointRaw2(i * 3 + 1)
                FeaturelinePoint(2) = PointRaw2(i * 3 + 2)

                ' Matching compares only X and Y, and every matching vertex gets the new
                ' elevation.
                If AlmostEquals(FeaturelinePoint(0), PointRaw(0)) And AlmostEquals(FeaturelinePoint(1), PointRaw(1)) Then
                    FeatureLineEntity.SetPointElevation(PointRaw)

                    BIsPreviouslyInserted = True

                End If

            Next

            If Not BIsPreviouslyInserted Then
                ' The insertion is recorded, and the XML rebuilt, so a later move of the location
                ' or Delete can remove exactly this point.
                FeatureLineEntity.InsertFeaturePoint(PointRaw, AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
                _PreviouslyInsertedX = PointRaw(0)
                _PreviouslyInsertedY = PointRaw(1)
                _PreviouslyInsertedZ = PointRaw(2)

                _IsDirty = True
                CreateXMLDefinition()
            End If
            _LocationPoint = New Geometry.Point3d(_LocationPoint.X, _LocationPoint.Y, value)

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
    Public ReadOnly Property Key() As String
        Get
            ' The station is rounded to six decimals so tiny floating differences give the same
            ' key; handle "2A" at station 12.3456789 gives "2A-12.345679".
            Return Handle & "-" & Math.Round(_XYStation, 6).ToString
        End Get
    End Property

    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    Public Function ToDescription(Indent As Integer) As String
        Return "XXXXXXFeatureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.X.ToString & "," & _LocationPoint.Y.ToString & "," & _LocationPoint.Z.ToString & " :: XYStation=" & _XYStation.ToString

    End Function

    Public Overrides Function ToString() As String

        Return "Featureline:: Handle=" & Handle.ToString & " :: LocationPoint=" & _LocationPoint.X.ToString & "," & _LocationPoint.Y.ToString & "," & _LocationPoint.Z.ToString & " :: XYStation=" & _XYStation.ToString

    End Function

    ''' <summary>
    ''' The station is converted to Decimal before being added through the shared result helpers.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim TheResultBuffer As New ResultBuffer

        Call AddStringToResult(TheResultBuffer, "handle", Handle)
        Call AddDecimalToResult(TheResultBuffer, "station", CDec(_XYStation))

        Return TheResultBuffer

    End Function
    Public Sub Delete()
        ' Removes only the elevation point this link inserted, if any; the feature line stays.
        If _PreviouslyInsertedX <> 0 And _PreviouslyInsertedY <> 0 And _PreviouslyInsertedZ <> 0 Then FeatureLineEntity.DeleteFeaturePoint(New Double() {_PreviouslyInsertedX, _PreviouslyInsertedY, _PreviouslyInsertedZ})
    End Sub

End Class
