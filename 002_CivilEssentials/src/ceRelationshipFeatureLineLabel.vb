' Keeps a set of COGO points in step with a Civil 3D feature line. The points go either at a fixed
' plan interval or at the line's PI points, elevation points or all vertices. One constructor
' builds a new relationship from a feature line and options, writing the XML definition and a
' ceReference entry. The other rebuilds it from a stored ResultBuffer whose first value is the XML
' and whose later values are point handles. UpdateRelationship recomputes target locations, reuses
' points already within 0.01 in plan, creates the rest, deletes unmatched ones and then calls
' SaveRelationship, which writes that same XML-plus-handles layout back.
Option Explicit On
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Class ceRelationshipFeatureLineLabel

#Region "Private Constant"
    ''' <summary>
    ''' Holds the XML definition whose root element is RELATIONSHIP; SaveRelationship stores its
    ''' OuterXml as the first value of the buffer.
    ''' </summary>
    Private xmlDoc As Xml.XmlDocument
    Private XMLDefinition As Xml.XmlNode
    Private _Featureline As AeccLandFeatureLine
    Private _Handle_Text As String
    Private _CogoPointsGroup As String
    Private _CogoPointsStyle As String
    Private _CogoPointsDescription As String
    ''' <summary>
    ''' Holds AeccPoint objects; after UpdateRelationship they follow the order of the computed
    ''' target locations.
    ''' </summary>
    Private _CogoPoints As ArrayList
    Private _PlaceMethod As String
    Private _Interval As Double

#End Region


#Region "Interface Function"
    Public ReadOnly Property ReferenceItems As String()
        Get
            ' A one-element array, since a relationship always has exactly one source feature
            ' line.
            Dim Result(0) As String
            Result(0) = _Featureline.Handle
            Return Result
        End Get
    End Property

    Public ReadOnly Property UpdateItems As String()
        Get
            ' With no points the upper bound is -1, which gives a zero-length array rather than an
            ' error.
            Dim Result(_CogoPoints.Count - 1) As String
            For i As Integer = 0 To _CogoPoints.Count - 1
                Dim _CogoPoint As AeccPoint = _CogoPoints.Item(i)
                Result(i) = _CogoPoint.Handle
            Next

            Return Result
        End Get
    End Property

#End Region
#Region "Constant"
    ''' <summary>
    ''' Set from the caller when loading, or built as feature line handle plus "_FEATURELINELABEL"
    ''' when created, so handle 2A3 gives "2A3_FEATURELINELABEL".
    ''' </summary>
    Private RelationshipKey As String
#End Region

    Public Function Key() As String
        Return RelationshipKey
    End Function
    Public Sub New(ByVal resbuff As ResultBuffer, ByVal strRelationshipKey As String)
        RelationshipKey = strRelationshipKey
        _CogoPoints = New ArrayList
        ' Index 0 carries the XML text and every later index carries one point handle, matching
        ' what SaveRelationship writes.
        Dim arrTypeValue() As TypedValue = resbuff.AsArray()
        Dim MyRelationshipString As String = arrTypeValue(0).Value
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(MyRelationshipString)
        XMLDefinition = xmlDoc

        Dim xmlParentNode As Xml.XmlNode = XMLDefinition.FirstChild
        Dim xmlChildNode = xmlParentNode.SelectSingleNode("METHOD")
        ' Children are looked up by element name under the root, so their stored order does not
        ' matter when reading.
        xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("PLACE_METHOD")
        _PlaceMethod = xmlChildNode.InnerText
        ' INTERVAL is only present in the XML for the interval method, so reading it for any other
        ' method would fail on a missing node.
        If _PlaceMethod = "INTERVAL" Then
            xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("INTERVAL")
            _Interval = CDbl(xmlChildNode.InnerText)
        End If

        xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_GROUP")
        _CogoPointsGroup = xmlChildNode.InnerText
        xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_STYLE")
        _CogoPointsStyle = xmlChildNode.InnerText
        xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("POINT_DESCRIPTION")
        _CogoPointsDescription = xmlChildNode.InnerText
        xmlChildNode = XMLDefinition.FirstChild.SelectSingleNode("HANDLE")
        _Handle_Text = xmlChildNode.InnerText

        Dim AcadApp As AcadApplication = ceApp.AcadCOMApp
        Dim AcadDoc As AcadDocument = AcadApp.ActiveDocument
        Dim _acadEntity As AcadEntity
        Try
            ' If the stored handle no longer resolves, the object is left with no feature line and
            ' an empty point list.
            _acadEntity = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text), AcadEntity)
        Catch ex As Exception
            Exit Sub
        End Try

        If _acadEntity.ObjectName = "AeccDbFeatureLine" Then
            _Featureline = CType(_acadEntity, AeccLandFeatureLine)
        Else
            Exit Sub
        End If

        ' A handle that no longer resolves is skipped, and the remaining handles are still loaded.
        ' A handle that resolves to anything but a survey point throws instead.
        For i As Integer = 1 To UBound(arrTypeValue)
            _Handle_Text = arrTypeValue(i).Value
            Try
                _acadEntity = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle_Text), AcadEntity)
            Catch ex As Exception
                Continue For
            End Try

            If _acadEntity.ObjectName = "AeccDbCogoPoint" Then
                Dim _CogoPoint As AeccPoint = CType(_acadEntity, AeccPoint)
                _CogoPoints.Add(_CogoPoint)

            Else
                Throw New ArgumentException("Invalid XML Definition")
            End If
        Next
    End Sub


    Public Sub New(ByVal FeatureLine As AeccLandFeatureLine,
                   ByVal PointGroup As String, _
                   ByVal PointStyle As String, _
                   ByVal PointDescription As String, _
                   ByVal PlaceMethod As String, _
                   ByVal Interval As Double)
        ' Any other method returns early, leaving the fields unset and writing nothing to the
        ' drawing.
        If (PlaceMethod.ToUpper() <> "INTERVAL") And (PlaceMethod.ToUpper() <> "PIPOINT") And (PlaceMethod.ToUpper() <> "ELEVATIONPOINT") And (PlaceMethod.ToUpper() <> "ALLPOINT") Then Exit Sub

        ' These reassignments turn any casing of PTNO or PTNOR into the exact upper-case text that
        ' SetupPointGroupsAndStyles compares against.
        If PointStyle.ToUpper = "PTNO" Then PointStyle = "PTNO"
        If PointStyle.ToUpper = "PTNOR" Then PointStyle = "PTNOR"

        Dim ReactorStatus As Boolean = False
        ' Drawing events stay suspended while the dictionary and reactor are written, and are set
        ' back to False at the end whatever their earlier value was.
        Global_Relationship.SuspendEvent = True
        Dim MyRelString As String = "<RELATIONSHIP></RELATIONSHIP>"
        xmlDoc = New Xml.XmlDocument()
        xmlDoc.LoadXml(MyRelString)
        _CogoPoints = New ArrayList
        _Featureline = FeatureLine
        _CogoPointsGroup = PointGroup
        _CogoPointsStyle = PointStyle
        _CogoPointsDescription = PointDescription
        _PlaceMethod = PlaceMethod.ToUpper
        _Interval = Interval
        RelationshipKey = FeatureLine.Handle & "_FEATURELINELABEL"

        Dim Element_Method As Xml.XmlElement = xmlDoc.CreateElement("METHOD")
        Dim ELement_Handle As Xml.XmlElement = xmlDoc.CreateElement("HANDLE")
        Dim Element_Place_Method As Xml.XmlElement = xmlDoc.CreateElement("PLACE_METHOD")
        Dim Element_CogoPointsGroup As Xml.XmlElement = xmlDoc.CreateElement("POINT_GROUP")
        Dim Element_CogoPointsStyle As Xml.XmlElement = xmlDoc.CreateElement("POINT_STYLE")
        Dim Element_CogoPointsDescription As Xml.XmlElement = xmlDoc.CreateElement("POINT_DESCRIPTION")

        Element_Method.InnerText = "FEATURELINE_LABELING"
        ELement_Handle.InnerText = _Featureline.Handle
        Element_Place_Method.InnerText = _PlaceMethod
        Element_CogoPointsGroup.InnerText = _CogoPointsGroup
        Element_CogoPointsStyle.InnerText = _CogoPointsStyle
        Element_CogoPointsDescription.InnerText = _CogoPointsDescription
        ' The elements are written in the order METHOD, HANDLE, PLACE_METHOD, optional INTERVAL,
        ' POINT_GROUP, POINT_STYLE, POINT_DESCRIPTION.
        xmlDoc.FirstChild.AppendChild(Element_Method)
        xmlDoc.FirstChild.AppendChild(ELement_Handle)
        xmlDoc.FirstChild.AppendChild(Element_Place_Method)

        If _PlaceMethod = "INTERVAL" Then
            Dim Element_Interval As Xml.XmlElement = xmlDoc.CreateElement("INTERVAL")
            Element_Interval.InnerText = _Interval.ToString
            xmlDoc.FirstChild.AppendChild(Element_Interval)
        End If

        xmlDoc.FirstChild.AppendChild(Element_CogoPointsGroup)
        xmlDoc.FirstChild.AppendChild(Element_CogoPointsStyle)
        xmlDoc.FirstChild.AppendChild(Element_CogoPointsDescription)

        XMLDefinition = xmlDoc.FirstChild

        Dim resBuff As New ResultBuffer
        resBuff.Add(New TypedValue(1, RelationshipKey))
        ' Records the relationship key under the feature line's handle in the ceReference
        ' dictionary; no points are created and nothing is saved to ceRelationship until
        ' UpdateRelationship runs.
        Write_To_Dictionary("ceReference", _Featureline.Handle, resBuff)

        ' dbClosedEvent tracks handles that already have a closed reactor, so each object is
        ' hooked at most once.
        If dbClosedEvent.Contains(_Featureline.Handle) = False Then
            AddObjectClosedReactor(_Featureline.Handle)
            dbClosedEvent.Add(_Featureline.Handle)
        End If
        Global_Relationship.SuspendEvent = ReactorStatus
    End Sub
    Public Sub SaveRelationship()
        Dim resBuff As New ResultBuffer
        ' Each value uses type code 1, text; the XML goes first and the point handles follow, so
        ' the loading constructor can read them back by position.
        resBuff.Add(New TypedValue(1, xmlDoc.OuterXml))
        For i As Integer = 0 To _CogoPoints.Count - 1
            resBuff.Add(New TypedValue(1, _CogoPoints.Item(i).handle))
        Next
        Write_To_Dictionary("ceRelationship", RelationshipKey, resBuff)
    End Sub
    Public Sub UpdateRelationship()
        Dim ListofPoints As New ArrayList
        Dim Pt3d As Geometry.Point3d
        Dim ResBuff As New ResultBuffer
        ' This single-value buffer is written under each newly created point's handle in ceUpdate,
        ' pointing back to this relationship.
        ResBuff.Add(New TypedValue(1, RelationshipKey))

        If _PlaceMethod.ToUpper = "INTERVAL" Then
            Try
                Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database
                ' The COM handle is a hexadecimal string, so for example "2A3" becomes 675 before
                ' it is turned into an ObjectId.
                Dim stringAddress As Int64 = Convert.ToInt64(_Featureline.Handle, 16)
                Dim myHandle As New Handle(stringAddress)
                Dim myObjectID As ObjectId = acCurDb.GetObjectId(False, myHandle, 0)
                Dim tm As TransactionManager = acCurDb.TransactionManager
                Using myT As Transaction = tm.StartTransaction()
                Dim myCurve As Curve = CType(tm.GetObject(myObjectID, OpenMode.ForRead), Curve)
                Dim currntDist As Double = 0
                Pt3d = myCurve.EndPoint
                Dim Length2D As Double = CType(myCurve, Autodesk.Civil.DatabaseServices.FeatureLine).Length2D
                ' Distances are measured on a copy flattened onto the XY plane, so the interval is
                ' a plan distance rather than a slope distance.
                Dim FlatCurve As Curve = myCurve.GetOrthoProjectedCurve(New Geometry.Plane(Geometry.Point3d.Origin, Geometry.Vector3d.ZAxis))
                Dim FlatLength As Double = FlatCurve.GetDistanceAtParameter(FlatCurve.EndParam)
                ' Stations run 0, interval, 2 × interval and so on while they stay within the 2D
                ' length; with length 25 and interval 10 this gives 0, 10 and 20, so the end is
                ' included only when it falls on a multiple.
                Do Until currntDist > Length2D
                    ' Math.Min keeps the last station from passing the flattened curve's own end,
                    ' and each flat point is projected back along Z onto the real curve to recover
                    ' its elevation.
                    Pt3d = myCurve.GetClosestPointTo(FlatCurve.GetPointAtDist(Math.Min(currntDist, FlatLength)), Geometry.Vector3d.ZAxis, False)
                    ListofPoints.Add(Pt3d)
                    currntDist += _Interval
                Loop
                FlatCurve.Dispose()
                myT.Commit()
                End Using
            Catch
                ' Any failure while sampling leaves the existing points and the stored
                ' relationship untouched.
                Exit Sub
            End Try
        Else
            Dim CoOrds() As Double
            If _PlaceMethod.ToUpper = "PIPOINT" Then
                CoOrds = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
            ElseIf _PlaceMethod.ToUpper = "ELEVATIONPOINT" Then
                CoOrds = _Featureline.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
            ElseIf _PlaceMethod.ToUpper = "ALLPOINT" Then
                CoOrds = _Featureline.GetPoints(CType(3, AeccLandFeatureLinePointType))
            End If
            Dim n As Integer = 0
            ' GetPoints returns a flat array of X, Y, Z triples, so six values give two points.
            Do Until n > UBound(CoOrds)
                Pt3d = New Geometry.Point3d(CoOrds(n), CoOrds(n + 1), (CoOrds(n + 2)))
                ListofPoints.Add(Pt3d)
                n += 3
            Loop
        End If


        Dim NewListofPoints As New ArrayList
        Dim Coarr(1) As Double
        Dim Coarr1(1) As Double

        Dim Comdoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim aeccCOMPoints As AeccPoints = Comdoc.Points
        Dim myPoint As AeccPoint
        ' Must run before the loop, because it seeds strNumbers and myPointGroup, which new points
        ' are added to below.
        SetupPointGroupsAndStyles()
        For i As Integer = 0 To ListofPoints.Count - 1
            Dim Pt2d As Geometry.Point2d
            Pt3d = CType(ListofPoints(i), Geometry.Point3d)
            Dim boolstatus As Boolean = False
            Coarr(0) = Pt3d.X
            Coarr(1) = Pt3d.Y
            Pt2d = New Geometry.Point2d(Coarr)
            For j As Integer = 0 To _CogoPoints.Count - 1
                myPoint = _CogoPoints.Item(j)
                Coarr1(0) = myPoint.Easting
                Coarr1(1) = myPoint.Northing
                Dim Pt2d1 As Geometry.Point2d = New Geometry.Point2d(Coarr1)
                ' An existing point within 0.01 in plan is reused instead of being recreated, and
                ' only its elevation is corrected when it is off by more than 0.01.
                If Pt2d.GetDistanceTo(Pt2d1) < 0.01 Then
                    If Math.Abs(myPoint.Elevation - Pt3d.Z) > 0.01 Then myPoint.Elevation = Pt3d.Z
                    NewListofPoints.Add(myPoint)
                    _CogoPoints.Remove(myPoint)
                    boolstatus = True
                    ' Setting j past the end stops the search; the list has just been shortened,
                    ' so carrying on to the original bound would index past the end.
                    j = _CogoPoints.Count + 1
                End If
            Next
            If boolstatus = False Then
                Dim CoOrdinate(2) As Double
                CoOrdinate(0) = Pt3d.X
                CoOrdinate(1) = Pt3d.Y
                CoOrdinate(2) = 0
                ' The point is created at Z 0 and its elevation is set just afterwards from the
                ' sampled location.
                myPoint = aeccCOMPoints.Add(CoOrdinate)
                If myPoint IsNot Nothing Then
                    If _CogoPointsStyle <> "" Then
                        myPoint.LabelStyle = _CogoPointsStyle
                    End If
                    myPoint.Elevation = Pt3d.Z
                    If _CogoPointsDescription IsNot Nothing Then
                        myPoint.RawDescription = _CogoPointsDescription
                    Else
                        myPoint.RawDescription = ""
                    End If
                    Write_To_Dictionary("ceUpdate", myPoint.Handle, ResBuff)
                    If dbClosedEvent.Contains(myPoint.Handle) = False Then
                        AddObjectClosedReactor(myPoint.Handle)
                        dbClosedEvent.Add(myPoint.Handle)
                    End If
                    If strNumbers Is Nothing Then strNumbers = ""
                    If strNumbers.Length = 0 Then
                        ' The first new number starts the range text, and later numbers are merged
                        ' into it through AddPointNumberToRange.
                        strNumbers = myPoint.Number.ToString
                    Else
                        strNumbers = AddPointNumberToRange(strNumbers, myPoint.Number)
                    End If
                    NewListofPoints.Add(myPoint)
                End If
            End If
        Next
        ' The built-in all-points group is never edited; any other group gets the updated number
        ' list written back.
        If Not (_CogoPointsGroup.ToUpper = "_ALL POINTS") Then
            If myPointGroup IsNot Nothing Then
                myPointGroup.QueryBuilder.IncludeNumbers = strNumbers
            End If
        End If
        ' Anything still here matched no target location; for example, shortening a line from 30
        ' to 25 with interval 10 leaves the point at 30, which is deleted here.
        For i As Integer = 0 To _CogoPoints.Count - 1
            Dim objPoint As AeccPoint = _CogoPoints.Item(i)
            With objPoint
                .Delete()
            End With
        Next
        _CogoPoints = NewListofPoints
        Comdoc = Nothing
        myPoint = Nothing
        ' Persists the new point set so the next load sees the same handles.
        SaveRelationship()
    End Sub

    ''' <summary>
    ''' Shared between SetupPointGroupsAndStyles, which loads them, and UpdateRelationship, which
    ''' extends and writes them back.
    ''' </summary>
    Dim strNumbers As String
    Dim myPointGroup As AeccPointGroup

    Private Sub SetupPointGroupsAndStyles()
        ' An empty group name falls back to "Civil Tools".
        If _CogoPointsGroup.Length = 0 Then _CogoPointsGroup = "Civil Tools"

        Dim aeccPointdocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim aeccLabelStyle As AeccLabelStyle = Nothing

        If _CogoPointsStyle.Length = 0 Then
            ' With no style name given, the first point label style in the document is used.
            aeccLabelStyle = aeccPointdocument.PointLabelStyles.Item(0)
        Else

            If _CogoPointsStyle = "PTNO" Or _CogoPointsStyle = "PTNOR" Then
                IsPointLabelStylePtNoExisted(_CogoPointsStyle)
            Else
                Try
                    ' An unknown style name makes the lookup throw, and the catch then creates a
                    ' style with that name and reports it on the command line.
                    aeccLabelStyle = aeccPointdocument.PointLabelStyles.Item(_CogoPointsStyle)
                Catch ex As Exception
                    aeccLabelStyle = aeccPointdocument.PointLabelStyles.Add(_CogoPointsStyle)
                    Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", _CogoPointsStyle))
                End Try
            End If
        End If

        'Set the Point Group
        If Not _CogoPointsGroup.ToUpper = "_ALL POINTS" Then

            Dim aeccPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups = aeccPointdocument.PointGroups
            myPointGroup = IsExisted(_CogoPointsGroup)
            If myPointGroup Is Nothing And Not _CogoPointsGroup = "" Then
                Try
                    ' A failure to create the group is swallowed, leaving myPointGroup as Nothing
                    ' so no number list is written back later.
                    myPointGroup = aeccPointGroups.Add(_CogoPointsGroup)
                Catch ex As Exception

                End Try
            End If
            If Not myPointGroup Is Nothing Then
                strNumbers = myPointGroup.QueryBuilder.IncludeNumbers
            End If
            ' Keeps strNumbers non-null so the length check in UpdateRelationship cannot fail.
            If strNumbers Is Nothing Then strNumbers = ""
            aeccPointGroups = Nothing
        End If

    End Sub
End Class
