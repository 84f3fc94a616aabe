' Keeps a set of COGO points placed along a feature line in step with that line, either at a fixed
' interval or at its PI, elevation or all vertices. The relationship is stored as a ResultBuffer
' in the ceRelationship dictionary: the first text value is the XML definition and each following
' value is the handle of one managed point, the layout that SaveRelationship writes and the
' rebuild constructor reads. The creating constructor builds the XML, registers the key under the
' feature line in ceReference and adds a closed-object reactor. UpdateRelationship recomputes the
' target locations, reuses points already within 0.01 in plan, creates the missing ones, deletes
' the rest and then saves. Option Compare Text makes every = and <> string test in the file
' case-insensitive.
Option Compare Text

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Friend Class ceRelationshipFeatureLineLabel

    Private xmlDoc As Xml.XmlDocument
    Private XMLDefinition As Xml.XmlNode
    Private _Featureline As AeccLandFeatureLine
    Private _Handle_Text, _CogoPointsGroup, _CogoPointsStyle, _CogoPointsDescription As String
    ''' <summary>
    ''' Holds the live AeccPoint objects owned by the relationship; UpdateRelationship removes each
    ''' matched point from it as it goes and then replaces the list with the updated one.
    ''' </summary>
    Private _CogoPoints As ArrayList 'TO HANDLE MULTIPLE SELECTION
    Private _PlaceMethod As String
    Private _Interval As Double
    ''' <summary>
    ''' strNumbers is the include-numbers range for the point group: SetupPointGroupsAndStyles seeds
    ''' it from the group, and each newly created point's number is added to it.
    ''' </summary>
    Private RelationshipKey, strNumbers As String
    Private myPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup

    Public ReadOnly Property ReferenceItems As String()

        Get
            ReferenceItems = {_Featureline.Handle}
        End Get

    End Property

    Public ReadOnly Property UpdateItems As String()

        Get
            Dim myCogoPoint As AeccPoint
            Dim i As Integer
            ' ReDim to Count - 1 gives an empty array when no points are held; the handles follow
            ' the order of _CogoPoints.
            ReDim UpdateItems(_CogoPoints.Count - 1)
            For i = 0 To _CogoPoints.Count - 1
                myCogoPoint = _CogoPoints(i)
                UpdateItems(i) = myCogoPoint.Handle
            Next

        End Get

    End Property

    Public Function Key() As String

        Key = RelationshipKey

    End Function

    'TO REBUILD THE RELATIONSHIP

    Public Sub New(resbuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, strRelationshipKey As String)

        RelationshipKey = strRelationshipKey

        _CogoPoints = New ArrayList

        Dim mydbObject As AcadEntity
        ' Value 0 holds the XML text, and values 1 onward hold point handles in the order
        ' SaveRelationship wrote them.
        Dim myTypeValues() As Autodesk.AutoCAD.DatabaseServices.TypedValue = resbuff.AsArray()
        Dim str_XMLDefition As String = myTypeValues(0).Value()
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(str_XMLDefition)
        ' Here XMLDefinition is the document itself, so every lookup goes through FirstChild to
        ' reach RELATIONSHIP; the creating constructor stores the RELATIONSHIP element instead.
        XMLDefinition = xmlDoc

        Dim myInnerNode As Xml.XmlNode

        'EXTRACT PLACE METNOD - INTERVAL , ELEVATIONPOINT, PIPOINT, ALLPOINT

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("METHOD")

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("PLACE_METHOD")
        _PlaceMethod = myInnerNode.InnerText

        ' An INTERVAL node exists only for the INTERVAL method, which matches what the creating
        ' constructor writes; its text is converted implicitly to Double.
        If _PlaceMethod = "INTERVAL" Then
            myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("INTERVAL")
            _Interval = myInnerNode.InnerText
        End If

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_GROUP")
        _CogoPointsGroup = myInnerNode.InnerText

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_STYLE")
        _CogoPointsStyle = myInnerNode.InnerText

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_DESCRIPTION")
        _CogoPointsDescription = myInnerNode.InnerText

        myInnerNode = XMLDefinition.FirstChild.SelectSingleNode("HANDLE")
        _Handle_Text = myInnerNode.InnerText

        Dim _ActiveiDocument As AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        'MATCH HANDLE TO CIVIL 3D OBJECT

        Try
            ' If the feature line handle no longer resolves, the constructor returns early with
            ' _Featureline left as Nothing and no points loaded.
            mydbObject = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
        Catch
            Exit Sub
        End Try

        ' If the handle resolves to any other object type, the point handles are not read at all.
        If mydbObject.ObjectName = "AeccDbFeatureLine" Then
            _Featureline = mydbObject
            For j As Integer = 1 To UBound(myTypeValues)
                _Handle_Text = myTypeValues(j).Value()
                Try
                    mydbObject = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text)
                Catch
                    ' A point handle that no longer resolves is skipped, and the handles after it
                    ' are still loaded.
                    Continue For
                End Try
                If mydbObject.ObjectName = "AeccDbCogoPoint" Then
                    Dim myCogoPoint As AeccPoint = mydbObject
                    _CogoPoints.Add(myCogoPoint)
                Else
                    ' A handle that resolves to something other than a COGO point aborts the
                    ' rebuild with an exception, whereas a handle that does not resolve is only
                    ' skipped.
                    Throw New ArgumentException("Invalid XML Definition")
                End If
            Next
        End If

    End Sub

    'CREATE A NEW RELATIONSHIP BASED ON ACTIVE SELECTION

    Public Sub New(ByVal FeatureLine As AeccLandFeatureLine, ByVal PointGroup As String, ByVal PointStyle As String, ByVal PointDescription As String, ByVal PlaceMethod As String, ByVal Interval As Double)

        ' An unknown place method ends the constructor before any field or XML is set; because of
        ' ToUpper and Option Compare Text, any casing of a valid name passes.
        If PlaceMethod.ToUpper <> "INTERVAL" And PlaceMethod.ToUpper <> "PIPOINT" And PlaceMethod.ToUpper <> "ELEVATIONPOINT" And PlaceMethod.ToUpper <> "ALLPOINT" Then Exit Sub

        ' PTNO and PTNOR are rewritten in upper case, so the name stored in the XML and passed to
        ' ceLabelStyle is always upper case.
        If PointStyle.ToUpper = "PTNO" Then PointStyle = "PTNO"
        If PointStyle.ToUpper = "PTNOR" Then PointStyle = "PTNOR"

        ' The value restored at the end is fixed at False, so SuspendEvent is False after
        ' construction whatever it was on entry.
        Dim BR_Suspend_CRM_Changed As Boolean = False

        Global_Relationship.SuspendEvent = True

        Dim str_XMLDefinition As String = "<RELATIONSHIP></RELATIONSHIP>"

        xmlDoc = New Xml.XmlDocument()

        xmlDoc.LoadXml(str_XMLDefinition)

        _CogoPoints = New ArrayList

        _Featureline = FeatureLine
        _CogoPointsGroup = PointGroup
        _CogoPointsStyle = PointStyle
        _CogoPointsDescription = PointDescription
        _PlaceMethod = PlaceMethod.ToUpper
        _Interval = Interval
        ' For example, a feature line with handle 2A3F gives the key 2A3F_FEATURELINELABEL, so a
        ' feature line yields one key for this kind of relationship.
        RelationshipKey = FeatureLine.Handle & "_FEATURELINELABEL"

        'CREATE ELEMENT - BUT ELEMENT CANNOT BE INCLUDED IN DOCUMENT UNTIL IT HAS CHILD ELEMENTS

        Dim myMethod As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        Dim myHandle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
        Dim myPlaceMethod As Xml.XmlElement = xmlDoc.CreateElement("PLACE_METHOD")
        Dim myPointGroup As Xml.XmlElement = xmlDoc.CreateElement("POINT_GROUP")
        Dim myPointStyle As Xml.XmlElement = xmlDoc.CreateElement("POINT_STYLE")
        Dim myPointDescription As Xml.XmlElement = xmlDoc.CreateElement("POINT_DESCRIPTION")

        'POPULATE XML ELEMENT NODES

        myMethod.InnerText = "FEATURELINE_LABELING"
        myHandle.InnerText = _Featureline.Handle
        myPlaceMethod.InnerText = _PlaceMethod
        myPointGroup.InnerText = _CogoPointsGroup
        myPointStyle.InnerText = _CogoPointsStyle
        myPointDescription.InnerText = _CogoPointsDescription

        'ADD ELEMENTS TO DOCUMENT

        xmlDoc.FirstChild.AppendChild(myMethod)
        xmlDoc.FirstChild.AppendChild(myHandle)
        xmlDoc.FirstChild.AppendChild(myPlaceMethod)

        If _PlaceMethod = "INTERVAL" Then
            Dim myInterval As Xml.XmlElement = xmlDoc.CreateElement("INTERVAL")
            myInterval.InnerText = _Interval.ToString
            xmlDoc.FirstChild.AppendChild(myInterval)
        End If
        xmlDoc.FirstChild.AppendChild(myPointGroup)
        xmlDoc.FirstChild.AppendChild(myPointStyle)
        xmlDoc.FirstChild.AppendChild(myPointDescription)
        XMLDefinition = xmlDoc.FirstChild

        'ADD RELATIONSHIP KEY TO CHILD OBJECT

        Dim ResBuf3 As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ResBuf3.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, RelationshipKey))
        ' The relationship key is stored under the feature line's handle in ceReference, so the
        ' line's entry names this relationship.
        Write_To_Dictionary("ceReference", _Featureline.Handle, ResBuf3)

        'CREATE REACTOR

        If dbClosedEvent.Contains(_Featureline.Handle) = False Then
            AddObjectClosedReactor(_Featureline.Handle)
            dbClosedEvent.Add(_Featureline.Handle)
        End If

        Global_Relationship.SuspendEvent = BR_Suspend_CRM_Changed

    End Sub

    Public Sub SaveRelationship()

        'WRITE RELATIONSHIP TO DICTIONARY

        Dim resbuff As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' The XML goes first and then one text value per point handle, which is exactly the layout
        ' the rebuild constructor expects; type code 1 marks a text value.
        resbuff.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, xmlDoc.OuterXml))

        For i As Integer = 0 To _CogoPoints.Count - 1
            resbuff.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, _CogoPoints(i).handle))
        Next

        Write_To_Dictionary("ceRelationship", RelationshipKey, resbuff)

    End Sub

    Public Sub UpdateRelationship()

        'MUST ADJUST POINTS TO LABEL NOW

        'COLLECT POINTS TO LABEL

        Dim PointLabelColl As New ArrayList
        Dim PointLocation As Autodesk.AutoCAD.Geometry.point3d
        Dim ResBuf3 As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' This buffer is built once and written under each new point's handle in ceUpdate.
        ResBuf3.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, RelationshipKey))


        'IF INTERVAL METHOD IS SPECIFIED

        If _PlaceMethod.ToUpper = "INTERVAL" Then
            Try
                Dim mydb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' The COM handle is a hex string: 2A3F parses to 10815, which becomes a database
                ' Handle used to look up the ObjectId.
                Dim lngHandle As Long = Convert.ToInt64(_Featureline.Handle, 16)
                Dim hdlVar As New Autodesk.AutoCAD.DatabaseServices.Handle(lngHandle)
                Dim objLineID As Autodesk.AutoCAD.DatabaseServices.ObjectId = mydb.GetObjectId(False, hdlVar, 0)
                Dim AcTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = mydb.TransactionManager
                Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = AcTrans.StartTransaction
                ' Any failure in this block ends the update before any point is deleted.
                Dim myCurve As Autodesk.AutoCAD.DatabaseServices.Curve = AcTrans.GetObject(objLineID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim d As Double = 0
                PointLocation = myCurve.EndPoint
                ' Stations run from 0 in steps of _Interval while they are within Length2D. A
                ' length of 25 with an interval of 10 gives points at 0, 10 and 20; the end point
                ' is included only when the length is a whole multiple of the interval.
                While d <= CType(myCurve, Autodesk.Civil.DatabaseServices.FeatureLine).Length2D
                    PointLocation = myCurve.GetPointAtDist(d)
                    PointLabelColl.Add(PointLocation)
                    d += _Interval
                End While
                myT.Commit()
                End Using
            Catch
                Exit Sub
            End Try
        ElseIf _PlaceMethod.ToUpper = "PIPOINT" Then
            'IF INTERVAL METHOD ISNT SPECIFIED
            Dim Points() As Double = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
            ' GetPoints returns a flat array of X, Y, Z triples, so stepping by 3 yields one point
            ' per triple; six values give two points.
            For n As Integer = 0 To UBound(Points) Step 3
                PointLocation = New Autodesk.AutoCAD.Geometry.point3d(Points(n), Points(n + 1), Points(n + 2))
                PointLabelColl.Add(PointLocation)
            Next
        ElseIf _PlaceMethod.ToUpper = "ELEVATIONPOINT" Then
            Dim Points() As Double = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
            For n As Integer = 0 To UBound(Points) Step 3
                PointLocation = New Autodesk.AutoCAD.Geometry.point3d(Points(n), Points(n + 1), Points(n + 2))
                PointLabelColl.Add(PointLocation)
            Next
        ElseIf _PlaceMethod.ToUpper = "ALLPOINT" Then
            Dim Points() As Double = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll)
            For n As Integer = 0 To UBound(Points) Step 3
                PointLocation = New Autodesk.AutoCAD.Geometry.point3d(Points(n), Points(n + 1), Points(n + 2))
                PointLabelColl.Add(PointLocation)
            Next
        End If

        'SETUP VARIABLES TO COMPARE WITH CORRIDOR GENERATED POINTS

        Dim CogoPointsUpdated As New ArrayList
        Dim myCoordS() As Double = {0.0, 0.0}
        Dim myCoordN() As Double = {0.0, 0.0}
        Dim myPointA As Autodesk.AutoCAD.Geometry.Point2d
        Dim myPointB As Autodesk.AutoCAD.Geometry.Point2d

        'GET COGO POINTS FROM THE FEATURE LINE SUBSCRIPTION LIST

        Dim _acCogoPoints As AeccPoints = ceApp.AeccCOMApp.ActiveDocument.Points
        Dim WhereBool As Boolean

        SetupPointGroupsAndStyles()

        ' For every target location, the existing point within 0.01 in plan is reused; otherwise a
        ' new point is created.
        For k As Integer = 0 To PointLabelColl.Count - 1
            '===============================================
            '1 - COMPARE COGO POINTS WITH CORRIDOR POINTS
            '2 - IF THE POINTS ARE WITHIN 0.01
            '3 - IF ELEVATION ISNT CORRECT, UPDATE '
            '4 - REMOVE FROM LIST OF FEATURELINE POINT - IF AT ALL
            '===============================================
            PointLocation = PointLabelColl(k)
            WhereBool = False
            myCoordS(0) = PointLocation.X
            myCoordS(1) = PointLocation.Y
            myPointA = New Autodesk.AutoCAD.Geometry.Point2d(myCoordS)
            For m As Integer = 0 To _CogoPoints.Count() - 1
                Dim currentPoint As AeccPoint = _CogoPoints(m)
                myCoordN(0) = currentPoint.Easting()
                myCoordN(1) = currentPoint.Northing()
                myPointB = New Autodesk.AutoCAD.Geometry.Point2d(myCoordN)
                ' Matching compares plan distance only; a reused point's elevation is changed only
                ' when it differs from the target Z by more than 0.01.
                If myPointA.GetDistanceTo(myPointB) < 0.01 Then
                    'Check if elevation is correct
                    If Math.Abs(currentPoint.Elevation - PointLocation.Z) > 0.01 Then
                        currentPoint.Elevation() = PointLocation.Z
                    End If
                    CogoPointsUpdated.Add(currentPoint)
                    ' A matched point leaves _CogoPoints, so it cannot match a second target, and
                    ' whatever remains after all targets are processed is deleted below.
                    _CogoPoints.Remove(currentPoint)
                    WhereBool = True
                    ' Setting m past the end stops the scan right after the removal; the For bound
                    ' was fixed at the old count, so after Next the counter exceeds it.
                    m = _CogoPoints.Count + 1
                End If
            Next
            If WhereBool = False Then
                Dim CoordArray(2) As Double
                CoordArray(0) = PointLocation.X
                CoordArray(1) = PointLocation.Y
                ' The point is created at zero elevation, and the target Z is applied afterwards
                ' through Elevation.
                CoordArray(2) = 0

                Dim newCogoPoint As AeccPoint = _acCogoPoints.Add(CoordArray)

                ' If Add returns Nothing, the target gets no point and nothing is registered for
                ' it.
                If newCogoPoint IsNot Nothing Then

                    If _CogoPointsStyle <> "" Then
                        newCogoPoint.LabelStyle = _CogoPointsStyle
                    End If

                    newCogoPoint.Elevation() = PointLocation.Z

                    If Not (_CogoPointsDescription Is Nothing) Then
                        newCogoPoint.RawDescription() = _CogoPointsDescription
                    Else
                        newCogoPoint.RawDescription() = ""
                    End If

                    ' Each new point gets the relationship key in ceUpdate and at most one
                    ' closed-object reactor, the same pattern used for the feature line.
                    Write_To_Dictionary("ceUpdate", newCogoPoint.Handle, ResBuf3)

                    If dbClosedEvent.Contains(newCogoPoint.Handle) = False Then
                        Relationship_Global_Functions.AddObjectClosedReactor(newCogoPoint.Handle)
                        dbClosedEvent.Add(newCogoPoint.Handle)
                    End If

                    'ADD NUMBER TO STRING BUILDER

                    If strNumbers Is Nothing Then strNumbers = ""

                    ' Only the numbers of new points are added; the range starts from the group's
                    ' existing IncludeNumbers, so numbers already in it stay.
                    If strNumbers.Length = 0 Then
                        strNumbers = newCogoPoint.Number().ToString
                    Else
                        strNumbers = cePoint.AddPointNumberToRange(strNumbers, newCogoPoint.Number())
                    End If

                    CogoPointsUpdated.Add(newCogoPoint)
                End If
            End If
        Next

        ' The _All Points group, in any casing, is never edited; for any other group the whole
        ' IncludeNumbers text is replaced with the merged range.
        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then
            If myPointGroup IsNot Nothing Then
                myPointGroup.QueryBuilder.IncludeNumbers = strNumbers
            End If
        End If

        'DELETE REMAINING UNWANTED COGO POINTS

        For k As Integer = 0 To _CogoPoints.Count - 1
            Dim dg As AeccPoint = _CogoPoints(k)
            dg.Delete()
        Next

        ' The list now holds the reused and new points in target order, and that order is what
        ' SaveRelationship stores.
        _CogoPoints = CogoPointsUpdated

        SaveRelationship()

    End Sub

    ''' <summary>
    ''' Makes sure the label style and point group exist and loads the group's IncludeNumbers into
    ''' strNumbers; UpdateRelationship calls it before the placement loop, which relies on both.
    ''' </summary>
    Private Sub SetupPointGroupsAndStyles()

        'FIND OR CREATE POINT GROUP

        If _CogoPointsGroup.Length = 0 Then _CogoPointsGroup = "Civil Tools"
        Dim _Document As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument


        If _CogoPointsStyle.Length = 0 Then
            Dim pointStyle As AeccPointLabelStyle = _Document.PointLabelStyles.Item(0)
        ElseIf _CogoPointsStyle = "PTNO" Or _CogoPointsStyle = "PTNOR" Then
            ' PTNO and PTNOR are handed to ceLabelStyle.IsPointLabelStylePtNoExisted instead of
            ' going through the name lookup below.
            ceLabelStyle.IsPointLabelStylePtNoExisted(_CogoPointsStyle)
        Else
            Try
                ' Looking up a missing name throws; the catch then adds a style with that name and
                ' reports it on the command line.
                Dim pointStyle As AeccPointLabelStyle = _Document.PointLabelStyles.Item(_CogoPointsStyle)
            Catch
                'POINT STYLE DOES NOT EXIST
                _Document.PointLabelStyles.Add(_CogoPointsStyle)
                Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", _CogoPointsStyle))
            End Try
        End If

        If _CogoPointsGroup.ToUpper <> "_ALL POINTS" Then

            Dim myPointGroups As AeccPointGroups = _Document.PointGroups
            myPointGroup = cePointGroup.IsExisted(_CogoPointsGroup)

            ' A failed add is ignored, which leaves myPointGroup as Nothing, so the group's
            ' numbers are neither read here nor updated later.
            If (myPointGroup Is Nothing And _CogoPointsGroup <> "") Then
                Try
                    myPointGroup = myPointGroups.Add(_CogoPointsGroup)
                Catch
                End Try
            End If

            If myPointGroup IsNot Nothing Then
                strNumbers = myPointGroup.QueryBuilder.IncludeNumbers
            End If

            ' strNumbers is never left as Nothing here, so the number-merging step can read its
            ' length.
            If strNumbers Is Nothing Then strNumbers = ""
            myPointGroups = Nothing
        End If

        'END OF SubRoutine SetupPointGroupsAndStyles
    End Sub


    'END OF CLASS
End Class
