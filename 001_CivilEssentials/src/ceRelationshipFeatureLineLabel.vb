' Places COGO points along a feature line, at a fixed interval or at its PI, elevation or all
' vertices, and keeps them in step with the line. The constructor from a ResultBuffer reloads a
' saved relationship: the XML comes first, then one handle per point. The constructor from a
' feature line builds the XML, records the key under the line's handle in "ceReference" and
' attaches a closed-object reactor. UpdateRelationship computes the target positions and matches
' them to existing points. It corrects elevations, creates missing points, deletes leftover ones
' and updates the point group. It then calls SaveRelationship, which writes the XML and the
' current point handles under the key.
Option Explicit On

Imports Autodesk
Imports acapp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports civApp = Autodesk.Civil.ApplicationServices.CivilApplication
Imports System.Math
Imports AcadGeDb = Autodesk.AutoCAD.Geometry
Class ceRelationshipFeatureLineLabel
    Private xmlDoc As Xml.XmlDocument
    Private XMLDefinition As Xml.XmlNode
    Private _Featureline As AECC.Interop.Land.AeccLandFeatureLine
    Private _Handle_Text As String
    Private _CogoPointsGroup As String
    Private _CogoPointsStyle As String
    Private _CogoPointsDescription As String
    ''' <summary>
    ''' Holds AeccPoint objects; SaveRelationship writes their handles in this order after the XML.
    ''' </summary>
    Private _CogoPoints As ArrayList
    Private _PlaceMethod As String
    Private _Interval As Double

    Private RelationshipKey As String
    ''' <summary>
    ''' Range string of point numbers that ends up in the point group's IncludeNumbers.
    ''' </summary>
    Private strNumbers As String
    Private myPointGroup As AECC.Interop.Land.AeccPointGroup


    Public ReadOnly Property ReferenceItems() As String()
        Get
            Return New String() {_Featureline.Handle}
        End Get
    End Property

    ''' <summary>
    ''' Returns the point handles in the same order as _CogoPoints; if the list is empty, the result
    ''' is an empty array.
    ''' </summary>
    Public ReadOnly Property UpdateItems() As String()
        Get
            Dim iCount As Integer
            Dim Points As AECC.Interop.Land.AeccPoint
            Dim PointList(_CogoPoints.Count - 1) As String

            For iCount = 0 To _CogoPoints.Count - 1
                Points = _CogoPoints(iCount)
                PointList(iCount) = Points.Handle
            Next
            Return PointList

        End Get

    End Property
    Public Function Key() As String
        Return RelationshipKey
    End Function
    ''' <summary>
    ''' Reads the layout that SaveRelationship writes: XML at index 0, then point handles. If the
    ''' feature line handle does not resolve, the constructor returns with no feature line and an
    ''' empty point list.
    ''' </summary>
    Public Sub New(ByVal resbuff As AcadDb.ResultBuffer, strRelationshipKey As String)
        RelationshipKey = strRelationshipKey

        _CogoPoints = New ArrayList
        Dim objAcadEntity As AutoCAD.Interop.Common.AcadEntity
        Dim dataBufferArray() As AcadDb.TypedValue = resbuff.AsArray
        Dim strXMLDefinition = CStr(dataBufferArray(0).Value)

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(strXMLDefinition)
        ' Here the field holds the whole document, so each lookup goes through FirstChild to reach
        ' the RELATIONSHIP element.
        XMLDefinition = xmlDoc
        Dim xmlNodeMethod As Xml.XmlNode = XMLDefinition.FirstChild.SelectSingleNode("METHOD")
        Dim xmlNodePlaceMethod As Xml.XmlNode = XMLDefinition.FirstChild.SelectSingleNode("PLACE_METHOD")
        _PlaceMethod = xmlNodePlaceMethod.InnerText
        ' The INTERVAL element exists only for the interval method, because the other constructor
        ' writes it only in that case.
        If _PlaceMethod = "INTERVAL" Then
            xmlNodePlaceMethod = XMLDefinition.FirstChild.SelectSingleNode("INTERVAL")
            _Interval = CDbl(xmlNodePlaceMethod.InnerText)
        End If
        xmlNodePlaceMethod = XMLDefinition.FirstChild.SelectSingleNode("POINT_GROUP")
        _CogoPointsGroup = xmlNodePlaceMethod.InnerText
        xmlNodePlaceMethod = XMLDefinition.FirstChild.SelectSingleNode("POINT_STYLE")
        _CogoPointsStyle = xmlNodePlaceMethod.InnerText

        xmlNodePlaceMethod = XMLDefinition.FirstChild.SelectSingleNode("POINT_DESCRIPTION")
        _CogoPointsDescription = xmlNodePlaceMethod.InnerText

        xmlNodePlaceMethod = XMLDefinition.FirstChild.SelectSingleNode("HANDLE")
        _Handle_Text = xmlNodePlaceMethod.InnerText
        Dim acadDoc As AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, AutoCAD.Interop.AcadApplication).ActiveDocument
        Try
            objAcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
        Catch
            Exit Sub
        End Try
        ' For any other object type, the point list stays empty.
        If objAcadEntity.ObjectName = "AeccDbFeatureLine" Then
            _Featureline = objAcadEntity
            Dim ptIndex As Integer
            Dim NewPoint As AECC.Interop.Land.AeccPoint

            ' Starts at 1 to skip the XML. A handle that fails to resolve is skipped, and the
            ' later points are still loaded. A handle to anything other than a COGO point throws.
            For ptIndex = 1 To UBound(dataBufferArray)
                _Handle_Text = CStr(dataBufferArray(ptIndex).Value)
                Try
                    objAcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
                Catch
                    Continue For
                End Try
                If objAcadEntity.ObjectName = "AeccDbCogoPoint" Then
                    NewPoint = objAcadEntity
                    _CogoPoints.Add(NewPoint)
                Else
                    Throw New ArgumentException("Invalid XML Definition")
                End If

            Next

        End If
    End Sub
    Public Sub New(ByVal FeatureLine As AECC.Interop.Land.AeccLandFeatureLine, ByVal PointGroup As String, ByVal PointStyle As String, ByVal PointDescription As String,
                   ByVal PlaceMethod As String, ByVal Interval As Double)
        ' The place method is matched case-insensitively; any other value returns before a field
        ' is set.
        If PlaceMethod.ToUpper <> "INTERVAL" And
            PlaceMethod.ToUpper <> "PIPOINT" And
            PlaceMethod.ToUpper <> "ELEVATIONPOINT" And
            PlaceMethod.ToUpper <> "ALLPOINT" Then

            Exit Sub
        End If
        ' Normalizes for instance "ptno" to "PTNO", so the exact comparisons in
        ' SetupPointGroupsAndStyles match.
        If PointStyle.ToUpper = "PTNO" Then PointStyle = "PTNO"
        If PointStyle.ToUpper = "PTNOR" Then PointStyle = "PTNOR"
        Dim bCheckEvent = False
        Global_Relationship.SuspendEvent = True

        Dim sXMLDefinition = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(sXMLDefinition)

        _CogoPoints = New ArrayList
        _Featureline = FeatureLine
        _CogoPointsGroup = PointGroup
        _CogoPointsStyle = PointStyle
        _CogoPointsDescription = PointDescription
        _PlaceMethod = PlaceMethod.ToUpper
        _Interval = Interval



        ' The key is built from the line's handle, e.g. "2A3F" gives "2A3F_FEATURELINELABEL", so
        ' each feature line has one labeling key.
        RelationshipKey = FeatureLine.Handle & "_FEATURELINELABEL"

        Dim xmlNodeMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")

        Dim xmlNodeHandle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
        Dim xmlNodePlaceMethod As Xml.XmlElement = xmlDoc.CreateElement("PLACE_METHOD")
        Dim xmlNodeGroupCogoPoints = xmlDoc.CreateElement("POINT_GROUP")
        Dim xmlNodeStyleCogoPoints = xmlDoc.CreateElement("POINT_STYLE")
        Dim xmlNodeDescriptionCogoPoints = xmlDoc.CreateElement("POINT_DESCRIPTION")

        xmlNodeMethod.InnerText = "FEATURELINE_LABELING"
        xmlNodeHandle.InnerText = _Featureline.Handle

        xmlNodePlaceMethod.InnerText = _PlaceMethod
        xmlNodeGroupCogoPoints.InnerText = _CogoPointsGroup
        xmlNodeStyleCogoPoints.InnerText = _CogoPointsStyle
        xmlNodeDescriptionCogoPoints.InnerText = _CogoPointsDescription
        xmlDoc.FirstChild.AppendChild(xmlNodeMethod)
        xmlDoc.FirstChild.AppendChild(xmlNodeHandle)
        xmlDoc.FirstChild.AppendChild(xmlNodePlaceMethod)

        If _PlaceMethod = "INTERVAL" Then
            Dim xmlNodeInterval = xmlDoc.CreateElement("INTERVAL")
            xmlNodeInterval.InnerText = _Interval.ToString
            xmlDoc.FirstChild.AppendChild(xmlNodeInterval)
        End If
        xmlDoc.FirstChild.AppendChild(xmlNodeGroupCogoPoints)
        xmlDoc.FirstChild.AppendChild(xmlNodeStyleCogoPoints)
        xmlDoc.FirstChild.AppendChild(xmlNodeDescriptionCogoPoints)

        XMLDefinition = xmlDoc.FirstChild
        ' The buffer holds only the key; stored under the line's handle in "ceReference", it leads
        ' from the line back to this relationship.
        Dim resbuff = New AcadDb.ResultBuffer
        resbuff.Add(New AcadDb.TypedValue(1, RelationshipKey))

        Util.Write_To_Dictionary("ceReference", _Featureline.Handle, resbuff)

        ' dbClosedEvent records handles that already have a reactor, so each handle gets one.
        If Not Global_Relationship.dbClosedEvent.Contains(_Featureline.Handle) Then
            Relationship_Global_Functions.AddObjectClosedReactor(_Featureline.Handle)
            Global_Relationship.dbClosedEvent.Add(_Featureline.Handle)
        End If

        Global_Relationship.SuspendEvent = bCheckEvent
    End Sub
    ''' <summary>
    ''' Writes the XML first and then one handle per point, the order the ResultBuffer constructor
    ''' reads back.
    ''' </summary>
    Public Sub SaveRelationship()

        Dim resbuff = New AcadDb.ResultBuffer


        resbuff.Add(New AcadDb.TypedValue(1, xmlDoc.OuterXml))
        For ptIndex = 0 To _CogoPoints.Count - 1
            resbuff.Add(New AcadDb.TypedValue(1, _CogoPoints(ptIndex).handle))
        Next ptIndex

        Util.Write_To_Dictionary("ceRelationship", RelationshipKey, resbuff)

    End Sub

    Public Sub UpdateRelationship()
        Dim colPoints As New ArrayList
        Dim NewPt As AcadGeDb.Point3d
        Dim dataBufferFoundObj As AcadDb.ResultBuffer

        dataBufferFoundObj = New AcadDb.ResultBuffer
        ' Written under each newly created point's handle in "ceUpdate" to link the point to this
        ' relationship.
        dataBufferFoundObj.Add(New AcadDb.TypedValue(1, RelationshipKey))

        If _PlaceMethod.ToUpper = "INTERVAL" Then
            Dim linkDoc As AcadDb.Database
            Dim acTrans As AcadDb.Transaction = Nothing
            Dim acHandle As Long
            Dim acObjId As AcadDb.ObjectId
            Dim tmpHandle As AcadDb.Handle
            Dim acObj As AcadDb.DBObject
            Dim acCurve As AcadDb.Curve

            Try
                linkDoc = acapp.DocumentManager.MdiActiveDocument.Database
                ' The COM handle is a hexadecimal string; it is converted to a 64-bit number to
                ' build a Handle and find the ObjectId in the active database.
                acHandle = Convert.ToInt64(_Featureline.Handle, 16)
                tmpHandle = New AcadDb.Handle(acHandle)
                acObjId = linkDoc.GetObjectId(False, tmpHandle, 0)
                With linkDoc.TransactionManager
                    acTrans = .StartTransaction()
                    acObj = .GetObject(acObjId, AcadDb.OpenMode.ForRead)
                    acCurve = acObj
                    Dim lineIncrement As Double = 0.0

                    NewPt = acCurve.EndPoint
                    ' Samples at 0, I, 2I… while the distance stays within the plan length; e.g.
                    ' length 25 and interval 10 give points at 0, 10 and 20, so the end point is
                    ' added only when the length is a multiple of the interval.
                    Dim dblEndPoint = DirectCast(acCurve, Autodesk.Civil.DatabaseServices.FeatureLine).Length2D
                    While lineIncrement <= dblEndPoint
                        ' -- write out the new interval point
                        NewPt = acCurve.GetPointAtDist(lineIncrement)
                        colPoints.Add(NewPt)
                        lineIncrement += _Interval
                    End While
                    acTrans.Commit()
                    acTrans.Dispose()
                End With

            Catch
                ' On any failure the update returns before points are changed or saved.
                Exit Sub
            Finally
                If acTrans IsNot Nothing AndAlso Not acTrans.IsDisposed Then acTrans.Dispose()
            End Try



        Else
            Dim ptType() As Double

            If _PlaceMethod.ToUpper = "PIPOINT" Then
                ptType = _Featureline.GetPoints(AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePIPoint)
            ElseIf _PlaceMethod.ToUpper = "ELEVATIONPOINT" Then
                ptType = _Featureline.GetPoints(AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLineElevationPoint)
            ElseIf _PlaceMethod.ToUpper = "ALLPOINT" Then
                ptType = _Featureline.GetPoints(AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLineAllPoints)
            End If

            ' GetPoints returns a flat array of X, Y, Z triples; e.g. six values give two points.
            For Idx As Integer = 0 To UBound(ptType) Step 3

                NewPt = New AcadGeDb.Point3d(ptType(Idx), ptType(Idx + 1), ptType(Idx + 2))
                colPoints.Add(NewPt)

            Next
        End If

        Dim _UnwantedPoints As New ArrayList
        Dim counter As Integer
        Dim ptCounter As Integer
        Dim CogoPoint As AECC.Interop.Land.AeccPoint
        Dim FeatureLineCogoPoint(1) As Double

        Dim CurveCogoPoint(1) As Double
        Dim CurveNewPoint As AcadGeDb.Point2d
        Dim FeatureLineNewPoint As AcadGeDb.Point2d
        Dim FoundFeaturePoint As Boolean
        Dim Points = CType(ceApp.AeccCOMApp.ActiveDocument, AECC.Interop.UiLand.AeccDocument).Points

        ' Must run before the loop so that myPointGroup and the existing strNumbers are ready
        ' before new numbers are appended.
        SetupPointGroupsAndStyles()

        Dim NewPoint As Double()
        For counter = 0 To colPoints.Count - 1
            NewPt = colPoints(counter)
            FoundFeaturePoint = False
            FeatureLineCogoPoint(0) = NewPt.X
            FeatureLineCogoPoint(1) = NewPt.Y
            FeatureLineNewPoint = New AcadGeDb.Point2d(FeatureLineCogoPoint)

            For ptCounter = 0 To _CogoPoints.Count - 1
                CogoPoint = _CogoPoints(ptCounter)
                CurveCogoPoint(0) = CogoPoint.Easting
                CurveCogoPoint(1) = CogoPoint.Northing
                CurveNewPoint = New AcadGeDb.Point2d(CurveCogoPoint)
                ' A point matches when it lies within 0.01 of the target in plan; its elevation is
                ' rewritten only if it differs by more than 0.01.
                If FeatureLineNewPoint.GetDistanceTo(CurveNewPoint) < 0.01 Then
                    If Abs(CogoPoint.Elevation - NewPt.Z) > 0.01 Then
                        CogoPoint.Elevation = NewPt.Z
                    End If
                    ' Despite its name, _UnwantedPoints collects the points that are kept.
                    ' Whatever stays in _CogoPoints after the loop is deleted, so each existing
                    ' point can match at most one target.
                    _UnwantedPoints.Add(CogoPoint)
                    _CogoPoints.Remove(CogoPoint)
                    FoundFeaturePoint = True
                    ' Pushing the counter past the end stops the inner loop after the first match.
                    ptCounter = _CogoPoints.Count + 1
                End If

            Next
            If Not FoundFeaturePoint Then
                ' The point is created at zero elevation, and then its elevation is set from the
                ' target.
                NewPoint = {NewPt.X, NewPt.Y, 0}

                CogoPoint = Points.Add(NewPoint)
                If Not CogoPoint Is Nothing Then
                    ' With an empty style name, the new point keeps the label style it was created
                    ' with.
                    If Not _CogoPointsStyle = "" Then
                        CogoPoint.LabelStyle = _CogoPointsStyle
                    End If
                    CogoPoint.Elevation = NewPt.Z
                    If Not _CogoPointsDescription Is Nothing Then
                        CogoPoint.RawDescription = _CogoPointsDescription
                    Else
                        CogoPoint.RawDescription = ""
                    End If

                    Util.Write_To_Dictionary("ceUpdate", CogoPoint.Handle, dataBufferFoundObj)

                    If Not Global_Relationship.dbClosedEvent.Contains(CogoPoint.Handle) Then

                        Relationship_Global_Functions.AddObjectClosedReactor(CogoPoint.Handle)
                        Global_Relationship.dbClosedEvent.Add(CogoPoint.Handle)
                    End If
                    ' The first new number starts the range; each later one is merged in with
                    ' AddPointNumberToRange.
                    If strNumbers Is Nothing Then strNumbers = ""
                    If strNumbers.Length = 0 Then
                        strNumbers = CogoPoint.Number.ToString
                    Else
                        strNumbers = cePoint.AddPointNumberToRange(strNumbers, CogoPoint.Number)
                    End If


                    _UnwantedPoints.Add(CogoPoint)
                End If

            End If

        Next

        ' The "_All Points" group is left untouched; other groups have IncludeNumbers replaced
        ' with the accumulated range.
        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then
            If IsNothing(myPointGroup) = False Then
                myPointGroup.QueryBuilder.IncludeNumbers = strNumbers
            End If
        End If
        ' Removes points whose positions no longer match any target, e.g. after vertices were
        ' removed or the interval grew.
        For counter = 0 To _CogoPoints.Count - 1
            CogoPoint = _CogoPoints(counter)
            CogoPoint.Delete()
        Next
        _CogoPoints = _UnwantedPoints
        CogoPoint = Nothing
        SaveRelationship()

    End Sub
    ''' <summary>
    ''' Fills in "Civil Tools" as the group name when it is empty, checks or creates the label
    ''' style, then finds or creates the point group. It seeds strNumbers from the group's
    ''' IncludeNumbers so that new numbers are added to the existing range.
    ''' </summary>
    Private Sub SetupPointGroupsAndStyles()
        If _CogoPointsGroup.Length = 0 Then
            _CogoPointsGroup = "Civil Tools"
        End If

        Dim aeccDoc As AECC.Interop.UiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AECC.Interop.UiLand.AeccDocument)

        'Check if the label styles exist when running the command or updating.
        If _CogoPointsStyle.Length = 0 Then
            Dim pointStyle = aeccDoc.PointLabelStyles(0)
        ElseIf _CogoPointsStyle = "PTNO" Or
            _CogoPointsStyle = "PTNOR" Then

            ceLabelStyle.IsPointLabelStylePtNoExisted(_CogoPointsStyle)
        Else
            Try
                ' Looking up a missing name throws, and the handler then creates a style with that
                ' name.
                Dim pointStyle = aeccDoc.PointLabelStyles(_CogoPointsStyle)
            Catch
                aeccDoc.PointLabelStyles.Add(_CogoPointsStyle)
                Util.Print_To_Command_Line($"Point label style {_CogoPointsStyle} not found so created with default value.")
            End Try

        End If

        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then
            Dim PointGroup As AECC.Interop.Land.AeccPointGroups = aeccDoc.PointGroups
            myPointGroup = cePointGroup.IsExisted(_CogoPointsGroup)
            ' If creating the group fails, myPointGroup stays Nothing, and UpdateRelationship then
            ' skips writing IncludeNumbers.
            If IsNothing(myPointGroup) And _CogoPointsGroup <> "" Then
                Try
                    myPointGroup = PointGroup.Add(_CogoPointsGroup)
                Catch

                End Try

            End If
            If Not IsNothing(myPointGroup) Then
                strNumbers = myPointGroup.QueryBuilder.IncludeNumbers


            End If
            If strNumbers Is Nothing Then strNumbers = ""
            PointGroup = Nothing
        End If

    End Sub
End Class
