' These helpers connect the managed AutoCAD database with the Civil 3D COM object model. They
' prompt the user to pick entities, open each picked entity through a short-lived transaction, and
' turn managed objects into COM objects by matching hexadecimal handle strings.
' solleRen_Civil3DObtained fills the module-level application, document and database fields, and
' most collection helpers call it first so those fields follow the active document. The collection
' helpers gather sites, and the siteless collection for alignments, into flat lists that the
' lookup and picking functions search. The pipe picker reads PipeDoc, which this module never
' assigns, so it must be set before that call.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop

Module qM_PickAndConvert

    'Global Application Variables
    Public qGLM_oCivil3D As AeccApplication
    Public qGLM_oCivil3DDoc As IAeccDocument
    Public qGLM_oCivil3DDb As IAeccDatabase
    ''' <summary>
    ''' Read by solleRen_PickPipeInProfileView to enumerate pipe networks; no code in this module
    ''' assigns it.
    ''' </summary>
    Public PipeDoc As IAeccPipeDocument

    ''' <summary>
    ''' Returns False only when ceApp.AeccCOMApp gives Nothing, after showing a message box;
    ''' otherwise it refreshes the document and database fields from the current active document and
    ''' returns True.
    ''' </summary>
    Public Function solleRen_Civil3DObtained() As Boolean
        Dim q_oADoc As AcadApplication = Application.AcadApplication
        qGLM_oCivil3D = ceApp.AeccCOMApp

        If qGLM_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        End If

        qGLM_oCivil3DDoc = qGLM_oCivil3D.ActiveDocument
        qGLM_oCivil3DDb = qGLM_oCivil3D.ActiveDocument.Database

        Return True

    End Function

    ''' <summary>
    ''' Keeps prompting until the user presses Esc or picks an entity whose DXF class name exactly
    ''' equals q_DXFstring, for example "AECC_FEATURE_LINE". Statuses other than OK and Cancel just
    ''' prompt again. Returns the entity opened for read, or Nothing on cancel or on any exception.
    ''' </summary>
    Public Function solleRen_ObjOnScr(q_DXFstring As String, q_PromtString As String) As DBObject
        Dim q_oResultObj As DBObject = Nothing
        Dim q_GetIsCircle As Boolean = True
        Dim q_Tx As Transaction = Nothing

        Try

            Do While q_GetIsCircle
                ' The leading line break places the prompt on a fresh command-line row.
                Dim q_prEnRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbCrLf &
                                                   "Pick " & q_PromtString & ": ")

                If q_prEnRes.Status = PromptStatus.Cancel Then
                    q_GetIsCircle = False

                ElseIf q_prEnRes.Status = PromptStatus.OK Then
                    ' A wrong class shows a message box and the loop prompts again instead of
                    ' returning.
                    If q_prEnRes.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                        q_Tx = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction

                        ' The object is opened ForRead and the transaction is disposed without
                        ' Commit, so nothing in the drawing changes; callers then read values such
                        ' as Handle and ObjectId from the returned object.
                        q_oResultObj = q_Tx.GetObject(q_prEnRes.ObjectId, OpenMode.ForRead)
                        q_GetIsCircle = False
                    Else
                        MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf &
                                   "Please reselect or Esc for exit")
                    End If
                End If
            Loop

            ' Disposal also appears in Catch and Finally; the IsDisposed test stops those later
            ' blocks from disposing a second time.
            If Not q_Tx Is Nothing Then q_Tx.Dispose()

        Catch ex As Exception
            ' Any failure, including one from GetEntity or GetObject, turns the result into
            ' Nothing, so callers cannot tell a cancel from an error.
            q_oResultObj = Nothing
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        Finally
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        End Try

        Return q_oResultObj
    End Function

    ''' <summary>
    ''' Same loop as the overload above but with no class filter: the first OK pick is accepted
    ''' whatever its type.
    ''' </summary>
    Public Function solleRen_ObjOnScr(q_PromtString As String) As DBObject
        Dim q_oResultObj As DBObject = Nothing
        Dim q_GetIsCircle As Boolean = True
        Dim q_Tx As Transaction = Nothing

        Try

            Do While q_GetIsCircle
                Dim q_prEnRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbCrLf &
                                                   "Pick " & q_PromtString & ": ")

                If q_prEnRes.Status = PromptStatus.Cancel Then
                    q_GetIsCircle = False

                ElseIf q_prEnRes.Status = PromptStatus.OK Then

                    q_Tx = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    q_oResultObj = q_Tx.GetObject(q_prEnRes.ObjectId, OpenMode.ForRead)
                    q_GetIsCircle = False
                End If
            Loop

            If Not q_Tx Is Nothing Then q_Tx.Dispose()

        Catch ex As Exception
            q_oResultObj = Nothing
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        Finally
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        End Try

        Return q_oResultObj
    End Function

    ''' <summary>
    ''' Same filtered pick loop, but it returns an ArrayList whose item 0 is the opened DBObject and
    ''' item 1 is the Point3d where the user clicked. On cancel the list is empty, so callers must
    ''' check Count before indexing.
    ''' </summary>
    Public Function solleRen_ObjOnScrAdnPoint(q_DXFstring As String, q_PromtString As String) As ArrayList
        Dim q_ALOutput As New ArrayList
        Dim q_oResultObj As DBObject = Nothing
        Dim q_GetIsCircle As Boolean = True
        Dim q_Tx As Transaction = Nothing

        Try

            Do While q_GetIsCircle
                Dim q_prEnRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbCrLf &
                                                   "Pick " & q_PromtString & ": ")

                If q_prEnRes.Status = PromptStatus.Cancel Then
                    q_GetIsCircle = False

                ElseIf q_prEnRes.Status = PromptStatus.OK Then
                    If q_prEnRes.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                        q_Tx = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction

                        q_oResultObj = q_Tx.GetObject(q_prEnRes.ObjectId, OpenMode.ForRead)
                        q_ALOutput.Add(q_oResultObj)
                        ' PickedPoint is the cursor position at the pick, which usually differs
                        ' from any vertex of the entity.
                        q_ALOutput.Add(q_prEnRes.PickedPoint)
                        q_GetIsCircle = False
                    Else
                        MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf &
                                   "Please reselect or Esc for exit")
                    End If
                End If
            Loop

            If Not q_Tx Is Nothing Then q_Tx.Dispose()

        Catch ex As Exception
            q_oResultObj = Nothing
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        Finally
            If Not q_Tx Is Nothing AndAlso Not q_Tx.IsDisposed And Not q_Tx Is Nothing Then q_Tx.Dispose()
        End Try

        Return q_ALOutput
    End Function

    ''' <summary>
    ''' Maps a managed entity to its COM point by comparing handle strings. Hex returns uppercase
    ''' digits with no prefix and no leading zeros, so a handle value of 4779 becomes "12AB" and
    ''' matches a COM Handle of "12AB". The loop never exits early, so the last match wins. Returns
    ''' Nothing when the Civil 3D objects are unavailable or nothing matches; an argument that is
    ''' not a DBObject makes the CType throw.
    ''' </summary>
    Public Function solleRen_Imp2AeccPoint(q_obj As Object) As AeccPoint
        Dim q_oReturnPoint As AeccPoint = Nothing
        Dim q_BoolCivLogging As Boolean = solleRen_Civil3DObtained()

        If q_BoolCivLogging Then
            Dim q_oCollPoints As AeccPoints = qGLM_oCivil3DDoc.Points
            Dim q_oHexHandle As String = Hex(CType(q_obj, DBObject).Handle.Value)

            For w = 0 To q_oCollPoints.Count - 1
                If q_oCollPoints.Item(w).Handle = q_oHexHandle Then
                    q_oReturnPoint = q_oCollPoints.Item(w)
                End If
            Next
        End If

        Return q_oReturnPoint
    End Function

    ''' <summary>
    ''' Collects alignments from every site first and then from the siteless collection, each in
    ''' collection order. If the Civil 3D objects cannot be obtained, it returns an empty list
    ''' rather than Nothing.
    ''' </summary>
    Public Function solleRen_GetAllAlignments() As List(Of AeccAlignment)
        Dim q_listOAec3DAlignment As New List(Of AeccAlignment)
        Dim q_BoolCivLogging As Boolean = solleRen_Civil3DObtained()

        If q_BoolCivLogging Then
            Dim q_oCollSites As AeccSites = qGLM_oCivil3DDb.Sites

            'get alignments from sites
            If q_oCollSites.Count > 0 Then
                Dim q_oCollAligns As AeccAlignments
                For q = 0 To q_oCollSites.Count - 1
                    q_oCollAligns = q_oCollSites.Item(q).Alignments
                    If q_oCollAligns.Count > 0 Then
                        For w = 0 To q_oCollAligns.Count - 1
                            q_listOAec3DAlignment.Add(q_oCollAligns.Item(w))
                        Next
                    End If
                Next
            End If

            'get alignments from doc
            Dim q_ocollAlignmentsSiteless As AeccAlignmentsSiteless = qGLM_oCivil3DDoc.AlignmentsSiteless
            If q_ocollAlignmentsSiteless.Count > 0 Then
                For w = 0 To q_ocollAlignmentsSiteless.Count - 1
                    q_listOAec3DAlignment.Add(q_ocollAlignmentsSiteless.Item(w))
                Next
            End If

        End If

        Return q_listOAec3DAlignment
    End Function

    ''' <summary>
    ''' Only parcels held in sites are gathered; with no sites, or without Civil 3D objects, the
    ''' list is empty.
    ''' </summary>
    Public Function solleRen_GetAllParcels() As List(Of AeccParcel)
        Dim q_listOAec3DParcels As New List(Of AeccParcel)
        Dim q_BoolCivLogging As Boolean = solleRen_Civil3DObtained()

        If q_BoolCivLogging Then
            Dim q_oCollSites As AeccSites = qGLM_oCivil3DDb.Sites

            'get parcels from sites
            If q_oCollSites.Count > 0 Then
                Dim q_oCollParcels As AeccParcels
                For q = 0 To q_oCollSites.Count - 1
                    q_oCollParcels = q_oCollSites.Item(q).Parcels
                    If q_oCollParcels.Count > 0 Then
                        For w = 0 To q_oCollParcels.Count - 1
                            q_listOAec3DParcels.Add(q_oCollParcels.Item(w))
                        Next
                    End If
                Next
            End If
        End If

        Return q_listOAec3DParcels
    End Function


    ''' <summary>
    ''' Loops until the user picks a profile-view network part whose name matches a pipe in PipeDoc,
    ''' or until a non-OK status such as Esc ends the loop. In that case the uninitialized result is
    ''' returned as Nothing. An exception inside the loop shows its text and the user is prompted
    ''' again.
    ''' </summary>
    Public Function solleRen_PickPipeInProfileView() As AeccPipe
        Dim q_RvtAeccPipe As AeccPipe

        Dim q_objEntityResult As PromptEntityResult
        Dim q_BoolPick As Boolean = True
        Dim q_ColListOfPVs As New List(Of AeccAlignment)

        ' Only alignments that own at least one profile view are kept for the position check
        ' further down.
        For Each q_Al As AeccAlignment In solleRen_GetAllAlignments()
            If q_Al.ProfileViews.Count > 0 Then
                q_ColListOfPVs.Add(q_Al)
            End If
        Next

        'Asking the user to pick an entity
        Do While q_BoolPick
            Try
                q_objEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Pipe on ProfileVIew or Esc")

                If q_objEntityResult.Status = PromptStatus.OK Then
                    Dim q_IAcadObject As Autodesk.AutoCAD.DatabaseServices.ObjectId = q_objEntityResult.ObjectId

                    ' This tests the runtime class name rather than the DXF name used by the other
                    ' pickers.
                    If q_IAcadObject.ObjectClass.Name.ToString = "AeccDbGraphProfileNetworkPart" Then
                        Dim q_IAcadDoc As AcadDocument = ceApp.AeccCOMApp.ActiveDocument
                        ' OldIdPtr supplies the numeric object id that the COM ObjectIdToObject
                        ' call expects, which yields the COM graph part for the picked entity.
                        Dim q_IAcadObjt As Object = q_IAcadDoc.ObjectIdToObject(q_objEntityResult.ObjectId.OldIdPtr)
                        Dim q_GraphNetworkPart As AeccGraphProfileNetworkPart = q_IAcadObjt


                        Dim v_bbMinPt, v_Points_Max As Object
                        q_GraphNetworkPart.GetBoundingBox(v_bbMinPt, v_Points_Max)
                        Dim retbbMinPt As Array = v_bbMinPt
                        Dim retbPoints_Max As Array = v_Points_Max

                        ' The graph part is tied to a real pipe only by name, across every
                        ' network. If two networks contain pipes with the same name, the last one
                        ' visited is returned.
                        For Each aecPipeNetwork As AeccPipeNetwork In PipeDoc.PipeNetworks
                            For Each aecPipe As AeccPipe In aecPipeNetwork.Pipes
                                If q_GraphNetworkPart.Name = aecPipe.Name Then
                                    q_RvtAeccPipe = aecPipe
                                    q_BoolPick = False
                                End If
                            Next
                        Next

                        'Making sure that selected pipe is on PV
                        If Not q_BoolPick Then
                            For Each q_AeccAlignment As AeccAlignment In q_ColListOfPVs
                                For Each q_Pl_AeccProfView As AeccProfileView In q_AeccAlignment.ProfileViews
                                    Dim q_pvbbMinPt, q_pvPoints_Max As Object
                                    q_Pl_AeccProfView.GetBoundingBox(q_pvbbMinPt, q_pvPoints_Max)
                                    Dim q_pvretbbMinPt As Array = q_pvbbMinPt
                                    Dim q_pvretbPoints_Max As Array = q_pvPoints_Max
                                    If q_pvretbbMinPt(0) <= retbbMinPt(0) And retbbMinPt(0) < q_pvretbPoints_Max(0) And q_pvretbbMinPt(0) <= retbPoints_Max(0) And retbPoints_Max(0) < q_pvretbPoints_Max(0) Then
                                        If q_pvretbbMinPt(1) <= retbbMinPt(1) And retbbMinPt(1) < q_pvretbPoints_Max(1) And q_pvretbbMinPt(1) <= retbPoints_Max(1) And retbPoints_Max(1) < q_pvretbPoints_Max(1) Then
                                        End If
                                    End If
                                Next
                            Next
                        End If


                    End If

                    ' This message appears both when the class name differs and when no pipe name
                    ' matched.
                    If q_BoolPick Then
                        MsgBox("This is not a Pipe on ProfileVIew" & vbCrLf &
                                   "Please try again")
                    End If
                Else
                    q_BoolPick = False
                End If


            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Loop

        Return q_RvtAeccPipe
    End Function

    ''' <summary>
    ''' Unlike the alignment and parcel helpers, this returns Nothing instead of an empty list when
    ''' no site holds a feature line. It also returns Nothing after showing the message of any
    ''' exception.
    ''' </summary>
    Public Function solleRen_GetAllFeatureLines() As List(Of AeccLandFeatureLine)

        ' The Boolean result is ignored; if the fields are Nothing, the Sites access below throws
        ' and lands in the Catch.
        solleRen_Civil3DObtained()

        Try

            Dim MoCollSites As AeccSites = qGLM_oCivil3DDb.Sites
            Dim MoCollFeatLine As AeccLandFeatureLines
            Dim q_oListOfFetLines As New List(Of AeccLandFeatureLine)

            'Working with sites
            If MoCollSites.Count > 0 Then

                'Working with feature Lines
                For s = 0 To MoCollSites.Count - 1

                    MoCollFeatLine = MoCollSites.Item(s).FeatureLines

                    If MoCollFeatLine.Count > 0 Then
                        For r = 0 To MoCollFeatLine.Count - 1
                            q_oListOfFetLines.Add(MoCollFeatLine.Item(r))
                        Next
                    End If

                Next

            End If

            If q_oListOfFetLines.Count = 0 Then
                Return Nothing
            End If


            Return q_oListOfFetLines
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Converts a managed feature line to its COM object by the same hex-handle match that
    ''' solleRen_Imp2AeccPoint uses, and only for DXF class "AECC_FEATURE_LINE". Returns Nothing for
    ''' a null argument, for another class, when no handle matches, or after an error that was
    ''' reported in a message box.
    ''' </summary>
    Public Function solleRen_Imp2FeatureLine(obj As DBObject) As AeccLandFeatureLine
        Dim q_FeatureLine As AeccLandFeatureLine = Nothing

        solleRen_Civil3DObtained()

        Try
            If Not obj Is Nothing Then
                If obj.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then

                    Dim q_oHexHandle As String = Hex(obj.Handle.Value)
                    ' This call runs solleRen_Civil3DObtained again and may return Nothing, which
                    ' the next test handles.
                    Dim q_ListOfFetLines As List(Of AeccLandFeatureLine) = solleRen_GetAllFeatureLines()


                    If q_ListOfFetLines IsNot Nothing AndAlso q_ListOfFetLines.Count > 0 Then

                        For h = 0 To q_ListOfFetLines.Count - 1
                            If q_ListOfFetLines.Item(h).Handle = q_oHexHandle Then
                                q_FeatureLine = q_ListOfFetLines.Item(h)
                            End If
                        Next
                    End If

                    Return q_FeatureLine

                End If

                Return Nothing
            End If

            Return Nothing


        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exact, case-sensitive name comparison with no early exit, so the last site with that name is
    ''' returned; Nothing if none matches. It reads ceApp directly rather than the module fields.
    ''' </summary>
    Public Function solleRen_GetSiteByName(SiteName As String) As AeccSite
        solleRen_GetSiteByName = Nothing
        For Each F As AeccSite In ceApp.AeccCOMApp.ActiveDocument.Database.Sites
            If F.Name = SiteName Then solleRen_GetSiteByName = F
        Next
    End Function

    ''' <summary>
    ''' The upper bound is Count - 1, so a site with no parcels yields an empty array (upper bound
    ''' -1) rather than Nothing; passing Nothing for the site throws.
    ''' </summary>
    Public Function solleRen_GetParcelsListBySite(q_RetSite As AeccSite) As String()
        Dim q_StrFinList(q_RetSite.Parcels.Count - 1) As String

        For q = 0 To q_RetSite.Parcels.Count - 1
            q_StrFinList(q) = q_RetSite.Parcels.Item(q).Name
        Next

        Return q_StrFinList
    End Function

    ''' <summary>
    ''' An empty name or an unknown site returns Nothing, so callers must tell that apart from an
    ''' empty array, which means a site with no parcels.
    ''' </summary>
    Public Function solleRen_GetParcelsListBySite(q_Name As String) As String()
        Dim q_StrFinList As String()

        If q_Name <> "" Then
            Dim q_RetSite As AeccSite = solleRen_GetSiteByName(q_Name)
            If q_RetSite Is Nothing Then Return Nothing
            ReDim q_StrFinList(q_RetSite.Parcels.Count - 1)

            For q = 0 To q_RetSite.Parcels.Count - 1
                q_StrFinList(q) = q_RetSite.Parcels.Item(q).Name
            Next
        Else
            q_StrFinList = Nothing
        End If

        Return q_StrFinList
    End Function

    ''' <summary>
    ''' The comparison ignores case through ToUpper, so "eg" and "EG" match the same surface; with
    ''' duplicates the last one wins, and Nothing is returned when none matches.
    ''' </summary>
    Public Function solleRen_GetSurfaceByName(q_Name As String) As AeccSurface
        solleRen_GetSurfaceByName = Nothing
        For Each q_CivilSurface As AeccSurface In ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
            If q_CivilSurface.Name.ToUpper = q_Name.ToUpper Then solleRen_GetSurfaceByName = q_CivilSurface
        Next
    End Function

    Public Function solleRen_GetDbObjByHex(q_hex As String) As DBObject

        ' Adds the VB hex prefix so that CLng reads the digits as base 16: "12AB" becomes
        ' "&H12AB", which converts to 4779.
        If Not q_hex.Contains("&H") Then
            q_hex = "&H" & q_hex
        End If

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim MyHandle As Handle = New Handle(CLng(q_hex))

        ' The False argument asks for lookup only, so no new id is created for an unknown handle.
        Dim id As ObjectId = db.GetObjectId(False, MyHandle, 0)
        Dim obj As DBObject = Nothing

        Using tr As Transaction = doc.TransactionManager.StartTransaction
            ' The object is returned after the Using block has ended its transaction; it was
            ' opened ForRead only.
            obj = tr.GetObject(id, OpenMode.ForRead)

        End Using

        Return obj

    End Function

    ''' <summary>
    ''' The order follows solleRen_GetAllAlignments, with the profile views of each alignment in
    ''' collection order.
    ''' </summary>
    Public Function solleRen_GetAllProfileViews() As List(Of AeccProfileView)
        ' Each call reruns solleRen_GetAllAlignments, so the module fields are refreshed here too.
        Dim q_AeccAlignment As List(Of AeccAlignment) = solleRen_GetAllAlignments()
        Dim ModellistAeccProfileView As New List(Of AeccProfileView)

        For Each Al As AeccAlignment In q_AeccAlignment
            For Each F As AeccProfileView In Al.ProfileViews
                ModellistAeccProfileView.Add(F)
            Next
        Next

        Return ModellistAeccProfileView

    End Function

End Module
