' Adds Civil 3D catch basins: the user picks an insertion point over a TIN cover surface, then an
' existing pipe or structure, and the code adds a structure and a pipe at elevations worked out
' from cover depth, pipe height, and either a minimum slope or a set distance above the existing
' pipe. Settings come from a frmCatchBasin kept per drawing in a shared dictionary keyed by
' document name, and the dictionary is dropped when the active document's unmanaged pointer
' changes. Shared properties carry state from call to call: the surface id, the current form, and
' the last two pipes made together with their higher end elevations, which the pipe editor keyword
' uses to order its selection. The Boolean overload of CreateCatchBasinAndStructure opens and
' commits the transaction, and the private helpers and SplitExistingPipe run inside it. The public
' helpers near the end find or create a network by name and add structures and pipes sized from a
' requested diameter.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles


Public Class CatchBasin

    ''' <summary>
    ''' Id of the cover TIN surface. It is set from the form on OK, or found again by the form's
    ''' DefaultSurfaceName when a cached form is reused. The entry method treats Null or erased as a
    ''' reason to ask for the settings again.
    ''' </summary>
    Public Shared Property SurfObjId As ObjectId
    ''' <summary>
    ''' Message names for exceptions. In this class only CBPointSelectionError is thrown, by
    ''' GetCBInsertionPoint, when the point prompt ends without a point or keyword.
    ''' </summary>
    Public Shared Property CoverError As String = "CoverError"
    Public Shared Property SurfaceSelectionError As String = "SurfaceSelectionError"
    Public Shared Property CBPointSelectionError As String = "CBPointSelectionError"
    Public Shared Property PipeNetworkPartValuesError As String = "PipeNetworkPartValuesError"

    ''' <summary>
    ''' Form for the active drawing. HasCatchBasinFormInDict sets it to Nothing before every lookup,
    ''' so Nothing afterwards means the dialog was cancelled. Callers then fall back to a new
    ''' PipeNetworkPartValues.
    ''' </summary>
    Public Shared Property CatchBasinForm As frmCatchBasin
    ''' <summary>
    ''' Forms keyed by document Name, so each open drawing keeps its own last-entered settings
    ''' between catch basins.
    ''' </summary>
    Public Shared Property CatchBasinFormDict As Dictionary(Of String, frmCatchBasin)
    ''' <summary>
    ''' String form of the active document's UnmanagedObject from the last lookup. A different value
    ''' on the next call discards the whole dictionary before it is used.
    ''' </summary>
    Public Shared Property CurrentCatchBasinFormUnmanagedObject As String

    ''' <summary>
    ''' Pipe 1 is the catch-basin pipe last made by CreateCatchBasinAndStructure. Pipe 2 is the pipe
    ''' that SplitExistingPipe rebuilt. Each Inv value is the higher Z of that pipe's two ends. All
    ''' four are reset when a new insertion point is accepted, and RunPipeEditor reads them.
    ''' </summary>
    Public Shared Property PipeEditorPipeObjId1 As ObjectId
    Public Shared Property PipeEditorPipeObjId2 As ObjectId
    Public Shared Property PipeEditorPipeHighestInv1 As Double
    Public Shared Property PipeEditorPipeHighestInv2 As Double


    ''' <summary>
    ''' Passes a Null network id. The network is therefore taken from existingStructureObjId, and
    ''' every caller in this class passes an existing structure here.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(ByRef startPoint As Point3d, ByRef endPoint As Point3d, ByRef existingStructureObjId As ObjectId, helpTopic As String) As List(Of ObjectId)
        Return CreateCatchBasinAndStructure(startPoint, endPoint, existingStructureObjId, ObjectId.Null, helpTopic)
    End Function
    ''' <summary>
    ''' Adds a structure at startPoint and a pipe from startPoint to endPoint. It connects the
    ''' pipe's start to the new structure and its end to existingStructureObjId when that id is set.
    ''' Optionally it applies part rules and adds both parts to profile views the user picks. It
    ''' returns {pipe, structure}, or an empty list when no structure family is configured. It must
    ''' run inside an open transaction, because objects are opened with GetObject.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(ByRef startPoint As Point3d, ByRef endPoint As Point3d, ByRef existingStructureObjId As ObjectId, ByRef networkObjId As ObjectId, ByRef helpTopic As String) As List(Of ObjectId)
        Dim pipeAndStructureObjIds As New List(Of ObjectId)

        ' When there is an existing structure, its network replaces networkObjId. Because the
        ' parameter is ByRef, a caller passing a variable sees it overwritten. This keeps the new
        ' parts in the same network as the structure they join.
        If existingStructureObjId <> ObjectId.Null Then
            Dim existingStructure As [Structure] = existingStructureObjId.GetObject(OpenMode.ForRead)
            networkObjId = existingStructure.NetworkId
        End If
        Dim network As Network = networkObjId.GetObject(OpenMode.ForWrite)
        ' Refreshes CatchBasinForm for this drawing. If no form is cached yet, this can show the
        ' settings dialog in the middle of the operation.
        HasCatchBasinFormInDict(helpTopic)
        Dim ntwrkParts As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            ntwrkParts = New PipeNetworkPartValues
        Else
            ntwrkParts = CatchBasinForm.pipeNtwkPartValues
        End If

        ' With no structure family nothing is added and the empty list is returned. Callers that
        ' index the result must check Any first.
        If ntwrkParts.StructureFamilyId = ObjectId.Null Then
            Return pipeAndStructureObjIds
        End If

        Dim pipeObjId, structureObjId As ObjectId
        ' The rotation is the plan angle of the vector from startPoint to endPoint, so the
        ' structure is turned toward the pipe. For example, start (0,0) and end (10,10) give an
        ' angle of π/4.
        network.AddStructure(ntwrkParts.StructureFamilyId, ntwrkParts.StructureSizeId, startPoint, New Point2d(startPoint.X, startPoint.Y).GetVectorTo(New Point2d(endPoint.X, endPoint.Y)).Angle, structureObjId, False, ntwrkParts.StructureNameDefault)
        ' Both input points are inverts, so each is raised by half the pipe's inner height to put
        ' the line on the pipe's centreline. For example, an invert of 100.00 with a height of 1.5
        ' gives a segment end at 100.75.
        network.AddLinePipe(ntwrkParts.PipeFamilyId, ntwrkParts.PipeSizeId, New LineSegment3d(New Point3d(startPoint.X, startPoint.Y, startPoint.Z + ntwrkParts.PipeInnerDiameterOrHeight / 2), New Point3d(endPoint.X, endPoint.Y, endPoint.Z + ntwrkParts.PipeInnerDiameterOrHeight / 2)), pipeObjId, False)
        Dim pipeAtLowerInv As Pipe = pipeObjId.GetObject(OpenMode.ForWrite)
        pipeAtLowerInv.ConnectToStructure(ConnectorPositionType.Start, structureObjId, True)
        If existingStructureObjId <> ObjectId.Null Then
            pipeAtLowerInv.ConnectToStructure(ConnectorPositionType.End, existingStructureObjId, True)
        End If

        ' Rules are applied against the form's surface, first to the pipe and then to the new
        ' structure. Any exception is only written to the command line, and the parts keep the
        ' geometry they were given.
        If ntwrkParts.ShouldApplyPipeRules Then
            Try
                pipeAtLowerInv.RefSurfaceId = CatchBasin.CatchBasinForm.SurfaceObjId
                pipeAtLowerInv.ApplyRules()
                Dim strctr As [Structure] = structureObjId.GetObject(OpenMode.ForWrite)
                strctr.RefSurfaceId = CatchBasin.CatchBasinForm.SurfaceObjId
                strctr.ApplyRules()
            Catch ex As Exception
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Error appliying rules: " & ex.Message)
            End Try
        End If

        ' Records this pipe as pipe 1 for the pipe editor keyword, with whichever end is higher.
        PipeEditorPipeObjId1 = pipeObjId
        If pipeAtLowerInv.StartPoint.Z > pipeAtLowerInv.EndPoint.Z Then
            PipeEditorPipeHighestInv1 = pipeAtLowerInv.StartPoint.Z
        Else
            PipeEditorPipeHighestInv1 = pipeAtLowerInv.EndPoint.Z
        End If

        pipeAndStructureObjIds.Add(pipeObjId)
        pipeAndStructureObjIds.Add(structureObjId)

        ' The user picks profile views, and every new part is added to every picked view. The id
        ' list already holds both parts here, so the Any check in effect tests only whether views
        ' were picked.
        If ntwrkParts.ShouldAddToProfile Then
            Dim edtr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim profileviews As List(Of ObjectId) = edtr.GetProfileViews(Environment.NewLine & "Select profile views to draw pipes and structures in: ")
            If profileviews.Any And pipeAndStructureObjIds.Any Then

                Dim newObjs As New List(Of Part)
                For Each objId As ObjectId In pipeAndStructureObjIds
                    newObjs.Add(TryCast(objId.GetObject(OpenMode.ForRead), Part))
                Next
                For Each profileview As ObjectId In profileviews
                    For Each obj As Part In newObjs
                        obj.AddToProfileView(profileview)
                    Next
                Next

            End If
        End If
        Return pipeAndStructureObjIds
    End Function
    ''' <summary>
    ''' Splits a pipe at endPoint. The existing pipe is shortened to end there, a break structure is
    ''' added at that point, and a new pipe runs from endPoint back to the old end, reconnected to
    ''' the old end structure. It returns {break structure, new pipe}. The structure comes first,
    ''' and the existing-pipe helpers rely on this order when they read index 0.
    ''' </summary>
    Public Shared Function SplitExistingPipe(ByRef endPoint As Point3d, ByRef existingPipeObjId As ObjectId, hlpTopic As String) As List(Of ObjectId)
        Dim edtr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pipeAndStructureObjIds As New List(Of ObjectId)
        Dim existingPipe As Pipe = existingPipeObjId.GetObject(OpenMode.ForWrite)
        Dim network As Network = existingPipe.NetworkId.GetObject(OpenMode.ForWrite)
        ' The profile views are read before any geometry changes, so the new pipe, and the
        ' structure when enabled, can be shown in the same views.
        Dim profileViews As ObjectIdCollection = existingPipe.GetProfileViewsDisplayingMe
        HasCatchBasinFormInDict(hlpTopic)
        Dim ntwrkParts As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            ntwrkParts = New PipeNetworkPartValues(True)
        Else
            ntwrkParts = CatchBasinForm.pipeNtwkPartValues
        End If

        ' With no break-structure family the method returns before touching the existing pipe. The
        ' empty list tells callers that no structure exists to connect to.
        If ntwrkParts.StructureBreakPipeFamilyId = ObjectId.Null Then
            Return pipeAndStructureObjIds
        End If

        ' The old end point and style are saved before EndPoint moves. They become the far end and
        ' the style of the replacement pipe.
        Dim pipeStartPt As Point3d = existingPipe.EndPoint
        Dim pipeStyle As ObjectId = existingPipe.StyleId

        Dim pipeEndStructure As ObjectId
        ' Reading EndStructureId is guarded, and a failure counts as no end structure. The saved
        ' id is later reconnected to the new pipe's end.
        Try
            pipeEndStructure = existingPipe.EndStructureId
        Catch ex As Exception
            pipeEndStructure = ObjectId.Null
        End Try
        ' The old end is disconnected before it moves, so the structure that was there is freed
        ' and can be attached to the new pipe instead.
        If existingPipe.EndStructureId <> ObjectId.Null Then
            existingPipe.Disconnect(ConnectorPositionType.End)
        End If

        existingPipe.EndPoint = endPoint

        Dim structureObjId As ObjectId
        ' The break structure is placed at the split point with a rotation of 0 and connected to
        ' the shortened pipe's end.
        network.AddStructure(ntwrkParts.StructureBreakPipeFamilyId, ntwrkParts.StructureBreakPipeSizeId, endPoint, 0, structureObjId, False, ntwrkParts.StructureBreakPipeNameDefault)
        existingPipe.ConnectToStructure(ConnectorPositionType.End, structureObjId, True)

        'Changing to object 
        ' If you try to change style of the new pipe with the defaults, you could get an error
        ' if the style defaults reference pipe family or style that is not in the drawing. 
        ' For example, if my current drawing template has concrete pipes as default,
        ' but the current drawing only has PVC pipe added to the drawing, when you add a pipe, 
        ' only PVC is added to the drawing. If I switch JUST the style to concrete, then autodesk
        ' allows it because a template in the drawing was made with concrete pipe. If I switch
        ' the family and style at the same time, then autodesk does not know there is a concrete
        ' family template in the currently open drawing, so it just errors. This code is meant to
        ' get around this fact. 
        Dim objOld As Object = existingPipe.AcadObject
        ' Reads the COM PartFamily property of the existing pipe through late-bound InvokeMember.
        ' FromAcadObject turns it into an ObjectId. The size is then matched in that family to the
        ' old pipe's inner diameter, and the string argument selects the match mode.
        Dim familyN As Object = objOld.GetType.InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty, Nothing, objOld, {})
        Dim familyID As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(familyN)
        Dim sizeId As ObjectId = ntwrkParts.GetPartSizeIdByInnerDiameter(familyID, existingPipe.PartData.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value, "CLOSE")

        Dim pipeEndingAtStructure As ObjectId
        Try
            ' If the copied family and size are refused, their names are reported and the pipe is
            ' added with the settings' family and size instead. Any failure in this second attempt
            ' is not caught.
            network.AddLinePipe(familyID, sizeId, New LineSegment3d(endPoint, pipeStartPt), pipeEndingAtStructure, False)
        Catch ex As Exception
            edtr.WriteMessage(Environment.NewLine & "Unable to add pipe!")
            Dim pf As PartFamily = DirectCast(familyID.GetObject(OpenMode.ForRead), PartFamily)
            edtr.WriteMessage(Environment.NewLine & "Unable to use part family: " & pf.Name)
            Dim ps As PartSize = DirectCast(sizeId.GetObject(OpenMode.ForRead), PartSize)
            edtr.WriteMessage(Environment.NewLine & "Unable to use part size: " & ps.Name)
            edtr.WriteMessage(Environment.NewLine & "Using settings value instead.")
            network.AddLinePipe(ntwrkParts.PipeFamilyId, ntwrkParts.PipeSizeId, New LineSegment3d(endPoint, pipeStartPt), pipeEndingAtStructure, False)
        End Try
        Dim pipeEndingAtStructureChangeableObl As Pipe = pipeEndingAtStructure.GetObject(OpenMode.ForWrite)
        ' The new pipe takes the old pipe's style. Its start connects to the break structure and
        ' its end connects to the original end structure when there was one.
        pipeEndingAtStructureChangeableObl.StyleId = pipeStyle
        pipeEndingAtStructureChangeableObl.ConnectToStructure(ConnectorPositionType.Start, structureObjId, True)

        If pipeEndStructure <> ObjectId.Null Then pipeEndingAtStructureChangeableObl.ConnectToStructure(ConnectorPositionType.End, pipeEndStructure, True)

        ' The new pipe is always added to the saved profile views. The break structure is added
        ' only when ShouldAddStructure is set, and it is read only in that case.
        Dim structureBreakPipeObl As Part = If(ntwrkParts.ShouldAddStructure, TryCast(structureObjId.GetObject(OpenMode.ForRead), Part), Nothing)
        For Each profview As ObjectId In profileViews
            pipeEndingAtStructureChangeableObl.AddToProfileView(profview)
            If ntwrkParts.ShouldAddStructure Then structureBreakPipeObl.AddToProfileView(profview)
        Next

        pipeAndStructureObjIds.Add(structureObjId)
        pipeAndStructureObjIds.Add(pipeEndingAtStructure)

        ' Records the new pipe as pipe 2 for the pipe editor, with its higher end elevation.
        PipeEditorPipeObjId2 = pipeEndingAtStructure
        If pipeEndingAtStructureChangeableObl.StartPoint.Z > pipeEndingAtStructureChangeableObl.EndPoint.Z Then
            PipeEditorPipeHighestInv2 = pipeEndingAtStructureChangeableObl.StartPoint.Z
        Else
            PipeEditorPipeHighestInv2 = pipeEndingAtStructureChangeableObl.EndPoint.Z
        End If

        Return pipeAndStructureObjIds
    End Function


    ''' <summary>
    ''' Entry point for one catch basin. Inside a transaction it ensures settings and a surface,
    ''' prompts for the insertion point, and sets elevations from the cover surface. It then asks
    ''' for a pipe or structure and sends the work to one of four helpers chosen by target type and
    ''' slope-or-distance priority. It returns False only when the pipe or structure pick is
    ''' cancelled, and in that case the transaction is disposed without Commit, so nothing is kept.
    ''' Errors propagate as exceptions. elevTopPipe receives the helper's result. IsFirstRun hides
    ''' the Pipe editor keyword.
    ''' </summary>
    Public Shared Function CreateCatchBasinAndStructure(IsFirstRun As Boolean, hlpTopic As String, ByRef elevTopPipe As Double) As Boolean
        Dim dmnt As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim dbse As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim edtr As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Using tRn As Transaction = dbse.TransactionManager.StartTransaction
            HasCatchBasinFormInDict(hlpTopic)
            ' A missing or erased surface forces the settings dialog again through
            ' GetCatchBasinInfo, which throws when the user does not confirm.
            If CatchBasin.SurfObjId = ObjectId.Null OrElse CatchBasin.SurfObjId.IsErased Then
                If Not GetCatchBasinInfo(hlpTopic) Then Throw New Exception("Get Catch Basin Info")
            End If
            Dim ntwrkParts As PipeNetworkPartValues
            If CatchBasinForm Is Nothing Then
                ntwrkParts = New PipeNetworkPartValues(True)
            Else
                ntwrkParts = CatchBasinForm.pipeNtwkPartValues
            End If

            ' Throwing here exits the Using block without Commit, so any change made earlier in
            ' this transaction is rolled back.
            If ntwrkParts.StructureFamilyId = ObjectId.Null Then Throw New Exception("No structure family ObjectId")

            Dim coverSurf As TinSurface = TryCast(CatchBasin.SurfObjId.GetObject(OpenMode.ForRead), TinSurface)
            ' Throws CBPointSelectionError when the user presses Enter or cancels. Keywords are
            ' handled inside the prompt and re-prompt until a point is given.
            Dim ipCenterAtSurface As Point3d = GetCBInsertionPoint(IsFirstRun, hlpTopic)

            Dim surfaceElevationAtIp As Double
            Try
                ' Off the surface, the surface elevation is taken as the picked Z plus cover plus
                ' pipe height. For example, a pick at Z 0 with cover 3 and height 1.5 gives 4.5,
                ' so the two points below land at 1.5 and 0.75.
                surfaceElevationAtIp = coverSurf.FindElevationAtXY(ipCenterAtSurface.X, ipCenterAtSurface.Y)
            Catch ex As Exception
                edtr.WriteMessage(Environment.NewLine & "Point not on surface")
                surfaceElevationAtIp = ipCenterAtSurface.Z + ntwrkParts.Cover + ntwrkParts.PipeInnerDiameterOrHeight
            End Try

            ' The first point is at surface minus cover. The second, passed to the helpers as the
            ' catch basin invert, is another half pipe height lower. For example, a surface of 105
            ' with cover 3 and height 1.5 gives 102 and 101.25.
            Dim ipPipeCenterAtStructure As Point3d = New Point3d(ipCenterAtSurface.X, ipCenterAtSurface.Y, surfaceElevationAtIp - ntwrkParts.Cover)
            ipCenterAtSurface = New Point3d(ipCenterAtSurface.X, ipCenterAtSurface.Y, surfaceElevationAtIp - ntwrkParts.Cover - (ntwrkParts.PipeInnerDiameterOrHeight / 2))

            Dim ipPipeSelected As Point3d
            Dim idPipeOrStructureSelected As ObjectId = SelectPipeOrStructure(ipPipeSelected)
            If idPipeOrStructureSelected = ObjectId.Null Then Return False

            ' The DXF class name decides between structure and pipe. The prompt only allows those
            ' two classes, so anything else is handled as a pipe.
            If idPipeOrStructureSelected.ObjectClass.DxfName.ToUpper = "AECC_STRUCTURE" Then
                ' Only the exact string "slope" chooses the slope helpers. Every other value
                ' chooses the distance-above helpers.
                If ntwrkParts.PrioritySlopeOrDistance = "slope" Then
                    elevTopPipe = CreatePipeFromCatchBasinToExistingStructureBySlope(ipPipeCenterAtStructure, ipCenterAtSurface, ntwrkParts, idPipeOrStructureSelected, coverSurf, edtr, hlpTopic)
                Else
                    elevTopPipe = CreatePipeFromCatchBasinToExistingStructureByDistanceAbove(ipPipeCenterAtStructure, ipCenterAtSurface, ntwrkParts, idPipeOrStructureSelected, coverSurf, edtr, hlpTopic)
                End If
            Else
                If ntwrkParts.PrioritySlopeOrDistance = "slope" Then
                    elevTopPipe = CreatePipeFromCatchBasinToExistingPipeBySlope(ipPipeCenterAtStructure, ipCenterAtSurface, ntwrkParts, idPipeOrStructureSelected, ipPipeSelected, coverSurf, edtr, hlpTopic)
                Else
                    elevTopPipe = CreatePipeFromCatchBasinToExistingPipeByDistanceAbove(ipPipeCenterAtStructure, ipCenterAtSurface, ntwrkParts, idPipeOrStructureSelected, ipPipeSelected, coverSurf, edtr, hlpTopic)
                End If
            End If

            tRn.Commit()
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Returns True when a form is available for the active drawing. When the new dialog is
    ''' cancelled, it falls off the end and so returns False, leaving CatchBasinForm as Nothing. A
    ''' cached form is reused without showing it. On any exception the dictionary is replaced by an
    ''' empty one and the error is rethrown.
    ''' </summary>
    Private Shared Function HasCatchBasinFormInDict(hlpTopic As String) As Boolean
        'catchBasinFormDict stores the Catch Basin Form information in between splitting a line to create a catch basin.
        'For example, after the user selects the elevation of the pipe above the pipe they want split from the neighboring pipe, 
        'they click on a linke and a catch basin is created. This is fine on its own, but if the user continues the line
        'to create another catch basin, the user should not have to input all the catch basin information over again. This code
        'allows the most recent input information to be stored for future use.
        Try
            Dim dmnt As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim unMngObj As String = dmnt.UnmanagedObject.ToString
            ' On the first call the stored pointer is Nothing, so nothing is cleared. After that,
            ' any change of active document pointer drops every cached form.
            If unMngObj <> CurrentCatchBasinFormUnmanagedObject And CurrentCatchBasinFormUnmanagedObject IsNot Nothing Then
                CatchBasinFormDict = Nothing
            End If
            CurrentCatchBasinFormUnmanagedObject = dmnt.UnmanagedObject.ToString

            Dim docname As String = Application.DocumentManager.MdiActiveDocument.Name
            If CatchBasinFormDict Is Nothing Then
                CatchBasinFormDict = New Dictionary(Of String, frmCatchBasin)
            End If
            ' Cleared so that a lookup miss cannot leave the previous drawing's form in place.
            CatchBasinForm = Nothing
            If Not CatchBasinFormDict.TryGetValue(docname, CatchBasinForm) Then

                Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                Dim partsList As List(Of PartsListItem) = civDoc.GetPartsLists
                CatchBasinForm = New frmCatchBasin(partsList, hlpTopic)
                ' SurfObjId is cleared before the dialog opens, so a cancel leaves it Null. The
                ' entry method then asks again on the next run.
                SurfObjId = ObjectId.Null
                If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(CatchBasinForm) = System.Windows.Forms.DialogResult.OK Then

                    SurfObjId = CatchBasinForm.SurfaceObjId

                    CatchBasinFormDict.Add(docname, CatchBasinForm)
                    Return True
                Else
                    CatchBasinForm = Nothing
                End If
            Else
                Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                ' On a hit, the surface id is found again by the form's default surface name
                ' instead of reusing the id stored when the dialog was confirmed.
                SurfObjId = civDoc.GetSurfaceObjIdByName(CatchBasinForm.DefaultSurfaceName)
                Return True
            End If
        Catch ex As Exception
            CatchBasinFormDict = New Dictionary(Of String, frmCatchBasin)
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Error: " & ex.Message)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns True on OK and throws otherwise, so it never returns False. Any form it gets is
    ''' already in CatchBasinFormDict, because HasCatchBasinFormInDict stores a new form on OK and
    ''' leaves CatchBasinForm as Nothing on cancel.
    ''' </summary>
    Private Shared Function GetCatchBasinInfo(hlpTopic As String) As Boolean
        Dim priorForm As frmCatchBasin = Nothing
        ' The cached form is captured before the lookup. Comparing identities afterwards separates
        ' a form shown just now, which was new, from an existing one that still has to be shown.
        If CatchBasinFormDict IsNot Nothing Then CatchBasinFormDict.TryGetValue(Application.DocumentManager.MdiActiveDocument.Name, priorForm)
        HasCatchBasinFormInDict(hlpTopic)
        If CatchBasinForm Is Nothing Then Throw New Exception("Catch Basin Info Error")
        ' A form that HasCatchBasinFormInDict has just shown is not shown again.
        If CatchBasinForm Is priorForm Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(CatchBasinForm)
        ' Reads the result of whichever dialog was last shown for this form. For a new form that
        ' is the OK that caused it to be cached.
        If CatchBasinForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
            SurfObjId = CatchBasinForm.SurfaceObjId
            Return True
        Else
            Throw New Exception("Catch Basin Info Error")
        End If
    End Function
    ''' <summary>
    ''' Prompts for the insertion point with two keywords. Edit, matched by a leading E, re-runs the
    ''' settings dialog. The pipe editor keyword, offered after the first run, opens the pipe
    ''' editor. After either keyword the method calls itself to prompt again, so the result is
    ''' always a picked point or an exception.
    ''' </summary>
    Private Shared Function GetCBInsertionPoint(isFirstRun As Boolean, hlpTopic As String) As Point3d
        Dim pointOpts As New PromptPointOptions(vbNewLine & "Select CB insertion point <Ret> to end: ")
        pointOpts.AllowNone = True
        If Not isFirstRun Then pointOpts.Keywords.Add("Pipe editor")
        pointOpts.Keywords.Add("Edit the pipe creation information")

        Dim edtr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pointResult As PromptPointResult = edtr.GetPoint(pointOpts)

        If pointResult.Status = PromptStatus.Keyword Then
            If pointResult.StringResult.ToUpper.StartsWith("E") Then
                GetCatchBasinInfo(hlpTopic)
            Else
                RunPipeEditor(hlpTopic)
            End If
            Return GetCBInsertionPoint(isFirstRun, hlpTopic)
        ElseIf pointResult.Status = PromptStatus.OK Then
            ' The pipe editor state is reset only when a point is accepted. A Pipe editor keyword
            ' typed at this prompt therefore still sees the pipes from the previous catch basin.
            PipeEditorPipeObjId1 = ObjectId.Null
            PipeEditorPipeObjId2 = ObjectId.Null
            ' Double.MinValue loses every comparison in RunPipeEditor, so a pipe that was never
            ' set cannot come first.
            PipeEditorPipeHighestInv1 = Double.MinValue
            PipeEditorPipeHighestInv2 = Double.MinValue
            Return pointResult.Value
        Else
            Throw New Exception(CBPointSelectionError)
        End If
    End Function
    ''' <summary>
    ''' Opens the pipe editor with the last one or two pipes preselected in a ResultBuffer, the pipe
    ''' with the higher end elevation first. For example, Inv1 = 102.3 and Inv2 = 101.8 put pipe 1
    ''' first, while a tie puts pipe 2 first. Null ids are skipped. The form is modal and is closed
    ''' and disposed afterwards.
    ''' </summary>
    Private Shared Sub RunPipeEditor(hlpTopic As String)
        Dim frm As New frmPipeEdit6(hlpTopic)
        frm.Selectform = Nothing
        Dim rb As New ResultBuffer
        If PipeEditorPipeHighestInv1 > PipeEditorPipeHighestInv2 Then
            If PipeEditorPipeObjId1 <> ObjectId.Null Then
                rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId1))
            End If
            If PipeEditorPipeObjId2 <> ObjectId.Null Then
                rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId2))
            End If
        Else
            If PipeEditorPipeObjId2 <> ObjectId.Null Then
                rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId2))
            End If
            If PipeEditorPipeObjId1 <> ObjectId.Null Then
                rb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, PipeEditorPipeObjId1))
            End If
        End If

        frm.SelectResultBuffer = rb
        frm.MessageToUser = ""
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        frm.Close()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Asks for one pipe or structure. AddAllowedClass with True accepts only those exact classes.
    ''' The pick point is returned through selectedPt, and any status other than OK returns
    ''' ObjectId.Null, which the entry method treats as a cancel.
    ''' </summary>
    Private Shared Function SelectPipeOrStructure(ByRef selectedPt As Point3d) As ObjectId
        Dim edtr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New PromptEntityOptions(vbNewLine & "Select Connection Point on PIPE or Structure: ")
        peo.SetRejectMessage(vbNewLine & "Select pipes or structures only.")
        peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Pipe), True)
        peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Structure), True)
        Dim peres As PromptEntityResult = edtr.GetEntity(peo)
        If peres.Status = PromptStatus.OK Then
            selectedPt = peres.PickedPoint
            Return peres.ObjectId
        Else
            Return ObjectId.Null
        End If
    End Function
    ''' <summary>
    ''' Slope first, into a structure. The drop is the plan distance from the structure to the catch
    ''' basin times MinimumPipeSlope. For example, 50 × 0.01 = 0.5, so a centre at 102 gives 101.5
    ''' at the structure, and with a height of 1.5 the returned invert is 100.75. Cover and
    ''' clearance against the lowest connected pipe only print warnings and never change the
    ''' elevations.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingStructureBySlope(endPT_at_Center As Point3d, endPT_at_Invert As Point3d, pipeNtwrkPartValues As PipeNetworkPartValues, pipeOrStructureObjId As ObjectId, coverSurface As TinSurface, ed As Editor, hlpTopic As String) As Double
        Dim elevationTopPipe As Double
        Dim elevationOfCoverSurfaceAtInv As Double
        Dim existingStruc As [Structure] = TryCast(pipeOrStructureObjId.GetObject(OpenMode.ForRead), [Structure])

        Dim dist_InvProjectedOnInvert_MinusInv As Double = New Point2d(existingStruc.Location.X, existingStruc.Location.Y).GetDistanceTo(New Point2d(endPT_at_Invert.X, endPT_at_Invert.Y))
        Dim changeInductInv As Double = dist_InvProjectedOnInvert_MinusInv * pipeNtwrkPartValues.MinimumPipeSlope
        Dim elevationOfStructureSideInvert As Double = endPT_at_Center.Z - changeInductInv
        Dim ip_InvProjectedOnInvert_MinusInv As New Point3d(existingStruc.Location.X, existingStruc.Location.Y, elevationOfStructureSideInvert)
        Dim inductInv As New Point3d(existingStruc.Location.X, existingStruc.Location.Y, elevationOfStructureSideInvert - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2))

        elevationTopPipe = inductInv.Z

        Try
            elevationOfCoverSurfaceAtInv = coverSurface.FindElevationAtXY(existingStruc.Location.X, existingStruc.Location.Y)

            ' Warns when the surface minus cover is below the new pipe's top at the structure.
            ' When the structure is off the surface, the warning says that the check could not be
            ' made.
            If elevationOfCoverSurfaceAtInv - pipeNtwrkPartValues.Cover < ip_InvProjectedOnInvert_MinusInv.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        Dim existingPipe As Pipe

        ' Starting minimum for the search below. Only a connected pipe whose start or end XY
        ' equals the structure location exactly can lower it. Any other pipe shows a message box
        ' and is skipped.
        Dim existingPipeInvertMin As Double = 999999
        Dim existingPipeInvertMinWidth As Double = 0
        For i As Integer = 0 To existingStruc.ConnectedPipesCount - 1
            existingPipe = existingStruc.ConnectedPipe(i).GetObject(OpenMode.ForRead)
            If existingPipe.StartPoint.X = ip_InvProjectedOnInvert_MinusInv.X And existingPipe.StartPoint.Y = ip_InvProjectedOnInvert_MinusInv.Y Then
                If existingPipe.StartPoint.Z < existingPipeInvertMin Then
                    existingPipeInvertMin = existingPipe.StartPoint.Z
                    existingPipeInvertMinWidth = existingPipe.InnerDiameterOrWidth
                End If
            ElseIf existingPipe.EndPoint.X = ip_InvProjectedOnInvert_MinusInv.X And existingPipe.EndPoint.Y = ip_InvProjectedOnInvert_MinusInv.Y Then
                If existingPipe.EndPoint.Z < existingPipeInvertMin Then
                    existingPipeInvertMin = existingPipe.EndPoint.Z
                    existingPipeInvertMinWidth = existingPipe.InnerDiameterOrWidth
                End If
            Else
                MsgBox("Not pipe min found")
            End If
        Next

        Dim distAboveExisting_taken_From As Double
        ' Obvert adds half the existing width to the lowest end Z, Invert subtracts it, and any
        ' other value uses the Z as it is. DistanceAboveExistingPipe is then added. For example, Z
        ' 95, width 2 and distance 1 give 97, 95 or 96.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            distAboveExisting_taken_From = existingPipeInvertMin + (existingPipeInvertMinWidth / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            distAboveExisting_taken_From = existingPipeInvertMin - (existingPipeInvertMinWidth / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            distAboveExisting_taken_From = existingPipeInvertMin + pipeNtwrkPartValues.DistanceAboveExistingPipe
        End If

        Dim distAboveExisting_taken_To As Double
        ' The same Obvert, Invert or centre choice, applied to the new pipe's elevation at the
        ' structure using half its inner height.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z + (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        Else
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z
        End If

        ' Only a warning is given. The pipe is still created at the slope-derived elevation.
        If distAboveExisting_taken_To < distAboveExisting_taken_From Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum distance between pipes.")
        End If

        ' Adds the catch basin structure at the catch basin invert, with a pipe down to the
        ' structure-side invert that connects to the existing structure.
        CreateCatchBasinAndStructure(endPT_at_Invert, inductInv, pipeOrStructureObjId, hlpTopic)
        Return elevationTopPipe
    End Function
    ''' <summary>
    ''' Distance first, into a structure. The elevation at the structure is set from the lowest
    ''' connected pipe plus the configured distance. The resulting slope back to the catch basin is
    ''' then checked against the minimum, and only a warning is given.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingStructureByDistanceAbove(endPT_at_Center As Point3d, endPT_at_Invert As Point3d, pipeNtwrkPartValues As PipeNetworkPartValues, pipeOrStructureObjId As ObjectId, coverSurface As TinSurface, ed As Editor, hlpTopic As String) As Double
        Dim elevationTopPipe As Double
        Dim elevationOfCoverSurfaceAtInv As Double

        Dim existingStruc As [Structure] = TryCast(pipeOrStructureObjId.GetObject(OpenMode.ForRead), [Structure])

        Dim ip_OnStructure As New Point2d(existingStruc.Location.X, existingStruc.Location.Y)
        Dim existingPipe As Pipe

        Dim existingPipeInvertMin As Double = 999999
        Dim existingPipeInvertMinWidth As Double = 0
        For i As Integer = 0 To existingStruc.ConnectedPipesCount - 1
            existingPipe = existingStruc.ConnectedPipe(i).GetObject(OpenMode.ForRead)
            If existingPipe.StartPoint.X = ip_OnStructure.X And existingPipe.StartPoint.Y = ip_OnStructure.Y Then
                If existingPipe.StartPoint.Z < existingPipeInvertMin Then
                    existingPipeInvertMin = existingPipe.StartPoint.Z
                    existingPipeInvertMinWidth = existingPipe.InnerDiameterOrWidth
                End If
            ElseIf existingPipe.EndPoint.X = ip_OnStructure.X And existingPipe.EndPoint.Y = ip_OnStructure.Y Then
                If existingPipe.EndPoint.Z < existingPipeInvertMin Then
                    existingPipeInvertMin = existingPipe.EndPoint.Z
                    existingPipeInvertMinWidth = existingPipe.InnerDiameterOrWidth
                End If
            Else
                MsgBox("Not pipe min found")
            End If
        Next

        ' The starting value is still in place when no connected pipe end matched the structure
        ' location exactly. In that case the slope-first method is used instead.
        If existingPipeInvertMin = 999999 Then
            Return CreatePipeFromCatchBasinToExistingStructureBySlope(endPT_at_Center, endPT_at_Invert, pipeNtwrkPartValues, pipeOrStructureObjId, coverSurface, ed, hlpTopic)
        End If

        'distAboveExisting_taken_From
        Dim distAboveExisting_taken_From As Double
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            distAboveExisting_taken_From = existingPipeInvertMin + (existingPipeInvertMinWidth / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            distAboveExisting_taken_From = existingPipeInvertMin - (existingPipeInvertMinWidth / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            distAboveExisting_taken_From = existingPipeInvertMin + pipeNtwrkPartValues.DistanceAboveExistingPipe
        End If

        Dim distAboveExisting_taken_To As Double
        ' Obvert sets the new pipe's top at the target, so its centre is half a height lower.
        ' Invert sets its bottom, so the centre is half a height higher. For example, a target of
        ' 96 with height 1.5 gives a centre of 95.25 or 96.75.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            distAboveExisting_taken_To = distAboveExisting_taken_From - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            distAboveExisting_taken_To = distAboveExisting_taken_From + (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        Else
            distAboveExisting_taken_To = distAboveExisting_taken_From
        End If


        Dim ipOnStructure_Center As New Point3d(existingStruc.Location.X, existingStruc.Location.Y, distAboveExisting_taken_To)
        Dim ipOnStructure_Invert As New Point3d(existingStruc.Location.X, existingStruc.Location.Y, distAboveExisting_taken_To - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2))

        elevationTopPipe = ipOnStructure_Invert.Z

        ' The slope is the rise from the structure centre up to the catch basin centre over the
        ' plan distance, with zero distance giving 0. For example, (102 − 95.25) / 50 = 0.135 is
        ' stored as −13.5, and the later check divides by −100 to compare 0.135 with
        ' MinimumPipeSlope.
        Dim distTopipeInvProjectedOnInvertMinusInv As Double = New Point2d(existingStruc.Location.X, existingStruc.Location.Y).GetDistanceTo(New Point2d(endPT_at_Invert.X, endPT_at_Invert.Y))
        Dim distFromInv As Double = endPT_at_Center.Z - ipOnStructure_Center.Z
        Dim slope As Double
        If distTopipeInvProjectedOnInvertMinusInv <> 0 Then
            slope = distFromInv / distTopipeInvProjectedOnInvertMinusInv
        Else
            slope = 0
        End If
        slope = slope * -100

        Try
            elevationOfCoverSurfaceAtInv = coverSurface.FindElevationAtXY(existingStruc.Location.X, existingStruc.Location.Y)

            If elevationOfCoverSurfaceAtInv - pipeNtwrkPartValues.Cover < ipOnStructure_Center.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        If slope / -100 < pipeNtwrkPartValues.MinimumPipeSlope Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum slope between pipes.")
        End If

        ' The pipe ends at the computed invert on the structure, and the same value is returned to
        ' the entry method.
        CreateCatchBasinAndStructure(endPT_at_Invert, ipOnStructure_Invert, pipeOrStructureObjId, hlpTopic)


        Return elevationTopPipe
    End Function
    ''' <summary>
    ''' Slope first, into an existing pipe. The pipe is flattened to Z 0 to find the plan point
    ''' nearest the pick, then its elevations are restored and the same parameter is evaluated to
    ''' get a point at the pipe's own elevation. The drop and warnings then follow the structure
    ''' version. The pipe is split there when ShouldAddStructure is set.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingPipeBySlope(endPT_at_Center As Point3d, endPT_at_Invert As Point3d, pipeNtwrkPartValues As PipeNetworkPartValues, pipeOrStructureObjId As ObjectId, selectedPt As Point3d, coverSurface As TinSurface, ed As Editor, hlpTopic As String) As Double
        Dim elevationTopPipe As Double
        Dim existingPipe As Pipe = pipeOrStructureObjId.GetObject(OpenMode.ForWrite)
        Dim pipeelev As Double = existingPipe.StartPoint.Z
        Dim pipeelev2 As Double = existingPipe.EndPoint.Z
        ' The existing pipe is opened for write and changed only for the projection. Both end Z
        ' values are restored before the point is evaluated again, so the pipe keeps its profile.
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, 0)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, 0)
        Dim ipCenter_OnPipe As Point3d = existingPipe.GetClosestPointTo(New Point3d(selectedPt.X, selectedPt.Y, 0))
        Dim i As Double = existingPipe.GetParamAtPoint(ipCenter_OnPipe)
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, pipeelev)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, pipeelev2)
        Dim ipPipeIntoExisting As Point3d = existingPipe.GetPointAtParam(i)

        Dim dist_InvProjectedOnInvert_MinusInv As Double = New Point2d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y).GetDistanceTo(New Point2d(endPT_at_Invert.X, endPT_at_Invert.Y))
        Dim changeInductInv As Double = dist_InvProjectedOnInvert_MinusInv * pipeNtwrkPartValues.MinimumPipeSlope
        Dim elevationOfStructureSideInvert As Double = endPT_at_Center.Z - changeInductInv
        Dim ip_InvProjectedOnInvert_MinusInv As New Point3d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y, elevationOfStructureSideInvert)
        Dim inductInv As New Point3d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y, elevationOfStructureSideInvert - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2))

        elevationTopPipe = inductInv.Z

        ' Measured from the existing pipe at the split point, using its InnerHeight. Unlike the
        ' structure version, any value other than Obvert or Invert uses the pipe's elevation with
        ' no added distance.
        Dim distAboveExisting_taken_From As Double
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            distAboveExisting_taken_From = ipPipeIntoExisting.Z + (existingPipe.InnerHeight / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            distAboveExisting_taken_From = ipPipeIntoExisting.Z - (existingPipe.InnerHeight / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            distAboveExisting_taken_From = ipPipeIntoExisting.Z
        End If

        Dim distAboveExisting_taken_To As Double
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z + (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        Else
            distAboveExisting_taken_To = ip_InvProjectedOnInvert_MinusInv.Z
        End If
        If distAboveExisting_taken_To < distAboveExisting_taken_From Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing pipe is does not have minimum distance between pipes.")
        End If

        Dim createdstrucobj As ObjectId = ObjectId.Null
        If pipeNtwrkPartValues.ShouldAddStructure Then
            ' Index 0 is the break structure. SplitExistingPipe returns an empty list when no
            ' break-structure family is set, and then createdstrucobj stays Null. Without
            ' ShouldAddStructure, createdstrucobj stays Null and the new pipe's end is left
            ' unconnected.
            Dim splitIds As List(Of ObjectId) = SplitExistingPipe(ipPipeIntoExisting, pipeOrStructureObjId, hlpTopic)
            If splitIds.Any Then createdstrucobj = splitIds(0)
        End If

        ' Uses the existing pipe's network, so the new parts still join it when no break structure
        ' was made and createdstrucobj is Null.
        Dim objids As List(Of ObjectId) = CreateCatchBasinAndStructure(endPT_at_Invert, inductInv, createdstrucobj, existingPipe.NetworkId, hlpTopic)

        Return elevationTopPipe
    End Function
    ''' <summary>
    ''' Distance first, into an existing pipe. The split point is found in plan as in the slope
    ''' version. The new pipe's elevation there is set from the existing pipe's elevation plus the
    ''' configured distance, and the slope to the catch basin is then only checked. As in the other
    ''' existing-pipe helper, the pipe is split only when ShouldAddStructure is set.
    ''' </summary>
    Private Shared Function CreatePipeFromCatchBasinToExistingPipeByDistanceAbove(endPT_at_Center As Point3d, endPT_at_Invert As Point3d, pipeNtwrkPartValues As PipeNetworkPartValues, pipeOrStructureObjId As ObjectId, selectedPt As Point3d, coverSurface As TinSurface, ed As Editor, hlpTopic As String) As Double
        Dim elevationTopPipe As Double
        Dim elevationOfCoverSurfaceAtInv As Double
        Dim existingPipe As Pipe = pipeOrStructureObjId.GetObject(OpenMode.ForWrite)
        Dim pipeelev As Double = existingPipe.StartPoint.Z
        Dim pipeelev2 As Double = existingPipe.EndPoint.Z
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, 0)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, 0)
        Dim ipCenter_OnPipe As Point3d = existingPipe.GetClosestPointTo(New Point3d(selectedPt.X, selectedPt.Y, 0))
        Dim i As Double = existingPipe.GetParamAtPoint(ipCenter_OnPipe)
        existingPipe.StartPoint = New Point3d(existingPipe.StartPoint.X, existingPipe.StartPoint.Y, pipeelev)
        existingPipe.EndPoint = New Point3d(existingPipe.EndPoint.X, existingPipe.EndPoint.Y, pipeelev2)
        Dim ipPipeIntoExisting As Point3d = existingPipe.GetPointAtParam(i)

        Dim distAboveExisting_taken_From As Double
        If pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Obvert" Then
            distAboveExisting_taken_From = ipPipeIntoExisting.Z + (existingPipe.InnerHeight / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenFrom = "Invert" Then
            distAboveExisting_taken_From = ipPipeIntoExisting.Z - (existingPipe.InnerHeight / 2) + pipeNtwrkPartValues.DistanceAboveExistingPipe
        Else
            distAboveExisting_taken_From = ipPipeIntoExisting.Z
        End If

        Dim distAboveExisting_taken_To As Double
        ' The same centre adjustment as the structure version: minus half the new pipe's height
        ' for Obvert and plus half for Invert. The invert point is then a further half height
        ' down.
        If pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Obvert" Then
            distAboveExisting_taken_To = distAboveExisting_taken_From - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        ElseIf pipeNtwrkPartValues.DistanceAboveExistingTakenTo = "Invert" Then
            distAboveExisting_taken_To = distAboveExisting_taken_From + (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2)
        Else
            distAboveExisting_taken_To = distAboveExisting_taken_From
        End If

        Dim ipOnPipe_Center As New Point3d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y, distAboveExisting_taken_To)
        Dim ipOnPipe_Invert As New Point3d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y, distAboveExisting_taken_To - (pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2))
        elevationTopPipe = ipOnPipe_Invert.Z
        Dim distTopipeInvProjectedOnInvertMinusInv As Double = New Point2d(ipPipeIntoExisting.X, ipPipeIntoExisting.Y).GetDistanceTo(New Point2d(endPT_at_Invert.X, endPT_at_Invert.Y))

        Dim alllowedslope As Double = distTopipeInvProjectedOnInvertMinusInv * pipeNtwrkPartValues.MinimumPipeSlope

        Dim distFromInv As Double = endPT_at_Center.Z - ipOnPipe_Center.Z

        Dim slope As Double
        ' The same sign handling as the structure version. The rise over the plan distance is
        ' multiplied by −100, and the check divides by −100 before comparing with
        ' MinimumPipeSlope.
        If distTopipeInvProjectedOnInvertMinusInv <> 0 Then
            slope = distFromInv / distTopipeInvProjectedOnInvertMinusInv
        Else
            slope = 0
        End If
        slope = slope * -100
        Try
            elevationOfCoverSurfaceAtInv = coverSurface.FindElevationAtXY(ipPipeIntoExisting.X, ipPipeIntoExisting.Y)

            If elevationOfCoverSurfaceAtInv - pipeNtwrkPartValues.Cover < ipOnPipe_Center.Z + pipeNtwrkPartValues.PipeInnerDiameterOrHeight / 2 Then
                ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure does not meet minimum cover")
            End If
        Catch ex As Exception
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is not on surface. Unable to check if pipe meets minimum cover")
        End Try

        If slope / -100 < pipeNtwrkPartValues.MinimumPipeSlope Then
            ed.WriteMessage(Environment.NewLine & "** WARNING ** Point where new pipe connects to existing structure is does not have minimum slope between pipes.")
        End If

        Dim createdstrucobj As ObjectId = ObjectId.Null

        If pipeNtwrkPartValues.ShouldAddStructure Then
            Dim splitIds As List(Of ObjectId) = SplitExistingPipe(ipPipeIntoExisting, pipeOrStructureObjId, hlpTopic)
            If splitIds.Any Then createdstrucobj = splitIds(0)
        End If

        ' Passes the split point's invert and the break structure, or Null. The pipe's end is
        ' therefore attached only when SplitExistingPipe actually created a structure.
        CreateCatchBasinAndStructure(endPT_at_Invert, ipOnPipe_Invert, createdstrucobj, existingPipe.NetworkId, hlpTopic)

        Return elevationTopPipe
    End Function

    ''' <summary>
    ''' Adds a run from startPoint to endPoint. A start structure is added only when
    ''' startStructureObjId is Null, and through ByRef the caller gets its id back, so the returned
    ''' end structure can start the next run. An end structure facing back toward the start and a
    ''' centreline pipe raised half a height are always added. The result is the start structure if
    ''' created, then the pipe, then the end structure.
    ''' </summary>
    Public Shared Function CreatePipesAndStructures(ByRef startPoint As Point3d, ByRef endPoint As Point3d, ByRef startStructureObjId As ObjectId, ByRef networkObjId As ObjectId, ByRef helpTopic As String) As List(Of ObjectId)
        Dim pipeAndStructureObjIds As New List(Of ObjectId)
        Dim network As Network = networkObjId.GetObject(OpenMode.ForWrite)
        HasCatchBasinFormInDict(helpTopic)
        Dim ntwrkParts As PipeNetworkPartValues
        If CatchBasinForm Is Nothing Then
            ntwrkParts = New PipeNetworkPartValues
        Else
            ntwrkParts = CatchBasinForm.pipeNtwkPartValues
        End If

        If ntwrkParts.StructureFamilyId = ObjectId.Null Then
            Return pipeAndStructureObjIds
        End If

        Dim pipeObjId, structureObjId As ObjectId
        If startStructureObjId.IsNull Then
            network.AddStructure(ntwrkParts.StructureFamilyId, ntwrkParts.StructureSizeId, startPoint, New Point2d(startPoint.X, startPoint.Y).GetVectorTo(New Point2d(endPoint.X, endPoint.Y)).Angle, startStructureObjId, False, ntwrkParts.StructureNameDefault)
            pipeAndStructureObjIds.Add(startStructureObjId)
        End If
        ' The end structure's rotation is the plan angle from endPoint back to startPoint, the
        ' reverse of the start structure's angle.
        network.AddStructure(ntwrkParts.StructureFamilyId, ntwrkParts.StructureSizeId, endPoint, New Point2d(endPoint.X, endPoint.Y).GetVectorTo(New Point2d(startPoint.X, startPoint.Y)).Angle, structureObjId, False, ntwrkParts.StructureNameDefault)
        network.AddLinePipe(ntwrkParts.PipeFamilyId, ntwrkParts.PipeSizeId, New LineSegment3d(New Point3d(startPoint.X, startPoint.Y, startPoint.Z + ntwrkParts.PipeInnerDiameterOrHeight / 2), New Point3d(endPoint.X, endPoint.Y, endPoint.Z + ntwrkParts.PipeInnerDiameterOrHeight / 2)), pipeObjId, False)
        Dim pipeAtLowerInv As Pipe = pipeObjId.GetObject(OpenMode.ForWrite)
        pipeAtLowerInv.ConnectToStructure(ConnectorPositionType.Start, startStructureObjId, True)

        pipeAtLowerInv.ConnectToStructure(ConnectorPositionType.End, structureObjId, True)

        pipeAndStructureObjIds.Add(pipeObjId)
        pipeAndStructureObjIds.Add(structureObjId)

        Return pipeAndStructureObjIds
    End Function
    ''' <summary>
    ''' Returns the first network whose Name equals networkName. If none matches, it creates a
    ''' network with that name in the active Civil document and returns the new id.
    ''' </summary>
    Public Shared Function GetNetworkIdByName(networkName As String) As ObjectId
        Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        For Each searchNetworkObjId As ObjectId In civDoc.GetPipeNetworkIds
            Dim searchNetwork As Network = TryCast(searchNetworkObjId.GetObject(OpenMode.ForRead), Network)
            If searchNetwork.Name = networkName Then Return searchNetworkObjId
        Next
        Return Autodesk.Civil.DatabaseServices.Network.Create(civDoc, networkName)

    End Function

    ''' <summary>
    ''' Adds a structure to the named network, creating the network if needed. The size is chosen
    ''' from structureDia, and the rim and sump elevations are then set directly on the new
    ''' structure.
    ''' </summary>
    Public Shared Function CreateStructure(networkName As String, structureFamilyId As ObjectId, location As Point3d, rotation As Double, structureDia As Double, rimElev As Double, sumpElev As Double) As ObjectId
        Dim networkId As ObjectId = GetNetworkIdByName(networkName)
        Dim network As Network = networkId.GetObject(OpenMode.ForWrite)

        Dim structureSizeId As ObjectId = GetStructureSizeId(structureFamilyId, structureDia)
        Dim structureId As ObjectId
        network.AddStructure(structureFamilyId, structureSizeId, location, rotation, structureId, False)
        Dim newStructure As [Structure] = TryCast(structureId.GetObject(OpenMode.ForWrite), [Structure])
        newStructure.RimElevation = rimElev
        newStructure.SumpElevation = sumpElev
        Return structureId
    End Function
    ''' <summary>
    ''' Searches every parts list for the structure family and picks the largest size whose inner
    ''' diameter does not exceed structureDia. For example, sizes 36, 48 and 60 with a request of 50
    ''' give 48. A request below every size gives the family's first listed size. When the family is
    ''' in no list, the function returns the default ObjectId.
    ''' </summary>
    Private Shared Function GetStructureSizeId(structureFamilyId As ObjectId, structureDia As Double) As ObjectId
        Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim partsLists As List(Of PartsListItem) = civDoc.GetPartsLists
        For Each pl As PartsListItem In partsLists
            For Each pf As PartFamilyItem In pl.StructureList
                If pf.ObjId = structureFamilyId Then
                    Dim sizes As List(Of PartSizeItem) = (From s As PartSizeItem In pf.Sizes Where s.InnerDia <= structureDia Order By s.InnerDia Descending Select s).ToList
                    If sizes.Any Then
                        Return sizes(0).ObjId
                    Else
                        Return pf.Sizes.First.ObjId
                    End If
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Adds a straight pipe from startPt to endPt exactly as given, with no half-height offset.
    ''' Each end is connected only when its structure id is valid, so ObjectId.Null leaves that end
    ''' free.
    ''' </summary>
    Public Shared Function CreatePipe(networkName As String, pipeFamilyId As ObjectId, startPt As Point3d, endPt As Point3d, pipeDia As Double, startStructureId As ObjectId, endStructureId As ObjectId) As ObjectId
        Dim networkId As ObjectId = GetNetworkIdByName(networkName)
        Dim network As Network = networkId.GetObject(OpenMode.ForWrite)

        Dim pipeSizeId As ObjectId = GetPipeSizeId(pipeFamilyId, pipeDia)
        Dim pipeId As ObjectId
        Dim lineSeg As LineSegment3d = New LineSegment3d(startPt, endPt)

        network.AddLinePipe(pipeFamilyId, pipeSizeId, lineSeg, pipeId, False)
        Dim newPipe As Pipe = TryCast(pipeId.GetObject(OpenMode.ForWrite), Pipe)
        If startStructureId.IsValid Then newPipe.ConnectToStructure(ConnectorPositionType.Start, startStructureId, False)
        If endStructureId.IsValid Then newPipe.ConnectToStructure(ConnectorPositionType.End, endStructureId, False)

        Return pipeId
    End Function

    ''' <summary>
    ''' Uses the same size rule as GetStructureSizeId, but over pipe families. It returns
    ''' ObjectId.Null explicitly when the family is in no parts list.
    ''' </summary>
    Private Shared Function GetPipeSizeId(pipeFamilyId As ObjectId, pipeDia As Double) As ObjectId
        Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim partsLists As List(Of PartsListItem) = civDoc.GetPartsLists
        For Each pl As PartsListItem In partsLists
            For Each pf As PartFamilyItem In pl.PipeList
                If pf.ObjId = pipeFamilyId Then
                    Dim sizes As List(Of PartSizeItem) = (From s As PartSizeItem In pf.Sizes Where s.InnerDia <= pipeDia Order By s.InnerDia Descending Select s).ToList
                    If sizes.Any Then
                        Return sizes(0).ObjId
                    Else
                        Return pf.Sizes.First.ObjId
                    End If
                End If
            Next
        Next
        Return ObjectId.Null
    End Function

End Class
