' Extension methods on the Civil 3D document: they read styles, settings, surfaces, pipe networks,
' parts lists and point groups, and import surface label styles from other drawings. The lookups
' by name walk a style or object collection and return an ObjectId or object. Some return the
' first entry in the collection, some return Null, and some return Nothing when no name matches.
' The import functions open a drawing from disk and find the style there. They export the style
' into the drawing that was active at the call, then close the opened drawing without saving.
' GetPartsLists builds PartsListItem records, and GetPipePartSizes or GetStructurePartSizes fill
' in their sizes on demand.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil
Imports Autodesk.Civil.Settings
Imports CivilEssentials.SurfaceLabels
Imports ACAD = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Module CivilDocumentExtensions

    ''' <summary>
    ''' Maps each spot elevation label style's name to its ObjectId. Dictionary.Add throws an
    ''' ArgumentException if two styles share a name. ObjectId.GetObject opens through the
    ''' database's top transaction, so the caller must have one open.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceElevationLabelStyles(ByVal civDoc As CivilDocument) _
            As Dictionary(Of String, ObjectId)

        Dim dctLStyles As New Dictionary(Of String, ObjectId)
        For Each objId As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SpotElevationLabelStyles
            ' Each entry is opened read-only, only to read its Name for the dictionary key.
            Dim lbStyle As LabelStyle = objId.GetObject(OpenMode.ForRead)
            dctLStyles.Add(lbStyle.Name, objId)
        Next
        Return dctLStyles
    End Function

    ''' <summary>
    ''' Imports one spot elevation label style, by name, from the drawing at dwgPathAndName into the
    ''' current drawing. Returns False when the file does not exist. Returns True once the export
    ''' commits. An AutoCAD runtime exception is written to the command line, and the function then
    ''' falls through to VB's default of False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceElevationLabelStyleFromDrawing(ByVal civDoc As CivilDocument,
                                                             ByRef dwgPathAndName As String,
                                                             ByVal styleName As String) As Boolean
        Try
            Dim acDocs As DocumentCollection = ACAD.DocumentManager
            ' The target database is captured before Open, so the export goes to the drawing that
            ' was active when the function was called.
            Dim acCurDb As Database = ACAD.DocumentManager.MdiActiveDocument.Database
            Dim docExist As Boolean = IO.File.Exists(dwgPathAndName)
            If docExist = True Then
                ' The second argument is False, so the drawing is not opened read-only. The
                ' Finally block discards it, so nothing in the source file is saved.
                Dim newDocument As Document = acDocs.Open(dwgPathAndName, False)
                Try
                Using tr As Transaction = newDocument.Database.TransactionManager.StartTransaction
                    ' The Civil document is read from CivilApplication.ActiveDocument after Open,
                    ' so the style is looked up in whichever drawing is active at that point.
                    Dim civDoc2 As CivilDocument = CivilApplication.ActiveDocument
                    Dim labelStyleId As ObjectId = civDoc2.Styles.LabelStyles _
                        .SurfaceLabelStyles.SpotElevationLabelStyles.Item(styleName)
                    Dim lstyle As LabelStyle = labelStyleId.GetObject(OpenMode.ForRead)
                    ' Override means a style of the same name already in the current drawing is
                    ' replaced by the imported one.
                    lstyle.ExportTo(acCurDb, StyleConflictResolverType.Override)
                    tr.Commit()
                    ' Return sits inside Using, so the transaction is committed and disposed, and
                    ' the Finally block closes the source drawing, before the caller receives
                    ' True.
                    Return True
                End Using
                Finally
                    newDocument.CloseAndDiscard
                End Try
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ACAD.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Imports the slope and spot elevation label styles listed in dwgLabelsToGet into the current
    ''' drawing. The list must hold at least one entry. Its first entry's DrawingName picks the
    ''' single source drawing for every entry, so entries naming other drawings are still looked up
    ''' in that one. False and error handling work as in GetSurfaceElevationLabelStyleFromDrawing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceLabelStylesFromDrawing(ByVal civDoc As CivilDocument,
                                                             ByRef dwgLabelsToGet _
                                                             As List(Of CivilEssentials.SurfaceLabels.DrawingSurfaceLabel)) As Boolean
        Try
            Dim acDocs As DocumentCollection = ACAD.DocumentManager
            Dim acCurDb As Database = ACAD.DocumentManager.MdiActiveDocument.Database
            Dim docExist As Boolean = IO.File.Exists(dwgLabelsToGet.Item(0).DrawingName)
            If docExist = True Then
                Dim newDocument As Document = acDocs.Open(dwgLabelsToGet.Item(0).DrawingName, False)
                Try
                Using tr As Transaction = newDocument.Database.TransactionManager.StartTransaction
                    'used to use newDocument.CivilDocument, could not get to return correct document data.
                    Dim civDoc2 As CivilDocument = CivilApplication.ActiveDocument
                    For Each lbl In dwgLabelsToGet
                        ' LabelType picks the style collection. Only "AeccDbSurfaceSlopeLabel" and
                        ' "AeccDbSurfaceElevLabel" are handled, and any other type is passed over
                        ' without a message.
                        Select Case lbl.LabelType
                            Case "AeccDbSurfaceSlopeLabel"
                                ' Membership is tested with the entry's stored ObjectId, but the
                                ' style is then fetched by StyleName. An entry whose ObjectId is
                                ' not in the source collection is skipped.
                                If civDoc2.Styles.LabelStyles _
                                        .SurfaceLabelStyles.SlopeLabelStyles.Contains(lbl.StyleObjId) Then
                                    Dim labelStyleId As ObjectId = civDoc2.Styles.LabelStyles _
                                        .SurfaceLabelStyles.SlopeLabelStyles.Item(lbl.StyleName)
                                    Dim lstyle As LabelStyle = labelStyleId.GetObject(OpenMode.ForRead)
                                    ' Each matching style is exported with Override, so if two
                                    ' entries name the same style, it is simply exported twice.
                                    lstyle.ExportTo(acCurDb, StyleConflictResolverType.Override)
                                End If

                            Case "AeccDbSurfaceElevLabel"
                                If civDoc2.Styles.LabelStyles _
                                        .SurfaceLabelStyles.SpotElevationLabelStyles.Contains(lbl.StyleObjId) Then
                                    Dim labelStyleId As ObjectId = civDoc2.Styles.LabelStyles _
                                        .SurfaceLabelStyles.SpotElevationLabelStyles.Item(lbl.StyleName)
                                    Dim lstyle As LabelStyle = labelStyleId.GetObject(OpenMode.ForRead)
                                    lstyle.ExportTo(acCurDb, StyleConflictResolverType.Override)
                                End If
                        End Select
                    Next
                    ' One commit covers all the exports. An exception partway through skips the
                    ' commit, goes to the Catch, and leaves the function returning False.
                    tr.Commit()
                    Return True
                End Using
                Finally
                    newDocument.CloseAndDiscard
                End Try
            Else
                Return False
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ACAD.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Looks up a marker style by name. If the lookup throws an AutoCAD runtime exception, for
    ''' example because no style is called "Missing", the first marker style (index 0) is returned
    ''' instead, so the result is never Null when at least one marker style exists.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMarkerStyleObjIdByName(ByVal civDoc As CivilDocument, ByVal markerStyleName As String) As ObjectId
        Dim mStyleId As ObjectId
        Try
            mStyleId = civDoc.Styles.MarkerStyles(markerStyleName)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            mStyleId = civDoc.Styles.MarkerStyles(0)
        End Try
        Return mStyleId
    End Function
    ''' <summary>
    ''' Same fallback pattern for profile view station elevation label styles. An unknown name
    ''' yields the collection's first style.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProfileViewStaElevLabelStyleObjIdByName(ByVal civDoc As CivilDocument,
                                                               ByVal styleName As String) As ObjectId
        Dim sSOid As ObjectId
        Try
            sSOid = civDoc.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles(styleName)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            sSOid = civDoc.Styles.LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles(0)
        End Try
        Return sSOid
    End Function

    ''' <summary>
    ''' Maps slope label style names to ObjectIds, with the same duplicate-name and transaction
    ''' rules as GetSurfaceElevationLabelStyles.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceSlopeLabelStyles(ByVal civDoc As CivilDocument) _
            As Dictionary(Of String, ObjectId)

        Dim dctLStyles As New Dictionary(Of String, ObjectId)
        For Each objId As ObjectId In civDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
            Dim lbStyle As LabelStyle = objId.GetObject(OpenMode.ForRead)
            dctLStyles.Add(lbStyle.Name, objId)
        Next
        Return dctLStyles
    End Function

    ''' <summary>
    ''' Maps general note label style names to ObjectIds. Unlike the other enumerations, it opens
    ''' its own transaction on the working database so GetObject has one.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetGeneralNoteLabelStyles(ByVal civDoc As CivilDocument) _
            As Dictionary(Of String, ObjectId)

        Dim dctLStyles As New Dictionary(Of String, ObjectId)
        ' The transaction is never committed, so disposing it aborts it. Only reads happen inside
        ' it, so nothing is lost.
        Using tr As Transaction =
            HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each objId As ObjectId In civDoc.Styles.LabelStyles.GeneralNoteLabelStyles
                Dim lbStyle As LabelStyle = objId.GetObject(OpenMode.ForRead)
                dctLStyles.Add(lbStyle.Name, objId)
            Next
        End Using
        Return dctLStyles
    End Function
    ''' <summary>
    ''' Returns the named general note label style, or the collection's first style when Contains
    ''' finds no such name.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetGeneralNoteLabelStyleObjId(ByVal civDoc As CivilDocument,
                                                  ByRef lblStyleName As String) As ObjectId
        If civDoc.Styles.LabelStyles.GeneralNoteLabelStyles.Contains(lblStyleName) Then
            Return civDoc.Styles.LabelStyles.GeneralNoteLabelStyles.Item(lblStyleName)
        Else
            'General Note Label Style not found. Return standard GeneralNoteLabelStyle
            Return civDoc.Styles.LabelStyles.GeneralNoteLabelStyles.Item(0)
        End If

    End Function

    ''' <summary>
    ''' Returns the spot elevation label style that the add-spot-elevation-label command settings
    ''' hold as their default.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceElevationDefaultStyleId(ByVal civDoc As CivilDocument) As ObjectId
        Dim settingsNames As SettingsSurface _
                = civDoc.Settings.GetSettings(Of SettingsCmdAddSurfaceSpotElevLabel)()
        Return settingsNames.Styles.SurfaceSpotElevationLabelStyleId.Value
    End Function

    ''' <summary>
    ''' Returns the slope label style held as the default in the add-slope-label command settings.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceSlopeDefaultStyleId(ByVal civDoc As CivilDocument) As ObjectId
        Dim settingsNames As SettingsSurface _
                = civDoc.Settings.GetSettings(Of SettingsCmdAddSurfaceSlopeLabel)()
        Return settingsNames.Styles.SurfaceSlopeLabelStyleId.Value
    End Function
    ''' <summary>
    ''' Returns the ObjectId of the first surface, in GetSurfaceIds order, whose Name equals
    ''' surfName. Returns ObjectId.Null when none does.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceObjIdByName(ByVal civDoc As CivilDocument, ByVal surfName As String) _
            As ObjectId

        For Each oId As ObjectId In civDoc.GetSurfaceIds()
            ' TryCast yields Nothing for an id that does not open as a Surface, and the Nothing
            ' check then passes over that id.
            Dim surface = TryCast(oId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            If Not surface Is Nothing Then
                If surface.Name = surfName Then
                    Return oId
                End If
            End If
        Next
        Return Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
    End Function
    ''' <summary>
    ''' Searches every pipe network's structures in order and returns the first Structure whose Name
    ''' equals strName. Returns Nothing when no structure matches.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetStructureByName(ByVal civDoc As CivilDocument, ByVal strName As String) _
            As Autodesk.Civil.DatabaseServices.Structure

        For Each netId As ObjectId In civDoc.GetPipeNetworkIds()
            Dim oNetwork As Autodesk.Civil.DatabaseServices.Network = TryCast(netId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
            If Not oNetwork Is Nothing Then
                For Each strId As ObjectId In oNetwork.GetStructureIds()
                    Dim struct = TryCast(strId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure)
                    If struct.Name = strName Then
                        Return struct
                    End If
                Next
            End If

        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Slope label counterpart of GetSurfaceElevationLabelStyleFromDrawing. It keeps the same
    ''' steps: capture the current database, open the file, look up the style in the active Civil
    ''' document, export with Override, commit, and discard the opened drawing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfaceSlopeLabelStyleFromDrawing(ByVal civDoc As CivilDocument,
                                                             ByRef dwgPathAndName As String,
                                                             ByVal styleName As String) As Boolean
        Try
            Dim acDocs As DocumentCollection = ACAD.DocumentManager
            Dim acCurDb As Database = ACAD.DocumentManager.MdiActiveDocument.Database
            Dim docExist As Boolean = IO.File.Exists(dwgPathAndName)
            If docExist = True Then
                Dim newDocument As Document = acDocs.Open(dwgPathAndName, False)
                Try
                Using tr As Transaction = newDocument.Database.TransactionManager.StartTransaction
                    Dim civDoc2 As CivilDocument = CivilApplication.ActiveDocument
                    Dim labelSlopeStyleId As ObjectId = civDoc2.Styles.LabelStyles _
                        .SurfaceLabelStyles.SlopeLabelStyles.Item(styleName)
                    Dim lstyle As LabelStyle = labelSlopeStyleId.GetObject(OpenMode.ForRead)
                    lstyle.ExportTo(acCurDb, StyleConflictResolverType.Override)
                    tr.Commit()
                    Return True
                End Using
                Finally
                    newDocument.CloseAndDiscard
                End Try
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ACAD.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds one PartsListItem per parts list, holding the names and ObjectIds of its pipe
    ''' families and structure families. Part sizes are not read here. Callers fill them per family
    ''' with GetPipePartSizes or GetStructurePartSizes, as GetNullStructureObjectIdInfo does.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPartsLists(ByVal civDoc As CivilDocument) As List(Of PartsListItem)
        Dim pL As New List(Of PartsListItem)
        Dim partsLists As PartsListCollection = civDoc.Styles.PartsListSet
        For Each oId As ObjectId In partsLists
            Dim prtListItem As New PartsListItem
            Dim oPartsList As PartsList = TryCast(oId.GetObject(OpenMode.ForRead), PartsList)
            DebugProc.ddebug(2, "GetPartsLists - oPartsList:" & oPartsList.Name & "ObjID: " & oPartsList.ObjectId.ToString)
            prtListItem.ObjId = oId
            prtListItem.Name = oPartsList.Name
            Dim pipeFamilyIds As ObjectIdCollection = oPartsList.GetPartFamilyIdsByDomain(DomainType.Pipe)
            For Each pfId As ObjectId In pipeFamilyIds
                Dim oPartFamily As PartFamily = TryCast(pfId.GetObject(OpenMode.ForRead), PartFamily)
                ' The families come from GetPartFamilyIdsByDomain(Pipe), and the Domain test keeps
                ' only those that report Pipe themselves.
                If oPartFamily.Domain = DomainType.Pipe Then
                    DebugProc.ddebug(2, "GetPartsLists -     oPartFamily :" &
                                     oPartFamily.Name & " ObjID:" & oPartFamily.ObjectId.ToString)
                    Dim prtFamily As New PartFamilyItem
                    prtFamily.Name = oPartFamily.Name
                    prtFamily.ObjId = oPartFamily.ObjectId
                    prtListItem.PipeList.Add(prtFamily)
                End If
            Next
            Dim structureFamilyIds As ObjectIdCollection = oPartsList.GetPartFamilyIdsByDomain(DomainType.Structure)
            For Each pfId As ObjectId In structureFamilyIds
                Dim oPartFamily As PartFamily = TryCast(pfId.GetObject(OpenMode.ForRead), PartFamily)
                ' Same double filter for structures: only families whose Domain is Structure reach
                ' StructureList.
                If oPartFamily.Domain = DomainType.Structure Then
                    Dim prtFamily As New PartFamilyItem
                    prtFamily.Name = oPartFamily.Name
                    prtFamily.ObjId = oPartFamily.ObjectId
                    prtListItem.StructureList.Add(prtFamily)
                End If
            Next
            pL.Add(prtListItem)
        Next
        Return pL
    End Function
    ''' <summary>
    ''' Populates the Pipe section Sizes in a partfamily
    ''' </summary>
    ''' <param name="civDoc">Active CivilDocument</param>
    ''' <param name="partFamilyObjId">ObjectId of part to work with</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub GetPipePartSizes(ByVal civDoc As CivilDocument, ByVal partFamilyObjId As ObjectId,
                              ByRef partFamily As PartFamilyItem)
        ' Sizes are read by index, from 0 to PartSizeCount - 1. A family with no sizes leaves
        ' partFamily.Sizes as it was.
        Dim prF As PartFamily = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily)
        Dim ed As Editor = ACAD.DocumentManager.MdiActiveDocument.Editor
        For pP As Integer = 0 To prF.PartSizeCount - 1
            ' Any exception while reading one size is swallowed, so that size is left out of Sizes
            ' and the loop moves on to the next index.
            Try
                Dim prtSizeItem As New PartSizeItem
                Dim oID As ObjectId = prF(pP)
                ' An erased size id cannot be opened. It is reported on the command line and
                ' skipped.
                If oID.IsErased Then
                    ed.WriteMessage(Environment.NewLine & "Unable to find Part Size for Part Family: " & partFamily.Name)
                    Continue For
                End If
                Dim oPs As PartSize = TryCast(oID.GetObject(OpenMode.ForRead), PartSize)
                prtSizeItem.Name = oPs.Name
                prtSizeItem.FamilyObjId = partFamilyObjId
                'This may not be the best way to do this by relying on exception handling
                Try
                    ' The flag is set to True before the diameter read. If PipeInnerDiameter is
                    ' absent and the read throws, the Catch resets it to False and reads height
                    ' and width, the rectangular data, instead.
                    prtSizeItem.IsRoundPipeOrStructure = True
                    prtSizeItem.InnerDia = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value)
                Catch
                    Try
                        prtSizeItem.IsRoundPipeOrStructure = False
                        ' If height or width is also missing, the inner Catch swallows the error
                        ' and the size is still added, with whatever dimensions were read.
                        prtSizeItem.Height = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerHeight).Value)
                        prtSizeItem.InnerWidth = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerWidth).Value)
                    Catch
                    End Try
                End Try
                ' ObjId is set after the size data is read, so a failure before this point skips
                ' the Add.
                prtSizeItem.ObjId = oPs.ObjectId
                partFamily.Sizes.Add(prtSizeItem)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Populates the Structure section Sizes in a partfamily
    ''' </summary>
    ''' <param name="civDoc">Active CivilDocument</param>
    ''' <param name="partFamilyObjId">ObjectId of part to work with</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub GetStructurePartSizes(ByVal civDoc As CivilDocument, ByVal partFamilyObjId As ObjectId,
                              ByRef partFamily As PartFamilyItem)
        ' Structure counterpart of GetPipePartSizes. It has no outer Try, so an exception opening
        ' a size propagates to the caller instead of skipping that size.
        Dim prF As PartFamily = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily)
        Dim ed As Editor = ACAD.DocumentManager.MdiActiveDocument.Editor
        For pP As Integer = 0 To prF.PartSizeCount - 1
            Dim prtSizeItem As New PartSizeItem
            Dim oID As ObjectId = prF(pP)
            If oID.IsErased Then
                ed.WriteMessage(Environment.NewLine & "Unable to find Part Size for Part Family: " & partFamily.Name)
                Continue For
            End If
            Dim oPs As PartSize = TryCast(oID.GetObject(OpenMode.ForRead), PartSize)
            prtSizeItem.Name = oPs.Name
            prtSizeItem.ObjId = oPs.ObjectId
            prtSizeItem.FamilyObjId = partFamilyObjId
            ' Round is decided by whether StructInnerDiameter can be read. The flag is set to True
            ' only after that read succeeds. On failure it becomes False, and inner width and
            ' length are read instead.
            Try
                prtSizeItem.InnerDia = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerDiameter).Value)
                prtSizeItem.IsRoundPipeOrStructure = True
            Catch
                ' A size with none of these fields is still added, with only Name, ObjId and
                ' FamilyObjId set.
                Try
                    prtSizeItem.IsRoundPipeOrStructure = False
                    prtSizeItem.InnerWidth = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerWidth).Value)
                    prtSizeItem.InnerLength = CDbl(oPs.SizeDataRecord.GetDataFieldBy(PartContextType.StructInnerLength).Value)
                Catch
                End Try
            End Try
            partFamily.Sizes.Add(prtSizeItem)
        Next
    End Sub
    ''' <summary>
    ''' Finds Structure > Null Structure > Null Structure as an objectid, also returns 1st Size Part's ObjectId in the dataobject list
    ''' </summary>
    ''' <param name="civDoc">Active CivilDocument</param>
    ''' <param name="prtsList">List of PartsListItems</param>
    ''' <param name="structureNullFamilyId">".IsNull will allow us to see if this is a success</param>
    ''' <param name="structureNullSizeId">".IsNull will allow us to see if this is a success</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub GetNullStructureObjectIdInfo(ByVal civDoc As CivilDocument, ByRef prtsList As List(Of PartsListItem),
                              ByRef structureNullFamilyId As ObjectId, ByRef structureNullSizeId As ObjectId)
        'List may already be populated but if not populate here.
        If prtsList.Count = 0 Then
            ' Because prtsList is ByRef, the parts lists built here replace the caller's empty
            ' list, so a later call can reuse them.
            prtsList = GetPartsLists(civDoc)
        End If
        For Each pL In prtsList
            For Each pF In pL.StructureList
                ' The match is on the lowercased name, so "Null Structure" and "NULL STRUCTURE"
                ' both match. The first matching family across all parts lists wins.
                If pF.Name.ToLower = "null structure" Then
                    structureNullFamilyId = pF.ObjId
                    ' Sizes are loaded only when the family has none yet. Sizes(0) then requires
                    ' the family to have at least one size that loaded.
                    If pF.Sizes.Count = 0 Then
                        GetStructurePartSizes(civDoc, structureNullFamilyId, pF)
                    End If
                    structureNullSizeId = pF.Sizes(0).ObjId
                    ' When no family matches, neither ByRef output is assigned, so callers must
                    ' set both to Null beforehand for the IsNull test to work.
                    Exit Sub
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Gets a point group from the document based on a groupname
    ''' </summary>
    ''' <param name="civDoc">The Active Civil Document</param>
    ''' <param name="ptGroupName">Point Group Name to search for</param>
    ''' <returns>ObjectId if found if not returns .NULL</returns>
    ''' <remarks>If the point gruop is not found an attempt is made to add it to the document</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPointGroupByName(ByVal civDoc As CivilDocument, ByVal ptGroupName As String) As ObjectId
        ' An existing group of that name is returned. Otherwise a new group is added under that
        ' name and its id returned. Any exception is swallowed, and the function result then stays
        ' at the default ObjectId.
        Try
            If civDoc.PointGroups.Contains(ptGroupName) Then
                GetPointGroupByName = civDoc.PointGroups.Item(ptGroupName)
            Else
                GetPointGroupByName = civDoc.PointGroups.Add(ptGroupName)
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Determine if the drawing is Imperial or Metric by checking the drawing unit settings within civil3d
    ''' </summary>
    ''' <param name="civDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsMetricDrawing(ByVal civDoc As CivilDocument) As Boolean

        Dim myUnitType As Autodesk.Civil.Settings.DrawingUnitType =
            civDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits
        ' Only DrawingUnitType.Meters counts as metric. Every other unit setting returns False.
        Return (myUnitType = Autodesk.Civil.Settings.DrawingUnitType.Meters)
    End Function
    ''' <summary>
    ''' Gets a list of Profile View ObjectIds in the Civil3d drawing
    ''' </summary>
    ''' <param name="civDoc">Active Civil3d Document</param>
    ''' <returns>List(ObjectId) of Profile Views in the drawing</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProfileViewObjIds(ByVal civDoc As CivilDocument) As List(Of ObjectId)
        Dim oIds As New List(Of ObjectId)
        ' GetAlignmentIds gives every alignment in the drawing, siteless ones included, so each
        ' profile view is listed once.
        For Each aId As ObjectId In civDoc.GetAlignmentIds()
            Dim align As Alignment = TryCast(aId.GetObject(OpenMode.ForRead), Alignment)
            ' Each alignment's profile view ids are appended in alignment order, so the list is
            ' grouped by alignment.
            oIds.AddRange(align.GetProfileViewIds().ToList)
        Next
        Return oIds
    End Function
    ''' <summary>
    ''' Gets the surface style in the Civil3d drawing with the fewest visible plan components
    ''' </summary>
    ''' <param name="civDoc">Active Civil3d Document</param>
    ''' <returns>ObjectId of the surface style, ObjectId.Null if there are none</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHideSurfaceStyle(ByVal civDoc As CivilDocument) As ObjectId

        Dim targetStyleId As ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        ' The visible-component count starts at Double.MaxValue, so the first style examined
        ' always becomes the initial candidate.
        Dim MinVisible As Double = Double.MaxValue
        For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In civDoc.Styles.SurfaceStyles
            Dim styleId As ObjectId = id
            Dim numVisible As Double = 0
            Dim surfSt As SurfaceStyle = TryCast(styleId.GetObject(OpenMode.ForRead), SurfaceStyle)
            ' Counts which of the 12 plan display components are visible, from 0 to 12.
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Boundary).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Directions).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Elevations).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Gridded).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.MajorContour).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.MinorContour).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Points).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.SlopeArrows).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Slopes).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Triangles).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.UserContours).Visible Then numVisible += 1
            If surfSt.GetDisplayStylePlan(SurfaceDisplayStyleType.Watersheds).Visible Then numVisible += 1

            ' The strict < keeps the earliest style on a tie. With A=3, B=1 and C=1 visible, B is
            ' returned. No surface styles means Null.
            If numVisible < MinVisible Then
                targetStyleId = styleId
                MinVisible = numVisible
            End If

        Next

        Return targetStyleId
    End Function
    ''' <summary>
    ''' Gets a list of surface ObjectIds in the Civil3d drawing
    ''' </summary>
    ''' <param name="civDoc">Active Civil3d Document</param>
    ''' <returns>List(AcadListItem) of surfaces in the drawing</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSurfacesList(ByVal civDoc As CivilDocument) As List(Of AcadListItem)
        ' Adds one AcadListItem per surface id, in GetSurfaceIds order, holding the surface's name
        ' and ObjectId.
        Dim surfList As New List(Of AcadListItem)
        For Each oId As ObjectId In civDoc.GetSurfaceIds()
            Dim itm As New AcadListItem
            Dim surf As Autodesk.Civil.DatabaseServices.Surface = TryCast(oId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            itm.Name = surf.Name
            itm.ObjId = oId
            surfList.Add(itm)
        Next
        Return surfList
    End Function

    ''' <summary>
    ''' Gets a style collection from the drawing by its property name
    ''' </summary>
    ''' <param name="civDoc">Current Drawing</param>
    ''' <param name="styleCollectionName">Name of the style collection property</param>
    ''' <returns>The style collection, Nothing if it is not a style collection</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetStyleCollectionByName(ByVal civDoc As CivilDocument,
                                    ByVal styleCollectionName As String) As Autodesk.Civil.DatabaseServices.Styles.StyleCollectionBase
        Dim scb As Autodesk.Civil.DatabaseServices.Styles.StyleCollectionBase
        ' A name beginning "GetSurveyLabelStyles()" is looked up on the survey label styles object
        ' instead of on Styles. "GetSurveyLabelStyles().X" becomes "X" once the prefix and its dot
        ' are removed.
        If styleCollectionName.StartsWith("GetSurveyLabelStyles()") Then
            Dim sTemp As String = styleCollectionName.Replace("GetSurveyLabelStyles().", "")
            scb = TryCast(civDoc.Styles.LabelStyles.GetSurveyLabelStyles().GetPropValue(sTemp), Autodesk.Civil.DatabaseServices.Styles.StyleCollectionBase)
        Else
            ' Any other name is read by GetPropValue from Styles. TryCast gives Nothing when that
            ' value is not a StyleCollectionBase.
            scb = TryCast(civDoc.Styles().GetPropValue(styleCollectionName), Autodesk.Civil.DatabaseServices.Styles.StyleCollectionBase)
        End If
        Return scb
    End Function
    ''' <summary>
    ''' Return a list(pressurepipes) from a given network name
    ''' </summary>
    ''' <param name="civDoc">active civil3d document</param>
    ''' <param name="networkName">name of the network to return pipes from</param>
    ''' <returns>list of pressure pipes</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPressureNetworkPipes(ByVal civDoc As CivilDocument, ByVal networkName As String) As List(Of Autodesk.Civil.DatabaseServices.PressurePipe)
        Dim pipes As New List(Of Autodesk.Civil.DatabaseServices.PressurePipe)
        ' The pressure pipe extension is called in shared form, passing civDoc explicitly.
        For Each oId As ObjectId In Autodesk.Civil.ApplicationServices.CivilDocumentPressurePipesExtension.GetPressurePipeNetworkIds(civDoc)
            Dim ppn As Autodesk.Civil.DatabaseServices.PressurePipeNetwork = TryCast(oId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PressurePipeNetwork)
            ' Only the first pressure network with this exact name is used. Its pipes are returned
            ' at once, and the remaining networks are not searched.
            If (ppn.Name = networkName) Then
                For Each pipeId As ObjectId In ppn.GetPipeIds
                    Dim pp As Autodesk.Civil.DatabaseServices.PressurePipe = TryCast(pipeId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PressurePipe)
                    pipes.Add(pp)
                Next
                Return pipes
            End If
        Next
        ' No network of that name exists, so the list is returned empty rather than Nothing.
        Return pipes
    End Function
End Module
