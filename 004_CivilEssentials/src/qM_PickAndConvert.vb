' Wraps AutoCAD editor prompts and Civil 3D COM collections so that commands can pick drawing
' objects and find their Civil 3D counterparts. The picking functions call GetEntity in a loop
' until the user picks a suitable object or presses Esc, and they open a transaction only to read
' the chosen object. The lookup functions first call solleRen_Civil3DObtained, which refreshes the
' module-level application, document and database fields, and then walk sites and document
' collections into lists. Managed objects are matched to COM objects by comparing the hex form of
' their handles. Option Compare Text makes every = and <> string comparison in the module
' case-insensitive, including DXF names, class names, handles and site names.
Option Compare Text

#Region "Imports"
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDoc = Autodesk.AutoCAD.ApplicationServices.Document

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.DatabaseServices.LineWeight
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

#End Region

Module qM_PickAndConvert
    ''' <summary>
    ''' Shared state filled by solleRen_Civil3DObtained. Other functions read the document and
    ''' database fields after calling it, so these fields follow whichever document was active at
    ''' the last call.
    ''' </summary>
    Public qGLM_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public qGLM_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public qGLM_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    ''' <summary>
    ''' PipeDoc is read here only by solleRen_PickPipeInProfileView, which walks its PipeNetworks,
    ''' so it has to hold a pipe document before that function runs.
    ''' </summary>
    Public PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

    ''' <summary>
    ''' Returns True and caches the active Civil 3D document and its database when ceApp.AeccCOMApp
    ''' yields a COM application. Otherwise it shows a message and returns False, and the document
    ''' and database fields keep their previous values.
    ''' </summary>
    Public Function solleRen_Civil3DObtained() As Boolean
        Dim acAcadApp As Autodesk.AutoCAD.Interop.AcadApplication
        acAcadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        qGLM_oCivil3D = ceApp.AeccCOMApp

        If qGLM_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        Else
            qGLM_oCivil3DDoc = qGLM_oCivil3D.ActiveDocument
            qGLM_oCivil3DDb = qGLM_oCivil3D.ActiveDocument.Database
            Return True
        End If
    End Function
    ''' <summary>
    ''' Prompts until the user picks an entity whose DXF class name equals q_DXFstring, or presses
    ''' Esc. Returns the object opened for read, or Nothing on cancel or on any exception. Picking
    ''' the wrong type shows a message and prompts again.
    ''' </summary>
    Public Function solleRen_ObjOnScr(ByVal q_DXFstring As String, ByVal q_PromtString As String) As DBObject
        Dim q_BdObj As DBObject = Nothing
        Dim q_Entity As DBObject
        Dim q_Sel As PromptEntityResult
        Dim q_SelBoolean As Boolean = True
        Dim acTrans As Transaction = Nothing
        Try

            ' Any prompt status other than Cancel or OK leaves the flag True, so the prompt simply
            ' repeats.
            While q_SelBoolean = True

                q_Sel = AcApp.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")

                If q_Sel.Status = PromptStatus.Cancel Then
                    q_SelBoolean = False
                ElseIf q_Sel.Status = PromptStatus.OK Then
                    ' The class check uses only the ObjectId, so no transaction is opened for
                    ' rejected picks. For example, passing LWPOLYLINE rejects a picked LINE.
                    If q_Sel.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                        ' A transaction starts only after a matching pick, so acTrans stays
                        ' Nothing when the user cancels and every disposal check below skips it.
                        acTrans = AcApp.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                        ' The object is opened ForRead, so callers can inspect it but have to open
                        ' it again for write to change it.
                        q_BdObj = acTrans.GetObject(q_Sel.ObjectId, ForRead)
                        q_SelBoolean = False
                    Else
                        MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf & "Please reselect or Esc for exit")
                    End If
                End If
            End While

            ' Disposal is repeated in Catch and Finally, guarded by IsDisposed, so the transaction
            ' is disposed whichever path leaves the Try.
            If Not acTrans Is Nothing Then
                acTrans.Dispose()
            End If
        Catch ex As System.Exception
            q_BdObj = Nothing
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        Finally
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        End Try
        Return q_BdObj
    End Function
    ''' <summary>
    ''' Uses the same pick loop as the overload above but has no type filter: the first OK pick of
    ''' any entity is opened for read and returned.
    ''' </summary>
    Public Function solleRen_ObjOnScr(ByVal q_PromtString As String) As DBObject
        Dim q_BdObj As DBObject = Nothing
        Dim q_Entity As DBObject
        Dim q_Sel As PromptEntityResult
        Dim q_SelBoolean As Boolean = True
        Dim acTrans As Transaction = Nothing
        Try

            While q_SelBoolean = True

                q_Sel = AcApp.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")

                If q_Sel.Status = PromptStatus.Cancel Then
                    q_SelBoolean = False
                ElseIf q_Sel.Status = PromptStatus.OK Then
                    acTrans = AcApp.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    q_BdObj = acTrans.GetObject(q_Sel.ObjectId, ForRead)
                    q_SelBoolean = False
                End If
            End While

            If Not acTrans Is Nothing Then
                acTrans.Dispose()
            End If
        Catch ex As System.Exception
            q_BdObj = Nothing
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        Finally
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        End Try
        Return q_BdObj
    End Function

    ''' <summary>
    ''' Works like the filtered solleRen_ObjOnScr but returns an ArrayList. Item 0 is the picked
    ''' DBObject and item 1 is the Point3d where the user clicked, and a cancel returns an empty
    ''' list. If an exception occurs, the list is returned holding whatever had been added before
    ''' it.
    ''' </summary>
    Public Function solleRen_ObjOnScrAdnPoint(ByVal q_DXFstring As String, ByVal q_PromtString As String) As ArrayList


        Dim q_Arr As New ArrayList
        Dim q_BdObj As DBObject = Nothing
        Dim q_Entity As DBObject
        Dim q_Sel As PromptEntityResult
        Dim q_SelBoolean As Boolean = True
        Dim acTrans As Transaction = Nothing
        Try

            While q_SelBoolean = True

                q_Sel = AcApp.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")

                If q_Sel.Status = PromptStatus.Cancel Then
                    q_SelBoolean = False
                ElseIf q_Sel.Status = PromptStatus.OK Then
                    If q_Sel.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                        acTrans = AcApp.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                        q_BdObj = acTrans.GetObject(q_Sel.ObjectId, ForRead)
                        q_Arr.Add(q_BdObj)
                        ' PickedPoint is stored boxed in the ArrayList, so callers unbox index 1
                        ' as a Point3d.
                        q_Arr.Add(q_Sel.PickedPoint)
                        q_SelBoolean = False
                    Else
                        MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf & "Please reselect or Esc for exit")
                    End If
                End If
            End While

            If Not acTrans Is Nothing Then
                acTrans.Dispose()
            End If
        Catch ex As System.Exception
            q_BdObj = Nothing
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        Finally
            If Not acTrans Is Nothing Then
                If Not acTrans.IsDisposed And Not acTrans Is Nothing Then
                    acTrans.Dispose()
                End If
            End If
        End Try

        Return q_Arr
    End Function

    ''' <summary>
    ''' Finds the Civil 3D COM point whose Handle string equals the hex handle of the given
    ''' DBObject. The loop scans the whole Points collection with no early exit, so the last match
    ''' wins. Returns Nothing when Civil 3D is unavailable or no point matches.
    ''' </summary>
    Public Function solleRen_Imp2AeccPoint(ByVal q_obj As Object) As Autodesk.AECC.Interop.Land.AeccPoint

        Dim q_POINT As Autodesk.AECC.Interop.Land.AeccPoint = Nothing
        If solleRen_Civil3DObtained() = True Then
            Dim q_Points As Autodesk.AECC.Interop.Land.AeccPoints = qGLM_oCivil3DDoc.Points

            ' Hex writes the handle value without a prefix, so a handle value of 419 becomes 1A3
            ' before it is compared with each COM Handle, and Option Compare Text ignores letter
            ' case. q_obj has to be a DBObject, or the CType throws.
            Dim q_Hndl As String = Hex(CType(q_obj, DBObject).Handle.Value)

            For i As Integer = 0 To q_Points.Count - 1
                If q_Points.Item(i).Handle = q_Hndl Then
                    q_POINT = q_Points.Item(i)
                End If
            Next

        End If
        Return q_POINT
    End Function

    ''' <summary>
    ''' Builds one list that holds the alignments of every site in index order, followed by the
    ''' document's siteless alignments. The list is empty when Civil 3D cannot be obtained.
    ''' </summary>
    Public Function solleRen_GetAllAlignments() As System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
        Dim q_ListOfAlign As New System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
        If solleRen_Civil3DObtained() = True Then
            Dim sites As Autodesk.AECC.Interop.Land.AeccSites = qGLM_oCivil3DDb.Sites

            If sites.Count > 0 Then
                For i As Integer = 0 To sites.Count - 1

                    Dim siteAlignments As Autodesk.AECC.Interop.Land.AeccAlignments = sites.Item(i).Alignments
                    If siteAlignments.Count > 0 Then
                        For l As Integer = 0 To siteAlignments.Count - 1
                            q_ListOfAlign.Add(siteAlignments.Item(l))
                        Next
                    End If
                Next
            End If

            ' Siteless alignments come from the document rather than from the database, and they
            ' are appended after all sited ones.
            Dim alignmentsSiteless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless = qGLM_oCivil3DDoc.AlignmentsSiteless
            If alignmentsSiteless.Count > 0 Then
                For i As Integer = 0 To alignmentsSiteless.Count - 1
                    q_ListOfAlign.Add(alignmentsSiteless.Item(i))
                Next
            End If

        End If
        Return q_ListOfAlign
    End Function

    ''' <summary>
    ''' Collects parcels from every site in site order, so only sited parcels are gathered. Returns
    ''' an empty list when Civil 3D is unavailable or no site has parcels.
    ''' </summary>
    Public Function solleRen_GetAllParcels() As System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccParcel)
        Dim q_ListOfParcels As New System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccParcel)
        If solleRen_Civil3DObtained() = True Then


            Dim sites As Autodesk.AECC.Interop.Land.AeccSites = qGLM_oCivil3DDb.Sites

            If sites.Count > 0 Then
                For i As Integer = 0 To sites.Count - 1

                    Dim siteParcels As Autodesk.AECC.Interop.Land.AeccParcels = sites.Item(i).Parcels
                    If siteParcels.Count > 0 Then
                        For l As Integer = 0 To siteParcels.Count - 1
                            q_ListOfParcels.Add(siteParcels.Item(l))
                        Next
                    End If
                Next
            End If
        End If
        Return q_ListOfParcels
    End Function

    ''' <summary>
    ''' Prompts for a pipe shown in a profile view and returns the network pipe whose name matches
    ''' the picked profile part. Esc or any other non-OK status ends the loop and returns q_Pipe,
    ''' which is Nothing when no match was found.
    ''' </summary>
    Public Function solleRen_PickPipeInProfileView() As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim q_Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe

        Dim q_Selfirst As PromptEntityResult
        Dim q_SelBoolean As Boolean = True

        Dim q_ListOfAllAlign As New System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccAlignment)

        ' Only alignments that own at least one profile view are kept, for the bounding-box
        ' comparison further down.
        For Each q_curAlign As Autodesk.AECC.Interop.Land.AeccAlignment In solleRen_GetAllAlignments()
            If q_curAlign.ProfileViews.Count > 0 Then
                q_ListOfAllAlign.Add(q_curAlign)
            End If
        Next

        While q_SelBoolean = True
            Try

                q_Selfirst = AcApp.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Pipe on ProfileVIew or Esc")
                If q_Selfirst.Status = PromptStatus.OK Then
                    ' A profile-view pipe part reports this managed class name; any other pick
                    ' falls through to the retry message.
                    If (q_Selfirst.ObjectId.ObjectClass.Name.ToString = "AeccDbGraphProfileNetworkPart") Then
                        ' OldIdPtr of the managed ObjectId is converted to the COM object, so its
                        ' Name and bounding box are available through the interop API.
                        Dim AeSelPart As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(q_Selfirst.ObjectId.OldIdPtr))

                        Dim q_startPoint As Object = Nothing
                        Dim q_endPoint As Object = Nothing
                        ' GetBoundingBox fills two variant arrays by reference, one for each
                        ' corner, with X at index 0 and Y at index 1.
                        AeSelPart.GetBoundingBox(q_startPoint, q_endPoint)
                        Dim q_startPoint_cast As Array = q_startPoint
                        Dim q_endPoint_cast As Array = q_endPoint

                        ' Every pipe in every network of PipeDoc is compared by name with no early
                        ' exit, so when two networks hold pipes of the same name, the last one
                        ' found is returned.
                        For Each net As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork In PipeDoc.PipeNetworks

                            For Each pipe As Autodesk.AECC.Interop.Pipe.AeccPipe In net.Pipes

                                If AeSelPart.Name = pipe.Name Then
                                    q_Pipe = pipe
                                    q_SelBoolean = False
                                End If
                            Next
                        Next
                        If Not q_SelBoolean Then

                            For Each q_CurAlign As Autodesk.AECC.Interop.Land.AeccAlignment In q_ListOfAllAlign
                                For Each ProfV As Autodesk.AECC.Interop.Land.AeccProfileView In q_CurAlign.ProfileViews
                                    Dim q_startPoint_Prof As Object = Nothing
                                    Dim q_endPoint_Prof As Object = Nothing
                                    ProfV.GetBoundingBox(q_startPoint_Prof, q_endPoint_Prof)
                                    Dim q_startPoint_Prof_cast As Array = q_startPoint_Prof
                                    Dim q_endPoint_Prof_cast As Array = q_endPoint_Prof

                                    ' The X test is inclusive at both ends and the Y test is
                                    ' strict, so a part that touches the top or bottom edge of a
                                    ' view does not count as inside it.
                                    If q_startPoint_Prof_cast(0) <= q_startPoint_cast(0) And q_startPoint_cast(0) <= q_endPoint_Prof_cast(0) And (q_startPoint_Prof_cast(1) < q_startPoint_cast(1) And q_startPoint_cast(1) < q_endPoint_Prof_cast(1)) And (q_startPoint_Prof_cast(0) <= q_endPoint_cast(0) And q_endPoint_cast(0) <= q_endPoint_Prof_cast(0)) And (q_startPoint_Prof_cast(1) < q_endPoint_cast(1) And q_endPoint_cast(1) < q_endPoint_Prof_cast(1)) Then

                                    End If
                                Next
                            Next
                        End If
                    End If
                    ' The flag is still True only when the pick was not a profile pipe part or
                    ' when no network pipe had its name, so the user is asked again.
                    If q_SelBoolean = True Then
                        MsgBox("This is not a Pipe on ProfileVIew" & vbCrLf & "Please try again")
                    End If
                Else
                    q_SelBoolean = False
                End If
            Catch ex As System.Exception
                ' Exceptions are shown in full and the loop continues, so a failed pick prompts
                ' again instead of ending the command.
                MsgBox(ex.ToString)
            End Try
        End While
        Return q_Pipe
    End Function

    ''' <summary>
    ''' Returns every feature line from every site. It returns Nothing rather than an empty list
    ''' when there are none or when an exception occurs, so callers have to test for Nothing. The
    ''' Boolean from solleRen_Civil3DObtained is not checked here.
    ''' </summary>
    Public Function solleRen_GetAllFeatureLines() As System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
        solleRen_Civil3DObtained()
        Try
            Dim sites As Autodesk.AECC.Interop.Land.AeccSites = qGLM_oCivil3DDb.Sites
            Dim siteFLs As Autodesk.AECC.Interop.Land.AeccLandFeatureLines

            Dim List_q_FLs As New System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccLandFeatureLine)

            If sites.Count > 0 Then
                For i As Integer = 0 To sites.Count - 1
                    siteFLs = sites.Item(i).FeatureLines
                    If siteFLs.Count > 0 Then
                        For j As Integer = 0 To siteFLs.Count - 1
                            List_q_FLs.Add(siteFLs.Item(j))
                        Next
                    End If
                Next
            End If
            If List_q_FLs.Count = 0 Then
                Return Nothing
            Else
                Return List_q_FLs
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a picked feature-line DBObject to its COM counterpart by hex handle. Returns Nothing
    ''' for a Nothing argument, for any entity whose DXF name is not AECC_FEATURE_LINE, when no
    ''' handle matches, or on an exception.
    ''' </summary>
    Public Function solleRen_Imp2FeatureLine(obj As DBObject) As Autodesk.AECC.Interop.Land.AeccLandFeatureLine

        Dim q_FL As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = Nothing
        solleRen_Civil3DObtained()
        Try
            If Not obj Is Nothing Then
                If obj.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then
                    ' Uses the same handle conversion as solleRen_Imp2AeccPoint, and the
                    ' comparison ignores case under Option Compare Text.
                    Dim qHndl As String = Hex(obj.Handle.Value)
                    Dim q_FL_List As System.Collections.Generic.List(Of Autodesk.AECC.Interop.Land.AeccLandFeatureLine) = solleRen_GetAllFeatureLines()
                    If q_FL_List IsNot Nothing AndAlso q_FL_List.Count > 0 Then
                        For i As Integer = 0 To q_FL_List.Count - 1
                            If q_FL_List(i).Handle = qHndl Then
                                q_FL = q_FL_List(i)
                            End If
                        Next
                    End If
                    Return q_FL
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads sites directly through ceApp.AeccCOMApp rather than through the cached fields. Names
    ''' compare case-insensitively, and when several sites share a name, the last one is returned.
    ''' Nothing means no site matched.
    ''' </summary>
    Public Function solleRen_GetSiteByName(ByVal SiteName As String) As Autodesk.AECC.Interop.Land.AeccSite
        Dim Ret_site As Autodesk.AECC.Interop.Land.AeccSite = Nothing

        For Each site As Autodesk.AECC.Interop.Land.AeccSite In ceApp.AeccCOMApp.ActiveDocument.Database.Sites
            If site.Name = SiteName Then
                Ret_site = site
            Else
            End If
        Next

        Return Ret_site

    End Function

    ''' <summary>
    ''' Returns the parcel names of the given site in collection order. A site with no parcels gives
    ''' the bounds 0 To -1, which makes an empty array.
    ''' </summary>
    Public Function solleRen_GetParcelsListBySite(ByVal q_RetSite As Autodesk.AECC.Interop.Land.AeccSite) As String()

        Dim ArrParcelsName(0 To q_RetSite.Parcels.Count - 1) As String
        For p As Integer = 0 To q_RetSite.Parcels.Count - 1
            ArrParcelsName(p) = q_RetSite.Parcels.Item(p).Name
        Next
        Return ArrParcelsName
    End Function
    ''' <summary>
    ''' Looks up the site by name first and returns Nothing when no site matches. Otherwise it
    ''' builds the same name array as the overload that takes a site.
    ''' </summary>
    Public Function solleRen_GetParcelsListBySite(ByVal q_Name As String) As String()
        If q_Name <> "" Then
            Dim q_RetSite As Autodesk.AECC.Interop.Land.AeccSite = solleRen_GetSiteByName(q_Name)
            If q_RetSite Is Nothing Then Return Nothing
            Dim ArrParcelsName(0 To q_RetSite.Parcels.Count - 1) As String
            For p As Integer = 0 To q_RetSite.Parcels.Count - 1
                ArrParcelsName(p) = q_RetSite.Parcels.Item(p).Name
            Next
            Return ArrParcelsName
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Matches surface names after upper-casing both sides, so the test is case-insensitive on its
    ''' own, and the last matching surface wins. q_Name must not be Nothing, because ToUpper is
    ''' called on it.
    ''' </summary>
    Public Function solleRen_GetSurfaceByName(ByVal q_Name As String) As Autodesk.AECC.Interop.Land.AeccSurface
        Dim Ret_Surf As Autodesk.AECC.Interop.Land.AeccSurface = Nothing

        For Each surf As Autodesk.AECC.Interop.Land.AeccSurface In ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
            If surf.Name.ToUpper = q_Name.ToUpper Then
                Ret_Surf = surf
            Else
            End If
        Next


        Return Ret_Surf

    End Function

    ''' <summary>
    ''' Turns a hex handle string into the DBObject that it names in the active drawing, opened for
    ''' read.
    ''' </summary>
    Public Function solleRen_GetDbObjByHex(ByVal q_hex As String) As DBObject
        ' The &H prefix lets CLng parse the text as hexadecimal; for example, 1A3 becomes &H1A3,
        ' which is 419.
        If q_hex.Contains("&H") = False Then q_hex = "&H" & q_hex
        Dim acDoc As AcadDoc = AcApp.DocumentManager.MdiActiveDocument
        Dim AcurDb As Database
        AcurDb = acDoc.Database

        Dim acHand As Handle = New Handle(CLng(q_hex))
        ' The False argument asks GetObjectId not to create an id when the handle is missing from
        ' the database.
        Dim acObjId As ObjectId = AcurDb.GetObjectId(False, acHand, 0)
        Dim acEnt As DBObject = Nothing
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            acEnt = acTrans.GetObject(acObjId, ForRead)
        End Using
        Return acEnt

    End Function

    ''' <summary>
    ''' Profile views are gathered through every alignment, both sited and siteless, in the order
    ''' that solleRen_GetAllAlignments returns them.
    ''' </summary>
    Public Function solleRen_GetAllProfileViews() As Generic.List(Of Autodesk.AECC.Interop.Land.AeccProfileView)
        Dim AlignList As Generic.List(Of Autodesk.AECC.Interop.Land.AeccAlignment) = solleRen_GetAllAlignments()
        Dim qPropViews As New Generic.List(Of Autodesk.AECC.Interop.Land.AeccProfileView)
        ' Alignments without profile views add nothing, so the list may be empty even when
        ' alignments exist.
        For Each align As Autodesk.AECC.Interop.Land.AeccAlignment In AlignList
            For Each proV As Autodesk.AECC.Interop.Land.AeccProfileView In align.ProfileViews
                qPropViews.Add(proV)
            Next
        Next
        Return qPropViews
    End Function
End Module
