' Extension methods on CivilDocument that look up styles, surfaces, structures, parts-list data,
' point groups, profile views and pressure pipes in the current drawing, and copy surface label
' styles out of another drawing file. Many lookups open objects through ObjectId.GetObject without
' starting a transaction, so the caller needs one open on the drawing; the general note style
' lookup starts its own. Parts-list data is built in stages: GetPartsLists builds lists and
' families with empty size lists, and the part-size methods append sizes to a family on demand, as
' GetNullStructureObjectIdInfo does. Option Compare Text makes every = and Select Case string
' comparison here case-insensitive.
Option Compare Text

Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Module CivilDocumentExtensions
    ''' <summary>
    ''' Maps each spot elevation label style name to its id by opening every style for read, so the
    ''' caller must already have a transaction open. Two styles with the same name would make
    ''' Dictionary.Add throw, because the dictionary compares keys ordinally, not under Option
    ''' Compare Text.
    ''' </summary>
    <Extension> _
    Public Function GetSurfaceElevationLabelStyles(ByVal civDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim labelStyles As New Dictionary(Of String, ObjectId)
        For Each labelStyleId As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles
            Dim labelStyle As LabelStyle = CType(labelStyleId.GetObject(OpenMode.ForRead), LabelStyle)
            labelStyles.Add(labelStyle.Name, labelStyleId)
        Next
        Return labelStyles
    End Function

#Region "Style Methods from external drawing"
    ''' <summary>
    ''' Copies one named spot elevation label style into the drawing that was active at call time,
    ''' after opening the given file. Returns True after the commit and False when the file does not
    ''' exist. It also yields False when the Catch swallows an AutoCAD runtime exception, because
    ''' the function then ends without a Return and gives the Boolean default.
    ''' </summary>
    <Extension()> _
    Public Function GetSurfaceElevationLabelStyleFromDrawing(ByVal civDoc As CivilDocument, ByRef dwgPathAndName As String, ByVal styleName As String) As Boolean
        Try
            Dim docColl As DocumentCollection = Application.DocumentManager
            ' Captured before the Open call, so the export target is the database that was active
            ' when the method was entered, not the drawing about to be opened.
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            If IO.File.Exists(dwgPathAndName) Then
                Dim openDoc As Document = docColl.Open(dwgPathAndName, False)
                Try
                Using t As Transaction = openDoc.Database.TransactionManager.StartTransaction
                    ' The style is looked up by name through CivilApplication.ActiveDocument.
                    ' Override makes it replace any style of the same name already in db.
                    CType(CivilApplication.ActiveDocument.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles(styleName).GetObject(OpenMode.ForRead), LabelStyle).ExportTo(db, StyleConflictResolverType.Override)
                    t.Commit()
                    Return True
                End Using
                Finally
                    ' Runs on success, on failure and after the Return inside the Using, so the
                    ' opened file is always closed and its in-memory changes are dropped.
                    openDoc.CloseAndDiscard()
                End Try
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Uses the same export pattern as the single-style version, but for a batch of labels that all
    ''' come from the drawing named by the first entry. The list must hold at least one entry,
    ''' because reading item 0 of an empty list raises an exception that the AutoCAD-only Catch does
    ''' not handle.
    ''' </summary>
    <Extension()> _
    Public Function GetSurfaceLabelStylesFromDrawing(ByVal civDoc As CivilDocument, ByRef dwgLabelsToGet As List(Of SurfaceLabels.DrawingSurfaceLabel)) As Boolean
        Try
            Dim docColl As DocumentCollection = Application.DocumentManager
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            If IO.File.Exists(dwgLabelsToGet(0).DrawingName) Then
                Dim openDoc As Document = docColl.Open(dwgLabelsToGet(0).DrawingName, False)
                Try
                Using t As Transaction = openDoc.Database.TransactionManager.StartTransaction
                    Dim targetDoc As CivilDocument = CivilApplication.ActiveDocument
                    For Each strLbl As SurfaceLabels.DrawingSurfaceLabel In dwgLabelsToGet
                        ' Label types are matched as strings, case-insensitively under Option
                        ' Compare Text, and entries of any other type are skipped without error.
                        Select Case strLbl.LabelType
                            Case "AeccDbSurfaceSlopeLabel"
                                ' Presence is tested with the entry's style object id, but the
                                ' style is then fetched by the entry's style name, so each entry
                                ' needs both fields filled in.
                                If targetDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles.Contains(strLbl.StyleObjId) Then
                                    CType(targetDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles(strLbl.StyleName).GetObject(OpenMode.ForRead), LabelStyle).ExportTo(db, StyleConflictResolverType.Override)
                                End If
                            Case "AeccDbSurfaceElevLabel"
                                If targetDoc.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles.Contains(strLbl.StyleObjId) Then
                                    CType(targetDoc.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles(strLbl.StyleName).GetObject(OpenMode.ForRead), LabelStyle).ExportTo(db, StyleConflictResolverType.Override)
                                End If
                        End Select
                    Next
                    ' Reached only after the loop finishes, so an export that throws skips the
                    ' commit and the method returns False.
                    t.Commit()
                    Return True
                End Using
                Finally
                    openDoc.CloseAndDiscard()
                End Try
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function
#End Region


    ''' <summary>
    ''' This function gets the object id for the specified marker style name.
    ''' </summary>
    ''' <returns>ObjectId of the specified marker style, or collection default.</returns>
    <Extension()> _
    Public Function GetMarkerStyleObjIdByName(ByVal civDoc As CivilDocument, ByVal markerStyleName As String) As ObjectId
        ' When the name is not in the collection, the indexer throws and the style at index 0 is
        ' returned instead. For example, asking for a name the drawing lacks gives the first
        ' marker style, whatever its name.
        Try
            Return civDoc.Styles.MarkerStyles(markerStyleName)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return civDoc.Styles.MarkerStyles(0)
        End Try
    End Function

    ''' <summary>
    ''' This function gets the object id for the specified profile view station elevation label style name.
    ''' </summary>
    ''' <returns>ObjectId of the specified profile view station elevation label style, or collection default.</returns>
    <Extension()> _
    Public Function GetProfileViewStaElevLabelStyleObjIdByName(ByVal civDoc As CivilDocument, ByVal styleName As String) As ObjectId
        ' Uses the same fallback as the marker lookup: a station elevation style name that is not
        ' found gives the id at index 0.
        Try
            Return civDoc.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles(styleName)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return civDoc.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles(0)
        End Try
    End Function

    ''' <returns>Returns a dictionary of surface slope label styles.</returns>
    <Extension> _
    Public Function GetSurfaceSlopeLabelStyles(ByVal civDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        ' Works like the spot elevation version, for slope label styles. Keys are the style names,
        ' and a duplicate name throws.
        Dim labelStyles As New Dictionary(Of String, ObjectId)
        For Each labelStyleId As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
            Dim labelStyle As LabelStyle = CType(labelStyleId.GetObject(OpenMode.ForRead), LabelStyle)
            labelStyles.Add(labelStyle.Name, labelStyleId)
        Next
        Return labelStyles
    End Function

    <Extension> _
    Public Function GetGeneralNoteLabelStyles(ByVal civDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim labelStyles As New Dictionary(Of String, ObjectId)
        ' Opens its own transaction on the working database so that GetObject works even when the
        ' caller has none. The transaction is disposed without a commit, which aborts it; the
        ' styles are only opened for read.
        Using HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each labelStyleId As ObjectId In civDoc.Styles.LabelStyles.GeneralNoteLabelStyles
                Dim labelStyle As LabelStyle = CType(labelStyleId.GetObject(OpenMode.ForRead), LabelStyle)
                labelStyles.Add(labelStyle.Name, labelStyleId)
            Next
        End Using
        Return labelStyles
    End Function


    <Extension> _
    Public Function GetGeneralNoteLabelStyleObjId(ByVal civDoc As CivilDocument, ByRef lblStyleName As String) As ObjectId
        ' Tests with Contains instead of catching an exception, and falls back to the style at
        ' index 0 when the name is absent. The ByRef string is only read.
        If civDoc.Styles.LabelStyles.GeneralNoteLabelStyles.Contains(lblStyleName) Then
            GetGeneralNoteLabelStyleObjId = civDoc.Styles.LabelStyles.GeneralNoteLabelStyles(lblStyleName)
        Else
            GetGeneralNoteLabelStyleObjId = civDoc.Styles.LabelStyles.GeneralNoteLabelStyles(0)
        End If
    End Function

    ''' <summary>
    ''' Returns object id of default label style for surface spot elevations.
    ''' </summary>
    <Extension()> _
    Public Function GetSurfaceElevationDefaultStyleId(ByVal civDoc As CivilDocument) As ObjectId
        ' Reads the default from the settings of the add-spot-elevation-label command, held in a
        ' SettingsSurface variable. Value unwraps the setting property to the style id currently
        ' configured for that command.
        Dim optionSet As SettingsSurface = civDoc.Settings.GetSettings(Of SettingsCmdAddSurfaceSpotElevLabel)()
        Return optionSet.Styles.SurfaceSpotElevationLabelStyleId.Value
    End Function

    ''' <summary>
    ''' Returns object id of default label style for surface slopes.
    ''' </summary>
    <Extension()> _
    Public Function GetSurfaceSlopeDefaultStyleId(ByVal civDoc As CivilDocument) As ObjectId
        ' Reads the slope label default from the add-slope-label command's settings in the same
        ' way.
        Dim optionSet As SettingsSurface = civDoc.Settings.GetSettings(Of SettingsCmdAddSurfaceSlopeLabel)()
        Return optionSet.Styles.SurfaceSlopeLabelStyleId.Value
    End Function


    <Extension()> _
    Public Function GetSurfaceObjIdByName(ByVal civDoc As CivilDocument, ByVal surfName As String) As ObjectId
        ' Scans surfaces in collection order and returns the first whose name matches
        ' case-insensitively, so "eg" finds a surface named "EG". Objects that are not a Surface
        ' are skipped, and ObjectId.Null means no match.
        For Each surfID As ObjectId In civDoc.GetSurfaceIds()
            Dim oSurface As Surface = TryCast(surfID.GetObject(OpenMode.ForRead), Surface)
            If Not oSurface Is Nothing Then
                If oSurface.Name = surfName Then
                    Return surfID
                End If
            End If
        Next
        Return ObjectId.Null
    End Function

    <Extension()> _
    Public Function GetStructureByName(ByVal civDoc As CivilDocument, ByVal strName As String) As [Structure]
        ' Walks each network from GetPipeNetworkIds and each structure in it, and returns the
        ' first structure whose name matches case-insensitively, or Nothing when none does.
        For Each networkId As ObjectId In civDoc.GetPipeNetworkIds()
            Dim oNetwork As Network = TryCast(networkId.GetObject(OpenMode.ForRead), Network)
            If Not oNetwork Is Nothing Then
                For Each strID As ObjectId In oNetwork.GetStructureIds
                    Dim oStructure As [Structure] = TryCast(strID.GetObject(OpenMode.ForRead), [Structure])
                    If oStructure.Name = strName Then Return oStructure
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Slope-style counterpart of GetSurfaceElevationLabelStyleFromDrawing, with the same return
    ''' values, the same target database and the same close-and-discard handling.
    ''' </summary>
    <Extension()> _
    Public Function GetSurfaceSlopeLabelStyleFromDrawing(ByVal civDoc As CivilDocument, ByRef dwgPathAndName As String, ByVal styleName As String) As Boolean
        Try
            Dim docColl As DocumentCollection = Application.DocumentManager
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            If IO.File.Exists(dwgPathAndName) Then
                Dim openDoc As Document = docColl.Open(dwgPathAndName, False)
                Try
                Using t As Transaction = openDoc.Database.TransactionManager.StartTransaction
                    CType(CivilApplication.ActiveDocument.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles(styleName).GetObject(OpenMode.ForRead), LabelStyle).ExportTo(db, StyleConflictResolverType.Override)
                    t.Commit()
                    Return True
                End Using
                Finally
                    openDoc.CloseAndDiscard()
                End Try
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds one PartsListItem per parts list, holding its pipe and structure families. Each
    ''' family's Sizes list is left for GetPipePartSizes or GetStructurePartSizes to fill.
    ''' </summary>
    <Extension()> _
    Public Function GetPartsLists(ByVal civDoc As CivilDocument) As List(Of PartsListItem)
        Dim CurPartsList As New List(Of PartsListItem)

        Dim objCatalog As PartsListCollection = civDoc.Styles.PartsListSet
        For Each objId As ObjectId In objCatalog
            Dim listItem As New PartsListItem
            Dim oPartsList As PartsList = TryCast(objId.GetObject(OpenMode.ForRead), PartsList)
            DebugProc.ddebug(2, "GetPartsLists - oPartsList:" & oPartsList.Name & "ObjID: " & oPartsList.ObjectId.ToString)
            listItem.ObjId = objId
            listItem.Name = oPartsList.Name
            ' Families are fetched per domain, and each family's own Domain is checked before it
            ' is added, so PipeList gets Pipe families and StructureList gets Structure families.
            Dim oIDList As ObjectIdCollection = oPartsList.GetPartFamilyIdsByDomain(Autodesk.Civil.DatabaseServices.DomainType.Pipe)
            For Each ofamId As ObjectId In oIDList
                Dim oPartFamily As PartFamily = TryCast(ofamId.GetObject(OpenMode.ForRead), PartFamily)
                If oPartFamily.Domain = Autodesk.Civil.DatabaseServices.DomainType.Pipe Then
                    DebugProc.ddebug(2, "GetPartsLists -     oPartFamily :" & oPartFamily.Name & " ObjID:" & oPartFamily.ObjectId.ToString)
                    Dim ofamItem As New PartFamilyItem
                    ofamItem.Name = oPartFamily.Name
                    ofamItem.ObjId = oPartFamily.ObjectId
                    listItem.PipeList.Add(ofamItem)
                End If

            Next

            Dim oStructIDList As ObjectIdCollection = oPartsList.GetPartFamilyIdsByDomain(Autodesk.Civil.DatabaseServices.DomainType.Structure)
            For Each ofamId As ObjectId In oStructIDList
                Dim oPartFamily As PartFamily = TryCast(ofamId.GetObject(OpenMode.ForRead), PartFamily)
                If oPartFamily.Domain = Autodesk.Civil.DatabaseServices.DomainType.Structure Then
                    Dim ofamItem As New PartFamilyItem
                    ofamItem.Name = oPartFamily.Name
                    ofamItem.ObjId = oPartFamily.ObjectId
                    listItem.StructureList.Add(ofamItem)
                End If
            Next

            CurPartsList.Add(listItem)
        Next

        Return CurPartsList
    End Function

    ''' <summary>
    ''' Appends a PartSizeItem to partFamily.Sizes for each size of the family that is not erased.
    ''' Calling it twice for the same family adds those sizes again.
    ''' </summary>
    <Extension()> _
    Public Sub GetPipePartSizes(ByVal civDoc As CivilDocument, ByVal partFamilyObjId As ObjectId, ByRef partFamily As PartFamilyItem)

        Dim objFamily As PartFamily = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        For i As Integer = 0 To (objFamily.PartSizeCount - 1)
            ' This Try covers the whole iteration, so a size that fails anywhere, for instance
            ' when the opened object is not a PartSize, is dropped silently and the loop moves on.
            Try
                Dim SizeItem As New PartSizeItem
                Dim SizeID As ObjectId = objFamily(i)
                ' An erased size id is reported on the command line and skipped instead of being
                ' opened.
                If SizeID.IsErased Then
                    ed.WriteMessage(System.Environment.NewLine & "Unable to find Part Size for Part Family: " & partFamily.Name)
                    Continue For
                End If
                Dim oSize As PartSize = TryCast(SizeID.GetObject(OpenMode.ForRead), PartSize)
                SizeItem.Name = oSize.Name
                SizeItem.FamilyObjId = partFamilyObjId

                ' Round pipes are detected by trying the inner diameter field.
                ' IsRoundPipeOrStructure is set True first; if the read throws, the Catch resets
                ' it to False and reads inner height and width instead. If that also throws, the
                ' size is still added with whatever dimensions were set.
                Try
                    SizeItem.IsRoundPipeOrStructure = True
                    SizeItem.InnerDia = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value)

                Catch

                    Try
                        SizeItem.IsRoundPipeOrStructure = False
                        SizeItem.Height = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerHeight).Value)
                        SizeItem.InnerWidth = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerWidth).Value)
                    Catch
                    End Try
                End Try
                SizeItem.ObjId = oSize.ObjectId

                partFamily.Sizes.Add(SizeItem)
            Catch
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Structure counterpart of GetPipePartSizes, with two differences. IsRoundPipeOrStructure is
    ''' set True only after the inner diameter is read, and there is no per-iteration Try, so a
    ''' failure outside the dimension reads reaches the caller.
    ''' </summary>
    <Extension()> _
    Public Sub GetStructurePartSizes(ByVal civDoc As CivilDocument, ByVal partFamilyObjId As ObjectId, ByRef partFamily As PartFamilyItem)

        Dim objFamily As PartFamily = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        For i As Integer = 0 To (objFamily.PartSizeCount - 1)
            Dim SizeItem As New PartSizeItem
            Dim SizeID As ObjectId = objFamily(i)
            If SizeID.IsErased Then
                ed.WriteMessage(System.Environment.NewLine & "Unable to find Part Size for Part Family: " & partFamily.Name)
                Continue For
            End If
            Dim oSize As PartSize = TryCast(SizeID.GetObject(OpenMode.ForRead), PartSize)
            SizeItem.Name = oSize.Name
            SizeItem.ObjId = oSize.ObjectId
            SizeItem.FamilyObjId = partFamilyObjId

            Try
                SizeItem.InnerDia = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerDiameter).Value)
                SizeItem.IsRoundPipeOrStructure = True
            Catch

                Try
                    SizeItem.IsRoundPipeOrStructure = False
                    ' Non-round structures fall back to inner width and length. If either read
                    ' fails, the fields keep their defaults and the size is still appended.
                    SizeItem.InnerWidth = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerWidth).Value)
                    SizeItem.InnerLength = CDbl(oSize.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerLength).Value)
                Catch
                End Try

            End Try
            partFamily.Sizes.Add(SizeItem)
        Next
    End Sub

    ''' <summary>
    ''' Finds the first structure family named "null structure", in any letter case, and returns its
    ''' id and the id of its first size through the ByRef arguments. If no family matches, both
    ''' arguments keep the values they came in with.
    ''' </summary>
    <Extension()> _
    Public Sub GetNullStructureObjectIdInfo(ByVal civDoc As CivilDocument, ByRef prtsList As List(Of PartsListItem), ByRef structureNullFamilyId As ObjectId, ByRef structureNullSizeId As ObjectId)
        '// Gets the ObjectID's for the Structure Null Part
        If prtsList.Count = 0 Then prtsList = civDoc.GetPartsLists
        ' An empty list passed in has just been replaced by a newly built one, and because
        ' prtsList is ByRef the caller's variable receives it.
        For Each objPartsList As PartsListItem In prtsList
            For Each objStrucFamily As PartFamilyItem In objPartsList.StructureList
                If objStrucFamily.Name.ToLower = "null structure" Then
                    structureNullFamilyId = objStrucFamily.ObjId
                    ' Sizes are loaded only when the family has none yet. A family that still has
                    ' no sizes afterwards makes Item(0) throw.
                    If objStrucFamily.Sizes.Count = 0 Then civDoc.GetStructurePartSizes(structureNullFamilyId, objStrucFamily)
                    structureNullSizeId = objStrucFamily.Sizes.Item(0).ObjId
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Return a given point group by name.  If group does not exist, this will create it. 
    ''' </summary>
    ''' <returns>point group object id.</returns>
    <Extension()> _
    Public Function GetPointGroupByName(ByVal civDoc As CivilDocument, ByVal ptGroupName As String) As ObjectId
        ' Returns the id of an existing group with that name, or adds a new group. Any exception
        ' ends the function early, leaving its return value at the default ObjectId.
        Try
            If civDoc.PointGroups.Contains(ptGroupName) Then
                GetPointGroupByName = civDoc.PointGroups.Item(ptGroupName)
            Else
                GetPointGroupByName = civDoc.PointGroups.Add(ptGroupName)
            End If
        Catch ex As System.Exception
            Exit Function
        End Try

    End Function

    <Extension()> _
    Public Function IsMetricDrawing(ByVal civDoc As CivilDocument) As Boolean
        ' True only when the drawing units are Meters; any other unit, such as feet, gives False.
        Return civDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = DrawingUnitType.Meters
    End Function

    <Extension()> _
    Public Function GetProfileViewObjIds(ByVal civDoc As CivilDocument) As List(Of ObjectId)
        Dim pvIdList As New List(Of ObjectId)
        ' GetAlignmentIds gives every alignment in the drawing, siteless ones included, so each
        ' profile view is listed once.
        For Each alignID As ObjectId In civDoc.GetAlignmentIds()
            ' Each alignment's profile view ids are appended in alignment order.
            Dim oAlign As Alignment = TryCast(alignID.GetObject(OpenMode.ForRead), Alignment)
            pvIdList.AddRange(oAlign.GetProfileViewIds.ToList)
        Next
        Return pvIdList
    End Function

    <Extension()> _
    Public Function GetSurfacesList(ByVal civDoc As CivilDocument) As List(Of AcadListItem)
        ' Pairs each surface's name with its id, in the order GetSurfaceIds returns them.
        Dim SurfacesList As New List(Of AcadListItem)
        For Each surfID As ObjectId In civDoc.GetSurfaceIds()
            Dim oSurface As AcadListItem = New AcadListItem
            Dim oSurf As Surface = TryCast(surfID.GetObject(OpenMode.ForRead), Surface)
            oSurface.Name = oSurf.Name
            oSurface.ObjId = surfID
            SurfacesList.Add(oSurface)
        Next
        Return SurfacesList
    End Function

    <Extension()> _
    Public Function GetStyleCollectionByName(ByVal civDoc As CivilDocument, ByVal styleCollectionName As String) As StyleCollectionBase
        ' Names starting with "GetSurveyLabelStyles()" are resolved on the object returned by
        ' LabelStyles.GetSurveyLabelStyles(); for example, "GetSurveyLabelStyles().X" becomes "X".
        ' Every other name is resolved on civDoc.Styles. StartsWith is a .NET culture comparison,
        ' so this check stays case-sensitive despite Option Compare Text. TryCast gives Nothing
        ' when the value is not a StyleCollectionBase.
        If styleCollectionName.StartsWith("GetSurveyLabelStyles()") Then
            Dim collectionName As String = styleCollectionName.Replace("GetSurveyLabelStyles().", "")
            Return TryCast(ObjectExtensions.GetPropValue(civDoc.Styles.LabelStyles.GetSurveyLabelStyles(), collectionName), StyleCollectionBase)
        Else
            Return TryCast(ObjectExtensions.GetPropValue(civDoc.Styles, styleCollectionName), StyleCollectionBase)
        End If
    End Function

    <Extension()> _
    Public Function GetPressureNetworkPipes(ByVal civDoc As CivilDocument, ByVal networkName As String) As List(Of PressurePipe)
        Dim pNPipes As New List(Of PressurePipe)
        ' Returns the pipes of the first pressure network whose name matches case-insensitively.
        ' When no network matches, the list comes back empty, not Nothing.
        For Each networkId As ObjectId In civDoc.GetPressurePipeNetworkIds
            Dim oNetwork As PressurePipeNetwork = TryCast(networkId.GetObject(OpenMode.ForRead), PressurePipeNetwork)
            If oNetwork.Name = networkName Then
                For Each pipeid As ObjectId In oNetwork.GetPipeIds
                    Dim oPP As PressurePipe = TryCast(pipeid.GetObject(OpenMode.ForRead), PressurePipe)
                    pNPipes.Add(oPP)
                Next
                Return pNPipes
            End If
        Next
        Return pNPipes
    End Function

End Module
