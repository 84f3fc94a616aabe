' Builds an implied selection in the active drawing from criteria the user collects: object
' classes, layers, blocks, styles, colors, linetypes, names, elevations and Civil 3D point
' descriptions and numbers. All state is Shared, so CleanHelper has to run first to create the
' lists. After that, the ...FromUser dialogs, GetObjectProperties and the form's text boxes fill
' the criteria lists, and the ShouldPick flags decide which lists count. SelectObjectsFromCriteria
' turns most criteria into one SelectionFilter for Editor.SelectAll. It resolves names and point
' criteria into object IDs by other routes, then merges everything into one selection. The
' ...InDrawing lists cache what the drawing contains until CleanHelper empties them.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Gis.Map.Utilities

''' -----------------------------------------------------------------------------
''' <summary>
''' Methods to help make acad SelectionSets
''' </summary>
''' -----------------------------------------------------------------------------
Public Class SelectionSetHelper

    ''' <summary>
    ''' Drawing caches. The Get...InDrawing functions fill them on the first call and return them on
    ''' later calls while they are non-empty. CleanHelper replaces them with empty lists, so the
    ''' next request scans the drawing again.
    ''' </summary>
    Public Shared Property ObjectTypesInDrawing As List(Of String)
    Public Shared Property LayersInDrawing As List(Of String)
    Public Shared Property LineTypesInDrawing As List(Of Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord)
    Public Shared Property BlcksInDrawing As BlocksAllBlkTblRec
    Public Shared Property TextStylesInDrawing As List(Of Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord)
    Public Shared Property DimStylesInDrawing As List(Of Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord)
    Public Shared Property NamesInDrawing As List(Of NameInDrawing)

    ''' <summary>
    ''' Criteria values are all held as strings, so they round-trip through the form's
    ''' comma-separated text boxes. Colors and elevations are parsed only when the filter is built;
    ''' point numbers are joined back into text for the point group query.
    ''' </summary>
    Public Shared Property DxfNames As List(Of String)
    Public Shared Property LayerNames As List(Of String)
    Public Shared Property BlockNames As List(Of String)
    Public Shared Property TextStyleNames As List(Of String)
    Public Shared Property DimensionStyleNames As List(Of String)
    Public Shared Property ColorIndexes As List(Of String)
    Public Shared Property LinetypeNames As List(Of String)
    Public Shared Property ElevationValues As List(Of String)
    Public Shared Property DescriptionValues As List(Of String)
    Public Shared Property RawDescriptionValues As List(Of String)
    Public Shared Property NameValues As List(Of String)
    Public Shared Property NumberValues As List(Of String)

    ''' <summary>
    ''' Each flag decides whether its list takes part in SelectObjectsFromCriteria and whether
    ''' GetObjectProperties harvests that property from picked objects.
    ''' </summary>
    Public Shared Property ShouldPickObjectName As Boolean
    Public Shared Property ShouldPickLayerName As Boolean
    Public Shared Property ShouldPickBlockName As Boolean
    Public Shared Property ShouldPickTextStyle As Boolean
    Public Shared Property ShouldPickDimensionStyle As Boolean
    Public Shared Property ShouldPickColor As Boolean
    Public Shared Property ShouldPickLinetype As Boolean
    Public Shared Property ShouldPickName As Boolean
    Public Shared Property ShouldPickDescription As Boolean
    Public Shared Property ShouldPickRawDescription As Boolean
    Public Shared Property ShouldPickElevation As Boolean
    Public Shared Property ShouldPickNumber As Boolean
    ''' <summary>
    ''' CleanHelper does not reset this flag, so the AND/OR choice survives a clean.
    ''' </summary>
    Public Shared Property UseOrBetweenCriteria As Boolean

    ''' <summary>
    ''' Gives every list a new empty instance and clears all twelve ShouldPick flags. The Shared
    ''' properties start as Nothing, so the methods that read these lists fail until this has run
    ''' once. Running it again also drops the drawing caches.
    ''' </summary>
    Public Shared Sub CleanHelper()

        ObjectTypesInDrawing = New List(Of String)
        LayersInDrawing = New List(Of String)
        LineTypesInDrawing = New List(Of Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord)
        TextStylesInDrawing = New List(Of Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord)
        DimStylesInDrawing = New List(Of Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord)
        NamesInDrawing = New List(Of NameInDrawing)
        ' The block collection is built here at clean time, not on demand like the other caches;
        ' GetBlocksFromUser reads its BlockNames.
        BlcksInDrawing = New BlocksAllBlkTblRec(True)

        DxfNames = New List(Of String)
        LayerNames = New List(Of String)
        BlockNames = New List(Of String)
        TextStyleNames = New List(Of String)
        DimensionStyleNames = New List(Of String)
        ColorIndexes = New List(Of String)
        LinetypeNames = New List(Of String)
        ElevationValues = New List(Of String)
        DescriptionValues = New List(Of String)
        RawDescriptionValues = New List(Of String)
        NameValues = New List(Of String)
        NumberValues = New List(Of String)

        ShouldPickObjectName = False
        ShouldPickLayerName = False
        ShouldPickBlockName = False
        ShouldPickTextStyle = False
        ShouldPickDimensionStyle = False
        ShouldPickColor = False
        ShouldPickLinetype = False
        ShouldPickName = False
        ShouldPickDescription = False
        ShouldPickRawDescription = False
        ShouldPickElevation = False
        ShouldPickNumber = False

    End Sub

    ''' <summary>
    ''' Wraps the filter terms in an outer group that matches the AND/OR choice and runs SelectAll
    ''' with it. It then appends IDs found by name matching and by the Civil point group query, and
    ''' makes the combined list the implied (pickfirst) selection. It returns a count message for
    ''' the caller to show.
    ''' </summary>
    Public Shared Function SelectObjectsFromCriteria() As String

        Dim objIdsToSelect As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)()
        Dim namesToSelect As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)()
        Dim tvs As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)()

        'Modifer For OR selection
        If UseOrBetweenCriteria Then
            ' Each kind of value added below becomes one term in this group, in which any one of its
            ' values is enough; elevations are the exception, each elevation entry being a term of
            ' its own. With AND, an object has to satisfy every term; with OR, any one.
            tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"))
        Else
            tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<and"))
        End If

        'object names
        If ShouldPickObjectName Then AddAnyOf(tvs, DxfCode.Start, DxfNames)

        'layer name filter
        If ShouldPickLayerName Then AddAnyOf(tvs, DxfCode.LayerName, LayerNames)

        'block name filter
        If ShouldPickBlockName Then AddAnyOf(tvs, DxfCode.BlockName, BlockNames)

        'Text style filter
        If ShouldPickTextStyle Then AddAnyOf(tvs, DxfCode.TextStyleName, TextStyleNames)

        'Dim style filter
        If ShouldPickDimensionStyle Then AddAnyOf(tvs, 3, DimensionStyleNames)

        'Color filter
        If ShouldPickColor Then AddAnyOf(tvs, DxfCode.Color, ColorIndexes.Select(Function(n) CShort(n)))

        'Linetype filter
        If ShouldPickLinetype Then AddAnyOf(tvs, DxfCode.LinetypeName, LinetypeNames)

        'Names stuff
        If ShouldPickName Then GetNamesAnalyze(namesToSelect)

        'Elevation
        If ShouldPickElevation Then AddElevationFilters(tvs)

        'CogoPoints
        getCogoPtsAnalyze(objIdsToSelect)

        'Modifer For OR selection
        If UseOrBetweenCriteria Then
            tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>"))
        Else
            tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "and>"))
        End If

        'Sel Set
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Each enabled list adds one <or ... or> term, and each elevation entry adds its own term.
        ' For example, layers {"C-ROAD"} plus elevation "100-120" in AND mode give <and, <or
        ' LayerName or>, <or <and >= 100 <= 120 and> or>, and>.
        Dim sf As New SelectionFilter(tvs.ToArray())
        Dim res As PromptSelectionResult = ed.SelectAll(sf)

        'Add the collections together
        Dim colId As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        ' A non-OK status means the filter part contributes no IDs; the name and point IDs below
        ' are still added.
        If res.Status = PromptStatus.OK Then
            colId.AddRange(res.Value.GetObjectIds())
        Else
            colId.Clear()
        End If
        ' These IDs are appended outside the filter, so in both AND and OR mode they join the
        ' result rather than being intersected with the other criteria. An object reached by more
        ' than one route appears once per route and is counted each time.
        colId.AddRange(objIdsToSelect)
        colId.AddRange(namesToSelect)

        'Set Implied
        ed.SetImpliedSelection(colId.ToArray)

        'Message
        If colId.Count > 0 Then
            ' For example, 12 filter matches plus 3 points give "15 objects selected!".
            Return colId.Count & " objects selected!"
        End If

        Return "No objects selected."

    End Function

    ''' <summary>
    ''' Adds the values, in order and each under the given type code, inside one &lt;or ... or&gt;
    ''' group, so they make a single term in which any one value is enough. An empty list adds
    ''' nothing.
    ''' </summary>
    Private Shared Sub AddAnyOf(Of T)(tvs As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue), typeCode As Integer, values As IEnumerable(Of T))
        ' Any() and the loop enumerate the values, so a lazy conversion passed in, such as the
        ' CShort over color strings, runs here. A non-numeric color entry such as "red" throws
        ' InvalidCastException at this point.
        If Not values.Any() Then Return
        tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"))
        For Each v As T In values
            ' TypedValue takes its value as Object, so strings and Shorts pass through unchanged.
            ' For example, layers {"C-ROAD","C-TOPO"} become <or, LayerName "C-ROAD", LayerName
            ' "C-TOPO", or>.
            tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(typeCode, v))
        Next
        tvs.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>"))
    End Sub

    ''' <summary>
    ''' Resolves point descriptions, raw descriptions and numbers to CogoPoint IDs through a point
    ''' group query instead of a SelectionFilter, and appends them to cogoPtIds. It is entered
    ''' whenever any of the three lists has values, even with their flags off. The flags only decide
    ''' which Include parts the query gets.
    ''' </summary>
    Private Shared Sub getCogoPtsAnalyze(ByRef cogoPtIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId))

        If (RawDescriptionValues.Count > 0 Or DescriptionValues.Count > 0 Or NumberValues.Count > 0) Then

            Dim doc As CivilDocument = CivilApplication.ActiveDocument
            ' Each call adds a point group with a new GUID name to the drawing so the query can
            ' run, and erases it once its point numbers are read.
            Dim tmp As PointGroup = TryCast(doc.PointGroups.Add(Guid.NewGuid.ToString).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), PointGroup)
            Dim queeries As StandardPointGroupQuery = New StandardPointGroupQuery

            If ShouldPickDescription AndAlso DescriptionValues.Count > 0 Then
                ' For example, {"TREE","POLE"} is handed to the query as the single text
                ' "TREE,POLE".
                queeries.IncludeFullDescriptions = String.Join(",", DescriptionValues.ToArray)
            End If

            If ShouldPickRawDescription AndAlso RawDescriptionValues.Count > 0 Then
                queeries.IncludeRawDescriptions = String.Join(",", RawDescriptionValues.ToArray)
            End If

            If ShouldPickNumber AndAlso NumberValues.Count > 0 Then
                ' The number strings go through unchanged, so {"1","5","10"} becomes "1,5,10";
                ' whatever was typed in the numbers box reaches the query as is.
                queeries.IncludeNumbers = String.Join(",", NumberValues.ToArray)
            End If

            tmp.SetQuery(queeries)
            ' Update runs after SetQuery and before GetPointNumbers, so the numbers read below
            ' reflect this query.
            tmp.Update()

            'get points
            For Each ptNo As UInteger In tmp.GetPointNumbers
                cogoPtIds.Add(doc.CogoPoints.GetPointByPointNumber(ptNo))
            Next
            ' The temporary group is erased only after its point numbers have been turned into
            ' IDs.
            tmp.Erase()

        End If

    End Sub

    ''' <summary>
    ''' Matches each NameValues pattern against the cached names and appends the IDs of every
    ''' matching object. The position of * picks the test: "*PIPE*" means contains, "*PIPE" ends
    ''' with, "PIPE*" starts with, and "PIPE" equals. Every * is stripped before testing, so a
    ''' pattern with * only inside, such as "P*PE", matches nothing.
    ''' </summary>
    Private Shared Sub GetNamesAnalyze(ByRef nameObjIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId))

        'Names stuff
        For Each rprt As String In NameValues

            If rprt.Contains("*") Then

                If rprt.StartsWith("*") And rprt.EndsWith("*") Then
                    Dim rprtNoAst As String = rprt.Replace("*", "")
                    ' GetNamesInDrawing scans the drawing only on the first call after
                    ' CleanHelper, so later patterns reuse that one scan.
                    Dim nmIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) =
                    GetNamesInDrawing.Where(Function(n As NameInDrawing)
                                                ' String.Contains, StartsWith and EndsWith are
                                                ' case-sensitive, because Option Compare Text does
                                                ' not reach them; it does reach the = used for exact
                                                ' names below.
                                                Return n.Name.Contains(rprtNoAst)
                                            End Function).Select(Function(n As NameInDrawing)
                                                                     Return n.ObjId
                                                                 End Function).ToList
                    nameObjIds.AddRange(nmIds)
                ElseIf rprt.StartsWith("*") Then
                    Dim rprtNoAst As String = rprt.Replace("*", "")
                    Dim nmIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) =
                    GetNamesInDrawing.Where(Function(n As NameInDrawing)
                                                Return n.Name.EndsWith(rprtNoAst)
                                            End Function).Select(Function(n As NameInDrawing)
                                                                     Return n.ObjId
                                                                 End Function).ToList
                    nameObjIds.AddRange(nmIds)
                ElseIf rprt.EndsWith("*") Then
                    Dim rprtNoAst As String = rprt.Replace("*", "")
                    Dim nmIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) =
                    GetNamesInDrawing.Where(Function(n As NameInDrawing)
                                                Return n.Name.StartsWith(rprtNoAst)
                                            End Function).Select(Function(n As NameInDrawing)
                                                                     Return n.ObjId
                                                                 End Function).ToList
                    nameObjIds.AddRange(nmIds)
                End If

            Else

                Dim nmIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) =
                        GetNamesInDrawing.Where(Function(n As NameInDrawing)
                                                    ' This = follows Option Compare Text, so a pattern
                                                    ' "pipe" matches an object named "PIPE".
                                                    Return n.Name = rprt
                                                End Function).Select(Function(n As NameInDrawing)
                                                                         Return n.ObjId
                                                                     End Function).ToList
                nameObjIds.AddRange(nmIds)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends one term per ElevationValues entry directly to the outer group, so in AND mode an
    ''' object must meet every entry and in OR mode any one. The entry text picks the form of the
    ''' term: a range, a one-sided comparison with &lt;, &lt;=, &gt; or &gt;=, or plain equality.
    ''' </summary>
    Shared Sub AddElevationFilters(ByRef typeVals As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue))

        'Elevation
        For Each elev As String In ElevationValues

            ' Searching from index 1 skips a leading minus. "-3.2" gives -1 and falls through to
            ' equality, while "100-120" gives 3.
            Dim dashAt As Integer = If(elev.Length > 1, elev.IndexOf("-"c, 1), -1)
            If dashAt > 0 AndAlso Not elev.Contains("<") AndAlso Not elev.Contains(">") Then
                ' An entry without "<" or ">" that holds a "-" after its first character is read as
                ' a range split at that "-". For example, "100-120" becomes >= 100 and <= 120, and
                ' "-5--2" >= -5 and <= -2; a leading "-" is a sign.
                Dim elevVals = {elev.Substring(0, dashAt), elev.Substring(dashAt + 1)}.Where(Function(v) v.Length > 0).ToList
                ' Only a range with both ends adds anything; "100-" keeps one part, and the entry
                ' is dropped.
                If elevVals.Count > 1 Then
                    ' The <or wrapper keeps the range a single term inside either outer group.
                    ' Each bound is a relational operator followed by the elevation it applies to.
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<and"))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, ">="))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elevVals(0).ToDouble))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<="))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elevVals(1).ToDouble))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "and>"))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>"))
                End If

            ElseIf elev.Contains("<") Then

                ' Only the presence of "=" is checked. The operator characters are stripped and
                ' the rest is parsed, so "<=98.5" becomes <= 98.5 and "<12" becomes < 12.
                If elev.Contains("=") Then
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<="))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elev.Replace("<", "").Replace("=", "").ToDouble))
                Else
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<"))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elev.Replace("<", "").ToDouble))
                End If

            ElseIf elev.Contains(">") Then

                ' ">=-5" reaches this branch even though it has a dash after index 0, because the
                ' range branch excludes entries containing ">"; it becomes >= -5.
                If elev.Contains("=") Then
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, ">="))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elev.Replace(">", "").Replace("=", "").ToDouble))
                Else
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, ">"))
                    typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elev.Replace(">", "").ToDouble))
                End If

            Else
                ' A plain number matches by equality, so an elevation harvested as "102.5" selects
                ' only objects at exactly that value.
                typeVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Elevation, elev.ToDouble))
            End If

        Next

    End Sub

    ''' <summary>
    ''' Asks the user to pick objects and copies each enabled property of every picked object into
    ''' its criteria list, skipping values already there. Properties are read by late binding on
    ''' Object after CheckProperty confirms that the runtime type has a property with that name. An
    ''' exception while reading one property is swallowed, so only that value is missed.
    ''' </summary>
    Public Shared Sub GetObjectProperties()

        'Sel Set
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim singleObjectPropertyOptions As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
        singleObjectPropertyOptions.MessageForAdding = Environment.NewLine & "Select objects to use: "
        singleObjectPropertyOptions.MessageForRemoval = Environment.NewLine & "Select objects to remove from selection: "
        Dim singleObjectPropertyResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection(singleObjectPropertyOptions)

        If singleObjectPropertyResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

            For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In singleObjectPropertyResult.Value.GetObjectIds()
                Dim obj As Object = id.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                'Object Name
                If ShouldPickObjectName And Not DxfNames.Contains(id.ObjectClass.DxfName) Then
                    ' The class name comes from the ObjectId, so it is collected even when
                    ' GetObject returns Nothing.
                    DxfNames.Add(id.ObjectClass.DxfName)
                End If

                If obj IsNot Nothing Then

                    'BlockName
                    If ShouldPickBlockName And id.ObjectClass.DxfName.ToLower.StartsWith("insert") Then
                        ' Block references are recognised by their DXF class name, compared in
                        ' lower case, before the cast.
                        Dim br As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(obj, Autodesk.AutoCAD.DatabaseServices.BlockReference)
                        If Not BlockNames.Contains(br.Name) Then
                            BlockNames.Add(br.Name)
                        End If
                    End If

                    'Color
                    If ShouldPickColor And CheckProperty(obj, "Color") Then
                        Try
                            ' ColorIndex is a Short; the late-bound Contains and Add convert it to
                            ' text, so ByLayer's 256 is stored as "256" and later parsed back with
                            ' CShort.
                            If Not ColorIndexes.Contains(obj.Color.ColorIndex) Then ColorIndexes.Add(obj.Color.ColorIndex)
                        Catch ex As Exception
                        End Try
                    End If

                    'Dimension Style
                    If ShouldPickDimensionStyle And CheckProperty(obj, "DimensionStyle") Then
                        Try
                            If Not DimensionStyleNames.Contains(obj.DimensionStyle) Then DimensionStyleNames.Add(obj.DimensionStyle)
                        Catch ex As Exception
                        End Try
                    End If

                    'Elevation
                    If ShouldPickElevation And CheckProperty(obj, "Elevation") Then
                        Try
                            ' The Double is stored in its string form; AddElevationFilters later
                            ' reads it as an equality term.
                            If Not ElevationValues.Contains(obj.Elevation) Then ElevationValues.Add(obj.Elevation)
                        Catch ex As Exception
                        End Try
                    End If

                    'Layer Name
                    If ShouldPickLayerName And CheckProperty(obj, "Layer") Then
                        Try
                            If Not LayerNames.Contains(obj.Layer) Then LayerNames.Add(obj.Layer)
                        Catch ex As Exception
                        End Try
                    End If

                    'Linetype
                    If ShouldPickLinetype And CheckProperty(obj, "Linetype") Then
                        Try
                            If Not LinetypeNames.Contains(obj.Linetype) Then LinetypeNames.Add(obj.Linetype)
                        Catch ex As Exception
                        End Try
                    End If

                    'Name
                    If ShouldPickName And CheckProperty(obj, "Name") Then
                        Try
                            ' Only the name text is kept, so the later selection matches every
                            ' object with this name, not just the one picked.
                            If Not NameValues.Contains(obj.Name) Then NameValues.Add(obj.Name)
                        Catch ex As Exception
                        End Try
                    End If

                    'Text Style
                    If ShouldPickTextStyle And CheckProperty(obj, "TextStyle") Then
                        Try
                            If Not TextStyleNames.Contains(obj.TextStyle) Then TextStyleNames.Add(obj.TextStyle)
                        Catch ex As Exception
                        End Try
                    End If

                    'Description and Number
                    If (ShouldPickDescription Or ShouldPickRawDescription Or ShouldPickNumber) And id.ObjectClass.DxfName.ToLower.Contains("aecc_cogo_point") Then
                        Try
                            ' Points are recognised by a DXF name containing "aecc_cogo_point".
                            ' Point numbers are stored as strings to match the text box format.
                            Dim cp = TryCast(obj, Autodesk.Civil.DatabaseServices.CogoPoint)
                            If ShouldPickDescription And Not DescriptionValues.Contains(cp.FullDescription) Then DescriptionValues.Add(cp.FullDescription)
                            If ShouldPickRawDescription And Not RawDescriptionValues.Contains(cp.RawDescription) Then RawDescriptionValues.Add(obj.RawDescription)
                            If ShouldPickNumber And Not NumberValues.Contains(cp.PointNumber.ToString) Then NumberValues.Add(cp.PointNumber.ToString)
                        Catch ex As Exception
                        End Try
                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Reflection on the runtime type finds a public property by its exact name. A type without the
    ''' property returns False, and the late-bound read is skipped.
    ''' </summary>
    Shared Function CheckProperty(obj As Object, propertyy As String) As Boolean
        Return obj.GetType().GetProperty(propertyy) IsNot Nothing
    End Function

    ''' <summary>
    ''' Returns the distinct DXF class names of everything SelectAll finds and caches them in
    ''' ObjectTypesInDrawing. When SelectAll fails, for example in an empty drawing, it returns an
    ''' empty list and caches nothing, so the next call tries again.
    ''' </summary>
    Public Shared Function GetObjectTypesInDrawing() As List(Of String)

        ' Assigning to the function name sets the default result. The cached path returns the
        ' Shared list itself, so a caller that changes it changes the cache.
        GetObjectTypesInDrawing = New List(Of String)

        'Return the cached list if we already have one
        If ObjectTypesInDrawing.Count > 0 Then
            Return ObjectTypesInDrawing
        End If

        'OBJECT TYPES
        Dim res As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll

        'Object Name
        If res.Status = PromptStatus.OK Then
            Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectId() = res.Value.GetObjectIds()

            'Types
            GetObjectTypesInDrawing = ids.Select(Function(o As Autodesk.AutoCAD.DatabaseServices.ObjectId) o.ObjectClass.DxfName).Distinct().ToList()
            ObjectTypesInDrawing = GetObjectTypesInDrawing
        End If

        Return GetObjectTypesInDrawing

    End Function

    ''' <summary>
    ''' Returns every layer table record's name and fills LayersInDrawing on the first call. Each
    ''' name goes into both the cache and the function's own result; with no Return after the loop,
    ''' that result list is what comes back.
    ''' </summary>
    Public Shared Function GetLayersInDrawing() As List(Of String)

        GetLayersInDrawing = New List(Of String)

        'Return the cached list if we already have one
        If LayersInDrawing.Count > 0 Then
            Return LayersInDrawing
        End If

        'Grab the layers
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim layerTable As LayerTable = TryCast(db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
        Dim lastLayerNames As New List(Of String)

        For Each id As ObjectId In layerTable
            Dim ltr As LayerTableRecord = id.GetObject(OpenMode.ForRead)
            Try
                'get name and type
                LayersInDrawing.Add(ltr.Name)
                GetLayersInDrawing.Add(ltr.Name)
            Catch

            End Try

        Next

    End Function

    ''' <summary>
    ''' Follows the caching pattern of GetLayersInDrawing but keeps the TextStyleTableRecord
    ''' objects, whose Name callers read.
    ''' </summary>
    Public Shared Function GetTextStylesInDrawing() As List(Of Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord)

        GetTextStylesInDrawing = New List(Of Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord)

        If TextStylesInDrawing.Count > 0 Then
            Return TextStylesInDrawing
        End If

        'Grab the text styles
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim table = TryCast(db.TextStyleTableId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.TextStyleTable)
        Dim lastLayerNames As New List(Of String)

        For Each id As ObjectId In table
            Dim tr As Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord = id.GetObject(OpenMode.ForRead)
            Try
                'get name and type
                TextStylesInDrawing.Add(tr)
                GetTextStylesInDrawing.Add(tr)
            Catch

            End Try

        Next

    End Function

    ''' <summary>
    ''' Follows the same caching pattern for DimStyleTableRecord objects.
    ''' </summary>
    Public Shared Function GetDimStylesInDrawing() As List(Of Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord)

        GetDimStylesInDrawing = New List(Of Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord)

        If DimStylesInDrawing.Count > 0 Then
            Return DimStylesInDrawing
        End If

        'Grab the dimension styles
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim table = TryCast(db.DimStyleTableId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.DimStyleTable)
        Dim lastLayerNames As New List(Of String)

        For Each id As ObjectId In table
            Dim tr As Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord = id.GetObject(OpenMode.ForRead)
            Try
                'get name and type
                DimStylesInDrawing.Add(tr)
                GetDimStylesInDrawing.Add(tr)
            Catch

            End Try

        Next

    End Function

    ''' <summary>
    ''' Records a NameInDrawing for every object that SelectAll returns whose runtime type has a
    ''' Name property, and caches the list in NamesInDrawing. Each entry holds the object's name,
    ''' DXF class name and ID; an object whose name cannot be read is skipped by the empty Catch.
    ''' </summary>
    Public Shared Function GetNamesInDrawing() As List(Of NameInDrawing)

        GetNamesInDrawing = New List(Of NameInDrawing)

        'Return the cached list if we already have one
        If NamesInDrawing.Count > 0 Then
            Return NamesInDrawing
        End If

        'OBJECT PROPERTIES
        Dim res As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll

        If res.Status = PromptStatus.OK Then
            Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectId() = res.Value.GetObjectIds()
            For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In ids
                Dim obj As Object = id.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                If CheckProperty(obj, "Name") Then
                    Try
                        'get obj and type
                        Dim rtrn = New NameInDrawing
                        rtrn.Name = obj.Name 'Property value
                        rtrn.DxfName = id.ObjectClass.DxfName
                        rtrn.HumanName = rtrn.GetHumanName
                        ' This ObjectId is what GetNamesAnalyze adds to the selection.
                        rtrn.ObjId = id
                        NamesInDrawing.Add(rtrn)
                        GetNamesInDrawing.Add(rtrn)
                    Catch ex As Exception

                    End Try

                End If

            Next
        End If

    End Function

    ''' <summary>
    ''' Writes each criteria list into its text box as comma-joined text, for example {"0","C-ROAD"}
    ''' becomes "0,C-ROAD"; SplitTextValues reads this format back.
    ''' </summary>
    Public Shared Sub UpdateTextBoxes(ByRef frm As frmSelectionSet)

        frm.TextBoxSearchBlocks.Text = String.Join(",", BlockNames.ToArray)
        frm.TextBoxSearchColors.Text = String.Join(",", ColorIndexes.ToArray)
        frm.TextBoxSearchDescriptions.Text = String.Join(",", DescriptionValues.ToArray)
        frm.TextBoxSearchDimensionStyles.Text = String.Join(",", DimensionStyleNames.ToArray)
        frm.TextBoxSearchElevations.Text = String.Join(",", ElevationValues.ToArray)
        frm.TextBoxSearchLayers.Text = String.Join(",", LayerNames.ToArray)
        frm.TextBoxSearchLinetypes.Text = String.Join(",", LinetypeNames)
        frm.TextBoxSearchNames.Text = String.Join(",", NameValues.ToArray)
        frm.TextBoxSearchNumbers.Text = String.Join(",", NumberValues.ToArray)
        frm.TextBoxSearchObjects.Text = String.Join(",", DxfNames.ToArray)
        frm.TextBoxSearchRawDescriptions.Text = String.Join(",", RawDescriptionValues.ToArray)
        frm.TextBoxSearchTextStyles.Text = String.Join(",", TextStyleNames.ToArray)

    End Sub

    ''' <summary>
    ''' Re-parses only the boxes the form recorded as edited and replaces the matching lists. It
    ''' then rewrites every box from the lists and clears the record so the same edits are not
    ''' applied twice.
    ''' </summary>
    Public Shared Sub UpdateTextBoxesFromChanges(ByRef frm As frmSelectionSet)

        For Each txtBox As System.Windows.Forms.TextBox In frm.TextBoxesChanged
            ' Select Case on strings follows Option Compare Text, so control names match without
            ' regard to case.
            Select Case txtBox.Name
                Case "TextBoxSearchObjects"
                    SplitTextValues(DxfNames, txtBox.Text)
                Case "TextBoxSearchLayers"
                    SplitTextValues(LayerNames, txtBox.Text)
                Case "TextBoxSearchBlocks"
                    SplitTextValues(BlockNames, txtBox.Text)
                Case "TextBoxSearchTextStyles"
                    SplitTextValues(TextStyleNames, txtBox.Text)
                Case "TextBoxSearchDimensionStyles"
                    SplitTextValues(DimensionStyleNames, txtBox.Text)
                Case "TextBoxSearchColors"
                    SplitTextValues(ColorIndexes, txtBox.Text)
                Case "TextBoxSearchLinetypes"
                    SplitTextValues(LinetypeNames, txtBox.Text)
                Case "TextBoxSearchElevations"
                    SplitTextValues(ElevationValues, txtBox.Text)
                Case "TextBoxSearchDescriptions"
                    SplitTextValues(DescriptionValues, txtBox.Text)
                Case "TextBoxSearchRawDescriptions"
                    SplitTextValues(RawDescriptionValues, txtBox.Text)
                Case "TextBoxSearchNames"
                    SplitTextValues(NameValues, txtBox.Text)
                Case "TextBoxSearchNumbers"
                    SplitTextValues(NumberValues, txtBox.Text)
            End Select
        Next

        ' Rewriting normalises the text, for example "A,,B," comes back as "A,B".
        UpdateTextBoxes(frm)
        frm.TextBoxesChanged.Clear()

    End Sub

    ''' <summary>
    ''' Splits on commas, dropping empty pieces but keeping spaces, so "A, B" gives "A" and " B".
    ''' Because items is ByRef, VB copies the new list back into the Shared property passed in after
    ''' the call.
    ''' </summary>
    Private Shared Sub SplitTextValues(ByRef items As List(Of String), ByRef values As String)
        Dim strlst = values.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToList
        items = strlst
    End Sub

    ''' <summary>
    ''' Shows the AutoCAD color dialog and adds the chosen index, converted to text, unless it is
    ''' already listed; Cancel changes nothing.
    ''' </summary>
    Public Shared Sub GetColorFromUser()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim dialog As New Autodesk.AutoCAD.Windows.ColorDialog

        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not ColorIndexes.Contains(dialog.Color.ColorIndex) Then ColorIndexes.Add(dialog.Color.ColorIndex)
        End If

    End Sub

    Public Shared Sub GetLinetypeFromUser()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim dialog As New Autodesk.AutoCAD.Windows.LinetypeDialog

        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Linetype is the ObjectId of the chosen table record; only its name is kept.
            Dim linet As Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord = TryCast(dialog.Linetype.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord)
            If Not LinetypeNames.Contains(linet.Name) Then LinetypeNames.Add(linet.Name)
        End If

    End Sub

    ''' <summary>
    ''' Lists the drawing's distinct DXF class names; on OK, each selected item not yet in DxfNames
    ''' is added.
    ''' </summary>
    Public Shared Sub GetObjectsFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In GetObjectTypesInDrawing()
            frm.ListBoxNames.Items.Add(n)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim str As String = item
                'Add it to the list if it's not there
                If Not DxfNames.Contains(str) Then DxfNames.Add(str)
            Next
        End If

    End Sub
    Public Shared Sub GetLayersFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In GetLayersInDrawing()
            frm.ListBoxNames.Items.Add(n)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim str As String = item
                'Add it to the list if it's not there
                If Not LayerNames.Contains(str) Then LayerNames.Add(str)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Lists block names from the collection built in CleanHelper.
    ''' </summary>
    Public Shared Sub GetBlocksFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In BlcksInDrawing.BlockNames
            frm.ListBoxNames.Items.Add(n)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim str As String = item
                'Add it to the list if it's not there
                If Not BlockNames.Contains(str) Then BlockNames.Add(str)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The list box holds style names as strings, so selected items convert straight back to
    ''' String.
    ''' </summary>
    Public Shared Sub GetTextStylesFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In GetTextStylesInDrawing()
            frm.ListBoxNames.Items.Add(n.Name)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim str As String = item
                'Add it to the list if it's not there
                If Not TextStyleNames.Contains(str) Then TextStyleNames.Add(str)
            Next
        End If

    End Sub

    Public Shared Sub GetDimStylesFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In GetDimStylesInDrawing()
            frm.ListBoxNames.Items.Add(n.Name)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim str As String = item
                'Add it to the list if it's not there
                If Not DimensionStyleNames.Contains(str) Then DimensionStyleNames.Add(str)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The list box holds the NameInDrawing objects themselves, sorted by DXF class name. Selected
    ''' items are cast back only to read their Name, which is all that becomes a criterion.
    ''' </summary>
    Public Shared Sub GetNamesFromUser()

        Dim frm As New frmSelectionSetList

        'Add items to list
        For Each n In GetNamesInDrawing().OrderBy(Function(x) x.DxfName).ToList
            frm.ListBoxNames.Items.Add(n)
        Next

        'Get the selected items
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item In frm.ListBoxNames.SelectedItems()
                'Get value
                Dim nameIdem As NameInDrawing = TryCast(item, NameInDrawing)
                'Add it to the list if it's not there
                If Not NameValues.Contains(nameIdem.Name) Then NameValues.Add(nameIdem.Name)
            Next
        End If

    End Sub

End Class
