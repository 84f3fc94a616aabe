' Wraps one stored link between drawing entities (an elevation, surface elevation, station/offset,
' slope label or feature-line labeling relationship) and forwards each operation to the specific
' object for that kind. The kind is a method string. It is read from the METHOD node of XML stored
' under the relationship key in the "ceRelationship" dictionary, or it is set by the constructor
' that builds a new link from entities. Members branch on that string, so it must match the names
' used here exactly. A broken flag and reason are kept alongside it: IsBroken folds the specific
' object's state into them, and UpdateTarget, WriteRelationship, Key and the item lists stop or
' return Nothing once the flag is set. Slope-label constructors first search the "ceReference"
' dictionary, so an existing label between the same two entities is reused rather than duplicated.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Imports System.Math
Imports System.Xml
''' <summary>
''' An instance is built either from a stored key, to act on an existing relationship, or from
''' drawing entities, to define a new one whose write or save method WriteRelationship later calls.
''' </summary>
Public Class ceRelationShip

    ''' <summary>
    ''' At most one of these five fields is filled: the one matching _ceRelationship_Method. The
    ''' others stay Nothing, which is why each member tests the method string before touching a
    ''' field.
    ''' </summary>
    Dim MyCeRelationshipElev As ceRelationshipElev
    Dim MyceRelationshipSTATIONOFFSETSLOPEDELTA As ceRelationshipStationOffsetSlopeDelta
    Dim MyceRelationshipSurfaceElevation As ceRelationshipSurfaceElevation
    Dim MyCeRelationshipSlopeLabel As ceRelationshipSlopeLabel
    Dim MyCeRelationshipFeatureLineLabel As ceRelationshipFeatureLineLabel
    ''' <summary>
    ''' Kind name that drives all dispatch: SLOPEANDDELTA, SURFACEELEVATION,
    ''' STATIONOFFSETSLOPEDELTA, SLOPELABEL or FEATURELINE_LABELING. It stays Nothing when the key
    ''' constructor finds no stored data, and then no branch anywhere matches.
    ''' </summary>
    Dim _ceRelationship_Method As String
    ''' <summary>
    ''' Set by the constructors, by the slope label search, or lazily by IsBroken. Once True it
    ''' stays True unless RecreateDeletedEntities succeeds for a slope label.
    ''' </summary>
    Dim _Is_Relationship_Broken As Boolean
    ''' <summary>
    ''' Text shown by ToDescription. It is not cleared when the flag is reset.
    ''' </summary>
    Dim _Is_Relationship_Broken_Reason As String
    ''' <summary>
    ''' Returns the kind name, or Nothing when the key constructor found no stored data.
    ''' </summary>
    ReadOnly Property RelationshipType As String
        Get
            Return _ceRelationship_Method
        End Get
    End Property

    ' this new (X.X.X) i creating the cerelationship from XML in the database
    Public Sub New(ByVal RelationshipKey As String)
        Dim ResultBufferMain As ResultBuffer
        Dim arrMain() As TypedValue
        ResultBufferMain = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)
        ' Missing data does not throw: the instance is returned marked broken, with the key in the
        ' reason and with no kind set.
        If ResultBufferMain Is Nothing Then
            _Is_Relationship_Broken = True
            _Is_Relationship_Broken_Reason = "Could not find any information in the relationship database for relationship : " & RelationshipKey
            Exit Sub
        End If

        arrMain = ResultBufferMain.AsArray

        ' Only element 0 is parsed here. The feature-line class is the one kind that receives the
        ' whole buffer.
        Dim MainDataString As String = arrMain(0).Value

        Dim XmlDoc As XmlDocument
        Dim XmlMainNode As XmlNode
        Dim XmlSearchNode As XmlNode

        XmlDoc = New XmlDocument
        XmlDoc.LoadXml(MainDataString)

        ' FirstChild is treated as the root element that carries METHOD and the kind-specific
        ' nodes.
        XmlMainNode = XmlDoc.FirstChild
        XmlSearchNode = XmlMainNode.SelectSingleNode("METHOD")
        _ceRelationship_Method = XmlSearchNode.InnerText

        ' Only AutoCAD runtime exceptions raised by the specific constructors are caught. The XML
        ' load and METHOD lookup above sit outside the Try, so their errors reach the caller
        ' unchanged.
        Try
            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                MyCeRelationshipElev = New ceRelationshipElev(XmlDoc, RelationshipKey)
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(XmlDoc, RelationshipKey)
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(XmlDoc, RelationshipKey)
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(XmlDoc, RelationshipKey)

            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                ' Feature-line labeling is the only kind built from the ResultBuffer rather than
                ' the parsed XmlDocument.
                MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(ResultBufferMain, RelationshipKey)
            Else
                ' An unknown kind leaves every specific field Nothing. The broken flag keeps
                ' UpdateTarget and WriteRelationship away from them, and the other members simply
                ' match no branch.
                _Is_Relationship_Broken = True
                _Is_Relationship_Broken_Reason = "Relationship Method is unknown :" & _ceRelationship_Method
                Exit Sub
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The flags are set before the ArgumentException is thrown, but because the
            ' constructor then throws, the caller never receives this instance. The original
            ' exception goes only to the debug log.
            DebugProc.ddebug(1, "relationship_new string", ex)
            _Is_Relationship_Broken = True
            _Is_Relationship_Broken_Reason = "Relationship Method Not Found in the Relationship Data"
            Throw New ArgumentException("Invalid XML Definition")
        End Try

    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 1st slope and delta - from profile to elevation
    Public Sub New(ByVal ReferenceAlignment As Autodesk.AECC.Interop.Land.AeccProfile, _
                  ByVal ReferenceStation As Double, _
                  ByVal UpdateAlignment As Autodesk.AECC.Interop.Land.AeccProfile, _
                  ByVal UpdateStation As Double, _
                  ByVal Slope As Double, _
                  ByVal Delta As Double)
        ' Each compatibility constructor below fills exactly one specific field and sets the
        ' matching kind name. The broken flag stays False, so IsBroken later asks the specific
        ' object.
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceAlignment, ReferenceStation, _
                                                      UpdateAlignment, UpdateStation, _
                                                      Slope, Delta)
        ' The kind string must be set here, because UpdateTarget, Key and every other member
        ' dispatch only on it.
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 2nd slope and delta -  from feature to elevation
    Public Sub New(ByVal ReferenceFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, _
                  ByVal ReferenceStation As Double, _
                  ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                  ByVal Grade As Double, _
                  ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceFeatureLine, ReferenceStation, _
                                                      UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 3 slope and delta - from elevation to feature
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                  ByVal UpdateFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, _
                  ByVal UpdateStation As Double, _
                  ByVal Grade As Double, _
                  ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateFeatureLine, UpdateStation, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 4 slope and delta - from elevation to elevation
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 5 slope and delta - from elevation to block
    Public Sub New(ByVal ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal ReferenceAttributeName As String, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 6 slope and delta - from block to elevation
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal UpdateBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal UpdateAttributeName As String, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        MyCeRelationshipElev = New ceRelationshipElev(ReferencePoint, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 7 slope and delta - from block to block
    Public Sub New(ByVal ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal ReferenceAttributeName As String, _
                   ByVal UpdateBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal UpdateAttributeName As String, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        ' The seven SLOPEANDDELTA constructors differ only in which entities sit at each end; all
        ' of them share ceRelationshipElev and the same kind name.
        MyCeRelationshipElev = New ceRelationshipElev(ReferenceBlock, ReferenceAttributeName, UpdateBlock, UpdateAttributeName, Grade, Delta)
        _ceRelationship_Method = "SLOPEANDDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 8 offset and delta - from profile to elevation/pipe
    Public Sub New(ByVal ProfileForReference As Autodesk.AECC.Interop.Land.AeccProfile, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal Grade As Double, _
                   ByVal Delta As Double)
        ' Profile and feature-line station/offset links share one class and one kind name; the
        ' class takes either reference type.
        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(ProfileForReference, UpdatePoint, Grade, Delta)
        ' For this kind IsBroken does not consult the specific object, so only the key constructor
        ' can mark it broken.
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 9 offset and delta - from featurline to elevation/pipe
    Public Sub New(ByVal FeatureLineForReference As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, _
                  ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                  ByVal Grade As Double, _
                  ByVal Delta As Double)
        MyceRelationshipSTATIONOFFSETSLOPEDELTA = New ceRelationshipStationOffsetSlopeDelta(FeatureLineForReference, UpdatePoint, Grade, Delta)
        _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 11 pick elevation from surface
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal PointAttribute As String)

        ' The update end here is a point attribute given by name; the next constructor uses a
        ' feature line at a station instead, under the same kind name.
        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdatePoint, PointAttribute)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 12 pick elevation from surface
    Public Sub New(ByVal SurfaceForReference As Autodesk.AECC.Interop.Land.AeccSurface, _
                   ByVal UpdateFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, _
                   ByVal Station As Double)

        MyceRelationshipSurfaceElevation = New ceRelationshipSurfaceElevation(SurfaceForReference, UpdateFeatureline, Station)
        _ceRelationship_Method = "SURFACEELEVATION"
    End Sub

    ' this new provides backwards compatibility
    ' used in the datastorageflow address
    ' 13 featureline labeling
    Public Sub New(ByVal FeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, _
                   ByVal PointGroup As String, _
                   ByVal PointStyle As String, _
                   ByVal PointDescription As String, _
                   ByVal PlaceMethod As String, _
                   ByVal Interval As Double)

        ' The six settings are passed to the feature-line label class unchanged. For this kind
        ' IsBroken does not consult the specific object, and ToList reports no data.
        MyCeRelationshipFeatureLineLabel = New ceRelationshipFeatureLineLabel(FeatureLine, PointGroup, PointStyle, PointDescription, PlaceMethod, Interval)
        _ceRelationship_Method = "FEATURELINE_LABELING"
    End Sub

    ''' <summary>
    ''' Slope label between two Civil points, with leader and arrow options. If a label already
    ''' links the same two points in either order, the search loads it into
    ''' MyCeRelationshipSlopeLabel and its options are overwritten instead of a second relationship
    ''' being made.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal OptDistance As Boolean, _
                   ByVal OptPercent As Boolean, _
                   ByVal OptAtSymbol As Boolean, _
                   ByVal OptArrow As Boolean, _
                   ByVal OptSlope As Boolean, _
                   ByVal OptDelta As Boolean, _
                   ByVal LeaderLength As Double, _
                   ByVal LeaderArrowSize As Double, _
                   ByVal TextSize As Double, _
                   ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        ' The points pass through AcadEntity locals because the search takes its arguments ByRef
        ' as AcadEntity; the locals are copied back into the parameters afterward.
        Dim AcadObj1 As AcadEntity = ReferencePoint
        Dim AcadObj2 As AcadEntity = UpdatePoint
        ' Besides returning the key, the search sets MyCeRelationshipSlopeLabel and may set the
        ' broken flag for a match, and it overwrites _ceRelationship_Method for each relationship
        ' it parses.
        Dim ExistingKey As String = FindExistingSlopeLableRelationship(AcadObj1, AcadObj2)
        UpdatePoint = AcadObj2
        ReferencePoint = AcadObj1

        Select Case ExistingKey
            ' An empty key means no matching slope label was found, so a new one is built from the
            ' arguments.
            Case ""

                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, _
                                                                      UpdatePoint, _
                                                                      OptDistance, _
                                                                      OptPercent, _
                                                                      OptAtSymbol, _
                                                                      OptArrow, _
                                                                      OptSlope, _
                                                                      OptDelta, _
                                                                      LeaderLength, _
                                                                      LeaderArrowSize, _
                                                                      TextSize, _
                                                                      ReferenceLine)
            ' The found object is reused as loaded, so it keeps its stored key and any broken
            ' state the search copied into this wrapper.
            Case Else
                ' we already have a slope label relatoinship between the two points
                ' so we update the existing one.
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
        End Select

        ' The kind must be set after the search, which leaves it at the METHOD of the last
        ' relationship parsed (possibly not SLOPELABEL), or at Nothing when the entity had no
        ' reference list.
        _ceRelationship_Method = "SLOPELABEL"
    End Sub
    ''' <summary>
    ''' Block-reference form of the constructor above: each end is a block plus the name of the
    ''' attribute holding its value. Matching still compares only the two block handles, not the
    ''' attribute names.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal ReferenceAttribute As String, _
                   ByVal UpdatePoint As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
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
               ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)

        Dim AcadObj1 As AcadEntity = ReferencePoint
        Dim AcadObj2 As AcadEntity = UpdatePoint
        Dim ExistingKey As String = FindExistingSlopeLableRelationship(AcadObj1, AcadObj2)
        UpdatePoint = AcadObj2
        ReferencePoint = AcadObj1
        ' Only a new label receives the attribute names; a reused one keeps the attributes it was
        ' stored with.
        Select Case ExistingKey
            Case ""
                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, _
                                                                      ReferenceAttribute, _
                                                                      UpdatePoint, _
                                                                      UpdateAttribute, _
                                                                      OptDistance, _
                                                                      OptPercent, _
                                                                      OptAtSymbol, _
                                                                      OptArrow, _
                                                                      OptSlope, _
                                                                      OptDelta, _
                                                                      LeaderLength, _
                                                                      LeaderArrowSize, _
                                                                      TextSize, _
                                                                      ReferenceLine)
            Case Else
                ' we already have a slope label relationship between the two points
                ' so we update the existing one.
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

        End Select

        _ceRelationship_Method = "SLOPELABEL"

    End Sub

''' <summary>
''' Shorter slope-label form without leader or arrow sizes. Reuse follows the same search as the
''' longer forms.
''' </summary>
Public Sub New(ByVal ReferencePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal UpdatePoint As Autodesk.AECC.Interop.Land.AeccPoint, _
                   ByVal OptDistance As Boolean, _
                   ByVal OptPercent As Boolean, _
                   ByVal OptAtSymbol As Boolean, _
                   ByVal OptDelta As Boolean, _
                   ByVal TextSize As Double, _
                   ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        Dim AcadObj1 As AcadEntity = ReferencePoint
        Dim AcadObj2 As AcadEntity = UpdatePoint
        Dim ExistingKey As String = FindExistingSlopeLableRelationship(AcadObj1, AcadObj2)
        UpdatePoint = AcadObj2
        ReferencePoint = AcadObj1

        Select Case ExistingKey
            Case ""

                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, _
                                                                      UpdatePoint, _
                                                                      OptDistance, _
                                                                      OptPercent, _
                                                                      OptAtSymbol, _
                                                                      OptDelta, _
                                                                      TextSize, _
                                                                      ReferenceLine)
            Case Else
                ' we already have a slope label relatoinship between the two points
                ' so we update the existing one.
                MyCeRelationshipSlopeLabel.OptionDistance = OptDistance
                MyCeRelationshipSlopeLabel.OptionPercent = OptPercent
                MyCeRelationshipSlopeLabel.OptionAtSymbol = OptAtSymbol
                ' A reused label has arrow and text turned off and block and slope turned on
                ' whatever the caller asked; a new label gets whatever its shorter constructor
                ' sets.
                MyCeRelationshipSlopeLabel.OptionArrow = False
                MyCeRelationshipSlopeLabel.OptionText = False
                MyCeRelationshipSlopeLabel.OptionBlock = True
                MyCeRelationshipSlopeLabel.OptionSlope = True
                MyCeRelationshipSlopeLabel.OptionDelta = OptDelta
                MyCeRelationshipSlopeLabel.TextSize = TextSize
                MyCeRelationshipSlopeLabel.SetPline(ReferenceLine)
        End Select

        _ceRelationship_Method = "SLOPELABEL"
    End Sub


    ''' <summary>
    ''' Block-reference form of the shorter slope label. A reused label gets the same fixed arrow,
    ''' text, block and slope settings as the point form, and keeps its stored attribute names.
    ''' </summary>
    Public Sub New(ByVal ReferencePoint As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal ReferenceAttribute As String, _
                   ByVal UpdatePoint As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                   ByVal UpdateAttribute As String, _
                   ByVal OptDistance As Boolean, _
                   ByVal OptPercent As Boolean, _
               ByVal OptAtSymbol As Boolean, _
               ByVal OptDelta As Boolean, _
                     ByVal TextSize As Double, _
                     ByVal ReferenceLine As Autodesk.AutoCAD.Interop.Common.AcadEntity)

        Dim AcadObj1 As AcadEntity = ReferencePoint
        Dim AcadObj2 As AcadEntity = UpdatePoint
        Dim ExistingKey As String = FindExistingSlopeLableRelationship(AcadObj1, AcadObj2)
        UpdatePoint = AcadObj2
        ReferencePoint = AcadObj1
        Select Case ExistingKey
            Case ""
                MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(ReferencePoint, _
                                                                      ReferenceAttribute, _
                                                                      UpdatePoint, _
                                                                      UpdateAttribute, _
                                                                      OptDistance, _
                                                                      OptPercent, _
                                                                      OptAtSymbol, _
                                                                      OptDelta, _
                                                                      TextSize, _
                                                                      ReferenceLine)
            Case Else

                ' we already have a slope label relatoinship between the two points
                ' so we update the existing one.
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

        End Select

        _ceRelationship_Method = "SLOPELABEL"

    End Sub

    ''' <summary>
    ''' Looks for a stored slope label that already joins the two entities. The "ceReference" entry
    ''' under the first entity's handle lists relationship keys, and each one is loaded and parsed.
    ''' The first SLOPELABEL whose REFERENCE_ITEM1 and REFERENCE_ITEM2 handles equal the two entity
    ''' handles, in either order, is loaded into MyCeRelationshipSlopeLabel and its key returned;
    ''' otherwise an empty string is returned.
    ''' </summary>
    Private Function FindExistingSlopeLableRelationship(ByRef MyAcadObj1 As AcadEntity, _
                               ByRef MyAcadObj2 As AcadEntity) As String
        Dim Reference As ResultBuffer
        Dim Reference_String As String
        Dim ExistingRelationship As ResultBuffer
        Dim i As Integer
        Dim arrMain() As TypedValue

        'read reference entity from dictionary
        Reference = Util.Read_From_Dictionary("ceReference", MyAcadObj1.Handle)

        ' Only the first entity's reference list is scanned. With no list the function returns an
        ' empty string without changing any field.
        If Not Reference Is Nothing Then
            arrMain = Reference.AsArray

            For i = 0 To arrMain.GetUpperBound(0)

                ' Each value in the list is used as a key into the "ceRelationship" dictionary.
                Reference_String = arrMain(i).Value
                ExistingRelationship = Util.Read_From_Dictionary("ceRelationship", Reference_String)
                ' A key with no stored data is skipped, and the search goes on with the next key
                ' in the list.
                If ExistingRelationship Is Nothing Then
                    Continue For
                End If

                Dim arrMain2() As TypedValue

                arrMain2 = ExistingRelationship.AsArray
                Dim MainDataString As String = arrMain2(0).Value

                Dim XmlDoc As XmlDocument
                Dim XmlMainNode As XmlNode
                Dim XmlSearchNode As XmlNode
                Dim RefItem1 As String = ""
                Dim RefItem2 As String = ""
                XmlDoc = New XmlDocument
                ' LoadXml sits outside the Try, so a stored string that is not well-formed XML
                ' raises out of the search and out of the calling constructor.
                XmlDoc.LoadXml(MainDataString)
                XmlMainNode = XmlDoc.FirstChild
                Try
                    XmlSearchNode = XmlMainNode.SelectSingleNode("METHOD")
                    ' This writes the shared kind field for every relationship examined, which is
                    ' why each calling constructor sets the kind again afterwards.
                    _ceRelationship_Method = XmlSearchNode.InnerText


                    If _ceRelationship_Method = "SLOPELABEL" Then
                        XmlSearchNode = XmlMainNode.SelectSingleNode("REFERENCE_ITEM1")
                        Dim ReferenceItem As Reference_ItemXYZ
                        ' A missing item node leaves that side's handle at the empty string set
                        ' above rather than failing.
                        If Not XmlSearchNode Is Nothing Then
                            ReferenceItem = New Reference_ItemXYZ(XmlSearchNode)
                            RefItem1 = ReferenceItem.ItemHandle
                        End If
                        XmlSearchNode = XmlMainNode.SelectSingleNode("REFERENCE_ITEM2")
                        If Not XmlSearchNode Is Nothing Then
                            ReferenceItem = New Reference_ItemXYZ(XmlSearchNode)
                            RefItem2 = ReferenceItem.ItemHandle
                        End If

                        ' VB evaluates And before Or, so this reads (ITEM1 = first and ITEM2 =
                        ' second) or (ITEM2 = first and ITEM1 = second). For example, entities
                        ' with handles 1A and 2B match a label stored with ITEM1 2B and ITEM2 1A,
                        ' so a label drawn in the other direction is reused.
                        If RefItem1 = MyAcadObj1.Handle And RefItem2 = MyAcadObj2.Handle Or _
                            RefItem2 = MyAcadObj1.Handle And RefItem1 = MyAcadObj2.Handle Then
                            ' The match is rebuilt from the same XmlDocument and given its stored
                            ' key, Reference_String.
                            MyCeRelationshipSlopeLabel = New ceRelationshipSlopeLabel(XmlDoc, Reference_String)
                            ' A broken stored label is still returned and reused; the wrapper only
                            ' copies its broken state and reason.
                            If MyCeRelationshipSlopeLabel._isRelationshipBroken Then
                                _Is_Relationship_Broken = True
                                _Is_Relationship_Broken_Reason = MyCeRelationshipSlopeLabel._isRelationshipBrokenReason
                            End If
                            Return Reference_String
                        End If

                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' A failure on one stored relationship is logged, and the loop moves on to the
                    ' next key.
                    DebugProc.ddebug(1, "findExisstingSopeLabelRelationship", ex)
                End Try

            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads IsBroken first, so a relationship whose items no longer resolve is not updated.
    ''' </summary>
    Public Sub UpdateTarget()
        If IsBroken Then Exit Sub
        ' The elevation-type kinds call UpdateTarget on their object, while slope and feature-line
        ' labels call UpdateRelationship. A kind of Nothing matches no branch.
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
    ''' Only a broken slope label is recreated. The test reads the field, not IsBroken, so a break
    ''' known only to the specific object is acted on once IsBroken has been read and has copied it
    ''' up. The flag is cleared when the label no longer reports itself broken, but the old reason
    ''' text stays.
    ''' </summary>
    Public Sub RecreateDeletedEntities()
        If _Is_Relationship_Broken And _ceRelationship_Method = "SLOPELABEL" Then
            MyCeRelationshipSlopeLabel.TryToRecreateSlopeLabel()
            If Not MyCeRelationshipSlopeLabel._isRelationshipBroken Then

                _Is_Relationship_Broken = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing while the field says broken. It also returns Nothing for an unknown or
    ''' missing kind, because the Get then ends without a Return.
    ''' </summary>
    ReadOnly Property ReferenceItems As String()
        Get
            If _Is_Relationship_Broken Then
                Return Nothing
            End If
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

    ''' <summary>
    ''' Same broken and kind rules as ReferenceItems.
    ''' </summary>
    ReadOnly Property UpdateItems As String()
        Get
            If _Is_Relationship_Broken Then Return Nothing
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


    ''' <summary>
    ''' A broken relationship, or one with no recognised kind, yields Nothing rather than its stored
    ''' key.
    ''' </summary>
    Public Function Key() As String
        If _Is_Relationship_Broken Then Return Nothing
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Return MyCeRelationshipElev.Key
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Return MyceRelationshipSurfaceElevation.Key
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Return MyceRelationshipSTATIONOFFSETSLOPEDELTA.Key
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Return MyCeRelationshipSlopeLabel.Key
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            Return MyCeRelationshipFeatureLineLabel.Key
        End If
    End Function
    ''' <summary>
    ''' Reading this property can change state. For elevation, surface elevation and slope label
    ''' kinds it asks the specific object, and if that reports broken it sets the flag and reason
    ''' for good. Station/offset and feature-line kinds are not asked, so for them only the
    ''' constructor decides.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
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
    ''' Builds a readable summary: a broken header with the reason, then a kind title and the
    ''' specific object's description. A broken relationship whose specific object exists still
    ''' shows its details after the header.
    ''' </summary>
    Public Function ToDescription() As String
        Dim Result As String = ""
        If IsBroken Then
            Result = "Relationship is Broken / Doesn't Exist " & vbCrLf
            ' The reason is appended directly after the word Reason with no separator.
            Result = Result & "Reason" & _Is_Relationship_Broken_Reason
        End If
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Result = Result & "RelationshipInfo (Elevation Relationship)" & vbCrLf
            Result = Result & MyCeRelationshipElev.ToDescription(4)

        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Result = Result & "RelationshipInfo (Surface Elevation Relationship)" & vbCrLf

            Result = Result & MyceRelationshipSurfaceElevation.ToDescription(4)
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Result = Result & "RelationshipInfo (Station Offset Relationship)" & vbCrLf

            Result = Result & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToDescription(4)
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Result = Result & "RelationshipInfo (Slope Label)" & vbCrLf

            Result = Result & MyCeRelationshipSlopeLabel.ToDescription(4)
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            Result = Result & "RelationshipInfo (FeatureLine Label)" & vbCrLf
            ' The feature-line label contributes its ToString text, not a ToDescription result.
            Result = Result & MyCeRelationshipFeatureLineLabel.ToString
        End If
        Return Result
    End Function

    ''' <summary>
    ''' A leading asterisk marks a broken relationship, followed by the specific object's own text.
    ''' For a missing or unknown kind only the asterisk or an empty string is returned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String
        If IsBroken Then
            result = "*"
        Else
            result = ""
        End If
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Return result & MyCeRelationshipElev.ToString
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            Return result & MyceRelationshipSurfaceElevation.ToString

        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            Return result & MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToString
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            Return result & MyCeRelationshipSlopeLabel.ToString
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            Return result & MyCeRelationshipFeatureLineLabel.ToString
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds a ResultBuffer listing: a broken notice first, then the specific object's own list
    ''' added under a caption by ceResultBuffer. The three elevation-type kinds share one caption,
    ''' and feature-line labeling adds a fixed not-available string instead of its data.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim result As New ResultBuffer
        If IsBroken Then
            result.Add(New TypedValue(5005, "Relationship is Broken / Doesn't Exist "))
        End If
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            ceResultBuffer.AddResultBufferToResult(result, "elevation relationship info", MyCeRelationshipElev.ToList)
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            ceResultBuffer.AddResultBufferToResult(result, "elevation relationship info", MyceRelationshipSurfaceElevation.ToList)
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            ceResultBuffer.AddResultBufferToResult(result, "elevation relationship info", MyceRelationshipSTATIONOFFSETSLOPEDELTA.ToList)
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            ceResultBuffer.AddResultBufferToResult(result, "slope label info", MyCeRelationshipSlopeLabel.ToList)
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            ceResultBuffer.AddStringToResult(result, "featureLine Label info", "not available")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Delete ignores the broken flag, so a broken relationship can still be removed. Feature-line
    ''' labeling has no delete call here, and a missing kind does nothing.
    ''' </summary>
    Public Sub Delete()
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

    ''' <summary>
    ''' Nothing is written while the field says broken. Like the other field checks, this does not
    ''' ask the specific object, so a break not yet picked up through IsBroken does not stop the
    ''' write.
    ''' </summary>
    Public Sub WriteRelationship()
        If _Is_Relationship_Broken Then Exit Sub
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            MyCeRelationshipElev.WriteRelationShip()
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            MyceRelationshipSurfaceElevation.WriteRelationShip()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            MyceRelationshipSTATIONOFFSETSLOPEDELTA.WriteRelationShip()
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            ' Labels are stored through SaveRelationship, and the three elevation-type kinds
            ' through WriteRelationShip.
            MyCeRelationshipSlopeLabel.SaveRelationship()
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            MyCeRelationshipFeatureLineLabel.SaveRelationship()
        End If

    End Sub


End Class
