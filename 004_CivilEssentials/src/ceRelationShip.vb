' Wraps one stored relationship between drawing objects and hands its operations to one of five
' specialised relationship objects, chosen by a method string such as SLOPEANDDELTA or SLOPELABEL.
' An instance is either loaded by key from the ceRelationship dictionary, whose first stored value
' is an XML document with a METHOD node, or built from live Civil and AutoCAD objects through one
' of the typed constructors. The method string and a broken flag are the shared state. Every
' dispatching member branches on the string, and most of them skip their work or return Nothing
' once the flag is set. Option Compare Text makes all of those string tests case-insensitive, and
' the handle matches as well.
Option Compare Text
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Land
Imports Civil = Autodesk.Civil
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class ceRelationShip
    ''' <summary>
    ''' Only the field that matches _ceRelationship_Method is assigned by a constructor and read by
    ''' the dispatchers, so setting a different field without changing the method string sends calls
    ''' to an unset object.
    ''' </summary>
    Dim MyCeRelationshipElev As ceRelationshipElev
    Dim MyceRelationshipSTATIONOFFSETSLOPEDELTA As ceRelationshipStationOffsetSlopeDelta
    Dim MyceRelationshipSurfaceElevation As ceRelationshipSurfaceElevation
    Dim MyCeRelationshipSlopeLabel As ceRelationshipSlopeLabel
    Dim MyCeRelationshipFeatureLineLabel As ceRelationshipFeatureLineLabel
    ''' <summary>
    ''' Set from the stored METHOD node or by a typed constructor. It stays Nothing when the keyed
    ''' lookup finds no record, and because Nothing compares equal to an empty string, no dispatch
    ''' branch matches in that case.
    ''' </summary>
    Private _ceRelationship_Method As String
    ''' <summary>
    ''' Sticky broken flag. It is set when loading fails, when FindExistingSlopeLableRelationship
    ''' loads a broken label, or lazily by IsBroken, and only RecreateDeletedEntities clears it
    ''' again.
    ''' </summary>
    Private _Is_Relationship_Broken As Boolean
    Private _Is_Relationship_Broken_Reason As String
    ''' <summary>
    ''' Exposes the method string that drives dispatch; it is Nothing for a relationship whose key
    ''' had no stored record.
    ''' </summary>
    Public ReadOnly Property RelationshipType As String
        Get
            Return (_ceRelationship_Method)
        End Get
    End Property

    Sub New(ByVal RelationshipKey As String)
        Dim MyDictionaryInfo As ResultBuffer
        ' The code treats a Nothing result as meaning there is no stored record for this key.
        MyDictionaryInfo = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)
        ' With no record the object stays broken with no method. As a result UpdateTarget,
        ' WriteRelationship and Delete do nothing, and the item properties and Key return Nothing.
        If MyDictionaryInfo = Nothing Then
            Me._Is_Relationship_Broken = True
            Me._Is_Relationship_Broken_Reason = "Could not find any information in the relationship database for relationship : " & RelationshipKey
            Exit Sub
        End If
        ' Only the first value of the record is parsed. LoadXml sits outside the Try below, so a
        ' malformed string raises its XML exception straight to the caller.
        Dim StringToLoad As String = MyDictionaryInfo.AsArray(0).Value
        Dim MyXMLDocument As New XmlDocument
        MyXMLDocument.LoadXml(StringToLoad)
        ' METHOD must be a direct child of the document's first node. Its text chooses which typed
        ' relationship parses the same document.
        Dim MyNode As XmlNode = MyXMLDocument.FirstChild.SelectSingleNode("METHOD")
        _ceRelationship_Method = MyNode.InnerText
        Try
            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                MyCeRelationshipElev = New ceRelationshipElev(MyXMLDocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(MyXMLDocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(MyXMLDocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(MyXMLDocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                ' The feature-line label kind is given the raw dictionary buffer rather than the
                ' parsed XML document.
                MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(MyDictionaryInfo, RelationshipKey)
            Else
                ' An unrecognised method creates no typed object, so only the broken notice and
                ' reason are available afterwards.
                Me._Is_Relationship_Broken = True
                Me._Is_Relationship_Broken_Reason = "Relationship Method is unknown :" & _ceRelationship_Method
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions from the typed loaders are caught. After logging and
            ' setting the flags, an ArgumentException is thrown, so the caller receives no
            ' instance and has to handle that exception.
            ddebug(1, "relationship_new string", ex)
            Me._Is_Relationship_Broken = True
            Me._Is_Relationship_Broken_Reason = "Relationship Method Not Found in the Relationship Data"
            Throw New ArgumentException("Invalid XML Definition")
        End Try
    End Sub


    ''' <summary>
    ''' Each typed constructor builds one relationship object from live drawing objects and records
    ''' the matching method. The seven SLOPEANDDELTA overloads differ only in whether each end is a
    ''' profile station, a feature-line station, a point, or a block attribute.
    ''' </summary>
    Sub New(ByVal ReferenceAlignment As AeccProfile, ByVal ReferenceStation As Double, ByVal UpdateAlignment As AeccProfile, ByVal UpdateStation As Double, ByVal Slope As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceAlignment, ReferenceStation, UpdateAlignment, UpdateStation, Slope, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub
    Sub New(ByVal ReferenceFeatureLine As AeccLandFeatureLine, ByVal ReferenceStation As Double, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceFeatureLine, ReferenceStation, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub
    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdateFeatureLine As AeccLandFeatureLine, ByVal UpdateStation As Double, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateFeatureLine, UpdateStation, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    Sub New(ByVal ReferenceBlock As AcadBlockReference, ByVal ReferenceAttributeName As String, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub


    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdateBlock As AcadBlockReference, ByVal UpdateAttributeName As String, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub
    Sub New(ByVal ReferenceBlock As AcadBlockReference, ByVal ReferenceAttributeName As String, ByVal UpdateBlock As AcadBlockReference, ByVal UpdateAttributeName As String, ByVal Grade As Double, ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub


    ''' <summary>
    ''' Station-offset kind: only the reference profile or feature line and the point to update are
    ''' given, together with grade and delta.
    ''' </summary>
    Sub New(ByVal ProfileForReference As AeccProfile, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(ProfileForReference, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub

    Sub New(ByVal FeatureLineForReference As AeccLandFeatureLine, ByVal UpdatePoint As AeccPoint, ByVal Grade As Double, ByVal Delta As Double)
        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(FeatureLineForReference, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub
    ''' <summary>
    ''' Surface-elevation kind in two forms: a point attribute driven by the surface here, and a
    ''' feature-line station in the next overload.
    ''' </summary>
    Sub New(ByVal SurfaceForReference As AeccSurface, ByVal UpdatePoint As AeccPoint, ByVal PointAttribute As String)
        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdatePoint, PointAttribute)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub
    Sub New(ByVal SurfaceForReference As AeccSurface, ByVal UpdateFeatureline As AeccLandFeatureLine, ByVal Station As Double)
        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdateFeatureline, Station)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub
    ''' <summary>
    ''' Feature-line labelling takes the point group, style, description, placement method and
    ''' interval, and hands them unchanged to the label object.
    ''' </summary>
    Sub New(ByVal FeatureLine As AeccLandFeatureLine, ByVal PointGroup As String, ByVal PointStyle As String, ByVal PointDescription As String, ByVal PlaceMethod As String, ByVal Interval As Double)
        MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(FeatureLine, PointGroup, PointStyle, PointDescription, PlaceMethod, Interval)
        _ceRelationship_Method = "FEATURELINE_LABELING"
    End Sub


    ''' <summary>
    ''' If the drawing already holds a slope-label relationship between these same two points, that
    ''' one is reused and its options are replaced. Calling this twice for one pair therefore edits
    ''' a single label object instead of creating a second.
    ''' </summary>
    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint, ByVal OptDistance As Boolean, ByVal OptPercent As Boolean, ByVal OptAtSymbol As Boolean, ByVal OptArrow As Boolean, ByVal OptSlope As Boolean, ByVal OptDelta As Boolean, ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double, ByVal ReferenceLine As AcadEntity)
        Dim MyAcadReference1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(ReferencePoint, AcadEntity)
        Dim MyAcadTarget1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(UpdatePoint, AcadEntity)
        ' This call must come before the method string is set at the end. It overwrites
        ' _ceRelationship_Method with each stored method it inspects, and on a match it loads
        ' MyCeRelationshipSlopeLabel, which the Else branch then edits.
        Dim ExistingSlopeLabel As String = FindExistingSlopeLableRelationship(MyAcadReference1, MyAcadTarget1)
        UpdatePoint = DirectCast(MyAcadTarget1, AeccPoint)
        ReferencePoint = DirectCast(MyAcadReference1, AeccPoint)
        If ExistingSlopeLabel = "" Then
            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, UpdatePoint, OptDistance, OptPercent, OptAtSymbol, OptArrow, OptSlope, OptDelta, LeaderLength, LeaderArrowSize, TextSize, ReferenceLine)
        Else
            ' A match was found, so the loaded label keeps its own key and referenced items; only
            ' the display options, sizes and reference line change here.
            MyCeRelationshipSlopeLabel.OptionDistance = OptDistance
            MyCeRelationshipSlopeLabel.OptionPercent = OptPercent
            MyCeRelationshipSlopeLabel.OptionAtSymbol = OptAtSymbol
            MyCeRelationshipSlopeLabel.OptionArrow = OptArrow
            MyCeRelationshipSlopeLabel.OptionSlope = OptSlope
            MyCeRelationshipSlopeLabel.OptionDelta = OptDelta
            MyCeRelationshipSlopeLabel.LeaderLength = LeaderLength
            MyCeRelationshipSlopeLabel.LeaderArrowSize = LeaderArrowSize
            MyCeRelationshipSlopeLabel.TextSize = TextSize
            MyCeRelationshipSlopeLabel.SetPline(ReferenceLine)
        End If
        ' Assigned last so that it overrides whatever method the search left in the field.
        _ceRelationship_Method = "SLOPELABEL"
    End Sub
    ''' <summary>
    ''' Same reuse logic as the point overload, but each end is a block reference whose named
    ''' attribute holds the value.
    ''' </summary>
    Sub New(ByVal ReferencePoint As AcadBlockReference, ByVal ReferenceAttribute As String, ByVal UpdatePoint As AcadBlockReference, ByVal UpdateAttribute As String, ByVal OptDistance As Boolean, ByVal OptPercent As Boolean, ByVal OptAtSymbol As Boolean, ByVal OptArrow As Boolean, ByVal OptSlope As Boolean, ByVal OptDelta As Boolean, ByVal LeaderLength As Double, ByVal LeaderArrowSize As Double, ByVal TextSize As Double, ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        Dim MyAcadReference1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(ReferencePoint, AcadEntity)
        Dim MyAcadTarget1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(UpdatePoint, AcadEntity)
        Dim ExistingSlopeLabel As String = FindExistingSlopeLableRelationship(MyAcadReference1, MyAcadTarget1)
        UpdatePoint = DirectCast(MyAcadTarget1, AcadBlockReference)
        ReferencePoint = DirectCast(MyAcadReference1, AcadBlockReference)

        If ExistingSlopeLabel = "" Then
            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, ReferenceAttribute, UpdatePoint, UpdateAttribute, OptDistance, OptPercent, OptAtSymbol, OptArrow, OptSlope, OptDelta, LeaderLength, LeaderArrowSize, TextSize, ReferenceLine)
        Else
            MyCeRelationshipSlopeLabel.OptionDistance = OptDistance
            MyCeRelationshipSlopeLabel.OptionPercent = OptPercent
            MyCeRelationshipSlopeLabel.OptionAtSymbol = OptAtSymbol
            MyCeRelationshipSlopeLabel.OptionArrow = OptArrow
            MyCeRelationshipSlopeLabel.OptionSlope = OptSlope
            MyCeRelationshipSlopeLabel.OptionDelta = OptDelta
            MyCeRelationshipSlopeLabel.LeaderLength = LeaderLength
            MyCeRelationshipSlopeLabel.LeaderArrowSize = LeaderArrowSize
            MyCeRelationshipSlopeLabel.TextSize = TextSize
            MyCeRelationshipSlopeLabel.SetPline(ReferenceLine)
        End If

        _ceRelationship_Method = "SLOPELABEL"
    End Sub


    ''' <summary>
    ''' Shorter option set with no arrow or leader parameters. When an existing label is reused,
    ''' arrow and text display are forced off and block and slope display are forced on.
    ''' </summary>
    Sub New(ByVal ReferencePoint As AeccPoint, ByVal UpdatePoint As AeccPoint, ByVal OptDistance As Boolean, ByVal OptPercent As Boolean, ByVal OptAtSymbol As Boolean, ByVal OptDelta As Boolean, ByVal TextSize As Double, ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        Dim MyAcadReference1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(ReferencePoint, AcadEntity)
        Dim MyAcadTarget1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(UpdatePoint, AcadEntity)
        Dim ExistingSlopeLabel As String = FindExistingSlopeLableRelationship(MyAcadReference1, MyAcadTarget1)
        UpdatePoint = DirectCast(MyAcadTarget1, AeccPoint)
        ReferencePoint = DirectCast(MyAcadReference1, AeccPoint)

        If ExistingSlopeLabel = "" Then
            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, UpdatePoint, OptDistance, OptPercent, OptAtSymbol, OptDelta, TextSize, ReferenceLine)
        Else
            MyCeRelationshipSlopeLabel.OptionDistance = OptDistance
            MyCeRelationshipSlopeLabel.OptionPercent = OptPercent
            MyCeRelationshipSlopeLabel.OptionAtSymbol = OptAtSymbol
            MyCeRelationshipSlopeLabel.OptionArrow = False
            MyCeRelationshipSlopeLabel.OptionText = False
            MyCeRelationshipSlopeLabel.OptionBlock = True
            MyCeRelationshipSlopeLabel.OptionSlope = True
            MyCeRelationshipSlopeLabel.OptionDelta = OptDelta
            MyCeRelationshipSlopeLabel.TextSize = TextSize
            MyCeRelationshipSlopeLabel.SetPline(ReferenceLine)

        End If
        _ceRelationship_Method = "SLOPELABEL"
    End Sub


    ''' <summary>
    ''' Block-attribute form of the shorter option set, with the same forced options on reuse.
    ''' </summary>
    Sub New(ByVal ReferencePoint As AcadBlockReference, ByVal ReferenceAttribute As String, ByVal UpdatePoint As AcadBlockReference, ByVal UpdateAttribute As String, ByVal OptDistance As Boolean, ByVal OptPercent As Boolean, ByVal OptAtSymbol As Boolean, ByVal OptDelta As Boolean, ByVal TextSize As Double, ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        Dim MyAcadReference1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(ReferencePoint, AcadEntity)
        Dim MyAcadTarget1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = DirectCast(UpdatePoint, AcadEntity)
        Dim ExistingSlopeLabel As String = FindExistingSlopeLableRelationship(MyAcadReference1, MyAcadTarget1)
        UpdatePoint = DirectCast(MyAcadTarget1, AcadBlockReference)
        ReferencePoint = DirectCast(MyAcadReference1, AcadBlockReference)


        If ExistingSlopeLabel = "" Then
            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, ReferenceAttribute, UpdatePoint, UpdateAttribute, OptDistance, OptPercent, OptAtSymbol, OptDelta, TextSize, ReferenceLine)
        Else
            MyCeRelationshipSlopeLabel.OptionDistance = OptDistance
            MyCeRelationshipSlopeLabel.OptionPercent = OptPercent
            MyCeRelationshipSlopeLabel.OptionAtSymbol = OptAtSymbol
            MyCeRelationshipSlopeLabel.OptionArrow = False
            MyCeRelationshipSlopeLabel.OptionText = False
            MyCeRelationshipSlopeLabel.OptionBlock = True
            MyCeRelationshipSlopeLabel.OptionSlope = True
            MyCeRelationshipSlopeLabel.OptionDelta = OptDelta
            MyCeRelationshipSlopeLabel.TextSize = TextSize
            MyCeRelationshipSlopeLabel.SetPline(ReferenceLine)

        End If
        _ceRelationship_Method = "SLOPELABEL"
    End Sub


    ''' <summary>
    ''' Looks through the relationships recorded against the first entity for a slope label that
    ''' joins the same two entities in either order, and returns its key, or an empty string when
    ''' none matches. On a match it also loads MyCeRelationshipSlopeLabel from that record and
    ''' copies any broken state and reason into this object.
    ''' </summary>
    Private Function FindExistingSlopeLableRelationship(ByRef MyAcadObj1 As Autodesk.AutoCAD.Interop.Common.AcadEntity, ByRef MyAcadObj2 As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String
        ' ceReference is keyed by entity handle, and each value in the buffer is the key of a
        ' relationship that involves that entity.
        Dim MyReferenceBuffer As ResultBuffer = Util.Read_From_Dictionary("ceReference", MyAcadObj1.Handle)

        'check if Relationship already existing
        If Not MyReferenceBuffer Is Nothing Then
            For i = 0 To MyReferenceBuffer.AsArray.GetUpperBound(0)
                Dim MyRelationshipKey As String = MyReferenceBuffer.AsArray(i).Value
                Dim MyDictionaryInfo As ResultBuffer = Util.Read_From_Dictionary("ceRelationship", MyRelationshipKey)
                ' A key with no stored data is skipped, so keys after it in the list are still
                ' examined.
                If MyDictionaryInfo = Nothing Then
                    ' this relationship no longer holds information
                    Continue For
                End If


                ' LoadXml is outside the Try, so a malformed stored record raises an XML exception
                ' that ends the whole search.
                Dim StringToLoad As String = MyDictionaryInfo.AsArray(0).Value
                Dim MyXMLDocument As New XmlDocument
                MyXMLDocument.LoadXml(StringToLoad)
                Dim MyRootNode As XmlNode = MyXMLDocument.FirstChild
                Dim MyNode As XmlNode
                Dim FirstNode As String = ""
                Dim SecondNode As String = ""
                Try
                    MyNode = MyRootNode.SelectSingleNode("METHOD")
                    ' Overwrites the shared method field; the calling constructors reset it once
                    ' the search returns.
                    _ceRelationship_Method = MyNode.InnerText
                    ' Records of any other kind are passed over without further parsing.
                    If _ceRelationship_Method = "SLOPELABEL" Then
                        MyNode = MyRootNode.SelectSingleNode("REFERENCE_ITEM1")
                        If MyNode IsNot Nothing Then
                            ' Each item node is parsed only to obtain the entity handle stored in
                            ' it.
                            Dim MyAcadObj As New Reference_ItemXYZ(MyNode)
                            FirstNode = MyAcadObj.ItemHandle
                        End If
                        MyNode = MyRootNode.SelectSingleNode("REFERENCE_ITEM2")
                        If MyNode IsNot Nothing Then
                            Dim MyAcadObj As New Reference_ItemXYZ(MyNode)
                            SecondNode = MyAcadObj.ItemHandle
                        End If

                        ' Direction does not matter. For example, if the stored ITEM1 is handle 2A
                        ' and ITEM2 is 3F, a call with 3F and 2A fails the first pair but passes
                        ' the second. Option Compare Text also makes 2a equal 2A.
                        If (FirstNode = MyAcadObj1.Handle And SecondNode = MyAcadObj2.Handle) Or (SecondNode = MyAcadObj1.Handle And FirstNode = MyAcadObj2.Handle) Then
                            Me.MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(MyXMLDocument, MyRelationshipKey)
                            ' A stored label whose items no longer resolve is still returned. Its
                            ' broken state carries over so that callers see it through IsBroken.
                            If Me.MyCeRelationshipSlopeLabel._isRelationshipBroken Then
                                _Is_Relationship_Broken = True
                                _Is_Relationship_Broken_Reason = MyCeRelationshipSlopeLabel._isRelationshipBrokenReason
                            End If
                            ' The first matching key wins, and later keys in the list are not
                            ' examined.
                            Return MyRelationshipKey

                        End If
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime errors are logged here; the loop then continues with
                    ' the next key.
                    ddebug(1, "findExisstingSopeLabelRelationship", ex)
                End Try
            Next
        End If
        ' No stored slope label joins this pair, so the caller builds a new one.
        Return ""

    End Function

    ''' <summary>
    ''' Reads IsBroken first, so a relationship whose items no longer resolve is not updated.
    ''' </summary>
    Sub UpdateTarget()
        If IsBroken = True Then Exit Sub
        ' The three elevation kinds are driven through UpdateTarget, and the two label kinds
        ' through UpdateRelationship.
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            MyCeRelationshipElev.UpdateTarget()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            MyceRelationshipSurfaceElevation.UpdateTarget()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            MyceRelationshipSTATIONOFFSETSLOPEDELTA.UpdateTarget()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            MyCeRelationshipSlopeLabel.UpdateRelationship()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            MyCeRelationshipFeatureLineLabel.UpdateRelationship()
        End If
    End Sub
    Sub RecreateDeletedEntities()
        ' Only broken slope labels are repaired. This reads the field rather than IsBroken, so
        ' breakage that no IsBroken read has detected yet is not acted on.
        If _Is_Relationship_Broken = True And _ceRelationship_Method = "SLOPELABEL" Then
            MyCeRelationshipSlopeLabel.TryToRecreateSlopeLabel()
            ' The flag is cleared only if the label reports itself whole after the attempt; the
            ' earlier reason text is left in place.
            If MyCeRelationshipSlopeLabel._isRelationshipBroken = False Then
                Me._Is_Relationship_Broken = False
            End If
        End If
    End Sub

    ReadOnly Property ReferenceItems As String()
        Get
            ' Reads the stored flag rather than IsBroken, so an inner relationship that has broken
            ' but has not been checked still returns its items. An unmatched method falls off the
            ' end, which also yields Nothing.
            If _Is_Relationship_Broken = True Then Return Nothing
            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                Return MyCeRelationshipElev.ReferenceItems
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                Return MyceRelationshipSurfaceElevation.ReferenceItems
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                Return MyceRelationshipSTATIONOFFSETSLOPEDELTA.ReferenceItems
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                Return MyCeRelationshipSlopeLabel.ReferenceItems
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                Return MyCeRelationshipFeatureLineLabel.ReferenceItems
            End If
        End Get
    End Property
    ReadOnly Property UpdateItems As String()
        Get
            ' Same rules as ReferenceItems: Nothing while the stored flag is set or when no method
            ' matches.
            If _Is_Relationship_Broken = True Then Return Nothing

            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                Return MyCeRelationshipElev.UpdateItems
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                Return MyceRelationshipSurfaceElevation.UpdateItems
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                Return MyceRelationshipSTATIONOFFSETSLOPEDELTA.UpdateItems
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                Return MyCeRelationshipSlopeLabel.UpdateItems
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                Return MyCeRelationshipFeatureLineLabel.UpdateItems
            End If
        End Get
    End Property

    Function Key() As String
        ' A broken relationship reports no key here, even though the inner object may still hold
        ' one.
        If _Is_Relationship_Broken = True Then Return Nothing
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Return MyCeRelationshipElev.Key
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Return MyceRelationshipSurfaceElevation.Key
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Return MyceRelationshipSTATIONOFFSETSLOPEDELTA.Key
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Return MyCeRelationshipSlopeLabel.Key()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            Return MyCeRelationshipFeatureLineLabel.Key()
        End If
    End Function

    ''' <summary>
    ''' Lazily pulls the inner object's broken state into this object's flag and reason. Once the
    ''' flag is true it stays true and the inner object is no longer asked. For
    ''' STATIONOFFSETSLOPEDELTA and FEATURELINE_LABELING only the stored flag is reported. Because
    ''' reading this property can set the flag, later calls to ReferenceItems, Key or
    ''' WriteRelationship can start returning Nothing or doing nothing.
    ''' </summary>
    ReadOnly Property IsBroken As Boolean
        Get
            If Me._Is_Relationship_Broken = False Then
                If _ceRelationship_Method = "SLOPEANDDELTA" Then
                    If MyCeRelationshipElev.IsBroken = True Then
                        _Is_Relationship_Broken = True
                        _Is_Relationship_Broken_Reason = "Slope/Delata Specific Relationship is broken"
                    End If
                ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                    If MyceRelationshipSurfaceElevation.IsBroken = True Then
                        _Is_Relationship_Broken = True
                        _Is_Relationship_Broken_Reason = "Surface Elevation Specific Relationship is broken"

                    End If
                ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                Else
                    If _ceRelationship_Method = "SLOPELABEL" Then
                        If Me.MyCeRelationshipSlopeLabel.IsBroken = True Then
                            _Is_Relationship_Broken = True
                            _Is_Relationship_Broken_Reason = "Slope Label Specific Relationship is broken"

                        End If
                    ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                    End If

                End If
            End If
            Return Me._Is_Relationship_Broken
        End Get
    End Property


    Function ToDescription() As String
        Dim TempString As String
        TempString = ""
        ' Reading IsBroken here may be what fills in the reason printed next.
        If IsBroken = True Then
            TempString = "Relationship is Broken / Doesn't Exist " & vbNewLine
            TempString = TempString & "Reason" & _Is_Relationship_Broken_Reason
        End If
        ' The type-specific description is appended even after a broken notice when a typed object
        ' exists. A relationship loaded with no record yields only the notice.
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            TempString = TempString & "RelationshipInfo (Elevation Relationship)" & vbNewLine
            TempString = TempString & MyCeRelationshipElev.ToDescription(4)
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            TempString = TempString & "RelationshipInfo (Surface Elevation Relationship)" & vbNewLine
            TempString = TempString & MyceRelationshipSurfaceElevation.ToDescription(4)
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            TempString = TempString & "RelationshipInfo (Station Offset Relationship)" & vbNewLine
            TempString = TempString & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToDescription(4)
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            TempString = TempString & "RelationshipInfo (Slope Label)" & vbNewLine
            TempString = TempString & MyCeRelationshipSlopeLabel.ToDescription(4)
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            TempString = TempString & "RelationshipInfo (FeatureLine Label)" & vbNewLine
            TempString = TempString & MyCeRelationshipFeatureLineLabel.ToString
        End If
        Return TempString
    End Function

    ''' <summary>
    ''' Broken relationships get a leading asterisk. For example, a broken slope label prints as *
    ''' followed by the label's own text.
    ''' </summary>
    Overrides Function ToString() As String
        Dim TempString As String
        If IsBroken = True Then
            TempString = "*"
        Else
            TempString = ""
        End If
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            TempString = TempString & MyCeRelationshipElev.ToString
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            TempString = TempString & MyceRelationshipSurfaceElevation.ToString
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            TempString = TempString & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToString
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            TempString = TempString & MyCeRelationshipSlopeLabel.ToString
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            TempString = TempString & MyCeRelationshipFeatureLineLabel.ToString
        End If
        Return TempString
    End Function
    ''' <summary>
    ''' The list starts with an optional broken-notice entry, followed by the typed object's own
    ''' list nested under a caption by ceResultBuffer. Feature-line labels contribute only a fixed
    ''' placeholder string.
    ''' </summary>
    Function ToList() As ResultBuffer
        Dim TempList As New ResultBuffer
        If IsBroken = True Then
            TempList.Add(New TypedValue(5005, "Relationship is Broken / Doesn't Exist "))
        End If
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            ceResultBuffer.AddResultBufferToResult(TempList, "elevation relationship info", MyCeRelationshipElev.ToList)
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            ceResultBuffer.AddResultBufferToResult(TempList, "elevation relationship info", MyceRelationshipSurfaceElevation.ToList)
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            ceResultBuffer.AddResultBufferToResult(TempList, "elevation relationship info", MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToList)
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            ceResultBuffer.AddResultBufferToResult(TempList, "slope label info", MyCeRelationshipSlopeLabel.ToList)
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            ceResultBuffer.AddStringToResult(TempList, "featureLine Label info", "not available")
        End If
        Return TempList
    End Function
    ''' <summary>
    ''' There is no broken check, so deletion is attempted for any relationship whose method
    ''' matches. Feature-line labels, and records that loaded with no method, are left untouched.
    ''' </summary>
    Sub Delete()
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            MyCeRelationshipElev.Delete()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            MyceRelationshipSurfaceElevation.Delete()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            MyceRelationshipSTATIONOFFSETSLOPEDELTA.Delete()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            MyCeRelationshipSlopeLabel.Delete()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
        End If
    End Sub
    Sub WriteRelationship()
        ' Like the item properties, this reads the stored flag rather than IsBroken, so it
        ' persists anything not yet marked broken. The two label kinds save through
        ' SaveRelationship instead of WriteRelationShip.
        If _Is_Relationship_Broken = True Then Exit Sub
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            MyCeRelationshipElev.WriteRelationShip()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            MyceRelationshipSurfaceElevation.WriteRelationShip()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            MyceRelationshipSTATIONOFFSETSLOPEDELTA.WriteRelationShip()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            MyCeRelationshipSlopeLabel.SaveRelationship()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            MyCeRelationshipFeatureLineLabel.SaveRelationship()
        End If
    End Sub
End Class
