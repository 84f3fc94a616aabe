' Links a Civil 3D feature line to COGO points placed along it and keeps those points in step with
' the line. The definition is an XML RELATIONSHIP element holding METHOD, HANDLE, PLACE_METHOD, an
' optional INTERVAL, POINT_GROUP, POINT_STYLE and POINT_DESCRIPTION. It is saved in
' "ceRelationship" as the first text value, followed by one text value per COGO point handle. The
' creating constructor builds this XML and registers the feature line in "ceReference"; the other
' constructor reads a stored record back. UpdateRelationship computes target positions, calls
' SetupPointGroupsAndStyles, reuses or creates points, deletes the rest and then calls
' SaveRelationship. The two update methods share _CogoPoints, strNumbers and myPointGroup.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Civil3DCSIm = Autodesk.Civil.DatabaseServices


Friend Class ceRelationshipFeatureLineLabel


#Region "private Fields"

    Private xmlDoc As Xml.XmlDocument
    Private XMLDefinition As Xml.XmlNode
    Private _Featureline As AeccLandFeatureLine
    Private _Handle_Text As String
    Private _CogoPointsGroup As String
    Private _CogoPointsStyle As String
    Private _CogoPointsDescription As String
    ''' <summary>
    ''' Holds AeccPoint objects; their order is the order of the handles written by SaveRelationship
    ''' and read back by the loading constructor.
    ''' </summary>
    Private _CogoPoints As ArrayList
    Private _PlaceMethod As String
    Private _Interval As Double
    Private RelationshipKey As String
    ''' <summary>
    ''' Point-number range text that is assigned to the point group's IncludeNumbers.
    ''' SetupPointGroupsAndStyles seeds it from the group, and UpdateRelationship appends new point
    ''' numbers to it.
    ''' </summary>
    Private strNumbers As String
    Private myPointGroup As AeccPointGroup

#End Region

#Region "Public Properties"

    Public ReadOnly Property ReferenceItems() As String()
        Get
            Dim ReturnReferenceItems() As String

            ReDim ReturnReferenceItems(0)
            ReturnReferenceItems(0) = _Featureline.Handle

            Return ReturnReferenceItems
        End Get
    End Property

    ''' <summary>
    ''' Returns the handles in _CogoPoints order; when the list is empty, ReDim to -1 gives a
    ''' zero-length array.
    ''' </summary>
    Public ReadOnly Property UpdateItems As String()
        Get
            Dim ReturnUpdateItems() As String
            Dim _CogoPointToReturn As AeccPoint
            ReDim ReturnUpdateItems(_CogoPoints.Count - 1)
            For i As Integer = 0 To _CogoPoints.Count - 1
                _CogoPointToReturn = _CogoPoints(i)
                ReturnUpdateItems(i) = _CogoPointToReturn.Handle
            Next

            Return ReturnUpdateItems
        End Get
    End Property

#End Region

    Function Key() As String
        Return RelationshipKey
    End Function

    ''' <summary>
    ''' Expects the buffer layout written by SaveRelationship: the XML string at index 0 and COGO
    ''' point handles after it. If the stored feature line handle no longer resolves, construction
    ''' stops with the XML fields set and no points loaded.
    ''' </summary>
    Sub New(ByVal resbuff As ResultBuffer, ByVal strRelationshipKey As String)

        RelationshipKey = strRelationshipKey
        _CogoPoints = New ArrayList
        Dim en As Autodesk.AutoCAD.Interop.Common.AcadEntity

        Dim results() As TypedValue
        results = resbuff.AsArray

        Dim strXmlDefinition As String
        strXmlDefinition = results(0).Value

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(strXmlDefinition)
        ' Here XMLDefinition is the whole document, so fields are read through FirstChild, the
        ' RELATIONSHIP element. The creating constructor instead stores the root element itself.
        XMLDefinition = xmlDoc
        Dim myNode As Xml.XmlNode

        myNode = XMLDefinition.FirstChild.SelectSingleNode("METHOD") 'Labeling method

        myNode = XMLDefinition.FirstChild.SelectSingleNode("PLACE_METHOD") 'Labeling method
        _PlaceMethod = myNode.InnerText

        If _PlaceMethod = "INTERVAL" Then
            myNode = XMLDefinition.FirstChild.SelectSingleNode("INTERVAL") 'Labeling method
            ' InnerText is converted implicitly from String to Double, for example "25" becomes
            ' 25.0; text that is not numeric throws.
            _Interval = myNode.InnerText
        End If

        myNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_GROUP") 'Labeling method
        _CogoPointsGroup = myNode.InnerText

        myNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_STYLE") 'Labeling method
        _CogoPointsStyle = myNode.InnerText

        myNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_DESCRIPTION") 'Labeling method
        _CogoPointsDescription = myNode.InnerText

        myNode = XMLDefinition.FirstChild.SelectSingleNode("HANDLE") 'Labeling method
        _Handle_Text = myNode.InnerText

        Dim thisDrawingDb As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Try
            en = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
        Catch ex As System.Exception
            Exit Sub
        End Try

        ' Points are loaded only when HANDLE names a feature line; otherwise _Featureline stays
        ' unset and the list stays empty.
        If en.ObjectName = "AeccDbFeatureLine" Then
            _Featureline = CType(en, AeccLandFeatureLine)

            ' Index 0 holds the XML, so point handles start at 1. A handle that resolves to
            ' anything other than a COGO point aborts the load with ArgumentException.
            For i As Integer = 1 To UBound(results)
                _Handle_Text = results(i).Value
                Try
                    en = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
                Catch ex As System.Exception
                    ' A handle that no longer resolves is skipped, and the handles after it are
                    ' still loaded.
                    Continue For
                End Try

                If en.ObjectName = "AeccDbCogoPoint" Then
                    Dim mycogo As AeccPoint
                    mycogo = CType(en, AeccPoint)
                    _CogoPoints.Add(mycogo)
                Else
                    Throw New ArgumentException("Invalid XML Definition")
                End If
            Next
        End If
    End Sub

    '''    <RELATIONSHIP>
    '''    <METHOD>FEATURELINE_LABELING</METHOD>
    '''    <HANDLE>3253</HANDLE>
    '''    <PLACE_METHOD>INTERVAL</PLACE_METHOD>
    '''    <INTERVAL>25</INTERVAL>
    '''    <POINT_GROUP></POINT_GROUP>
    '''    <POINT_STYLE></POINT_STYLE>
    '''    <POINT_DESCRIPTION></POINT_DESCRIPTION>
    '''</RELATIONSHIP>
    '''

    Sub New(ByVal FeatureLine As AeccLandFeatureLine,
            ByVal PointGroup As String,
            ByVal PointStyle As String,
            ByVal PointDescription As String,
            ByVal PlaceMethod As String,
            ByVal Interval As Double)

        ' The check ignores case. Any other method exits before an XML document is built or
        ' anything is registered.
        If PlaceMethod.ToUpper <> "INTERVAL" And
            PlaceMethod.ToUpper <> "PIPOINT" And
            PlaceMethod.ToUpper <> "ELEVATIONPOINT" And
            PlaceMethod.ToUpper <> "ALLPOINT" Then Exit Sub

        ' Normalizes the case of the two special style names so the exact comparison in
        ' SetupPointGroupsAndStyles matches them; for example "ptnor" becomes "PTNOR".
        If PointStyle.ToUpper = "PTNO" Then PointStyle = "PTNO"
        If PointStyle.ToUpper = "PTNOR" Then PointStyle = "PTNOR"

        Dim CurrentSuspendEvent As Boolean = Global_Relationship.SuspendEvent ' create a variable to store current SuspendEvnet value
        Global_Relationship.SuspendEvent = True ' stop others from running while this is to create an relationship.
        Dim strBaseString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(strBaseString)
        _CogoPoints = New ArrayList

        _Featureline = FeatureLine
        _CogoPointsGroup = PointGroup
        _CogoPointsStyle = PointStyle
        _CogoPointsDescription = PointDescription
        _PlaceMethod = PlaceMethod.ToUpper
        _Interval = Interval
        ' The key is derived from the feature line handle, so each feature line has a single key
        ' of this kind; handle 3253 gives "3253_FEATURELINELABEL".
        RelationshipKey = FeatureLine.Handle & "_FEATURELINELABEL"

        Dim eleMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        Dim eleHandle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
        Dim elePlaceMethod As Xml.XmlElement = xmlDoc.CreateElement("PLACE_METHOD")
        Dim elePointGroups As Xml.XmlElement = xmlDoc.CreateElement("POINT_GROUP")
        Dim elePointStyle As Xml.XmlElement = xmlDoc.CreateElement("POINT_STYLE")
        Dim elePointDescription As Xml.XmlElement = xmlDoc.CreateElement("POINT_DESCRIPTION")

        eleMethod.InnerText = "FEATURELINE_LABELING"
        eleHandle.InnerText = _Featureline.Handle
        elePlaceMethod.InnerText = _PlaceMethod

        elePointGroups.InnerText = _CogoPointsGroup
        elePointStyle.InnerText = _CogoPointsStyle
        elePointDescription.InnerText = _CogoPointsDescription

        xmlDoc.FirstChild.AppendChild(eleMethod)
        xmlDoc.FirstChild.AppendChild(eleHandle)
        xmlDoc.FirstChild.AppendChild(elePlaceMethod)
        ' INTERVAL is written only for interval placement, right after PLACE_METHOD; the loading
        ' constructor likewise reads it only in that case.
        If _PlaceMethod = "INTERVAL" Then
            Dim eleInterval As Xml.XmlElement = xmlDoc.CreateElement("INTERVAL")
            eleInterval.InnerText = _Interval.ToString
            xmlDoc.FirstChild.AppendChild(eleInterval)
        End If

        xmlDoc.FirstChild.AppendChild(elePointGroups)
        xmlDoc.FirstChild.AppendChild(elePointStyle)
        xmlDoc.FirstChild.AppendChild(elePointDescription)

        XMLDefinition = xmlDoc.FirstChild

        Dim rb As ResultBuffer
        rb = New ResultBuffer
        rb.Add(New TypedValue(DxfCode.Text, RelationshipKey))
        ' Only the reference side is written here. The relationship record and the ceUpdate
        ' entries are written later by UpdateRelationship and SaveRelationship.
        Util.Write_To_Dictionary("ceReference", _Featureline.Handle, rb)
        ' dbClosedEvent lists the handles that already have a closed reactor, so a handle shared
        ' by several relationships gets only one.
        If Not Global_Relationship.dbClosedEvent.Contains(_Featureline.Handle) Then
            Relationship_Global_Functions.AddObjectClosedReactor(_Featureline.Handle)
            Global_Relationship.dbClosedEvent.Add(_Featureline.Handle)
        End If

        Global_Relationship.SuspendEvent = CurrentSuspendEvent ' allow others to run

    End Sub

    ''' <summary>
    ''' Writes the full document's XML first, then one handle per point in list order.
    ''' </summary>
    Sub SaveRelationship()
        Dim rb As ResultBuffer
        rb = New ResultBuffer
        rb.Add(New TypedValue(DxfCode.Text, xmlDoc.OuterXml))
        For i As Integer = 0 To _CogoPoints.Count - 1
            rb.Add(New TypedValue(DxfCode.Text, (_CogoPoints(i)).handle))
        Next
        Util.Write_To_Dictionary("ceRelationship", RelationshipKey, rb)

    End Sub

    Sub UpdateRelationship()
        Dim vArrayListGeoPts As New ArrayList
        Dim MyPoint As Point3d

        Dim rb As ResultBuffer
        rb = New ResultBuffer
        ' This buffer holds only the relationship key and is reused as the ceUpdate entry for
        ' every point created below.
        rb.Add(New TypedValue(DxfCode.Text, RelationshipKey))

        If _PlaceMethod.ToUpper = "INTERVAL" Then
            Try
                Dim db As Database
                db = acApp.DocumentManager.MdiActiveDocument.Database

                Dim myHandleIntValue As Int64
                ' The handle string is hexadecimal; "3253" parses to 12883, which becomes the
                ' Handle used to find the ObjectId.
                myHandleIntValue = Convert.ToInt64(_Featureline.Handle, 16)
                Dim Handle As Handle = New Handle(myHandleIntValue)
                Dim ObjectID1 As ObjectId = db.GetObjectId(False, Handle, 0)

                Dim FLObj As Civil3DCSIm.FeatureLine

                Dim tm As TransactionManager

                tm = db.TransactionManager
                Using myT As Transaction = tm.StartTransaction()
                FLObj = tm.GetObject(ObjectID1, OpenMode.ForRead)

                Dim rdst As Double = 0.0#
                MyPoint = FLObj.EndPoint

                ' Samples at distances 0, interval, 2×interval and so on while they stay within
                ' the 2D length. The start is always included, but the end only when the length is
                ' an exact multiple; length 60 with interval 25 gives points at 0, 25 and 50.
                While rdst <= FLObj.Length2D
                    MyPoint = FLObj.GetPointAtDist(rdst)
                    vArrayListGeoPts.Add(MyPoint)
                    rdst = rdst + _Interval
                End While
                myT.Commit()
                End Using
            Catch
                ' Any failure while sampling leaves the existing points untouched and skips
                ' saving.
                Exit Sub
            End Try
        ElseIf _PlaceMethod.ToUpper = "PIPOINT" Then
            Dim PIPointsCollection As Double()
            PIPointsCollection = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
            ' GetPoints returns a flat list of x,y,z values, so stepping by 3 rebuilds one Point3d
            ' per triple; 6 values give 2 points.
            For intCount As Integer = 0 To UBound(PIPointsCollection) Step 3
                MyPoint = New Point3d(PIPointsCollection(intCount), PIPointsCollection(intCount + 1),
                                      PIPointsCollection(intCount + 2))
                vArrayListGeoPts.Add(MyPoint)
            Next
        ElseIf _PlaceMethod.ToUpper = "ELEVATIONPOINT" Then
            Dim PVIPointsCollection As Double()
            PVIPointsCollection = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
            For intCount As Integer = 0 To UBound(PVIPointsCollection) Step 3
                MyPoint = New Point3d(PVIPointsCollection(intCount), PVIPointsCollection(intCount + 1),
                                      PVIPointsCollection(intCount + 2))
                vArrayListGeoPts.Add(MyPoint)
            Next
        ElseIf _PlaceMethod.ToUpper = "ALLPOINT" Then
            Dim AllPointsCollection As Double()
            ' The two point-type flags are combined with Or to request PI and elevation points in
            ' one call.
            AllPointsCollection = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
            For intCount As Integer = 0 To UBound(AllPointsCollection) Step 3
                MyPoint = New Point3d(AllPointsCollection(intCount), AllPointsCollection(intCount + 1),
                                      AllPointsCollection(intCount + 2))
                vArrayListGeoPts.Add(MyPoint)
            Next
        End If

        'we will use the same point group and point style for COGO Points
        Dim myNewArrayList As New ArrayList
        Dim myPoint2dTo, myPoint2dFrom As Point2d
        Dim myPointCoordinateTo(1), myPointCoordinateFrom(1) As Double
        Dim _CogoPointStart As AeccPoint
        Dim intCounter As Integer
        Dim CoordinatesStart As Double()
        Dim CogoPointsStart As AeccPoints
        Dim PointExisted As Boolean
        Dim _pointNumber As Integer

        CogoPointsStart = ceApp.AeccCOMApp.ActiveDocument.Points

        ' Must run before matching: it resolves myPointGroup and seeds strNumbers with the group's
        ' current numbers, to which new point numbers are added.
        SetupPointGroupsAndStyles()
        For intCounter = 0 To vArrayListGeoPts.Count - 1
            MyPoint = CType(vArrayListGeoPts(intCounter), Point3d)
            PointExisted = False
            myPointCoordinateFrom(0) = MyPoint.X
            myPointCoordinateFrom(1) = MyPoint.Y
            myPoint2dFrom = New Point2d(myPointCoordinateFrom)
            ' Each target is matched in plan only, to an existing point within 0.01 units. A
            ' matched point moves from _CogoPoints to the new list, so it cannot match twice and
            ' is not deleted below.
            For intCounter2 As Integer = 0 To _CogoPoints.Count - 1
                _CogoPointStart = _CogoPoints(intCounter2)
                myPointCoordinateTo(0) = _CogoPointStart.Easting
                myPointCoordinateTo(1) = _CogoPointStart.Northing
                myPoint2dTo = New Point2d(myPointCoordinateTo)
                If myPoint2dFrom.GetDistanceTo(myPoint2dTo) < 0.01 Then
                    ' Elevation is rewritten only when it differs from the target by more than
                    ' 0.01.
                    If Math.Abs(_CogoPointStart.Elevation - MyPoint.Z) > 0.01 Then
                        _CogoPointStart.Elevation = MyPoint.Z
                    End If
                    myNewArrayList.Add(_CogoPointStart)
                    _CogoPoints.Remove(_CogoPointStart)
                    PointExisted = True
                    ' Pushing the counter past the end stops the inner loop right after the
                    ' removal has shortened the list.
                    intCounter2 = _CogoPoints.Count + 1
                End If
            Next

            If Not PointExisted Then
                CoordinatesStart = New Double(2) {}
                CoordinatesStart(0) = MyPoint.X
                CoordinatesStart(1) = MyPoint.Y
                ' The point is created at elevation 0, and the target Z is assigned once the label
                ' style is set.
                CoordinatesStart(2) = 0
                _CogoPointStart = CogoPointsStart.Add(CoordinatesStart)
                If Not _CogoPointStart Is Nothing Then
                    If _CogoPointsStyle <> "" Then
                        _CogoPointStart.LabelStyle = _CogoPointsStyle
                    End If

                    _CogoPointStart.Elevation = MyPoint.Z
                    If Not _CogoPointsDescription Is Nothing Then
                        _CogoPointStart.RawDescription = _CogoPointsDescription
                    Else
                        _CogoPointStart.RawDescription = ""
                    End If
                    ' Each new point gets a ceUpdate entry under its own handle whose value is the
                    ' relationship key.
                    Util.Write_To_Dictionary("ceUpdate", _CogoPointStart.Handle, rb)
                    If Not Global_Relationship.dbClosedEvent.Contains(_CogoPointStart.Handle) Then
                        Relationship_Global_Functions.AddObjectClosedReactor(_CogoPointStart.Handle)
                        Global_Relationship.dbClosedEvent.Add(_CogoPointStart.Handle)
                    End If

                    ' The first new number starts the range text; later numbers are merged by
                    ' cePoint.AddPointNumberToRange.
                    If strNumbers Is Nothing Then strNumbers = ""
                    If strNumbers.Length = 0 Then
                        _pointNumber = _CogoPointStart.Number()
                        strNumbers = _pointNumber.ToString
                    Else
                        strNumbers = cePoint.AddPointNumberToRange(strNumbers, _CogoPointStart.Number())
                    End If

                    myNewArrayList.Add(_CogoPointStart)
                End If
            End If
        Next

        ' The "_All Points" group never receives an IncludeNumbers list; the comparison ignores
        ' case.
        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then
            If Not myPointGroup Is Nothing Then
                myPointGroup.QueryBuilder.IncludeNumbers = strNumbers
            End If
        End If

        ' Points still left here matched no target position, so they are deleted from the drawing
        ' before the new list replaces them.
        For intCounter = 0 To _CogoPoints.Count - 1
            _CogoPointStart = _CogoPoints.Item(intCounter)
            _CogoPointStart.Delete()
        Next
        _CogoPoints = myNewArrayList
        _CogoPointStart = Nothing
        SaveRelationship()
    End Sub

    ''' <summary>
    ''' Fills in a default group name and makes sure the named label style and point group exist
    ''' before points are placed.
    ''' </summary>
    Private Sub SetupPointGroupsAndStyles()
        ' If point group is empty set it to "Civil Tools"
        If _CogoPointsGroup.Length() = 0 Then
            _CogoPointsGroup = "Civil Tools"
        End If

        Dim _doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        If _CogoPointsStyle.Length = 0 Then
            Dim _lblStyles As AeccPointLabelStyles
            _lblStyles = _doc.PointLabelStyles
            Dim _LabelStyle As AeccPointLabelStyle
            _LabelStyle = _lblStyles(0)

        ElseIf _CogoPointsStyle = "PTNO" Or _CogoPointsStyle = "PTNOR" Then
            ceLabelStyle.IsPointLabelStylePtNoExisted(_CogoPointsStyle)
        Else
            ' Looking up a style name that does not exist throws, and the catch then creates a
            ' style of that name and reports it on the command line.
            Try
                Dim _lblStyles As AeccPointLabelStyles
                _lblStyles = _doc.PointLabelStyles
                Dim _LabelStyle As AeccPointLabelStyle
                _LabelStyle = _lblStyles(_CogoPointsStyle)

            Catch ex As System.Exception
                _doc.PointLabelStyles.Add(_CogoPointsStyle)
                Util.Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", _CogoPointsStyle))
            End Try
        End If

        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then
            Dim pointGroups As AeccPointGroups = _doc.PointGroups
            ' An existing group is reused; otherwise one is created. A failed creation is
            ' swallowed and leaves myPointGroup Nothing, and then IncludeNumbers is not updated
            ' later.
            myPointGroup = cePointGroup.IsExisted(_CogoPointsGroup)
            If myPointGroup Is Nothing And _CogoPointsGroup <> "" Then
                Try
                    myPointGroup = pointGroups.Add(_CogoPointsGroup)
                Catch
                End Try
            End If
            ' strNumbers is replaced by the group's current list on every run, so new numbers are
            ' merged into what the group holds at that moment.
            If Not myPointGroup Is Nothing Then strNumbers = myPointGroup.QueryBuilder.IncludeNumbers
            If strNumbers Is Nothing Then strNumbers = ""
            pointGroups = Nothing
        End If

    End Sub

End Class
