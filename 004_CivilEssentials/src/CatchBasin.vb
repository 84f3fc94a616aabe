' Lays out catch basins in a Civil 3D pipe network. The user picks a basin location and then an
' existing pipe or structure, and the code adds a structure and a connecting pipe whose elevations
' come from the cover surface and either a minimum slope or a clearance above the existing pipe.
' The interactive entry point opens a transaction and takes part settings from a per-document
' dialog cached in shared fields. It then dispatches to one of four elevation helpers, and each
' helper ends in the shared routine that adds the structure and pipe, sometimes after splitting
' the existing pipe with a new structure. The dialog lookup must run before part values are read,
' because it replaces the shared form, surface and cache. Separate helpers create named networks,
' structures and pipes from a family id and a diameter by picking the nearest part size. Option
' Compare Text makes every string equality test here case-insensitive, so values such as "slope",
' "Obvert" and network names match regardless of case.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class CatchBasin
#Region "Properties"
    ''' <summary>
    ''' Cover surface used for basin elevations. It is set from the dialog after OK, or looked up
    ''' again by the dialog's default surface name on later calls. When it is null or its surface
    ''' has been erased, the entry point forces the settings dialog again.
    ''' </summary>
    Public Shared Property SurfObjId As ObjectId
    Public Shared Property CoverError As String = "CoverError"
    Public Shared Property SurfaceSelectionError As String = "SurfaceSelectionError"
    ''' <summary>
    ''' Message text thrown by GetCBInsertionPoint when the point prompt ends with neither a point
    ''' nor a keyword, which includes the user pressing Enter.
    ''' </summary>
    Public Shared Property CBPointSelectionError As String = "CBPointSelectionError"

    Public Shared Property PipeNetworkPartValuesError As String = "PipeNetworkPartValuesError"
    ''' <summary>
    ''' Dialog for the active document, reassigned by HasCatchBasinFormInDict on every call. It is
    ''' Nothing after the user cancels a first-time dialog, and callers then fall back to a freshly
    ''' constructed PipeNetworkPartValues.
    ''' </summary>
    Public Shared Property CatchBasinForm As frmCatchBasin
    ''' <summary>
    ''' Cached dialogs keyed by document name. The whole dictionary is dropped when the active
    ''' document's unmanaged pointer differs from the one recorded in
    ''' CurrentCatchBasinFormUnmanagedObject.
    ''' </summary>
    Public Shared Property CatchBasinFormDict As Dictionary(Of String, frmCatchBasin)
    ''' <summary>
    ''' String form of the last active document's unmanaged pointer, kept only to detect a switch of
    ''' document.
    ''' </summary>
    Public Shared Property CurrentCatchBasinFormUnmanagedObject As String
    ''' <summary>
    ''' State for the pipe editor keyword. ObjId1 and HighestInv1 are written by the basin routine,
    ''' and ObjId2 and HighestInv2 by the pipe split; each elevation is the higher of that pipe's
    ''' two end Z values. Picking a new insertion point resets both ids to Nothing and both
    ''' elevations to Double.MinValue.
    ''' </summary>
    Public Shared Property PipeEditorPipeObjId1 As ObjectId
    Public Shared Property PipeEditorPipeObjId2 As ObjectId
    Public Shared Property PipeEditorPipeHighestInv1 As Double
    Public Shared Property PipeEditorPipeHighestInv2 As Double
#End Region

    ''' <summary>
    ''' Convenience overload that passes a null network, so the network is read from
    ''' existingStructureObjId and that id must name a real structure.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(ByRef startPoint As Point3d,
                                                        ByRef endPoint As Point3d,
                                                        ByRef existingStructureObjId As ObjectId,
                                                        helpTopic As String) As List(Of ObjectId)
        Return CreateCatchBasinAndStructure(startPoint,
                                            endPoint,
                                            existingStructureObjId,
                                            Nothing,
                                            helpTopic)
    End Function

    ''' <summary>
    ''' Adds a new structure at startPoint and a pipe from there to endPoint, connects the pipe end
    ''' to existingStructureObjId when one is given, and returns the pipe id followed by the
    ''' structure id. Both points sit half a pipe height below the built pipe line, because each Z
    ''' is raised by PipeInnerDiameterOrHeight / 2. An open transaction is needed because every
    ''' object is opened with GetObject.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(ByRef startPoint As Point3d,
                                                        ByRef endPoint As Point3d,
                                                        ByRef existingStructureObjId As ObjectId,
                                                        ByRef networkObjId As ObjectId,
                                                        ByRef helpTopic As String) As List(Of ObjectId)
        Dim listObjIDs As New List(Of ObjectId)
        Dim exstStructure As [Structure]
        ' When a structure is given, its network replaces networkObjId. The parameter is ByRef, so
        ' the caller's variable is overwritten as well.
        If Not existingStructureObjId = Nothing Then
            exstStructure = existingStructureObjId.GetObject(OpenMode.ForRead)
            networkObjId = exstStructure.NetworkId
        End If
        Dim myNetwork As Network = networkObjId.GetObject(OpenMode.ForWrite)
        ' Must run before CatchBasinForm is read, because it swaps in the form for the active
        ' document, or Nothing if the user cancels that document's first dialog.
        HasCatchBasinFormInDict(helpTopic)
        Dim pipeNetworkPartValues As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            pipeNetworkPartValues = New PipeNetworkPartValues()
        Else
            pipeNetworkPartValues = CatchBasinForm.pipeNtwkPartValues
        End If
        'Get structure family ID
        Dim structFamilyId As ObjectId = pipeNetworkPartValues.StructureFamilyId
        ' A missing structure family ends the call with an empty list, and nothing is added to the
        ' network.
        If structFamilyId = Nothing Then
            ''exit sub if no structure
            Return listObjIDs
        End If

        Dim structSizeId As ObjectId
        ' The structure is rotated to the pipe's plan direction: startPoint (0,0) and endPoint
        ' (10,10) give a vector angle of π/4. structSizeId receives the id of the new structure,
        ' not a size id.
        myNetwork.AddStructure(pipeNetworkPartValues.StructureFamilyId,
                                                        pipeNetworkPartValues.StructureSizeId,
                                                        startPoint,
                                                        New Point2d(startPoint.X, startPoint.Y) _
                                                            .GetVectorTo(New Point2d(endPoint.X,
                                                                                        endPoint.Y)).Angle,
                                                                         structSizeId,
                                                                         False, pipeNetworkPartValues.StructureNameDefault)
        Dim pipeObjId As ObjectId
        ' Raising both ends by half the inner height puts the pipe line at mid-height. With a
        ' height of 0.3 and startPoint.Z of 98.65, the pipe starts at Z 98.8.
        myNetwork.AddLinePipe(pipeNetworkPartValues.PipeFamilyId,
                               pipeNetworkPartValues.PipeSizeId,
                               New LineSegment3d(New Point3d(startPoint.X,
                                                            startPoint.Y,
                                                            startPoint.Z + pipeNetworkPartValues.PipeInnerDiameterOrHeight / 2),
                                                        New Point3d(endPoint.X,
                                                            endPoint.Y,
                                                            endPoint.Z + pipeNetworkPartValues.PipeInnerDiameterOrHeight / 2)),
                                   pipeObjId,
                                   False)

        'connect to structures
        Dim newcbPipe As Pipe = pipeObjId.GetObject(OpenMode.ForWrite)
        ' The start always joins the new structure. The end joins only when an existing structure
        ' was supplied; otherwise it stays free, for example when the split produced no structure.
        newcbPipe.ConnectToStructure(ConnectorPositionType.Start, structSizeId, True)
        If Not existingStructureObjId = Nothing Then
            newcbPipe.ConnectToStructure(ConnectorPositionType.End, existingStructureObjId, True)
        End If
        ' The rules are applied against the dialog's surface. A failure in either rule pass is
        ' written to the command line, and the pipe and structure are kept as placed.
        If pipeNetworkPartValues.ShouldApplyPipeRules Then
            Try
                newcbPipe.RefSurfaceId = CatchBasinForm.SurfaceObjId
                newcbPipe.ApplyRules()
                Dim newcbStruct As [Structure] = structSizeId.GetObject(OpenMode.ForWrite)
                newcbStruct.RefSurfaceId = CatchBasinForm.SurfaceObjId
                newcbStruct.ApplyRules()
            Catch ex As Exception
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Error appliying rules: " & ex.Message)
            End Try
        End If

        'record property for use in pipe editor
        PipeEditorPipeObjId1 = pipeObjId
        ' The higher end elevation is stored so that RunPipeEditor can order this pipe against the
        ' one recorded by the split.
        If newcbPipe.StartPoint.Z > newcbPipe.EndPoint.Z Then
            PipeEditorPipeHighestInv1 = newcbPipe.StartPoint.Z
        Else
            PipeEditorPipeHighestInv1 = newcbPipe.EndPoint.Z
        End If

        listObjIDs.Add(pipeObjId)
        listObjIDs.Add(structSizeId)
        ' Every returned part is added to each profile view returned by GetProfileViews. If no
        ' view comes back, this step is skipped.
        If pipeNetworkPartValues.ShouldAddToProfile Then
            Dim allProfileViews As List(Of ObjectId) = Application.DocumentManager _
                                                                    .MdiActiveDocument _
                                                                    .Editor _
                                                                    .GetProfileViews(Environment.NewLine &
          "Select profile views to draw pipes and structures in: ")
            If allProfileViews.Any() And listObjIDs.Any() Then
                'generate part list
                Dim partList As New List(Of Part)
                For Each p In listObjIDs
                    partList.Add(TryCast(p.GetObject(OpenMode.ForRead), Part))
                Next
                For Each p In allProfileViews
                    For Each pt In partList
                        pt.AddToProfileView(p)
                    Next
                Next
            End If
        End If
        Return listObjIDs
    End Function

    ''' <summary>
    ''' Breaks an existing pipe at endPoint. The original pipe is cut back to end at a new break
    ''' structure, and a new downstream pipe runs from that structure to the original end point and
    ''' structure, taking the original style and, where possible, its family and size. It returns
    ''' the break structure id followed by the new pipe id. Callers take index 0 as the structure to
    ''' connect to.
    ''' </summary>
    Public Shared Function SplitExistingPipe(ByRef endPoint As Point3d,
                                             ByRef existingPipeObjId As ObjectId,
                                             hlpTopic As String) As List(Of ObjectId)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim listObjIDs As New List(Of ObjectId)
        Dim existingCBPipe As Pipe = existingPipeObjId.GetObject(OpenMode.ForWrite)
        'get network
        Dim nwObjId As ObjectId = existingCBPipe.NetworkId
        Dim myNetwork As Network = nwObjId.GetObject(OpenMode.ForWrite)
        ' These views are read before the pipe is edited, so the new pipe and structure go into
        ' the same profile views that showed the original.
        Dim allPipeProfViews As ObjectIdCollection = existingCBPipe.GetProfileViewsDisplayingMe()
        HasCatchBasinFormInDict(hlpTopic)
        Dim pipeNtwkPartValues As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            pipeNtwkPartValues = New PipeNetworkPartValues(True)
        Else
            pipeNtwkPartValues = CatchBasinForm.pipeNtwkPartValues
        End If
        Dim downPipeStartPt As Point3d
        Dim downPipeObjId As ObjectId
        Dim breakStructObjId As ObjectId
        Dim styleId As ObjectId
        Dim structBreakDown As ObjectId
        Dim newDownPipe As Pipe
        ' Without a break-structure family nothing is changed and an empty list is returned, which
        ' leaves the caller's pipe end unconnected.
        If pipeNtwkPartValues.StructureBreakPipeFamilyId = Nothing Then
            'exit function if no structure
            Return listObjIDs
        End If
        ' The original end point and style are saved first because the end is moved below. The new
        ' downstream pipe finishes at this saved point.
        downPipeStartPt = existingCBPipe.EndPoint
        styleId = existingCBPipe.StyleId
        ' Reading EndStructureId is guarded. A failure counts as having no downstream structure,
        ' so the new pipe's end is later left unconnected.
        Try
            structBreakDown = existingCBPipe.EndStructureId
        Catch ex As System.Exception
            structBreakDown = Nothing
        End Try

        ' Detaching before the end point moves keeps the old downstream structure from staying
        ' attached to the shortened pipe.
        If Not existingCBPipe.EndStructureId = Nothing Then
            existingCBPipe.Disconnect(ConnectorPositionType.End)
        End If
        existingCBPipe.EndPoint = endPoint

        ' The break structure sits exactly at the split point with zero rotation. Its id is
        ' written into breakStructObjId, and the shortened pipe's end is then joined to it.
        myNetwork.AddStructure(pipeNtwkPartValues.StructureBreakPipeFamilyId,
                                pipeNtwkPartValues.StructureBreakPipeSizeId,
                                endPoint,
                                0, breakStructObjId, False, pipeNtwkPartValues.StructureBreakPipeNameDefault)
        existingCBPipe.ConnectToStructure(ConnectorPositionType.End, breakStructObjId, True)

        'get part family and size of the existing pipe
        Dim acadPipe As Object = existingCBPipe.AcadObject
        Dim downPipeFamilyId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(
            acadPipe.GetType().InvokeMember("PartFamily", System.Reflection.BindingFlags.GetProperty, Nothing, acadPipe, New Object() {}))
        Dim downPipeSizeId As ObjectId = pipeNtwkPartValues.GetPartSizeIdByInnerDiameter(downPipeFamilyId,
                                                                                        CDbl(existingCBPipe.PartData.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value),
                                                                                        "CLOSE")

        'Create downstream pipe
        Try
            ' If the network rejects that family or size, their names are printed and the pipe is
            ' made with the dialog's pipe family and size instead. A failure of that second
            ' attempt is not caught here.
            myNetwork.AddLinePipe(downPipeFamilyId,
                                   downPipeSizeId,
                                   New LineSegment3d(endPoint,
                                                  downPipeStartPt), downPipeObjId, False)
        Catch ex As System.Exception
            ed.WriteMessage(Environment.NewLine & "Unable to add pipe!")
            Dim existPF As PartFamily = downPipeFamilyId.GetObject(OpenMode.ForRead)
            ed.WriteMessage(Environment.NewLine & "Unable to use part family: " & existPF.Name)
            Dim existPS As PartSize = downPipeSizeId.GetObject(OpenMode.ForRead)
            ed.WriteMessage(Environment.NewLine & "Unable to use part size: " & existPS.Name)
            ed.WriteMessage(Environment.NewLine & "Using settings value instead.")
            myNetwork.AddLinePipe(pipeNtwkPartValues.PipeFamilyId,
                     pipeNtwkPartValues.PipeSizeId,
                     New LineSegment3d(endPoint,
                                    downPipeStartPt), downPipeObjId, False)

        End Try

        newDownPipe = downPipeObjId.GetObject(OpenMode.ForWrite)

        ' The new pipe starts at the break structure and, when one existed, ends at the original
        ' downstream structure. This restores the flow path through the split.
        newDownPipe.StyleId = styleId
        newDownPipe.ConnectToStructure(ConnectorPositionType.Start, breakStructObjId, True)

        If Not structBreakDown = Nothing Then
            newDownPipe.ConnectToStructure(ConnectorPositionType.End, structBreakDown, True)
        End If
        'add breaking structure to profile views
        Dim newDownStructure As Part
        ' newDownStructure is assigned only under ShouldAddStructure, and the loop below uses it
        ' only under the same flag.
        If pipeNtwkPartValues.ShouldAddStructure Then
            newDownStructure = TryCast(breakStructObjId.GetObject(OpenMode.ForRead), Part)
        End If

        For Each profViewId As ObjectId In allPipeProfViews
            newDownPipe.AddToProfileView(profViewId)
            If pipeNtwkPartValues.ShouldAddStructure Then
                newDownStructure.AddToProfileView(profViewId)
            End If
        Next
        ' The order matters: callers read index 0 as the break structure.
        listObjIDs.Add(breakStructObjId)
        listObjIDs.Add(downPipeObjId)

        'record property for use in pipe editor
        PipeEditorPipeObjId2 = downPipeObjId
        If newDownPipe.StartPoint.Z > newDownPipe.EndPoint.Z Then
            PipeEditorPipeHighestInv2 = newDownPipe.StartPoint.Z
        Else
            PipeEditorPipeHighestInv2 = newDownPipe.EndPoint.Z
        End If
        Return listObjIDs
    End Function

    ''' <summary>
    ''' Runs one catch-basin placement inside its own transaction. It ensures the settings and cover
    ''' surface exist, prompts for the insertion point and the pipe or structure to connect to, then
    ''' dispatches on the target type and PrioritySlopeOrDistance. It returns True after committing
    ''' and False when the connection pick is cancelled. It throws when settings are missing or the
    ''' point prompt ends without a point. elevTopPipe receives the value returned by the chosen
    ''' helper.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(ByVal IsFirstRun As Boolean, ByVal hlpTopic As String, ByRef elevTopPipe As Double) As Boolean
        'Gather new catch basin properties
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Using trans As Transaction = db.TransactionManager.StartTransaction
            'Check for errors
            HasCatchBasinFormInDict(hlpTopic)
            ' SurfObjId is shared and survives between runs, so the settings dialog is forced only
            ' while it is null or its surface has been erased.
            If SurfObjId = Nothing OrElse SurfObjId.IsErased Then 'this will be true if a catch basin hasn't been created yet in this session
                If Not GetCatchBasinInfo(hlpTopic) Then
                    Throw New Exception("Get Catch Basin Info")
                End If
            End If

            Dim pipeNtwkPartValues As PipeNetworkPartValues
            If CatchBasinForm Is Nothing Then
                pipeNtwkPartValues = New PipeNetworkPartValues(True)
            Else
                pipeNtwkPartValues = CatchBasinForm.pipeNtwkPartValues
            End If

            'get structure and check for null
            Dim structFamilyId As ObjectId = pipeNtwkPartValues.StructureFamilyId
            ' Throwing inside the Using block skips Commit, so the transaction is disposed
            ' uncommitted and its changes are discarded.
            If structFamilyId = Nothing Then
                'throw error if no structure id found
                Throw New Exception("No structure family ObjectId")
            End If

            'Get surface for checking of catch basin elevations
            Dim coverSurface = TryCast(SurfObjId.GetObject(OpenMode.ForRead), TinSurface)

            'Get catch basin centre near point for insertion of plan view block

            Dim endPT_at_Center = GetCBInsertionPoint(IsFirstRun, hlpTopic)

            Dim cbCoverElev As Double
            ' FindElevationAtXY throws for points off the surface, and a surface that is not a
            ' TinSurface leaves coverSurface as Nothing. Either case lands in the fallback. That
            ' fallback sets the points below relative to the picked Z: with Z 50, Cover 1.2 and
            ' height 0.3, cbCoverElev is 51.5, structurePt.Z is 50.3 and endPT_at_Center.Z is
            ' 50.15.
            Try
                cbCoverElev = coverSurface.FindElevationAtXY(endPT_at_Center.X, endPT_at_Center.Y)
            Catch ex As System.Exception
                'set cbCoverElev to any value... need to write message that not on surface
                ed.WriteMessage(Environment.NewLine & "Point not on surface")
                cbCoverElev = endPT_at_Center.Z + pipeNtwkPartValues.Cover + pipeNtwkPartValues.PipeInnerDiameterOrHeight
            End Try

            'Set the structure point
            Dim structurePt As New Point3d(endPT_at_Center.X, endPT_at_Center.Y, cbCoverElev - pipeNtwkPartValues.Cover) 'plan view catch basin center
            ' Example: surface 100.0, Cover 1.2, height 0.3 gives structurePt.Z 98.8 and
            ' endPT_at_Center.Z 98.65. structurePt is passed on as the helpers' endPT_at_Center,
            ' and endPT_at_Center as their endPT_at_Invert.
            endPT_at_Center = New Point3d(endPT_at_Center.X, endPT_at_Center.Y, cbCoverElev - pipeNtwkPartValues.Cover - pipeNtwkPartValues.PipeInnerDiameterOrHeight / 2) 'catch basin pipe invert at the middle of the pipe

            'with the catch basin's pipe defined go back into the database and get an existing pipe to connect to
            Dim endPT_at_Invert As Point3d
            ' endPT_at_Invert is filled with the picked point through ByRef, but only when the
            ' selection succeeds.
            Dim pipeOrStructureObjId As ObjectId = SelectPipeOrStructure(endPT_at_Invert)
            ' Returning here also leaves the Using block without Commit.
            If pipeOrStructureObjId = Nothing Then
                'exit if selection fails. Code that called this function assumes nothing has happend if Nothing is returned
                Return False
            End If

            'Determine if user wants to connect catch basin to structure or pipe
            If pipeOrStructureObjId.ObjectClass.DxfName.ToUpper = "AECC_STRUCTURE" Then
                ' The prompt allows only pipes and structures, so anything whose DXF name is not
                ' AECC_STRUCTURE is handled as a pipe. Any PrioritySlopeOrDistance other than
                ' "slope" selects the distance-above helpers.
                If pipeNtwkPartValues.PrioritySlopeOrDistance = "slope" Then
                    elevTopPipe = CreatePipeFromCatchBasinToExistingStructureBySlope(structurePt,
                                                                                     endPT_at_Center, pipeNtwkPartValues, pipeOrStructureObjId, coverSurface, ed, hlpTopic)
                Else
                    elevTopPipe = CreatePipeFromCatchBasinToExistingStructureByDistanceAbove(structurePt,
                                                                                             endPT_at_Center, pipeNtwkPartValues, pipeOrStructureObjId, coverSurface, ed, hlpTopic)
                End If
            Else
                If pipeNtwkPartValues.PrioritySlopeOrDistance = "slope" Then
                    elevTopPipe = CreatePipeFromCatchBasinToExistingPipeBySlope(structurePt,
                                              endPT_at_Center, pipeNtwkPartValues, pipeOrStructureObjId, endPT_at_Invert, coverSurface, ed, hlpTopic)
                Else
                    elevTopPipe = CreatePipeFromCatchBasinToExistingPipeByDistanceAbove(structurePt,
                                             endPT_at_Center, pipeNtwkPartValues, pipeOrStructureObjId, endPT_at_Invert, coverSurface, ed, hlpTopic)
                End If
            End If
            ' Commit is reached only when the chosen helper returns normally.
            trans.Commit()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Makes CatchBasinForm the dialog for the active document. The first time a document is used,
    ''' it shows a new modal dialog and caches it by document name, but only when the user clicks
    ''' OK. It returns True when a form is available, with SurfObjId set, and False when the user
    ''' cancelled, with CatchBasinForm left as Nothing. Any exception resets the cache, is printed
    ''' to the command line and is rethrown.
    ''' </summary>
    Private Shared Function HasCatchBasinFormInDict(hlpTopic As String) As Boolean
        Try

            'if form is taken from one document to the next, reset the dictionary
            Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            ' Comparing pointer strings detects that a different document is now active. On the
            ' first call the stored value is Nothing, and the dictionary is kept.
            If currentDoc.UnmanagedObject.ToString() <> CurrentCatchBasinFormUnmanagedObject And CurrentCatchBasinFormUnmanagedObject IsNot Nothing Then
                CatchBasinFormDict = Nothing
            End If
            CurrentCatchBasinFormUnmanagedObject = currentDoc.UnmanagedObject.ToString()

            'get current document
            Dim currentDocName As String = Application.DocumentManager.MdiActiveDocument.Name
            'check to see if form is in dictionary
            'create dictionary
            If CatchBasinFormDict Is Nothing Then
                CatchBasinFormDict = New Dictionary(Of String, frmCatchBasin)
            End If
            ' Cleared first so that a failed lookup cannot leave the previous document's form in
            ' place.
            CatchBasinForm = Nothing
            If Not CatchBasinFormDict.TryGetValue(currentDocName, CatchBasinForm) Then
                'document does not have a form, so create one and add it to the dictionary
                Dim partsListsL As List(Of PartsListItem) = GetPartsLists(Autodesk.Civil.ApplicationServices _
                                                                          .CivilApplication.ActiveDocument)

                CatchBasinForm = New frmCatchBasin(partsListsL, hlpTopic)
                ' Cleared before the dialog so that a cancel leaves no surface, which makes the
                ' entry point ask for the settings again.
                SurfObjId = Nothing
                If Application.ShowModalDialog(CatchBasinForm) = Windows.Forms.DialogResult.OK Then
                    SurfObjId = CatchBasinForm.SurfaceObjId
                    CatchBasinFormDict.Add(currentDocName, CatchBasinForm)
                    Return True
                Else
                    'user did not hit OK and canceled
                    CatchBasinForm = Nothing
                End If
            Else
                'document does have a form, get the surface ObjId in case it changed in the document
                SurfObjId = GetSurfaceObjIdByName(Autodesk.Civil.ApplicationServices _
                                                                        .CivilApplication.ActiveDocument,
                                                        CatchBasinForm.DefaultSurfaceName)

                Return True
            End If
        Catch ex As System.Exception
            'create dictionary
            CatchBasinFormDict = New Dictionary(Of String, frmCatchBasin)

            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Error: " & ex.Message)
            Throw ex
        End Try

        'return false if no form was created
        Return False
    End Function

    ''' <summary>
    ''' Lets the user edit the settings. The cached form is captured before HasCatchBasinFormInDict
    ''' refreshes CatchBasinForm, so the code can tell whether the dialog was just shown. On OK it
    ''' returns True and takes SurfObjId from the form. It throws on cancel or when no form exists,
    ''' and never returns False.
    ''' </summary>
    Private Shared Function GetCatchBasinInfo(hlpTopic As String) As Boolean
        Dim priorForm As frmCatchBasin = Nothing
        If CatchBasinFormDict IsNot Nothing Then CatchBasinFormDict.TryGetValue(Application.DocumentManager.MdiActiveDocument.Name, priorForm)
        HasCatchBasinFormInDict(hlpTopic)
        If CatchBasinForm Is Nothing Then Throw New System.Exception("Catch Basin Info Error")
        ' A form that HasCatchBasinFormInDict has just shown is not shown again.
        If CatchBasinForm Is priorForm Then Application.ShowModalDialog(CatchBasinForm)
        ' This check covers both a dialog just shown by HasCatchBasinFormInDict and a cached one
        ' shown again on the line above.
        If CatchBasinForm.DialogResult = Windows.Forms.DialogResult.OK Then
            SurfObjId = CatchBasinForm.SurfaceObjId
            Return True
        Else
            Throw New System.Exception("Catch Basin Info Error")
        End If
    End Function

    ''' <summary>
    ''' Prompts for the basin point. Both keywords run their action and then re-prompt by recursion,
    ''' so the function ends only with a point or an exception.
    ''' </summary>
    Private Shared Function GetCBInsertionPoint(ByVal isFirstRun As Boolean, ByVal hlpTopic As String) As Point3d
        Dim PromptPointOptions As New PromptPointOptions(vbCrLf & "Select CB insertion point <Ret> to end: ")
        PromptPointOptions.AllowNone = True
        ' The pipe editor keyword is offered only when isFirstRun is False.
        If Not isFirstRun Then
            PromptPointOptions.Keywords.Add("Pipe editor")
        End If
        PromptPointOptions.Keywords.Add("Edit the pipe creation information")

        Dim cbPromptPoint As PromptPointResult = Application.DocumentManager _
                                        .MdiActiveDocument _
                                        .Editor.GetPoint(PromptPointOptions)

        Select Case cbPromptPoint.Status
            ' The keyword is matched on its first letter. "Edit the pipe creation information"
            ' starts with E; the only other keyword, "Pipe editor", does not, so it opens the pipe
            ' editor.
            Case PromptStatus.Keyword
                'user selected keyword
                If cbPromptPoint.StringResult.ToUpper.StartsWith("E") Then
                    'get user info before putting catch basin in plan view
                    GetCatchBasinInfo(hlpTopic)
                Else
                    'open the pipe editor on the last created pipes
                    RunPipeEditor(hlpTopic)
                End If
                ' Each keyword action adds one level of recursion before the point is asked for
                ' again.
                Return GetCBInsertionPoint(isFirstRun, hlpTopic)
            ' A picked point starts a new basin, so the previous basin's pipe editor state is
            ' cleared. Double.MinValue ranks an unset elevation below any recorded one.
            Case PromptStatus.OK
                'user selected point
                'reset static variables
                PipeEditorPipeObjId1 = Nothing
                PipeEditorPipeObjId2 = Nothing
                PipeEditorPipeHighestInv1 = Double.MinValue
                PipeEditorPipeHighestInv2 = Double.MinValue
                Return cbPromptPoint.Value
            ' With AllowNone set, pressing Enter gives a status of None, which lands here along
            ' with a cancel. The exception carries CBPointSelectionError and ends the placement
            ' without a commit.
            Case Else
                Throw New System.Exception(CBPointSelectionError)
        End Select


    End Function

    ''' <summary>
    ''' Opens the pipe editor modally on the pipes recorded by the last basin and the last split,
    ''' passed as ObjectId entries in a ResultBuffer. The pipe with the higher recorded elevation
    ''' goes first, and ObjId2 leads on a tie. Example: HighestInv1 98.8 and HighestInv2
    ''' Double.MinValue put ObjId1 first, and a null ObjId2 is skipped.
    ''' </summary>
    Private Shared Sub RunPipeEditor(ByVal hlpTopic As String)
        Dim pipeEditorModalForm As New frmPipeEdit6(hlpTopic) With {
                    .Selectform = Nothing
                }
        Dim resultBuffer As New ResultBuffer()
        If PipeEditorPipeHighestInv1 > PipeEditorPipeHighestInv2 Then
            If Not PipeEditorPipeObjId1 = Nothing Then
                resultBuffer.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId1))
            End If
            If Not PipeEditorPipeObjId2 = Nothing Then
                resultBuffer.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId2))
            End If
        Else
            If Not PipeEditorPipeObjId2 = Nothing Then
                resultBuffer.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId2))
            End If
            If Not PipeEditorPipeObjId1 = Nothing Then
                resultBuffer.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId1))
            End If
        End If

        pipeEditorModalForm.SelectResultBuffer = resultBuffer
        pipeEditorModalForm.MessageToUser = ""
        Application.ShowModalDialog(pipeEditorModalForm)
        ' The form is closed and disposed right after the modal call because it is not kept for
        ' reuse.
        pipeEditorModalForm.Close()
        pipeEditorModalForm.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the picked pipe or structure and writes the pick point into selectedPt. On cancel or
    ''' any other non-OK status it returns a null id and leaves selectedPt unchanged.
    ''' </summary>
    Private Shared Function SelectPipeOrStructure(ByRef selectedPt As Point3d) As ObjectId
        'Get pipe information
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim entityOpt As New PromptEntityOptions(vbCrLf & "Select Connection Point on PIPE or Structure: ")

        entityOpt.SetRejectMessage(vbCrLf & "Select pipes or structures only.")
        ' Passing True to AddAllowedClass accepts only these exact classes, not classes derived
        ' from them.
        entityOpt.AddAllowedClass(GetType(Pipe), True)
        entityOpt.AddAllowedClass(GetType([Structure]), True)
        Dim per As PromptEntityResult = ed.GetEntity(entityOpt)

        If per.Status = PromptStatus.OK Then
            'get picked point for determining slope of pipe
            selectedPt = per.PickedPoint
            Return per.ObjectId
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Places the new pipe's far end at the existing structure's centre, dropped from
    ''' endPT_at_Center by MinimumPipeSlope times the plan distance. It warns about cover and
    ''' clearance, creates the basin, and returns structPipeObvertPt.Z. Trace: endPT_at_Center.Z
    ''' 98.8 and 25 m at a slope of 0.005 give a drop of 0.125, so cbCentralElev is 98.675 and, with
    ''' height 0.3, the function returns 98.525. The basin routine raises both ends by 0.15, giving
    ''' a pipe from 98.8 down to 98.675.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingStructureBySlope(ByVal endPT_at_Center As Point3d,
                                                                                ByVal endPT_at_Invert As Point3d,
                                                                                ByVal pipeNtwrkPartValues As PipeNetworkPartValues,
                                                                                ByVal pipeOrStructureObjId As ObjectId,
                                                                                ByVal coverSurface As TinSurface,
                                                                                ByVal ed As Editor,
                                                                                ByVal hlpTopic As String) As Double
        Dim existingStruct As [Structure] = TryCast(pipeOrStructureObjId.GetObject(OpenMode.ForRead), [Structure])

        'Determine slope of pipe between catch basin and existing structure
        Dim strucInvertToCBPipe As Double = New Point2d(existingStruct.Location.X,
                                                        existingStruct.Location.Y) _
                                            .GetDistanceTo(New Point2d(endPT_at_Invert.X,
                                                                       endPT_at_Invert.Y)) * pipeNtwrkPartValues.MinimumPipeSlope

        Dim cbCentralElev As Double = endPT_at_Center.Z - strucInvertToCBPipe

        Dim catchBasinPipeEndPtAtInv As New Point3d(existingStruct.Location.X,
                                                      existingStruct.Location.Y,
                                                      cbCentralElev)
        Dim structPipeObvertPt As New Point3d(existingStruct.Location.X,
                                                      existingStruct.Location.Y,
                                                      cbCentralElev - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)


        ' Assigning to the function name sets the return value early. The rest of the body still
        ' runs before this value is returned.
        CreatePipeFromCatchBasinToExistingStructureBySlope = structPipeObvertPt.Z 'exit sub by setting elev top pipe

        'Determine if distance between cb central elev and structure rim elevation is sufficient compared to cover
        Try
            ' Warns when the surface at the structure, less Cover, is lower than the new pipe's
            ' top (its end Z plus half the height). An off-surface lookup throws and produces a
            ' separate warning instead.
            If coverSurface.FindElevationAtXY(existingStruct.Location.X, existingStruct.Location.Y) - pipeNtwrkPartValues.Cover < catchBasinPipeEndPtAtInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        'Min legal elevation of structure, if there are multiple pipes draining into structure, find existing pipe with min inv elev
        'legal elevation is minimum inverts elevation - interior diameter
        Dim existingPipe As Pipe
        ' 999999 serves as a starting value above any expected elevation. The loop keeps the
        ' lowest end Z, and its inner width, among connected pipes whose start or end lies exactly
        ' at the structure centre in plan. Each pipe ending elsewhere pops a message box.
        Dim existingPipeInvMin As Double = 999999
        Dim existingPipeIntDiaAtInvMin As Double = 0
        For i As Integer = 0 To existingStruct.ConnectedPipesCount - 1
            existingPipe = existingStruct.ConnectedPipe(i).GetObject(OpenMode.ForRead)
            If existingPipe.StartPoint.X = catchBasinPipeEndPtAtInv.X And existingPipe.StartPoint.Y = catchBasinPipeEndPtAtInv.Y Then
                'pipe is connected to the structure at center, get invert of pipe
                If existingPipe.StartPoint.Z < existingPipeInvMin Then
                    existingPipeInvMin = existingPipe.StartPoint.Z
                    existingPipeIntDiaAtInvMin = existingPipe.InnerDiameterOrWidth
                End If
            ElseIf existingPipe.EndPoint.X = catchBasinPipeEndPtAtInv.X And existingPipe.EndPoint.Y = catchBasinPipeEndPtAtInv.Y Then
                'pipe is connected to the structure at center, get invert of pipe
                If existingPipe.EndPoint.Z < existingPipeInvMin Then
                    existingPipeInvMin = existingPipe.EndPoint.Z
                    existingPipeIntDiaAtInvMin = existingPipe.InnerDiameterOrWidth
                End If
            Else
                MsgBox("Not pipe min found")
            End If
        Next

        'Determine DistanceAboveExistingTakenFrom then check min distance
        'Start at distance above existing pipe from selected point and add size of pipe for elevation top inside pipe
        Dim existingObvert As Double
        Dim existingInvert As Double
        ' Sets the clearance reference from the lowest pipe. "Obvert" adds half its width to the
        ' end Z and "Invert" subtracts it, then DistanceAboveExistingPipe is added. Example: end Z
        ' 97.0, width 0.6, distance 0.3 give 97.6 for Obvert and 97.0 for Invert.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            existingObvert = existingPipeInvMin + existingPipeIntDiaAtInvMin / 2 + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            existingObvert = existingPipeInvMin - existingPipeIntDiaAtInvMin / 2 + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            'maybe center?
            existingObvert = existingPipeInvMin + pipeNtwrkPartValues.DistanceAboveExistingPipe
        End If

        ' Picks the matching level on the new pipe. For an end Z of 98.675 and height 0.3: Obvert
        ' gives 98.825, Invert 98.525, and any other value 98.675.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            existingInvert = catchBasinPipeEndPtAtInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            existingInvert = catchBasinPipeEndPtAtInv.Z - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        Else
            existingInvert = catchBasinPipeEndPtAtInv.Z
        End If
        ' This only warns; the pipe is still created with the slope-based elevations.
        If existingInvert < existingObvert Then 'min distance not maintained
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum distance between pipes.")
        End If

        'With the catch basin's pipe defined go back into the database and Get an existing pipe to connect to
        CreateCatchBasinAndStructure(endPT_at_Invert,
                                      structPipeObvertPt, pipeOrStructureObjId, hlpTopic)

    End Function

    ''' <summary>
    ''' Sets the new pipe's end elevation at the structure from a clearance above the lowest pipe at
    ''' its centre, not from a slope. It then warns on cover and slope, creates the basin, and
    ''' returns structPipeObvertPt.Z. If no connected pipe ends at the centre, the whole job goes to
    ''' the slope version.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingStructureByDistanceAbove(ByVal endPT_at_Center As Point3d,
                                                                              ByVal endPT_at_Invert As Point3d,
                                                                              ByVal pipeNtwrkPartValues As PipeNetworkPartValues,
                                                                              ByVal pipeOrStructureObjId As ObjectId,
                                                                              ByVal coverSurface As TinSurface,
                                                                              ByVal ed As Editor,
                                                                              ByVal hlpTopic As String) As Double
        Dim existingStruct As [Structure] = TryCast(pipeOrStructureObjId.GetObject(OpenMode.ForRead), [Structure])

        Dim existingStructCntrPt As New Point2d(existingStruct.Location.X,
                                                        existingStruct.Location.Y)

        'Min legal elevation of structure, if there are multiple pipes draining into structure, find existing pipe with min inv elev
        'legal elevation is minimum inverts elevation - interior diameter
        Dim existingPipe As Pipe
        Dim existingPipeInvMin As Double = 999999
        Dim existingPipeIntDiaAtInvMin As Double = 0
        ' Same search as in the slope version: the lowest end Z among pipes ending exactly at the
        ' structure centre, with a message box for each pipe that does not.
        For i As Integer = 0 To existingStruct.ConnectedPipesCount - 1
            existingPipe = existingStruct.ConnectedPipe(i).GetObject(OpenMode.ForRead)
            If existingPipe.StartPoint.X = existingStructCntrPt.X And existingPipe.StartPoint.Y = existingStructCntrPt.Y Then
                'pipe is connected to the structure at center, get invert of pipe
                If existingPipe.StartPoint.Z < existingPipeInvMin Then
                    existingPipeInvMin = existingPipe.StartPoint.Z
                    existingPipeIntDiaAtInvMin = existingPipe.InnerDiameterOrWidth
                End If
            ElseIf existingPipe.EndPoint.X = existingStructCntrPt.X And existingPipe.EndPoint.Y = existingStructCntrPt.Y Then
                'pipe is connected to the structure at center, get invert of pipe
                If existingPipe.EndPoint.Z < existingPipeInvMin Then
                    existingPipeInvMin = existingPipe.EndPoint.Z
                    existingPipeIntDiaAtInvMin = existingPipe.InnerDiameterOrWidth
                End If
            Else
                MsgBox("Not pipe min found")
            End If
        Next

        ' The starting value unchanged means no pipe matched, so there is no level to measure the
        ' clearance from.
        If existingPipeInvMin = 999999 Then
            Return CreatePipeFromCatchBasinToExistingStructureBySlope(endPT_at_Center, endPT_at_Invert, pipeNtwrkPartValues, pipeOrStructureObjId, coverSurface, ed, hlpTopic)
        End If

        'Determine DistanceAboveExistingTakenFrom then check min distance
        'Start at distance above existing pipe from selected point and add size of pipe for elevation top inside pipe
        Dim existingObvert As Double
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            existingObvert = existingPipeInvMin + existingPipeIntDiaAtInvMin / 2 + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            existingObvert = existingPipeInvMin - existingPipeIntDiaAtInvMin / 2 + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            'maybe center?
            existingObvert = existingPipeInvMin + pipeNtwrkPartValues.DistanceAboveExistingPipe
        End If
        Dim existingInvert As Double
        ' Turns the reference into the new pipe's end level. For a reference of 97.6 and height
        ' 0.3, "Obvert" gives 97.45 and "Invert" gives 97.75. The value returned is half a height
        ' lower than this.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            existingInvert = existingObvert - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            existingInvert = existingObvert + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        Else
            existingInvert = existingObvert
        End If

        Dim catchBasinPipeEndPtAtInv As New Point3d(existingStruct.Location.X,
                                                      existingStruct.Location.Y,
                                                      existingInvert)
        Dim structPipeObvertPt As New Point3d(existingStruct.Location.X,
                                                      existingStruct.Location.Y,
                                                      existingInvert - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)

        CreatePipeFromCatchBasinToExistingStructureByDistanceAbove = structPipeObvertPt.Z 'exit sub by setting elev top pipe

        'Determine slope of pipe between catch basin and existing structure
        Dim distBetExistIntRim As Double = New Point2d(existingStruct.Location.X,
                                                        existingStruct.Location.Y) _
                                            .GetDistanceTo(New Point2d(endPT_at_Invert.X,
                                                                       endPT_at_Invert.Y))

        ' Fall per unit of plan distance from endPT_at_Center down to the new end. For example,
        ' 98.8 − 97.45 = 1.35 over 25 m gives 0.054.
        Dim vertDiffForHorizDist As Double = endPT_at_Center.Z - catchBasinPipeEndPtAtInv.Z

        Dim existingSlope As Double
        ' Nothing for a Double is 0, so a zero plan distance gives a slope of 0 instead of a
        ' division.
        If distBetExistIntRim <> Nothing Then
            existingSlope = vertDiffForHorizDist / distBetExistIntRim
        Else
            existingSlope = 0
        End If
        existingSlope = existingSlope * -100

        'Determine if distance between cb central elev and structure rim elevation is sufficient compared to cover
        Try
            If coverSurface.FindElevationAtXY(existingStruct.Location.X, existingStruct.Location.Y) - pipeNtwrkPartValues.Cover < catchBasinPipeEndPtAtInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        ' Multiplying by -100 and dividing back cancel out, so the raw ratio is compared with
        ' MinimumPipeSlope. This only warns; the elevations stay as computed.
        If existingSlope / -100 < pipeNtwrkPartValues.MinimumPipeSlope Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum slope between pipes.")
        End If
        'With the catch basin's pipe defined go back into the database and Get an existing pipe to connect to
        CreateCatchBasinAndStructure(endPT_at_Invert,
                                      structPipeObvertPt, pipeOrStructureObjId, hlpTopic)
    End Function

    ''' <summary>
    ''' Finds the point on the existing pipe nearest the pick in plan, then drops the new pipe to it
    ''' from endPT_at_Center by the minimum slope over the plan distance. It warns on clearance and,
    ''' when ShouldAddStructure is set, splits the existing pipe there with a structure. It then
    ''' creates the basin, connected to that structure or left free, and returns
    ''' catchBasinPipeEndPtAtObv.Z.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingPipeBySlope(ByVal endPT_at_Center As Point3d,
                                                                                ByVal endPT_at_Invert As Point3d,
                                                                                ByVal pipeNtwrkPartValues As PipeNetworkPartValues,
                                                                                ByVal pipeOrStructureObjId As ObjectId,
                                                                                ByVal selectedPt As Point3d,
                                                                                ByVal coverSurface As TinSurface,
                                                                                ByVal ed As Editor,
                                                                                ByVal hlpTopic As String) As Double
        'Do interpolation on pipe to get best fit start and end points
        Dim existingPipe As Pipe = pipeOrStructureObjId.GetObject(OpenMode.ForWrite)
        'get pipe elevs before setting to zero
        Dim originalPipeStartElev As Double = existingPipe.StartPoint.Z
        Dim originalPipeEndElev As Double = existingPipe.EndPoint.Z
        'Set start and end pt of pipe to zero to allow for interpolation
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, 0)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, 0)
        ' With both ends flattened to Z 0, the closest point is found purely in plan, ignoring the
        ' pick's Z and the pipe's grade. The pipe is open for write, so its Z values must be put
        ' back before anything else uses it, or it would stay flat.
        Dim existingPipeBranchPt As Point3d = existingPipe.GetClosestPointTo(New Point3d(selectedPt.X, selectedPt.Y, 0))

        'Get elevation of connection point on existing pipe by finding the closest point on the pipe to selected point
        Dim existingPipeStrtR As Double = existingPipe.GetParamAtPoint(existingPipeBranchPt)
        'set pipe start and end back to original values
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, originalPipeStartElev)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, originalPipeEndElev)

        ' The point at the same parameter on the restored pipe carries the real elevation. For a
        ' pipe from (0,0,10) to (100,0,9) and a pick at (40,5), this is about (40,0,9.6).
        Dim existPipeStartPtFromCB As Point3d = existingPipe.GetPointAtParam(existingPipeStrtR)

        'Determine slope of pipe between catch basin and existing structure
        Dim existPipeInvAt As Double = New Point2d(existPipeStartPtFromCB.X,
                                                        existPipeStartPtFromCB.Y) _
                                            .GetDistanceTo(New Point2d(endPT_at_Invert.X,
                                                                       endPT_at_Invert.Y)) * pipeNtwrkPartValues.MinimumPipeSlope
        ' Example: 30 m in plan at a slope of 0.005 lowers the new end by 0.15 below
        ' endPT_at_Center.Z.
        Dim cbCenterElev As Double = endPT_at_Center.Z - existPipeInvAt

        Dim catchBasinPipeEndPtAtInv As New Point3d(existPipeStartPtFromCB.X,
                                                          existPipeStartPtFromCB.Y,
                                                          cbCenterElev)
        Dim catchBasinPipeEndPtAtObv As New Point3d(existPipeStartPtFromCB.X,
                                                          existPipeStartPtFromCB.Y,
                                                          cbCenterElev - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)

        'exit sub by setting elev top pipe or the obvert of the CB's pipe with the CB's slope
        CreatePipeFromCatchBasinToExistingPipeBySlope = catchBasinPipeEndPtAtObv.Z

        'Set top of pipe as top to disallow too low of CB pipe
        Dim elevTopPipe As Double
        ' Clearance reference above the existing pipe at the branch point, using that pipe's
        ' InnerHeight. Branch Z 9.6, height 0.6 and distance 0.3 give 10.2 for Obvert and 9.6 for
        ' Invert. Any other value uses the branch Z alone, without the distance.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            elevTopPipe = existPipeStartPtFromCB.Z + existingPipe.InnerHeight / 2 _
                                + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            elevTopPipe = existPipeStartPtFromCB.Z - existingPipe.InnerHeight / 2 _
                                + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            elevTopPipe = existPipeStartPtFromCB.Z
        End If

        'Set either the obvert of the CB's pipe or distance above existing pipe is taken to as the bottom of the pipe to disallow too low of CB pipe
        Dim elevBottomPipe As Double
        ' Same choice on the new pipe's end. A warning follows when this level is below the
        ' reference; the geometry is not changed.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            elevBottomPipe = catchBasinPipeEndPtAtInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            elevBottomPipe = catchBasinPipeEndPtAtInv.Z - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        Else
            elevBottomPipe = catchBasinPipeEndPtAtInv.Z
        End If
        If elevBottomPipe < elevTopPipe Then 'min distance not maintained
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing pipe is does not have minimum distance between pipes.")
        End If

        'If make structure option is true add capped structure on existing pipe
        Dim obvStructure As ObjectId
        ' splitIds(0) is the break structure from SplitExistingPipe. An empty list leaves
        ' obvStructure null, so the new pipe's end stays unconnected. The split also moves
        ' existingPipe's end to the branch point.
        If pipeNtwrkPartValues.ShouldAddStructure Then
            Dim splitIds As List(Of ObjectId) = SplitExistingPipe(existPipeStartPtFromCB,
                pipeOrStructureObjId, hlpTopic)
            If splitIds.Any Then obvStructure = splitIds(0)
        Else
            obvStructure = Nothing
        End If

        'With the catch basin's pipe defined go back into the database and Get an existing pipe to connect to
        Dim pipeNetworkObjId As ObjectId = existingPipe.NetworkId
        ' The network is passed in from the existing pipe because obvStructure may be null, and
        ' the basin routine then has no structure to read a network from.
        CreateCatchBasinAndStructure(endPT_at_Invert, catchBasinPipeEndPtAtObv, obvStructure,
                                 pipeNetworkObjId, hlpTopic)
    End Function

    ''' <summary>
    ''' Sets the new pipe's end elevation on the existing pipe from a clearance above it at the
    ''' plan-nearest point, not from a slope. It warns on cover and slope, splits the existing pipe
    ''' when ShouldAddStructure is set, creates the basin, and returns structPipeObvertPt.Z.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingPipeByDistanceAbove(ByVal endPT_at_Center As Point3d,
                                                                              ByVal endPT_at_Invert As Point3d,
                                                                              ByVal pipeNtwrkPartValues As PipeNetworkPartValues,
                                                                              ByVal pipeOrStructureObjId As ObjectId,
                                                                              ByVal selectedPt As Point3d,
                                                                              ByVal coverSurface As TinSurface,
                                                                              ByVal ed As Editor,
                                                                              ByVal hlpTopic As String) As Double
        'Do interpolation on pipe to get best fit start and end points
        Dim existingPipe As Pipe = pipeOrStructureObjId.GetObject(OpenMode.ForWrite)
        'get pipe elevs before setting to zero
        Dim originalPipeStartElev As Double = existingPipe.StartPoint.Z
        Dim originalPipeEndElev As Double = existingPipe.EndPoint.Z
        'Set start and end pt of pipe to zero to allow for interpolation
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, 0)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, 0)
        ' Same flatten, closest-point and restore steps as the slope version. This gives a branch
        ' point with the existing pipe's real elevation under the pick.
        Dim existingPipeBranchPt As Point3d = existingPipe.GetClosestPointTo(New Point3d(selectedPt.X, selectedPt.Y, 0))

        'Get elevation of connection point on existing pipe by finding the closest point on the pipe to selected point
        Dim existingPipeStrtR As Double = existingPipe.GetParamAtPoint(existingPipeBranchPt)
        'set pipe start and end back to original values
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, originalPipeStartElev)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, originalPipeEndElev)

        Dim existPipeStartPtFromCB As Point3d = existingPipe.GetPointAtParam(existingPipeStrtR)


        Dim existingPipeBranchPtElev As Double
        ' Example: branch Z 95.0, InnerHeight 0.6 and distance 0.3 with "Obvert" give 95.6. Any
        ' value other than Obvert or Invert uses the branch Z with no added distance.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            existingPipeBranchPtElev = existPipeStartPtFromCB.Z + existingPipe.InnerHeight / 2 _
                                + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            existingPipeBranchPtElev = existPipeStartPtFromCB.Z - existingPipe.InnerHeight / 2 _
                                + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            existingPipeBranchPtElev = existPipeStartPtFromCB.Z
        End If

        Dim existingPipeEndPtElev As Double
        ' Continuing the example with a height of 0.3: "Invert" gives an end level of 95.75 and
        ' "Obvert" gives 95.45. The returned value is 0.15 below that level.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            existingPipeEndPtElev = existingPipeBranchPtElev - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            existingPipeEndPtElev = existingPipeBranchPtElev + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2
        Else
            existingPipeEndPtElev = existingPipeBranchPtElev
        End If

        Dim catchBasinPipeEndPtAtInv As New Point3d(existPipeStartPtFromCB.X,
                                                      existPipeStartPtFromCB.Y,
                                                      existingPipeEndPtElev)
        Dim structPipeObvertPt As New Point3d(existPipeStartPtFromCB.X,
                                                      existPipeStartPtFromCB.Y,
                                                      existingPipeEndPtElev - pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)

        CreatePipeFromCatchBasinToExistingPipeByDistanceAbove = structPipeObvertPt.Z 'exit sub by setting elev top pipe

        'Determine slope of pipe between catch basin and existing structure
        Dim distBetExistIntRim As Double = New Point2d(existPipeStartPtFromCB.X,
                                                       existPipeStartPtFromCB.Y) _
                                            .GetDistanceTo(New Point2d(endPT_at_Invert.X,
                                                                       endPT_at_Invert.Y))

        ' The slope is taken from endPT_at_Center down to the new end level, over the plan
        ' distance to the branch point.
        Dim distBetInvAndExistObv = endPT_at_Center.Z - catchBasinPipeEndPtAtInv.Z

        Dim existingSlope As Double
        ' A zero plan distance compares equal to Nothing and gives a slope of 0, which then always
        ' triggers the minimum-slope warning when MinimumPipeSlope is positive.
        If distBetExistIntRim <> Nothing Then
            existingSlope = distBetInvAndExistObv / distBetExistIntRim
        Else
            existingSlope = 0
        End If
        existingSlope = existingSlope * -100

        'Determine if distance between cb central elev and structure rim elevation is sufficient compared to cover
        Try
            ' The cover check is made on the surface at the branch point. A point off the surface
            ' produces the second warning.
            If coverSurface.FindElevationAtXY(existPipeStartPtFromCB.X, existPipeStartPtFromCB.Y) - pipeNtwrkPartValues.Cover < catchBasinPipeEndPtAtInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        If existingSlope / -100 < pipeNtwrkPartValues.MinimumPipeSlope Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum slope between pipes.")
        End If
        'If make structure option is true add capped structure on existing pipe
        Dim obvStructure As ObjectId
        ' The split happens after all elevations are fixed, so it does not change them. Index 0 of
        ' the result is the break structure that the new pipe connects to.
        If pipeNtwrkPartValues.ShouldAddStructure Then
            Dim splitIds As List(Of ObjectId) = SplitExistingPipe(existPipeStartPtFromCB,
                pipeOrStructureObjId, hlpTopic)
            If splitIds.Any Then obvStructure = splitIds(0)
        Else
            obvStructure = Nothing
        End If


        'With the catch basin's pipe defined go back into the database and Get an existing pipe to connect to
        Dim pipeNetworkObjId As ObjectId = existingPipe.NetworkId
        CreateCatchBasinAndStructure(endPT_at_Invert, structPipeObvertPt, obvStructure,
                                 pipeNetworkObjId, hlpTopic)
    End Function

    ''' <summary>
    ''' Adds a pipe between two points with structures at both ends, without the basin routine's
    ''' rule, profile-view or pipe editor steps. A null startStructureObjId creates a new start
    ''' structure and writes its id back through ByRef; otherwise the given structure is reused. It
    ''' returns the new start structure (when made), the pipe and the end structure, or an empty
    ''' list when no structure family is set.
    ''' </summary>
    Public Shared Function CreatePipesAndStructures(ByRef startPoint As Point3d,
                                                    ByRef endPoint As Point3d,
                                                    ByRef startStructureObjId As ObjectId,
                                                    ByRef networkObjId As ObjectId,
                                                    ByRef helpTopic As String) As List(Of ObjectId)

        Dim listObjIDs As New List(Of ObjectId)
        Dim myNetwork As Network = networkObjId.GetObject(OpenMode.ForWrite)
        HasCatchBasinFormInDict(helpTopic)
        Dim pipeNetworkPartValues As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            pipeNetworkPartValues = New PipeNetworkPartValues()
        Else
            pipeNetworkPartValues = CatchBasinForm.pipeNtwkPartValues
        End If

        'Check for errors, exit sub if invalid part values
        'Get structure family ID
        Dim structFamilyId As ObjectId = pipeNetworkPartValues.StructureFamilyId
        If structFamilyId = Nothing Then
            ''exit sub if no structure
            Return listObjIDs
        End If
        If startStructureObjId.IsNull Then
            myNetwork.AddStructure(pipeNetworkPartValues.StructureFamilyId,
                                                            pipeNetworkPartValues.StructureSizeId,
                                                            startPoint,
                                                            New Point2d(startPoint.X, startPoint.Y) _
                                                                .GetVectorTo(New Point2d(endPoint.X,
                                                                                         endPoint.Y)).Angle,
                                                                             startStructureObjId,
                                                                             False, pipeNetworkPartValues.StructureNameDefault)
            listObjIDs.Add(startStructureObjId)
        End If
        Dim endStructureObjId As ObjectId
        ' The end structure faces back toward the start. For start (0,0) and end (10,0), the angle
        ' is π.
        myNetwork.AddStructure(pipeNetworkPartValues.StructureFamilyId,
                                                        pipeNetworkPartValues.StructureSizeId,
                                                        endPoint,
                                                        New Point2d(endPoint.X, endPoint.Y) _
                                                            .GetVectorTo(New Point2d(startPoint.X,
                                                                                        startPoint.Y)).Angle,
                                                                         endStructureObjId,
                                                                         False, pipeNetworkPartValues.StructureNameDefault)

        Dim pipeObjId As ObjectId
        ' Both ends are raised by half the inner height, as in the basin routine, so the points
        ' given are half a height below the pipe line.
        myNetwork.AddLinePipe(pipeNetworkPartValues.PipeFamilyId,
                               pipeNetworkPartValues.PipeSizeId,
                               New LineSegment3d(New Point3d(startPoint.X,
                                                            startPoint.Y,
                                                            startPoint.Z + pipeNetworkPartValues.PipeInnerDiameterOrHeight / 2),
                                                        New Point3d(endPoint.X,
                                                            endPoint.Y,
                                                            endPoint.Z + pipeNetworkPartValues.PipeInnerDiameterOrHeight / 2)),
                                   pipeObjId,
                                   False)

        'connect to structures
        Dim newCBPipe As Pipe = pipeObjId.GetObject(OpenMode.ForWrite)
        newCBPipe.ConnectToStructure(ConnectorPositionType.Start, startStructureObjId, True)
        newCBPipe.ConnectToStructure(ConnectorPositionType.[End], endStructureObjId, True)

        listObjIDs.Add(pipeObjId)
        listObjIDs.Add(endStructureObjId)

        Return listObjIDs
    End Function


    ''' <summary>
    ''' Gets the first network with the same name or creates one if not found
    ''' </summary>
    ''' <param name="networkName">Network name</param>
    ''' <returns>Object ID for a Network</returns>
    Public Shared Function GetNetworkIdByName(ByVal networkName As String) As ObjectId
        Dim doc = CivilApplication.ActiveDocument
        For Each networkId As ObjectId In doc.GetPipeNetworkIds()
            ' With Option Compare Text this name test ignores case, and the first match in
            ' document order is returned. A new network is made only when none matches.
            If TryCast(networkId.GetObject(OpenMode.ForRead), Network).Name = networkName Then
                Return networkId
            End If
        Next

        ' Not found. Creating the network and then returning its Id
        Return Network.Create(doc, networkName)
    End Function


    ''' <summary>
    ''' Sets properties and creates the desired structure
    ''' </summary>
    ''' <param name="networkName">Name of the network</param>
    ''' <param name="structureFamilyId">ObjectId of the structure family type</param>
    ''' <param name="location">New location</param>
    ''' <param name="rotation">New rotation</param>
    ''' <param name="structureDia">Diameter</param>
    ''' <param name="rimElev">Rim Elevation</param>
    ''' <param name="sumpElev">Sump Elevation</param>
    ''' <returns>Id of the newly created structure</returns>
    Public Shared Function CreateStructure(ByVal networkName As String,
                                           ByVal structureFamilyId As ObjectId,
                                           ByVal location As Point3d,
                                           ByVal rotation As Double,
                                           ByVal structureDia As Double,
                                           ByVal rimElev As Double,
                                           ByVal sumpElev As Double) As ObjectId

        ' The network is found or created by name, so the structure lands in a network even when
        ' that name did not exist yet.
        Dim networkId As ObjectId = GetNetworkIdByName(networkName)
        Dim myNetwork As Network = networkId.GetObject(OpenMode.ForWrite)
        Dim structureSizeId = GetStructureSizeId(structureFamilyId, structureDia)
        Dim structureId As ObjectId = Nothing
        myNetwork.AddStructure(structureFamilyId, structureSizeId, location, rotation, structureId, False)

        Dim newStructure As [Structure] = TryCast(structureId.GetObject(OpenMode.ForWrite), [Structure])
        ' Rim and sump are written after AddStructure, so the structure ends up with the
        ' elevations given here.
        newStructure.RimElevation = rimElev
        newStructure.SumpElevation = sumpElev

        Return structureId
    End Function

    ''' <summary>
    ''' Finds the part size id for the structure family and structure diameter
    ''' </summary>
    ''' <param name="structureFamilyId">The Structure family id</param>
    ''' <param name="structureDia">The structure diameter</param>
    ''' <returns>The object id of the Structure Size</returns>
    Private Shared Function GetStructureSizeId(ByVal structureFamilyId As ObjectId, ByVal structureDia As Double) As ObjectId
        ' Every parts list is searched, and the first list containing the family decides the size.
        Dim partsListsObject As List(Of PartsListItem) = GetPartsLists(CivilApplication.ActiveDocument)
        For Each pl As PartsListItem In partsListsObject
            For Each pf As PartFamilyItem In pl.StructureList
                If pf.ObjId = structureFamilyId Then
                    ' Sizes are loaded into the PartFamilyItem only when its list is still empty.
                    If pf.Sizes.Count = 0 Then CivilApplication.ActiveDocument.GetStructurePartSizes(pf.ObjId, pf)
                    ' Takes the largest size whose inner diameter does not exceed the request.
                    ' With sizes 1200, 1500 and 1800, a request of 1650 gives 1500, and a request
                    ' of 1500 gives 1500.
                    Dim structSizeIdList = (From s In pf.Sizes
                                     Where s.InnerDia <= structureDia
                                     Order By s.InnerDia Descending
                                     Select s).ToList
                    ' When every size is larger than requested, the first entry in pf.Sizes is
                    ' returned.
                    If structSizeIdList.Any Then
                        Return structSizeIdList.Item(0).ObjId
                    Else
                        Return pf.Sizes.First.ObjId
                    End If
                End If
            Next
        Next

        'Returns null meaning that the part size was not found
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets properties and creates the desired pipe
    ''' </summary>
    ''' <param name="networkName">Name of the network</param>
    ''' <param name="pipeFamilyId">ObjectId of the pipe family type</param>
    ''' <param name="startPt">New start point</param>
    ''' <param name="endPt">New end point</param>
    ''' <param name="pipeDia">Diameter</param>
    ''' <returns>Id of the newly created pipe</returns>
    Public Shared Function CreatePipe(ByVal networkName As String,
                                 ByVal pipeFamilyId As ObjectId,
                                 ByVal startPt As Point3d,
                                 ByVal endPt As Point3d,
                                 ByVal pipeDia As Double,
                                 ByVal startStructureId As ObjectId,
                                 ByVal endStructureId As ObjectId) As ObjectId

        Dim networkId As ObjectId = GetNetworkIdByName(networkName)
        Dim myNetwork As Network = networkId.GetObject(OpenMode.ForWrite)
        Dim pipeSizeId As ObjectId = GetPipeSizeId(pipeFamilyId, pipeDia)
        Dim pipeId As ObjectId = Nothing
        Dim lineSegment As LineSegment3d = New LineSegment3d(startPt, endPt)
        ' The pipe runs exactly between startPt and endPt, with no half-height raise as in the
        ' basin routines.
        myNetwork.AddLinePipe(pipeFamilyId, pipeSizeId, lineSegment, pipeId, False)

        Dim newPipe As Pipe = TryCast(pipeId.GetObject(OpenMode.ForWrite), Pipe)

        ' Only valid ids are connected, so a null structure id leaves that end of the pipe free.
        If startStructureId.IsValid Then
            newPipe.ConnectToStructure(ConnectorPositionType.Start,
                                    startStructureId, False)
        End If
        If endStructureId.IsValid Then
            newPipe.ConnectToStructure(ConnectorPositionType.End,
                                    endStructureId, False)
        End If

        Return pipeId
    End Function

    ''' <summary>
    ''' Finds the part size id for the pipe family and pipe diameter
    ''' </summary>
    ''' <param name="pipeFamilyId">The Pipe family id</param>
    ''' <param name="pipeDia">The pipe diameter</param>
    ''' <returns>The object id of the Pipe Size</returns>
    Private Shared Function GetPipeSizeId(ByVal pipeFamilyId As ObjectId,
                                          ByVal pipeDia As Double) As ObjectId
        ' Searches every parts list, and the first one containing the family decides the size. Its
        ' sizes are loaded only when the list is still empty.
        Dim partsListsObject As List(Of PartsListItem) = GetPartsLists(CivilApplication.ActiveDocument)
        For Each pl As PartsListItem In partsListsObject
            For Each pf As PartFamilyItem In pl.PipeList
                If pf.ObjId = pipeFamilyId Then
                    If pf.Sizes.Count = 0 Then CivilApplication.ActiveDocument.GetPipePartSizes(pf.ObjId, pf)
                    ' Takes the largest size at or below the request. With sizes 300, 375 and 450,
                    ' a request of 400 gives 375.
                    Dim pipeSizeIdList = (From s In pf.Sizes
                                     Where s.InnerDia <= pipeDia
                                     Order By s.InnerDia Descending
                                     Select s).ToList
                    If pipeSizeIdList.Any Then
                        Return pipeSizeIdList.Item(0).ObjId
                    Else
                        'Get the part size of maximum diameter
                        Return pf.Sizes.First.ObjId
                    End If
                End If
            Next
        Next

        'Returns null meaning that the part size was not found
        Return Nothing
    End Function

End Class
