' Builds AutoCAD and Civil 3D selections from lists of criteria values held in shared properties.
' The values come from objects the user picks, from pick-lists and dialogs, or from
' comma-separated text boxes on the selection form. CleanHelper must run first, since it creates
' every list the other methods read or fill. The ...InDrawing lists then act as caches that the
' Get...InDrawing functions fill on first use. SelectObjectsFromCriteria turns each list whose
' ShouldPick flag is set into a term of one SelectionFilter group joined by Or or And, and runs it
' over the drawing. It adds IDs found outside the filter (wildcard name matches and COGO points
' found through a temporary point group) and makes the result the editor's implied selection.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' Holds only shared members, so the criteria, flags and caches are one set for every caller and
''' every open drawing until CleanHelper resets them.
''' </summary>
Public Class SelectionSetHelper

    ''' <summary>
    ''' Caches of what the active drawing holds, filled by the matching Get...InDrawing functions;
    ''' each is Nothing until CleanHelper runs, and its Count is read before any use.
    ''' </summary>
    Public Shared Property ObjectTypesInDrawing As List(Of String)
    Public Shared Property LayersInDrawing As List(Of String)
    Public Shared Property LineTypesInDrawing As List(Of LinetypeTableRecord)
    ''' <summary>
    ''' Built by CleanHelper rather than on demand, and read by GetBlocksFromUser for its list of
    ''' block names.
    ''' </summary>
    Public Shared Property BlcksInDrawing As BlocksAllBlkTblRec
    Public Shared Property TextStylesInDrawing As List(Of TextStyleTableRecord)
    Public Shared Property DimStylesInDrawing As List(Of DimStyleTableRecord)
    Public Shared Property NamesInDrawing As List(Of NameInDrawing)
    ''' <summary>
    ''' Criteria values, kept as text; SelectObjectsFromCriteria uses each list only when its
    ''' ShouldPick flag is set, but the description, raw description and number counts alone decide
    ''' whether the point-group query runs.
    ''' </summary>
    Public Shared Property DxfNames As List(Of String)
    Public Shared Property LayerNames As List(Of String)
    Public Shared Property BlockNames As List(Of String)
    Public Shared Property TextStyleNames As List(Of String)
    Public Shared Property DimensionStyleNames As List(Of String)
    ''' <summary>
    ''' Holds ACI numbers as text, such as "1"; each entry must convert with CShort when the filter
    ''' is built.
    ''' </summary>
    Public Shared Property ColorIndexes As List(Of String)
    Public Shared Property LinetypeNames As List(Of String)
    ''' <summary>
    ''' Each entry is an exact value such as "12", a one-sided bound such as "&gt;=10", or a range
    ''' such as "-5-10"; AddElevationFilters parses them.
    ''' </summary>
    Public Shared Property ElevationValues As List(Of String)
    Public Shared Property DescriptionValues As List(Of String)
    Public Shared Property RawDescriptionValues As List(Of String)
    Public Shared Property NameValues As List(Of String)
    Public Shared Property NumberValues As List(Of String)

    ''' <summary>
    ''' Each flag turns one criterion on both for gathering values in GetObjectProperties and for
    ''' filtering in SelectObjectsFromCriteria.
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
    ''' Chooses the operator of the outer filter group only; the name and COGO point matches are
    ''' added to the result whatever its value.
    ''' </summary>
    Public Shared Property UseOrBetweenCriteria As Boolean

    ''' <summary>
    ''' Replaces every list with a new empty one and clears every flag, but leaves
    ''' UseOrBetweenCriteria as it is; the caches are emptied too, so the next Get...InDrawing call
    ''' reads the drawing again.
    ''' </summary>
    Public Shared Sub CleanHelper()

        ObjectTypesInDrawing = New List(Of String)
        LayersInDrawing = New List(Of String)
        LineTypesInDrawing = New List(Of LinetypeTableRecord)
        TextStylesInDrawing = New List(Of TextStyleTableRecord)
        DimStylesInDrawing = New List(Of DimStyleTableRecord)
        NamesInDrawing = New List(Of NameInDrawing)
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
    ''' Its real effect is to replace the implied selection with the matched objects; the returned
    ''' text is only a message for the user.
    ''' </summary>
    Public Shared Function SelectObjectsFromCriteria() As String

        Dim cogoPtIds As New List(Of ObjectId)
        Dim nameObjIds As New List(Of ObjectId)

        ' Query containing the objects/layers we want
        Dim typeVals As New List(Of TypedValue)
        ' This opening operator and the closing one after all criteria must stay in step; every
        ' term added between them is one member of this group.
        If UseOrBetweenCriteria Then
            typeVals.Add(New TypedValue(DxfCode.Operator, "<or"))
        Else
            typeVals.Add(New TypedValue(DxfCode.Operator, "<and"))
        End If

        ' Each enabled list becomes its own inner or-group. Under an outer and, layers "A","B"
        ' plus block "X" select inserts of X that lie on A or B.
        If ShouldPickObjectName Then AddAnyOf(typeVals, DxfCode.Start, DxfNames)

        If ShouldPickLayerName Then AddAnyOf(typeVals, DxfCode.LayerName, LayerNames)

        If ShouldPickBlockName Then AddAnyOf(typeVals, DxfCode.BlockName, BlockNames)

        If ShouldPickTextStyle Then AddAnyOf(typeVals, DxfCode.TextStyleName, TextStyleNames)

        If ShouldPickDimensionStyle Then AddAnyOf(typeVals, DxfCode.DimStyleName, DimensionStyleNames)

        ' CShort runs inside AddAnyOf as the values are enumerated, so "7" becomes 7 and an entry
        ' that isn't a number throws there.
        If ShouldPickColor Then AddAnyOf(typeVals, DxfCode.Color, ColorIndexes.Select(Function(ColorIndex) CShort(ColorIndex)))

        If ShouldPickLinetype Then AddAnyOf(typeVals, DxfCode.LinetypeName, LinetypeNames)

        'Special handling for Names.. Oh my, what an arse
        If ShouldPickName Then GetNamesAnalyze(nameObjIds)

        'Handle special checks for things with a Z
        If ShouldPickElevation Then AddElevationFilters(typeVals)

        'Handle special checks for CogoPts
        getCogoPtsAnalyze(cogoPtIds)


        ' Closes the group opened above with the same operator.
        If UseOrBetweenCriteria Then
            typeVals.Add(New TypedValue(DxfCode.Operator, "or>"))
        Else
            typeVals.Add(New TypedValue(DxfCode.Operator, "and>"))
        End If

        'Collect results
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ' SelectAll runs the filter over the drawing without prompting the user.
        Dim selFilt As SelectionFilter = New SelectionFilter(typeVals.ToArray)
        Dim results As PromptSelectionResult = ed.SelectAll(selFilt)

        Dim resultIDs As New List(Of ObjectId)

        ' Any status other than OK, including a filter that matches nothing, leaves only the name
        ' and point IDs added below.
        If results.Status = PromptStatus.OK Then
            resultIDs.AddRange(results.Value.GetObjectIds)
        Else
            resultIDs.Clear()
        End If

        'Add extras from CogoPts and Names
        resultIDs.AddRange(cogoPtIds)
        ' These IDs are appended without a check against the filter result or each other, so an
        ' object found twice is listed and counted twice.
        resultIDs.AddRange(nameObjIds)

        ' Sets the pickfirst selection, so the next command acts on these objects.
        ed.SetImpliedSelection(resultIDs.ToArray)

        If resultIDs.Count > 0 Then
            Return resultIDs.Count & " objects selected!"
        Else
            Return "No objects selected."
        End If

    End Function
    ''' <summary>
    ''' Adds the values, in order and each under the given type code, inside one &lt;or ... or&gt;
    ''' group, so they make a single term in which any one value is enough. An empty list adds
    ''' nothing.
    ''' </summary>
    Private Shared Sub AddAnyOf(Of T)(typeVals As List(Of TypedValue), typeCode As Integer, values As IEnumerable(Of T))
        If Not values.Any() Then Return
        typeVals.Add(New TypedValue(DxfCode.Operator, "<or"))
        For Each v As T In values
            ' TypedValue takes its value as an Object, so strings and the Short color numbers pass
            ' through the same generic loop.
            typeVals.Add(New TypedValue(typeCode, v))
        Next
        typeVals.Add(New TypedValue(DxfCode.Operator, "or>"))
    End Sub
    ''' <summary>
    ''' Finds COGO points through the point group engine: a temporary group gets a query, is
    ''' updated, read and then erased. The group is opened ForWrite, so the caller must have a
    ''' transaction that allows writing.
    ''' </summary>
    Private Shared Sub getCogoPtsAnalyze(ByRef cogoPtIds As List(Of ObjectId))

        'Check if any cogopts have been added, resulting in a positive result, since cogopts are not actually in the drawing
        If RawDescriptionValues.Count > 0 Or DescriptionValues.Count > 0 Or NumberValues.Count > 0 Then

            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument

            'Create Point Group to use for query
            Dim ptGroup As PointGroup = TryCast(civDoc.PointGroups.Add(Guid.NewGuid.ToString).GetObject(OpenMode.ForWrite), PointGroup)

            'Create query and associate with point group
            Dim cpq As New StandardPointGroupQuery

            ' Each list is joined with commas into the query's include text, e.g. numbers
            ' "12","40" give "12,40"; a list whose flag is off adds nothing even though its count
            ' opened this block.
            If ShouldPickDescription Then
                If DescriptionValues.Count > 0 Then
                    cpq.IncludeFullDescriptions = String.Join(",", DescriptionValues.ToArray)
                End If
            End If

            If ShouldPickRawDescription Then
                If RawDescriptionValues.Count > 0 Then
                    cpq.IncludeRawDescriptions = String.Join(",", RawDescriptionValues.ToArray)
                End If
            End If

            If ShouldPickNumber Then
                If NumberValues.Count > 0 Then
                    cpq.IncludeNumbers = String.Join(",", NumberValues.ToArray)
                End If
            End If

            ' The query takes effect only after Update, which fills the group from the drawing's
            ' points.
            ptGroup.SetQuery(cpq)
            ptGroup.Update()

            'Get point numbers. Don't have to check the UseOrBetweenCriteria variable as it is true, but just in case if things change

            For Each CpNumber In ptGroup.GetPointNumbers

                ' Point numbers map back to ObjectIds through the document's CogoPoints
                ' collection.
                cogoPtIds.Add(civDoc.CogoPoints.GetPointByPointNumber(CpNumber))

            Next

            ' Erasing the temporary group leaves the drawing's point groups as they were; its GUID
            ' name kept it from clashing with an existing group.
            ptGroup.Erase()

        End If

    End Sub
    ''' <summary>
    ''' Matches each NameValues entry against every named object from GetNamesInDrawing. A leading
    ''' and trailing * means contains, a leading * means ends-with and a trailing * means
    ''' starts-with. All * are removed before comparing, so "A*B*" tests StartsWith("AB"), and
    ''' "A*B", with a * only in the middle, matches nothing.
    ''' </summary>
    Private Shared Sub GetNamesAnalyze(ByRef nameObjIds As List(Of ObjectId))


        For Each nameStr As String In NameValues


            If nameStr.Contains("*") Then

                ' "*" alone leaves an empty string, and Contains("") is true, so it matches every
                ' named object.
                If nameStr.StartsWith("*") And nameStr.EndsWith("*") Then

                    'Contains

                    Dim cleanStr As String = nameStr.Replace("*", "")

                    Dim nmIds = From n As NameInDrawing In GetNamesInDrawing Where n.Name.Contains(cleanStr) Select n.ObjId
                    Dim lst As List(Of ObjectId) = nmIds.ToList

                    nameObjIds.AddRange(lst)

                ElseIf nameStr.StartsWith("*") Then

                    'EndsWith

                    Dim cleanStr As String = nameStr.Replace("*", "")

                    Dim nmIds = From n As NameInDrawing In GetNamesInDrawing Where n.Name.EndsWith(cleanStr) Select n.ObjId
                    Dim lst As List(Of ObjectId) = nmIds.ToList

                    nameObjIds.AddRange(lst)

                ElseIf nameStr.EndsWith("*") Then

                    'StartsWith

                    Dim cleanStr As String = nameStr.Replace("*", "")

                    Dim nmIds = From n As NameInDrawing In GetNamesInDrawing Where n.Name.StartsWith(cleanStr) Select n.ObjId
                    Dim lst As List(Of ObjectId) = nmIds.ToList

                    nameObjIds.AddRange(lst)

                End If

            Else

                ' Without a wildcard the whole name must equal the entry.
                Dim nmIds = From n As NameInDrawing In GetNamesInDrawing Where n.Name = nameStr Select n.ObjId
                Dim lst As List(Of ObjectId) = nmIds.ToList

                nameObjIds.AddRange(lst)

            End If

        Next

    End Sub
    ''' <summary>
    ''' Turns each ElevationValues entry into a term of the outer filter group that tests the
    ''' elevation group code. Each relational operator applies to the value right after it, so it is
    ''' added just before its number.
    ''' </summary>
    Public Shared Sub AddElevationFilters(ByRef typeVals As List(Of TypedValue))

        'Esentially assumption: someone wants to filter SOMETHING in the elevation range 

        For Each ElevationVal As String In ElevationValues

            ' The search for the separating dash starts at index 1, so a leading minus sign is
            ' never taken for it: "-5-10" gives dashAt 2, and "-5--2" gives dashAt 2 with parts
            ' "-5" and "-2".
            Dim dashAt As Integer = If(ElevationVal.Length > 1, ElevationVal.IndexOf("-"c, 1), -1)
            ' Text with < or > is a comparison even when it holds a dash, e.g. ">-3" goes to the
            ' ">" branch with -3.
            If dashAt > 0 AndAlso Not ElevationVal.Contains("<") AndAlso Not ElevationVal.Contains(">") Then

                'This is a range
                Dim vals As List(Of String) = {ElevationVal.Substring(0, dashAt), ElevationVal.Substring(dashAt + 1)}.Where(Function(v) v.Length > 0).ToList

                ' A range needs two parts after the split, so "5-" leaves one part and adds no
                ' filter at all. A leading dash is a sign, and the text after the separating dash
                ' is the upper bound.
                If vals.Count > 1 Then

                    ' The and-group keeps both bounds as one term; loose inside an outer or-group
                    ' they would be two alternatives that together match any elevation. E.g. "2-8"
                    ' adds >= 2 and <= 8.
                    typeVals.Add(New TypedValue(DxfCode.Operator, "<or"))
                    typeVals.Add(New TypedValue(DxfCode.Operator, "<and"))
                    typeVals.Add(New TypedValue(DxfCode.Operator, ">="))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, vals(0).ToDouble))
                    typeVals.Add(New TypedValue(DxfCode.Operator, "<="))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, vals(1).ToDouble))
                    typeVals.Add(New TypedValue(DxfCode.Operator, "and>"))
                    typeVals.Add(New TypedValue(DxfCode.Operator, "or>"))

                End If

            ElseIf ElevationVal.Contains("<") Then

                ' Trim strips operator characters from both ends only, so "<=12.5" and "=<12.5"
                ' both give "<=" and 12.5.
                If ElevationVal.Contains("=") Then

                    typeVals.Add(New TypedValue(DxfCode.Operator, "<="))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, ElevationVal.Trim("<"c, ">"c, "="c).ToDouble))

                Else

                    typeVals.Add(New TypedValue(DxfCode.Operator, "<"))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, ElevationVal.Trim("<"c, ">"c, "="c).ToDouble))

                End If

            ElseIf ElevationVal.Contains(">") Then

                ' ">=4" gives ">=" and 4, ">4" gives ">" and 4; text with no operator or dash
                ' falls to the exact match below.
                If ElevationVal.Contains("=") Then

                    typeVals.Add(New TypedValue(DxfCode.Operator, ">="))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, ElevationVal.Trim("<"c, ">"c, "="c).ToDouble))

                Else

                    typeVals.Add(New TypedValue(DxfCode.Operator, ">"))
                    typeVals.Add(New TypedValue(DxfCode.Elevation, ElevationVal.Trim("<"c, ">"c, "="c).ToDouble))

                End If

            Else

                'Has to just be a double

                typeVals.Add(New TypedValue(DxfCode.Elevation, ElevationVal.ToDouble))

            End If

        Next

    End Sub
    ''' <summary>
    ''' Lets the user pick objects and adds their values to the list of every flag that is set,
    ''' skipping values already listed, so repeated picks grow the lists without duplicates. Each
    ''' object is used late-bound as Object, and CheckProperty confirms by reflection that a
    ''' property exists before it is read.
    ''' </summary>
    Public Shared Sub GetObjectProperties()

        Dim editor As Editor =
        Application.DocumentManager.MdiActiveDocument.Editor

        Dim pso As New PromptSelectionOptions()

        pso.MessageForAdding = Environment.NewLine &
        "Select objects to use: "

        pso.MessageForRemoval = Environment.NewLine &
        "Select objects to remove from selection: "

        Dim psr As PromptSelectionResult = editor.GetSelection(pso)

        ' A cancelled or empty pick leaves every list as it was.
        If psr.Status = PromptStatus.OK Then

            Dim selIds() As ObjectId = psr.Value.GetObjectIds

            For Each selObjId As ObjectId In selIds

                ' GetObject needs a transaction already started by the caller; none is opened
                ' here.
                Dim selObj As Object = selObjId.GetObject(OpenMode.ForRead)

                ' The DXF class name comes from the ObjectId, so it is collected before the opened
                ' object is checked.
                If ShouldPickObjectName And Not DxfNames.Contains(selObjId.ObjectClass.DxfName) Then DxfNames.Add(selObjId.ObjectClass.DxfName)

                If selObj IsNot Nothing Then

                    ' Only objects whose DXF name starts with "insert", block references, give a
                    ' block name.
                    If ShouldPickBlockName And selObjId.ObjectClass.DxfName.ToLower.StartsWith("insert") Then
                        Dim blRef As BlockReference = TryCast(selObj, BlockReference)
                        If Not BlockNames.Contains(blRef.Name) Then BlockNames.Add(blRef.Name)
                    End If

                    ' Each property sits in its own Try, so a getter that throws skips only that
                    ' value and the rest of the object is still read; late-bound values are stored
                    ' as text, e.g. color index 1 as "1".
                    If ShouldPickColor And CheckProperty(selObj, "Color") Then
                        Try
                            If Not ColorIndexes.Contains(selObj.Color.ColorIndex) Then ColorIndexes.Add(selObj.Color.ColorIndex)
                        Catch ex As Exception

                        End Try
                    End If

                    If ShouldPickDimensionStyle And CheckProperty(selObj, "DimensionStyle") Then
                        Try
                            If Not DimensionStyleNames.Contains(selObj.DimensionStyle) Then DimensionStyleNames.Add(selObj.DimensionStyle)
                        Catch ex As Exception

                        End Try
                    End If

                    ' The elevation is stored as plain number text, which AddElevationFilters
                    ' later treats as an exact value.
                    If ShouldPickElevation And CheckProperty(selObj, "Elevation") Then
                        Try
                            If Not ElevationValues.Contains(selObj.Elevation) Then ElevationValues.Add(selObj.Elevation)
                        Catch ex As Exception

                        End Try
                    End If

                    If ShouldPickLayerName And CheckProperty(selObj, "Layer") Then
                        Try
                            If Not LayerNames.Contains(selObj.Layer) Then LayerNames.Add(selObj.Layer)
                        Catch ex As Exception

                        End Try
                    End If

                    If ShouldPickLinetype And CheckProperty(selObj, "Linetype") Then
                        Try
                            If Not LinetypeNames.Contains(selObj.Linetype) Then LinetypeNames.Add(selObj.Linetype)
                        Catch ex As Exception

                        End Try
                    End If

                    If ShouldPickName And CheckProperty(selObj, "Name") Then
                        Try
                            If Not NameValues.Contains(selObj.Name) Then NameValues.Add(selObj.Name)
                        Catch ex As Exception

                        End Try
                    End If

                    If ShouldPickTextStyle And CheckProperty(selObj, "TextStyle") Then
                        Try
                            If Not TextStyleNames.Contains(selObj.TextStyle) Then TextStyleNames.Add(selObj.TextStyle)
                        Catch ex As Exception

                        End Try
                    End If

                    ' Description, raw description and number are read only from COGO points,
                    ' recognised by DXF name.
                    If (ShouldPickDescription Or ShouldPickRawDescription Or ShouldPickNumber) And selObjId.ObjectClass.DxfName.ToLower.Contains("aecc_cogo_point") Then
                        Try
                            Dim cogoPt As CogoPoint = TryCast(selObj, CogoPoint)

                            If ShouldPickDescription And Not DescriptionValues.Contains(cogoPt.FullDescription) Then DescriptionValues.Add(cogoPt.FullDescription)

                            If ShouldPickRawDescription And Not RawDescriptionValues.Contains(cogoPt.RawDescription) Then RawDescriptionValues.Add(selObj.RawDescription)

                            ' Numbers are kept as text so they can be joined into the point
                            ' group's IncludeNumbers.
                            If ShouldPickNumber And Not NumberValues.Contains(cogoPt.PointNumber.ToString) Then NumberValues.Add(cogoPt.PointNumber.ToString)

                        Catch ex As Exception

                        End Try
                    End If

                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the distinct DXF class names of all objects in the drawing, cached in
    ''' ObjectTypesInDrawing. Only a successful selection is cached, so a failed SelectAll is tried
    ''' again on the next call.
    ''' </summary>
    Public Shared Function GetObjectTypesInDrawing() As List(Of String)

        Dim objList As New List(Of String)

        ' Returns the shared list itself, so a caller that changes it changes the cache.
        If ObjectTypesInDrawing.Count > 0 Then Return ObjectTypesInDrawing

        'Get selection of all objects in drawing
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim results As PromptSelectionResult = ed.SelectAll

        If results.Status = PromptStatus.OK Then

            Dim objIds() As ObjectId = results.Value.GetObjectIds

            Dim objClasses = From o As ObjectId In objIds
                             Select o.ObjectClass.DxfName

            objList = objClasses.Distinct.ToList

            ObjectTypesInDrawing = objList

        End If

        Return objList

    End Function
    ''' <summary>
    ''' Reads every layer name into both the cache and a local list; the first call returns the
    ''' local list and later calls the cache, which hold the same names.
    ''' </summary>
    Public Shared Function GetLayersInDrawing() As List(Of String)

        Dim layLst As New List(Of String)

        If LayersInDrawing.Count > 0 Then Return LayersInDrawing

        Dim mdiObj As Autodesk.AutoCAD.ApplicationServices.Document
        Dim dbObj As Database
        Dim edObj As Editor

        mdiObj = Application.DocumentManager.MdiActiveDocument

        dbObj = mdiObj.Database
        edObj = mdiObj.Editor

        Dim layerTable As LayerTable
        layerTable = TryCast(dbObj.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)

        Dim layerList As New List(Of String)

        For Each index As ObjectId In layerTable
            Dim layTabRec As LayerTableRecord
            layTabRec = CType(index.GetObject(OpenMode.ForRead), LayerTableRecord)

            ' A record whose name can't be added is skipped and the loop goes on.
            Try
                LayersInDrawing.Add(layTabRec.Name)
                layLst.Add(layTabRec.Name)
            Catch
            End Try

        Next

        Return layLst

    End Function
    ''' <summary>
    ''' Follows the pattern of GetLayersInDrawing but keeps the TextStyleTableRecord objects;
    ''' GetTextStylesFromUser lists their Name.
    ''' </summary>
    Public Shared Function GetTextStylesInDrawing() As List(Of TextStyleTableRecord)

        Dim textStyleLst As New List(Of TextStyleTableRecord)

        If TextStylesInDrawing.Count > 0 Then Return TextStylesInDrawing

        Dim mdiObj As Autodesk.AutoCAD.ApplicationServices.Document
        Dim dbObj As Database
        Dim edObj As Editor

        mdiObj = Application.DocumentManager.MdiActiveDocument

        dbObj = mdiObj.Database
        edObj = mdiObj.Editor

        Dim textStyleTable As TextStyleTable
        textStyleTable = TryCast(dbObj.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)

        Dim layerList As New List(Of String)

        For Each ObjId As ObjectId In textStyleTable
            Dim textStyleRecord As TextStyleTableRecord = ObjId.GetObject(OpenMode.ForRead)
            Try
                TextStylesInDrawing.Add(textStyleRecord)
                textStyleLst.Add(textStyleRecord)
            Catch
            End Try

        Next

        Return textStyleLst

    End Function
    ''' <summary>
    ''' Follows the same pattern for dimension styles; GetDimStylesFromUser lists their Name.
    ''' </summary>
    Public Shared Function GetDimStylesInDrawing() As List(Of DimStyleTableRecord)

        Dim dimStyleLst As New List(Of DimStyleTableRecord)

        If DimStylesInDrawing.Count > 0 Then Return DimStylesInDrawing

        Dim mdiObj As Autodesk.AutoCAD.ApplicationServices.Document
        Dim dbObj As Database
        Dim edObj As Editor

        mdiObj = Application.DocumentManager.MdiActiveDocument

        dbObj = mdiObj.Database
        edObj = mdiObj.Editor

        Dim dimStyleTable As DimStyleTable
        dimStyleTable = TryCast(dbObj.DimStyleTableId.GetObject(OpenMode.ForRead), DimStyleTable)

        Dim layerList As New List(Of String)

        For Each ObjId As ObjectId In dimStyleTable
            Dim dimStyleRecord As DimStyleTableRecord = ObjId.GetObject(OpenMode.ForRead)
            Try
                DimStylesInDrawing.Add(dimStyleRecord)
                dimStyleLst.Add(dimStyleRecord)
            Catch
            End Try

        Next

        Return dimStyleLst

    End Function
    ''' <summary>
    ''' Collects every object in the drawing that has a public Name property, with its name, DXF
    ''' class and ObjectId, for GetNamesAnalyze and GetNamesFromUser; a cache holding entries is
    ''' returned as is.
    ''' </summary>
    Public Shared Function GetNamesInDrawing() As List(Of NameInDrawing)

        Dim nameLst As New List(Of NameInDrawing)

        If NamesInDrawing.Count > 0 Then Return NamesInDrawing

        'Get selection of all objects in drawing
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim results As PromptSelectionResult = ed.SelectAll

        If results.Status = PromptStatus.OK Then

            Dim objIds() As ObjectId = results.Value.GetObjectIds

            For Each objId As ObjectId In objIds
                Dim obj As Object = objId.GetObject(OpenMode.ForRead)

                ' Objects without a Name property are skipped, and one whose Name getter throws is
                ' dropped by the Catch.
                If CheckProperty(obj, "Name") Then
                    Try
                        Dim nmObj As New NameInDrawing
                        With nmObj
                            .Name = obj.Name
                            .DxfName = objId.ObjectClass.DxfName
                            .HumanName = .GetHumanName
                            .ObjId = objId
                        End With

                        NamesInDrawing.Add(nmObj)
                        nameLst.Add(nmObj)
                    Catch ex As Exception

                    End Try
                End If
            Next

        End If


        Return nameLst


    End Function
    ''' <summary>
    ''' Looks up a public property by exact, case-sensitive name on the runtime type, so a property
    ''' found only on a derived class still counts. obj must not be Nothing, and Type.GetProperty
    ''' throws AmbiguousMatchException when the type has more than one property of that name.
    ''' </summary>
    Public Shared Function CheckProperty(ByVal obj As Object, ByVal propertyy As String) As Boolean
        Dim objType As Type = obj.GetType()
        Return objType.GetProperty(propertyy) IsNot Nothing
    End Function
    ''' <summary>
    ''' Shows each criteria list in its box as comma-separated text; it reverses SplitTextValues, so
    ''' the two round-trip as long as no value contains a comma.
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
    ''' Only boxes listed in frm.TextBoxesChanged are parsed back, each replacing its whole list, so
    ''' values deleted from the text leave the criteria. The boxes are then rewritten from the
    ''' lists, which drops gaps such as the one in "A,,B". Clearing the change list keeps the same
    ''' edits from being applied again.
    ''' </summary>
    Public Shared Sub UpdateTextBoxesFromChanges(ByRef frm As frmSelectionSet)

        For Each Box As TextBox In frm.TextBoxesChanged
            ' The case labels must equal the control names on the form; a box with any other name
            ' is ignored.
            Select Case Box.Name
                Case "TextBoxSearchObjects"
                    SplitTextValues(DxfNames, Box.Text)
                Case "TextBoxSearchLayers"
                    SplitTextValues(LayerNames, Box.Text)
                Case "TextBoxSearchBlocks"
                    SplitTextValues(BlockNames, Box.Text)
                Case "TextBoxSearchTextStyles"
                    SplitTextValues(TextStyleNames, Box.Text)
                Case "TextBoxSearchDimensionStyles"
                    SplitTextValues(DimensionStyleNames, Box.Text)
                Case "TextBoxSearchColors"
                    SplitTextValues(ColorIndexes, Box.Text)
                Case "TextBoxSearchLinetypes"
                    SplitTextValues(LinetypeNames, Box.Text)
                Case "TextBoxSearchElevations"
                    SplitTextValues(ElevationValues, Box.Text)
                Case "TextBoxSearchDescriptions"
                    SplitTextValues(DescriptionValues, Box.Text)
                Case "TextBoxSearchRawDescriptions"
                    SplitTextValues(RawDescriptionValues, Box.Text)
                Case "TextBoxSearchNames"
                    SplitTextValues(NameValues, Box.Text)
                Case "TextBoxSearchNumbers"
                    SplitTextValues(NumberValues, Box.Text)
            End Select
        Next


        'Update Text boxes
        UpdateTextBoxes(frm)

        'Clear Collection
        frm.TextBoxesChanged.Clear()

    End Sub
    ''' <summary>
    ''' Builds a new list and, through ByRef, replaces the property passed in, because VB copies a
    ''' ByRef property argument back after the call. Empty entries are dropped but spaces are kept,
    ''' so "A, B" gives "A" and " B".
    ''' </summary>
    Private Shared Sub SplitTextValues(ByRef items As List(Of String), ByRef values As String)

        Dim vals As List(Of String) = values.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToList
        items = vals

    End Sub

#Region "Gather objects from user"


    ''' <summary>
    ''' Shows the AutoCAD color dialog and, on OK, adds the chosen ACI number as text unless it is
    ''' listed; Cancel changes nothing.
    ''' </summary>
    Public Shared Sub GetColorFromUser()

        Dim mdiObj As Autodesk.AutoCAD.ApplicationServices.Document
        Dim dbObj As Database
        Dim edObj As Editor

        mdiObj = Application.DocumentManager.MdiActiveDocument

        dbObj = mdiObj.Database
        edObj = mdiObj.Editor

        Dim cd As New ColorDialog
        Dim dr As DialogResult = cd.ShowDialog

        If dr = DialogResult.OK Then
            If Not ColorIndexes.Contains(cd.Color.ColorIndex) Then ColorIndexes.Add(cd.Color.ColorIndex)
        End If


    End Sub
    ''' <summary>
    ''' The linetype dialog returns an ObjectId, and its record is opened only to read the name,
    ''' which needs a caller's transaction.
    ''' </summary>
    Public Shared Sub GetLinetypeFromUser()

        Dim mdiObj As Autodesk.AutoCAD.ApplicationServices.Document
        Dim dbObj As Database
        Dim edObj As Editor

        mdiObj = Application.DocumentManager.MdiActiveDocument

        dbObj = mdiObj.Database
        edObj = mdiObj.Editor

        Dim ld As New LinetypeDialog
        Dim dr As DialogResult = ld.ShowDialog

        If dr = DialogResult.OK Then
            Dim linetypeRec As LinetypeTableRecord = TryCast(ld.Linetype.GetObject(OpenMode.ForRead), LinetypeTableRecord)
            If Not LinetypeNames.Contains(linetypeRec.Name) Then LinetypeNames.Add(linetypeRec.Name)
        End If


    End Sub
    ''' <summary>
    ''' Lists the drawing's distinct DXF class names and, on OK, adds each selected one not already
    ''' in DxfNames.
    ''' </summary>
    Public Shared Sub GetObjectsFromUser()

        Dim listFrm As New frmSelectionSetList

        For Each Obj As String In GetObjectTypesInDrawing()

            listFrm.ListBoxNames.Items.Add(Obj)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                Dim target As String = Selected

                If Not DxfNames.Contains(target) Then DxfNames.Add(target)

            Next

        End If


    End Sub
    ''' <summary>
    ''' Lists the drawing's layer names and, on OK, adds each selected one not already in
    ''' LayerNames.
    ''' </summary>
    Public Shared Sub GetLayersFromUser()

        Dim listFrm As New frmSelectionSetList

        For Each Lyr As String In GetLayersInDrawing()

            listFrm.ListBoxNames.Items.Add(Lyr)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                Dim target As String = Selected

                If Not LayerNames.Contains(target) Then LayerNames.Add(target)

            Next

        End If


    End Sub
    ''' <summary>
    ''' Takes its list from BlcksInDrawing, built in CleanHelper, rather than from a Get...InDrawing
    ''' call.
    ''' </summary>
    Public Shared Sub GetBlocksFromUser()

        Dim listFrm As New frmSelectionSetList

        For Each Blk As String In BlcksInDrawing.BlockNames

            listFrm.ListBoxNames.Items.Add(Blk)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                Dim target As String = Selected

                If Not BlockNames.Contains(target) Then BlockNames.Add(target)

            Next

        End If


    End Sub
    ''' <summary>
    ''' Lists names from the cached style records; only the chosen names go into TextStyleNames.
    ''' </summary>
    Public Shared Sub GetTextStylesFromUser()

        Dim listFrm As New frmSelectionSetList

        For Each TxSty As TextStyleTableRecord In GetTextStylesInDrawing()

            listFrm.ListBoxNames.Items.Add(TxSty.Name)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                Dim target As String = Selected

                If Not TextStyleNames.Contains(target) Then TextStyleNames.Add(target)

            Next

        End If


    End Sub
    ''' <summary>
    ''' Lists dimension style names from the cached records; only the chosen names go into
    ''' DimensionStyleNames.
    ''' </summary>
    Public Shared Sub GetDimStylesFromUser()

        Dim listFrm As New frmSelectionSetList

        For Each DiSty As DimStyleTableRecord In GetDimStylesInDrawing()

            listFrm.ListBoxNames.Items.Add(DiSty.Name)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                Dim target As String = Selected

                If Not DimensionStyleNames.Contains(target) Then DimensionStyleNames.Add(target)

            Next

        End If

    End Sub
    ''' <summary>
    ''' Lists NameInDrawing items ordered by DxfName, so objects of one class sit together. Only the
    ''' Name is kept, so choosing one object later selects every object with that exact name.
    ''' </summary>
    Public Shared Sub GetNamesFromUser()

        Dim listFrm As New frmSelectionSetList

        Dim orderedNames = From x As NameInDrawing In GetNamesInDrawing Order By x.DxfName
        Dim orderedNamesList As List(Of NameInDrawing) = orderedNames.ToList

        For Each nm As NameInDrawing In orderedNamesList

            listFrm.ListBoxNames.Items.Add(nm)

        Next

        Dim dr As DialogResult = listFrm.ShowDialog

        If dr = DialogResult.OK Then

            For Each Selected In listFrm.ListBoxNames.SelectedItems

                ' TryCast succeeds because the list box holds the NameInDrawing objects
                ' themselves.
                Dim target As NameInDrawing = TryCast(Selected, NameInDrawing)

                If Not NameValues.Contains(target.Name) Then NameValues.Add(target.Name)

            Next

        End If


    End Sub
#End Region


End Class
