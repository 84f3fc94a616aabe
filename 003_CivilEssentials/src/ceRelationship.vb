' Wraps one of five kinds of stored relationship between drawing objects behind a single method
' string that decides which inner object is used. An instance is either loaded from a record in
' the "ceRelationship" dictionary, whose first value is XML with a METHOD element, or built from
' live Civil 3D and AutoCAD objects through one of the many constructors. Every later call checks
' that string and forwards to the matching inner object. A broken flag and its reason text are
' shared by all members; once set, UpdateTarget, WriteRelationship, Key and the item lists stop
' early, and only RecreateDeletedEntities can clear it.
Option Explicit On

Imports System.Xml
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports acadInterop = Autodesk.AutoCAD.Interop
Imports Aecc = Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop.Common
Imports CivilEssentials.DebugProc
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
''' Each successful construction assigns one of the five inner fields below, the one matching
''' _ceRelationship_Method, and leaves the others Nothing, so every dispatch must test the method
''' string before touching a field.
''' </summary>
Public Class ceRelationShip

    Private MyCeRelationshipElev As ceRelationshipElev
    Private MyceRelationshipSTATIONOFFSETSLOPEDELTA As ceRelationshipStationOffsetSlopeDelta
    Private MyceRelationshipSurfaceElevation As ceRelationshipSurfaceElevation
    Private MyCeRelationshipSlopeLabel As ceRelationshipSlopeLabel
    Private MyCeRelationshipFeatureLineLabel As ceRelationshipFeatureLineLabel

    ''' <summary>
    ''' Drives all dispatch: "SLOPEANDDELTA", "SURFACEELEVATION", "STATIONOFFSETSLOPEDELTA",
    ''' "SLOPELABEL" or "FEATURELINE_LABELING". It stays Nothing when the stored record could not be
    ''' read, and it may hold an unrecognised value from XML, in which case the object is also
    ''' marked broken and no dispatch branch matches.
    ''' </summary>
    Private _ceRelationship_Method As String
    ''' <summary>
    ''' Latched failure flag. It is set by the loading constructor, by a matched slope label search
    ''' that reports a break, or by IsBroken when the inner object reports one, and it is cleared
    ''' only by RecreateDeletedEntities.
    ''' </summary>
    Private _Is_Relationship_Broken As Boolean
    ''' <summary>
    ''' Cause text shown by ToDescription; nothing resets it when the flag is cleared.
    ''' </summary>
    Private _Is_Relationship_Broken_Reason As String
    ''' <summary>
    ''' Returns the method as loaded or as set by the constructor used, and Nothing when the
    ''' dictionary lookup found no record.
    ''' </summary>
    Public ReadOnly Property RelationshipType As String
        Get
            Return _ceRelationship_Method
        End Get
    End Property

#Region "Read Relationship Information from database"
    ''' <summary>
    ''' Rebuilds a relationship from its stored record. The key is looked up in the "ceRelationship"
    ''' dictionary, the first value of the returned buffer is parsed as XML, and the METHOD element
    ''' under the document's first child picks which inner type parses the rest.
    ''' </summary>
    Public Sub New(ByVal RelationshipKey As String)

        Dim MyResultsbuffer As ResultBuffer = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)
        ' A missing record does not raise an exception: the object is left marked broken, with the
        ' key in its reason, and neither the method nor an inner object is set.
        If MyResultsbuffer = Nothing Then
            _Is_Relationship_Broken = True
            _Is_Relationship_Broken_Reason = "Could not find any information in the relationship database for relationship : " & RelationshipKey
            Exit Sub
        End If
        ' Only the first value of the buffer is parsed here; the feature line labeling branch
        ' below is handed the whole buffer instead of the parsed document.
        Dim xmlstring As String = MyResultsbuffer.AsArray(0).Value

        Dim mydocument As New XmlDocument
        mydocument.LoadXml(xmlstring)

        ' FirstChild is taken as the root element, so the stored XML must begin with that element
        ' for METHOD to be found under it.
        Dim xmlnode As XmlNode = mydocument.FirstChild.SelectSingleNode("METHOD")
        _ceRelationship_Method = xmlnode.InnerText

        Try
            ' Method names are compared exactly; a name matching none of the five marks the
            ' relationship broken instead of throwing.
            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                'slope and delta relationship
                MyCeRelationshipElev = New ceRelationshipElev(mydocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(mydocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(mydocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(mydocument, RelationshipKey)
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                ' This type is built from the raw result buffer rather than the XmlDocument, so it
                ' does its own parsing.
                MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(MyResultsbuffer, RelationshipKey)

            Else
                _Is_Relationship_Broken = True
                _Is_Relationship_Broken_Reason = "Relationship Method is unknown :" & _ceRelationship_Method
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ddebug(1, "relationship_new string", ex)
            _Is_Relationship_Broken = True
            _Is_Relationship_Broken_Reason = "Relationship Method Not Found in the Relationship Data"
            Throw New ArgumentException("Invalid XML Definition")
        End Try

    End Sub

#End Region


#Region "Constructors (BuildReltionships with suitable parameters)"
    ''' <summary>
    ''' The SLOPEANDDELTA constructors each build one ceRelationshipElev from a different pairing of
    ''' reference and update objects, such as profiles or feature lines at stations, COGO points and
    ''' block attributes, together with a slope or grade and a delta. The method is assigned after
    ''' the inner object is built, so if that constructor throws, nothing is dispatched later.
    ''' </summary>
    Public Sub New(ByVal ReferenceAlignment As Aecc.AeccProfile, _
                   ByVal ReferenceStation As Double, _
                   ByVal UpdateAlignment As Aecc.AeccProfile, _
                   ByVal UpdateStation As Double, _
                   ByVal Slope As Double, ByVal Delta As Double)

        'consturctor for profile to profile relationship

        MyCeRelationshipElev = New ceRelationshipElev(ReferenceAlignment, ReferenceStation, UpdateAlignment, UpdateStation, Slope, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"

    End Sub

    Public Sub New(ByVal ReferenceFeatureLine As Aecc.AeccLandFeatureLine, _
                   ByVal ReferenceStation As Double, _
                   ByVal UpdatePoint As AeccPoint, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)

        'constructor for featureline to point relationship

        MyCeRelationshipElev = New ceRelationshipElev(ReferenceFeatureLine, ReferenceStation, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"

    End Sub

    Public Sub New(ByVal ReferencePoint As Aecc.AeccPoint, _
                   ByVal UpdateFeatureLine As Aecc.AeccLandFeatureLine, _
                   ByVal UpdateStation As Double, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)

        'constructor for  point to featureline relationship

        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateFeatureLine, UpdateStation, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    Public Sub New(ByVal ReferencePoint As AeccPoint, _
                   ByVal UpdatePoint As AeccPoint, _
                   ByVal Grade As Double, ByVal Delta As Double)
        ' constructor for profile to point relationship
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ''' <summary>
    ''' Block reference overloads name the attribute of the block that takes part, in place of a
    ''' point; the pairing is chosen purely by the parameter types.
    ''' </summary>
    Public Sub New(ByVal ReferenceBlock As acadInterop.Common.AcadBlockReference, _
                   ByVal ReferenceAttributeName As String, _
                   ByVal UpdatePoint As AeccPoint, _
                   ByVal Grade As Double, ByVal Delta As Double)
        ' constructor for profile to point relationship
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    Public Sub New(ByVal ReferencePoint As AeccPoint, _
                   ByVal UpdateBlock As acadInterop.Common.AcadBlockReference, _
                   ByVal UpdateAttributeName As String, _
                   ByVal Grade As Double, ByVal Delta As Double)
        ' constructor for profile to point relationship
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    Public Sub New(ByVal ReferenceBlock As acadInterop.Common.AcadBlockReference, _
              ByVal ReferenceAttributeName As String, _
              ByVal UpdateBlock As acadInterop.Common.AcadBlockReference, _
              ByVal UpdateAttributeName As String, _
              ByVal Grade As Double, ByVal Delta As Double)
        ' constructor for profile to point relationship
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ''' <summary>
    ''' A profile or feature line with a point but no station selects the station/offset type
    ''' instead of ceRelationshipElev. The missing station argument is what separates these
    ''' overloads from the SLOPEANDDELTA ones above.
    ''' </summary>
    Public Sub New(ByVal ProfileForReference As Aecc.AeccProfile, _
                  ByVal UpdatePoint As AeccPoint, _
                  ByVal Grade As Double, ByVal Delta As Double)
        ' constructor for profile to point relationship


        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(ProfileForReference, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub


    Public Sub New(ByVal FeatureLineForReference As Aecc.AeccLandFeatureLine, _
                   ByVal UpdatePoint As AeccPoint, _
                    ByVal Grade As Double, ByVal Delta As Double)


        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(FeatureLineForReference, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub

    ''' <summary>
    ''' The surface variants take either a point with the name of a point attribute, or a feature
    ''' line with a station; both dispatch to ceRelationshipSurfaceElevation.
    ''' </summary>
    Public Sub New(ByVal SurfaceForReference As Aecc.AeccSurface, _
                   ByVal UpdatePoint As AeccPoint, _
                   ByVal PointAttribute As String)

        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdatePoint, PointAttribute)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub
    Public Sub New(ByVal SurfaceForReference As Aecc.AeccSurface, _
                   ByVal UpdateFeatureline As Aecc.AeccLandFeatureLine, _
                   ByVal Station As Double)

        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdateFeatureline, Station)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub

    ''' <summary>
    ''' Feature line labeling is set up from point group, point style, description, placement method
    ''' and interval, and only its inner type receives these values.
    ''' </summary>
    Public Sub New(ByVal FeatureLine As AeccLandFeatureLine, _
     ByVal PointGroup As String, _
     ByVal PointStyle As String, _
     ByVal PointDescription As String, _
     ByVal PlaceMethod As String, _
     ByVal Interval As Double)

        MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(FeatureLine, PointGroup, PointStyle, PointDescription, PlaceMethod, Interval)
        _ceRelationship_Method = "FEATURELINE_LABELING"

    End Sub

    ''' <summary>
    ''' Before building a slope label, searches for a stored label that already joins the same two
    ''' entities. When one exists, the search has already loaded it into MyCeRelationshipSlopeLabel,
    ''' so only its display options and line are overwritten and its existing key is kept; otherwise
    ''' a new label relationship is made.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Aecc.AeccPoint, _
                  ByVal UpdatePoint As AeccPoint, _
                  ByVal OptDistance As Boolean, _
                  ByVal OptPercent As Boolean, _
                  ByVal OptAtSymbol As Boolean, _
                  ByVal OptArrow As Boolean, _
                  ByVal OptSlope As Boolean, _
                  ByVal OptDelta As Boolean, _
                  ByVal LeaderLength As Double, _
                  ByVal LeaderArrowSize As Double, _
                  ByVal TextSize As Double, _
                  ByVal ReferenceLine As AcadEntity)


        ' The points go through AcadEntity locals because the search takes its arguments ByRef as
        ' AcadEntity, and the locals are copied back afterwards.
        Dim ref_1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = ReferencePoint
        Dim ref_2 As Autodesk.AutoCAD.Interop.Common.AcadEntity = UpdatePoint
        Dim RelationshipKeyWord As String = FindExistingSlopeLableRelationship(ref_1, ref_2)
        UpdatePoint = ref_2
        ReferencePoint = ref_1

        ' An empty key covers several cases: no reference entry, no matching record, or every
        ' candidate record missing or failing with an exception that was passed to ddebug.
        If RelationshipKeyWord = "" Then
            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, UpdatePoint, OptDistance, OptPercent, OptAtSymbol, OptArrow, OptSlope, OptDelta, LeaderLength, LeaderArrowSize, TextSize, ReferenceLine)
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
            MyCeRelationshipSlopeLabel.setPline(ReferenceLine)
        End If


        ' This assignment must come after the search, because the search overwrites
        ' _ceRelationship_Method with the METHOD of every stored record it reads, which may be
        ' another kind.
        _ceRelationship_Method = "SLOPELABEL"
    End Sub


    ''' <summary>
    ''' Same flow with block references at both ends. The search compares block handles only, so the
    ''' attribute names of an existing label are not checked when it is reused.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As acadInterop.Common.AcadBlockReference, _
                           ByVal ReferenceAttribute As String, _
                           ByVal UpdatePoint As acadInterop.Common.AcadBlockReference, _
                           ByVal UpdateAttribute As String, _
                           ByVal OptDistance As Boolean, _
                           ByVal OptPercent As Boolean, _
                           ByVal OptAtSymbol As Boolean, _
                           ByVal OptArrow As Boolean, _
                           ByVal OptSlope As Boolean, _
                           ByVal OptDelta As Boolean, _
                           ByVal LeaderLength As Double, _
                           ByVal LeaderArrowSize As Double, _
                           ByVal TextSize As Double, _
                           ByVal ReferenceLine As AcadEntity)

        Dim ref_1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = ReferencePoint
        Dim ref_2 As Autodesk.AutoCAD.Interop.Common.AcadEntity = UpdatePoint
        Dim RelationshipKeyWord As String = FindExistingSlopeLableRelationship(ref_1, ref_2)
        UpdatePoint = ref_2
        ReferencePoint = ref_1

        If RelationshipKeyWord = "" Then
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
            MyCeRelationshipSlopeLabel.setPline(ReferenceLine)
        End If

        _ceRelationship_Method = "SLOPELABEL"
    End Sub

    ''' <summary>
    ''' Shorter overload with no arrow, slope or leader settings. When a stored label is reused,
    ''' arrow and text are forced off and block and slope forced on, whatever the stored label had;
    ''' a new label receives only the options passed here.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Aecc.AeccPoint, _
                  ByVal UpdatePoint As AeccPoint, _
                  ByVal OptDistance As Boolean, _
                  ByVal OptPercent As Boolean, _
                  ByVal OptAtSymbol As Boolean, _
                  ByVal OptDelta As Boolean, _
                  ByVal TextSize As Double, _
                  ByVal ReferenceLine As AcadEntity)


        Dim ref_1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = ReferencePoint
        Dim ref_2 As Autodesk.AutoCAD.Interop.Common.AcadEntity = UpdatePoint
        Dim RelationshipKeyWord As String = FindExistingSlopeLableRelationship(ref_1, ref_2)
        UpdatePoint = ref_2
        ReferencePoint = ref_1

        If RelationshipKeyWord = "" Then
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
            MyCeRelationshipSlopeLabel.setPline(ReferenceLine)
        End If

        _ceRelationship_Method = "SLOPELABEL"
    End Sub

    ''' <summary>
    ''' Block reference form of the shorter overload, with the same forced settings when an existing
    ''' label is reused.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As acadInterop.Common.AcadBlockReference, _
                           ByVal ReferenceAttribute As String, _
                           ByVal UpdatePoint As acadInterop.Common.AcadBlockReference, _
                           ByVal UpdateAttribute As String, _
                           ByVal OptDistance As Boolean, _
                           ByVal OptPercent As Boolean, _
                           ByVal OptAtSymbol As Boolean, _
                           ByVal OptDelta As Boolean, _
                           ByVal TextSize As Double, _
                           ByVal ReferenceLine As AcadEntity)

        Dim ref_1 As Autodesk.AutoCAD.Interop.Common.AcadEntity = ReferencePoint
        Dim ref_2 As Autodesk.AutoCAD.Interop.Common.AcadEntity = UpdatePoint
        Dim RelationshipKeyWord As String = FindExistingSlopeLableRelationship(ref_1, ref_2)
        UpdatePoint = ref_2
        ReferencePoint = ref_1

        If RelationshipKeyWord = "" Then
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
            MyCeRelationshipSlopeLabel.setPline(ReferenceLine)
        End If


        _ceRelationship_Method = "SLOPELABEL"
    End Sub

    ''' <summary>
    ''' Finds a stored slope label relationship joining two entities. The "ceReference" entry under
    ''' the first entity's handle lists relationship keys, and each key's "ceRelationship" record is
    ''' parsed. A record whose METHOD is SLOPELABEL and whose two item handles equal the two entity
    ''' handles, in either order, is loaded into MyCeRelationshipSlopeLabel and its key is returned;
    ''' otherwise the result is "".
    ''' </summary>
    Private Function FindExistingSlopeLableRelationship(ByRef MyAcadObj1 As Autodesk.AutoCAD.Interop.Common.AcadEntity, _
                                                        ByRef MyAcadObj2 As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String


        ' the relationships of the slope label are stored in the dictionary "ceReference"
        ' with the handle of the reference point as a key


        Dim MyResultsBufferWithone As ResultBuffer = Util.Read_From_Dictionary("ceReference", MyAcadObj1.Handle)
        Dim label_Relationship_Key As String
        Dim MyResultsBufferFromDictionary As ResultBuffer
        ' Without a reference entry for the first entity, no label joining the two can be found.
        If MyResultsBufferWithone Is Nothing Then Return ""

        ' Keys are taken in stored order and the first match wins, so a later duplicate for the
        ' same pair is never examined.
        For i As Integer = 0 To MyResultsBufferWithone.AsArray.GetUpperBound(0)
            label_Relationship_Key = MyResultsBufferWithone.AsArray(i).Value
            MyResultsBufferFromDictionary = Util.Read_From_Dictionary("ceRelationship", label_Relationship_Key)
            If MyResultsBufferFromDictionary = Nothing Then
                ' A key with no record in "ceRelationship" is skipped, and the keys after it are
                ' still checked.
                Continue For
            End If

            Dim xmlstring As String = MyResultsBufferFromDictionary.AsArray(0).Value
            Dim mydocument As New XmlDocument
            mydocument.LoadXml(xmlstring)
            Dim node As XmlNode = mydocument.FirstChild
            Dim MyXmlnode As XmlNode
            Dim Reference_Item As Reference_ItemXYZ
            ' Both handles are reset for each record, so a record lacking one of the items cannot
            ' pair with a value left over from the previous record.
            Dim handle_thisNode As String = ""
            Dim _Reference_Entity_ID As String = ""

            Try

                MyXmlnode = node.SelectSingleNode("METHOD")
                ' This writes the class-wide method field for every record read, which is why each
                ' calling constructor assigns the method again after the search.
                _ceRelationship_Method = MyXmlnode.InnerText
                If _ceRelationship_Method = "SLOPELABEL" Then

                    MyXmlnode = node.SelectSingleNode("REFERENCE_ITEM1")
                    If Not MyXmlnode Is Nothing Then
                        Reference_Item = New Reference_ItemXYZ(MyXmlnode)
                        handle_thisNode = Reference_Item.ItemHandle
                    End If

                    MyXmlnode = node.SelectSingleNode("REFERENCE_ITEM2")
                    If Not MyXmlnode Is Nothing Then
                        Reference_Item = New Reference_ItemXYZ(MyXmlnode)
                        _Reference_Entity_ID = Reference_Item.ItemHandle
                    End If

                    ' Example: entity 1 has handle "2A" and entity 2 has "3F". A record with item1
                    ' "2A" and item2 "3F" matches the first clause, and one with item1 "3F" and
                    ' item2 "2A" matches the second, so the direction in which the label was made
                    ' does not matter.
                    If (handle_thisNode = MyAcadObj1.Handle And _Reference_Entity_ID = MyAcadObj2.Handle) _
                    Or (_Reference_Entity_ID = MyAcadObj1.Handle And handle_thisNode = MyAcadObj2.Handle) Then
                        ' First part of if statement, check that 1->1 and 2->2
                        ' orther wise in case 1->2 and 2->1 is going to check for this also...
                        ' We found the relationship has to be return, so that the command modify label will work ...

                        MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(mydocument, label_Relationship_Key)
                        ' The match is returned even when the stored label reports itself broken;
                        ' the break and its reason are copied to this object so callers can see
                        ' them.
                        If MyCeRelationshipSlopeLabel._isRelationshipBroken Then
                            _Is_Relationship_Broken = True
                            _Is_Relationship_Broken_Reason = MyCeRelationshipSlopeLabel._isRelationshipBrokenReason
                        End If
                        Return label_Relationship_Key
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ddebug(1, "findExisstingSopeLabelRelationship", ex)
            End Try

        Next


        Return ""

    End Function

#End Region

    ' will update all the different items of the relationship (based on the Method through which it has been created)
    Public Sub UpdateTarget()

        ' IsBroken is a property call, not a plain flag read: it also asks the inner object and
        ' latches any break it reports, so a newly broken relationship is stopped here before its
        ' targets change.
        If IsBroken Then Exit Sub


        ' Slope labels and feature line labeling are refreshed through UpdateRelationship, the
        ' other three kinds through UpdateTarget; an unset or unknown method does nothing.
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

    ''' <summary>
    ''' Only broken slope labels can be repaired: the inner label tries to rebuild its deleted
    ''' entities, and if it then reports itself whole, the break is cleared. This reads the field
    ''' directly, so a break that the inner object reports but IsBroken has not yet latched is not
    ''' seen here.
    ''' </summary>
    Public Sub RecreateDeletedEntities()

        If _Is_Relationship_Broken And _ceRelationship_Method = "SLOPELABEL" Then

            MyCeRelationshipSlopeLabel.TryToRecreateSlopeLabel()

            If MyCeRelationshipSlopeLabel._isRelationshipBroken = False Then _Is_Relationship_Broken = False
        End If

    End Sub

    'Reference Items Property of Relationship
    Public ReadOnly Property ReferenceItems() As String()
        Get
            ' Reads the field rather than IsBroken, so an inner break not yet latched still
            ' returns the inner list. An unset or unknown method also yields Nothing.
            If _Is_Relationship_Broken Then
                Return Nothing

            Else
                Dim tmp_ReferenceString() As String = Nothing

                If _ceRelationship_Method = "SLOPEANDDELTA" Then
                    tmp_ReferenceString = MyCeRelationshipElev.ReferenceItems
                ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                    tmp_ReferenceString = MyceRelationshipSurfaceElevation.ReferenceItems
                ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                    tmp_ReferenceString = MyceRelationshipSTATIONOFFSETSLOPEDELTA.ReferenceItems
                ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                    tmp_ReferenceString = MyCeRelationshipSlopeLabel.ReferenceItems
                ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                    tmp_ReferenceString = MyCeRelationshipFeatureLineLabel.ReferenceItems
                End If

                Return tmp_ReferenceString

            End If
        End Get
    End Property
    'Update Items Property of Relationship
    Public ReadOnly Property UpdateItems() As String()
        Get
            ' Follows the same rules as ReferenceItems: Nothing when the latched flag is set or
            ' when the method matches no branch.
            If _Is_Relationship_Broken Then
                Return Nothing
            Else
                Dim tmp_UpdateString() As String = Nothing

                If _ceRelationship_Method = "SLOPEANDDELTA" Then
                    tmp_UpdateString = MyCeRelationshipElev.UpdateItems
                ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                    tmp_UpdateString = MyceRelationshipSurfaceElevation.UpdateItems
                ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                    tmp_UpdateString = MyceRelationshipSTATIONOFFSETSLOPEDELTA.UpdateItems
                ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                    tmp_UpdateString = MyCeRelationshipSlopeLabel.UpdateItems
                ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                    tmp_UpdateString = MyCeRelationshipFeatureLineLabel.UpdateItems
                End If

                Return tmp_UpdateString
            End If
        End Get
    End Property
    'The Key of the Relationship
    Public Function Key() As String
        ' The result is assigned through the function name, so when no branch matches the function
        ' returns Nothing, as it does for a broken relationship.
        If _Is_Relationship_Broken Then
            Return Nothing
        Else

            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                Key = MyCeRelationshipElev.Key
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                Key = MyceRelationshipSurfaceElevation.Key
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                Key = MyceRelationshipSTATIONOFFSETSLOPEDELTA.Key
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                Key = MyCeRelationshipSlopeLabel.Key
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                Key = MyCeRelationshipFeatureLineLabel.Key
            End If

        End If

    End Function
    'IsBroken Property of Relationship

    Public ReadOnly Property IsBroken() As Boolean
        Get
            ' Once the flag is true, the inner object is no longer consulted. The station/offset
            ' and feature line labeling branches ask nothing of their inner object, so for those
            ' two kinds this property just returns the stored flag.
            If Not _Is_Relationship_Broken Then

                If _ceRelationship_Method = "SLOPEANDDELTA" Then
                    If MyCeRelationshipElev.IsBroken Then
                        _Is_Relationship_Broken = True
                        _Is_Relationship_Broken_Reason = "Slope/Delata Specific Relationship is broken"
                    End If

                ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                    If MyceRelationshipSurfaceElevation.IsBroken Then
                        _Is_Relationship_Broken = True
                        _Is_Relationship_Broken_Reason = "Surface Elevation Specific Relationship is broken"
                    End If

                ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                    If MyCeRelationshipSlopeLabel.IsBroken Then
                        _Is_Relationship_Broken = True
                        _Is_Relationship_Broken_Reason = "Slope Label Specific Relationship is broken"
                    End If

                ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                End If
            End If
            Return _Is_Relationship_Broken
        End Get
    End Property

    ''' <summary>
    ''' Builds multi-line text: a broken header with the reason when IsBroken holds, then a title
    ''' line and the inner object's description called with 4. A record that was never found leaves
    ''' the method unset, so it describes only the break. The reason follows the word "Reason"
    ''' directly, and the title line continues on the same line.
    ''' </summary>
    Public Function ToDescription() As String

        Dim tmp_string As String = ""

        If IsBroken Then
            tmp_string = "Relationship is Broken / Doesn't Exist " & vbCrLf
            tmp_string = tmp_string & "Reason" & _Is_Relationship_Broken_Reason
        End If


        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            tmp_string = tmp_string & "RelationshipInfo (Elevation Relationship)" & vbCrLf
            tmp_string = tmp_string & MyCeRelationshipElev.ToDescription(4)
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            tmp_string = tmp_string & "RelationshipInfo (Surface Elevation Relationship)" & vbCrLf
            tmp_string = tmp_string & MyceRelationshipSurfaceElevation.ToDescription(4)
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            tmp_string = tmp_string & "RelationshipInfo (Station Offset Relationship)" & vbCrLf
            tmp_string = tmp_string & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToDescription(4)
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            tmp_string = tmp_string & "RelationshipInfo (Slope Label)" & vbCrLf
            tmp_string = tmp_string & MyCeRelationshipSlopeLabel.ToDescription(4)
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            tmp_string = tmp_string & "RelationshipInfo (FeatureLine Label)" & vbCrLf
            ' Feature line labels are described by their ToString rather than a ToDescription.
            tmp_string = tmp_string & DirectCast(MyCeRelationshipFeatureLineLabel, ceRelationshipFeatureLineLabel).ToString

        End If
        Return tmp_string

    End Function

    ''' <summary>
    ''' Short form, where a leading "*" marks a broken relationship; for example, a broken slope
    ''' label gives "*" followed by the label's own string. Calling IsBroken here can also latch a
    ''' new break.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim tmp_string As String

        If IsBroken Then
            tmp_string = "*"
        Else
            tmp_string = ""
        End If

        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            tmp_string = tmp_string & MyCeRelationshipElev.ToString()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            tmp_string = tmp_string & MyceRelationshipSurfaceElevation.ToString()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            tmp_string = tmp_string & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToString()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            tmp_string = tmp_string & MyCeRelationshipSlopeLabel.ToString()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            tmp_string = tmp_string & MyCeRelationshipFeatureLineLabel.tostring
        End If
        Return tmp_string

    End Function

    ''' <summary>
    ''' Builds a ResultBuffer: a broken notice first when IsBroken holds, then the inner object's
    ''' list added under a caption through ceResultBuffer. The three elevation kinds share one
    ''' caption, and feature line labeling adds only a "not available" text.
    ''' </summary>
    Public Function ToList() As ResultBuffer

        Dim mylist As New ResultBuffer
        If IsBroken Then
            mylist.Add(New TypedValue(5005, "Relationship is Broken / Doesn't Exist "))
        End If


        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Call ceResultBuffer.AddResultBufferToResult(mylist, "elevation relationship info", MyCeRelationshipElev.ToList())
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Call ceResultBuffer.AddResultBufferToResult(mylist, "elevation relationship info", MyceRelationshipSurfaceElevation.ToList())
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Call ceResultBuffer.AddResultBufferToResult(mylist, "elevation relationship info", MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToList())
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Call ceResultBuffer.AddResultBufferToResult(mylist, "slope label info", MyCeRelationshipSlopeLabel.tolist())
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            Call ceResultBuffer.AddStringToResult(mylist, "featureLine Label info", "not available")
        End If

        Return mylist

    End Function

    ''' <summary>
    ''' Dispatches without checking the broken flag. The feature line labeling branch has no call,
    ''' so nothing is deleted for that kind, and an unset method also does nothing.
    ''' </summary>
    Public Sub Delete()

        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Call MyCeRelationshipElev.Delete()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Call MyceRelationshipSurfaceElevation.Delete()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Call MyceRelationshipSTATIONOFFSETSLOPEDELTA.Delete()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Call MyCeRelationshipSlopeLabel.Delete()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then

        End If


    End Sub

    ''' <summary>
    ''' Saves only while the field reads whole; no inner check is made here, unlike IsBroken. Slope
    ''' labels and feature line labeling use their own save method names.
    ''' </summary>
    Public Sub WriteRelationship()
        If Not _Is_Relationship_Broken = True Then


            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                Call MyCeRelationshipElev.WriteRelationShip()
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                Call MyceRelationshipSurfaceElevation.WriteRelationShip()
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                Call MyceRelationshipSTATIONOFFSETSLOPEDELTA.WriteRelationShip()
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                Call MyCeRelationshipSlopeLabel.saveRelationship()
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                Call MyCeRelationshipFeatureLineLabel.SaveRelationship()
            End If

        End If
    End Sub
End Class
