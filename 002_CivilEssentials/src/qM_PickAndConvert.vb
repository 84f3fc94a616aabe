' Helpers for a Civil 3D add-in that let the user pick drawing objects on screen and that map
' between AutoCAD managed database objects and Civil 3D COM objects. solleRen_Civil3DObtained
' refreshes the module-level application, document and database fields, and several collection
' functions call it first so that they read the currently active drawing. Picked entities are
' opened read-only inside a transaction that is disposed before the function returns. COM
' counterparts are found by formatting the entity's handle as hexadecimal and comparing it with
' each COM object's Handle string. Collection helpers walk sites, and for alignments also siteless
' ones, in index order and return flat lists.
Imports System.Reflection
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Module qM_PickAndConvert
    'Civil3D----------------------------------------------Begin
    'Returns As AeccApplication aka ThisApplication
    Public qGLM_oCivil3D As AeccApplication
    'Returns As AeccDocument aka ThisApplication.ActiveDocument
    Public qGLM_oCivil3DDoc As IAeccDocument
    ''' <summary>
    ''' Database of the active document, set together with qGLM_oCivil3DDoc by
    ''' solleRen_Civil3DObtained; the functions that read Sites rely on that call having run first.
    ''' </summary>
    Public qGLM_oCivil3DDb As IAeccDatabase
    ''' <summary>
    ''' Read by solleRen_PickPipeInProfileView for its pipe networks but not assigned in this
    ''' module, so it has to hold the pipe document before that function runs.
    ''' </summary>
    Public PipeDoc As IAeccPipeDocument

    ''' <summary>
    ''' Refreshes the Civil 3D globals on each call, so later reads follow whichever document is
    ''' active. When no application object is available, it shows a message and returns False, and
    ''' the document and database fields keep their previous values.
    ''' </summary>
    Function solleRen_Civil3DObtained() As Boolean
        Dim oAcad As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
        qGLM_oCivil3D = ceApp.AeccCOMApp
        If qGLM_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        End If
        qGLM_oCivil3DDoc = qGLM_oCivil3D.ActiveDocument
        qGLM_oCivil3DDb = qGLM_oCivil3D.ActiveDocument.Database
        Return True
    End Function
    'Pick Object OnScreen and convert to DbObject
    Function solleRen_ObjOnScr(q_DXFstring As String, q_PromtString As String) As DBObject
        ' Loops on GetEntity until the user presses Esc or picks an entity whose DXF class name
        ' equals q_DXFstring. A wrong type shows a message and prompts again, and statuses other
        ' than OK and Cancel simply prompt again. The result is Nothing on Esc; otherwise it is
        ' the object opened ForRead, and its transaction is disposed before the object is
        ' returned.
        Dim q_Object As DBObject = Nothing
        Dim q_flag As Boolean = True
        Dim tr As Transaction = Nothing
        Try
            While q_flag = True
                Dim q_Prompt As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")
                If q_Prompt.Status = PromptStatus.Cancel Then
                    q_flag = False
                Else
                    If q_Prompt.Status = PromptStatus.OK Then
                        '-----------------------If----------------------Is Site
                        If q_Prompt.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                            Dim db As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                            tr = db.TransactionManager.StartTransaction
                            q_Object = tr.GetObject(q_Prompt.ObjectId, OpenMode.ForRead)
                            q_flag = False
                        Else
                            MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf & "Please reselect or Esc for exit")
                        End If
                    Else
                    End If
                End If
            End While
            ' Finally checks IsDisposed, so on this path the transaction is not disposed a second
            ' time.
            If tr IsNot Nothing Then tr.Dispose()
        Catch ex As Exception
            ' Any exception, including one thrown by GetEntity itself, makes the function return
            ' Nothing.
            q_Object = Nothing
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        Finally
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        End Try
        Return q_Object
    End Function
    'Pick Object OnScreen and convert to DbObject
    Function solleRen_ObjOnScr(q_PromtString As String) As DBObject
        ' Overload without a type filter: the first pick with OK status is accepted, whatever the
        ' entity is.
        Dim q_Object As DBObject = Nothing
        Dim q_flag As Boolean = True
        Dim tr As Transaction = Nothing
        Try
            While q_flag = True
                Dim q_Prompt As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")
                If q_Prompt.Status = PromptStatus.Cancel Then
                    q_flag = False
                Else
                    If q_Prompt.Status = PromptStatus.OK Then
                        Dim db As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                        tr = db.TransactionManager.StartTransaction
                        q_Object = tr.GetObject(q_Prompt.ObjectId, OpenMode.ForRead)
                        q_flag = False
                    Else
                    End If
                End If
            End While
            If tr IsNot Nothing Then tr.Dispose()
        Catch ex As Exception
            q_Object = Nothing
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        Finally
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        End Try
        Return q_Object
    End Function
    'Pick Object OnScreen and convert to DbObject
    Function solleRen_ObjOnScrAdnPoint(q_DXFstring As String, q_PromtString As String) As ArrayList
        ' On success, returns a two-element ArrayList: index 0 holds the DBObject and index 1 the
        ' PickedPoint of the pick. After Esc, the list is empty, so callers should check Count
        ' before indexing.
        Dim retArray As New ArrayList
        Dim q_Object As DBObject = Nothing
        Dim q_flag As Boolean = True
        Dim tr As Transaction = Nothing
        Try
            While q_flag = True
                Dim q_Prompt As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick " & q_PromtString & ": ")
                If q_Prompt.Status = PromptStatus.Cancel Then
                    q_flag = False
                Else
                    If q_Prompt.Status = PromptStatus.OK Then
                        '-----------------------If----------------------Is Site
                        If q_Prompt.ObjectId.ObjectClass.DxfName = q_DXFstring Then
                            Dim db As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                            tr = db.TransactionManager.StartTransaction
                            q_Object = tr.GetObject(q_Prompt.ObjectId, OpenMode.ForRead)
                            retArray.Add(q_Object)
                            retArray.Add(q_Prompt.PickedPoint)
                            q_flag = False
                        Else
                            MsgBox("Selected Entity isn't an " & q_PromtString & vbCrLf & "Please reselect or Esc for exit")
                        End If
                    Else
                    End If
                End If
            End While
            If tr IsNot Nothing Then tr.Dispose()
        Catch ex As Exception
            ' Only q_Object is cleared; retArray itself is still returned, which is empty when
            ' GetObject throws before anything is added.
            q_Object = Nothing
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        Finally
            If tr IsNot Nothing Then
                If Not tr.IsDisposed And tr IsNot Nothing Then tr.Dispose()
            End If
        End Try
        Return retArray
    End Function
    'Convert from AcadObject to AeccPoint
    Function solleRen_Imp2AeccPoint(q_obj As Object) As AeccPoint
        ' Returns Nothing unless the application is obtained and a match exists. Walks every COM
        ' point and compares its Handle with Hex of the managed handle value; for example, handle
        ' value 4779 becomes "12AB". The loop does not exit early, so a later match would
        ' overwrite an earlier one.
        solleRen_Imp2AeccPoint = Nothing
        If solleRen_Civil3DObtained() Then
            Dim q_Points As AeccPoints = qGLM_oCivil3DDoc.Points
            ' q_obj must be a DBObject at run time; otherwise this implicit conversion throws.
            Dim q_p As DBObject = q_obj
            Dim str_handle As String = Hex(q_p.Handle.Value)
            For i = 0 To q_Points.Count - 1
                If q_Points.Item(i).Handle = str_handle Then solleRen_Imp2AeccPoint = q_Points.Item(i)
            Next
        Else
        End If
    End Function
    ''' <summary>
    ''' Get All Alignments List
    ''' </summary>
    Function solleRen_GetAllAlignments() As List(Of AeccAlignment)
        ' Adds the alignments of each site in site index order, then the siteless alignments. The
        ' list is empty when the application isn't obtained or the drawing has no alignments.
        Dim retList As New List(Of AeccAlignment)
        If solleRen_Civil3DObtained() Then
            Dim oSites As AeccSites
            oSites = qGLM_oCivil3DDb.Sites
            If oSites.Count > 0 Then
                For i = 0 To oSites.Count - 1
                    Dim oOneSite As AeccSite = oSites.Item(i)
                    Dim aOneSiteAlign As AeccAlignments = oOneSite.Alignments
                    If aOneSiteAlign.Count > 0 Then
                        For ii = 0 To aOneSiteAlign.Count - 1
                            retList.Add(aOneSiteAlign.Item(ii))
                        Next
                    End If
                Next
            End If

            ' Siteless alignments are read from the document object, while sites come from the
            ' database object.
            Dim AlignmentsSiteless As AeccAlignmentsSiteless = qGLM_oCivil3DDoc.AlignmentsSiteless
            If AlignmentsSiteless.Count > 0 Then
                For i = 0 To AlignmentsSiteless.Count - 1
                    retList.Add(AlignmentsSiteless.Item(i))
                Next
            End If
        End If
        Return retList
    End Function
    ''' <summary>
    ''' Get All Parcels List
    ''' </summary>
    Function solleRen_GetAllParcels() As List(Of AeccParcel)
        ' Collects only parcels that belong to sites, in site order then parcel order. The list is
        ' empty when no site has parcels or the application isn't obtained.
        Dim retList As New List(Of AeccParcel)
        If solleRen_Civil3DObtained() Then
            Dim oSites As AeccSites
            Dim oOneSite As AeccSite
            Dim ParcelS As AeccParcels
            oSites = qGLM_oCivil3DDb.Sites
            If oSites.Count > 0 Then
                For i = 0 To oSites.Count - 1
                    oOneSite = oSites.Item(i)
                    ParcelS = oOneSite.Parcels
                    If ParcelS.Count > 0 Then
                        For ii = 0 To ParcelS.Count - 1
                            retList.Add(ParcelS.Item(ii))
                        Next
                    End If
                Next
            End If
        End If
        Return retList
    End Function
    'Pick Pipe In Profile View
    Public Function solleRen_PickPipeInProfileView() As AeccPipe
        ' Prompts until the user picks a profile-view network part whose name matches a pipe in
        ' PipeDoc's networks. Any non-OK status, such as Esc, ends the loop, and pickedPipe is
        ' then returned as Nothing.
        Dim pickedPipe As AeccPipe
        Dim pr As PromptEntityResult
        Dim q_Flag As Boolean = True
        Dim BelongThisAl As AeccAlignment
        Dim BelongThisPV As AeccProfileView
        Dim ConWithPView As New List(Of AeccAlignment)
        ' Alignments with at least one profile view are gathered once, before prompting, and used
        ' only in the bounding-box test below.
        For Each ci In solleRen_GetAllAlignments()
            If ci.ProfileViews.Count > 0 Then ConWithPView.Add(ci)
        Next
        While q_Flag
            Try
                pr = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Pipe on ProfileVIew or Esc")
                If pr.Status = PromptStatus.OK Then
                    ' Tests the managed class name here, not the DXF name used by the other pick
                    ' helpers.
                    If pr.ObjectId.ObjectClass.Name.ToString = "AeccDbGraphProfileNetworkPart" Then
                        ' The picked ObjectId is converted to the COM part through its OldIdPtr.
                        Dim tPipe As AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pr.ObjectId.OldIdPtr)
                        Dim lbEç As Object = Nothing
                        Dim utEç As Object = Nothing
                        ' The corners come back as variant arrays of coordinates; index 0 is X and
                        ' index 1 is Y.
                        tPipe.GetBoundingBox(lbEç, utEç)
                        Dim nCornerLower As System.Array = DirectCast(lbEç, System.Array)
                        Dim nCornerUpper As System.Array = DirectCast(utEç, System.Array)
                        Dim PipeNetworkColl As AeccPipeNetworks = PipeDoc.PipeNetworks
                        For Each PipeNet As AeccPipeNetwork In PipeNetworkColl
                            For Each pipeOnPNet As AeccPipe In PipeNet.Pipes
                                ' Matches by name only, across every network; if several networks
                                ' hold a pipe with that name, the last one visited is kept.
                                If tPipe.Name = pipeOnPNet.Name Then
                                    pickedPipe = pipeOnPNet
                                    q_Flag = False
                                End If
                            Next
                        Next
                        If Not q_Flag Then
                            For Each AlE As AeccAlignment In ConWithPView
                                For Each PPV As AeccProfileView In AlE.ProfileViews
                                    Dim PVLbEç As Object = Nothing
                                    Dim PVUtEç As Object = Nothing
                                    PPV.GetBoundingBox(PVLbEç, PVUtEç)
                                    Dim PPVLower As System.Array = DirectCast(PVLbEç, System.Array)
                                    Dim PPVUpper As System.Array = DirectCast(PVUtEç, System.Array)
                                    ' Both corners of the part must lie inside the view's box,
                                    ' with X inclusive at both ends and Y strictly inside. For
                                    ' example, with a view spanning X 0..100 and Y 0..50, a part
                                    ' spanning X 0..40 and Y 10..20 passes, but one whose lower Y
                                    ' is 0 fails.
                                    If (((PPVLower(0) <= nCornerLower(0)) And (nCornerLower(0) <= PPVUpper(0))) And ((PPVLower(1) < nCornerLower(1)) And (nCornerLower(1) < PPVUpper(1)))) And
                                            ((PPVLower(0) <= nCornerUpper(0)) And (nCornerUpper(0) <= PPVUpper(0))) And ((PPVLower(1) < nCornerUpper(1)) And (nCornerUpper(1) < PPVUpper(1))) Then
                                        BelongThisAl = AlE
                                        BelongThisPV = PPV
                                    End If
                                Next
                            Next
                        End If
                    End If
                    ' Shown both when the class name differs and when no pipe carries the picked
                    ' part's name.
                    If q_Flag = True Then
                        MsgBox("This is not a Pipe on ProfileVIew" & vbCrLf &
                               "Please try again")
                    End If
                Else
                    q_Flag = False
                End If
            Catch ex As Exception
                ' The full exception text is shown, and the loop continues with a new prompt.
                MsgBox(ex.ToString)
            End Try
        End While
        Return pickedPipe
    End Function
    'Get All FeatureLines From Model List ve avsim
    ''' <summary>
    ''' Get All FeatureLine in the Drawing
    ''' </summary>
    Public Function solleRen_GetAllFeatureLines() As List(Of AeccLandFeatureLine)
        ' The result is ignored, so if the application isn't obtained, qGLM_oCivil3DDb keeps any
        ' value from an earlier call.
        solleRen_Civil3DObtained()
        Try
            Dim oSites As AeccSites
            Dim oOneSite As AeccSite
            Dim aAllFeatureLines As AeccLandFeatureLines
            oSites = qGLM_oCivil3DDb.Sites
            Dim cFLColl As New List(Of AeccLandFeatureLine)
            If oSites.Count > 0 Then
                For i = 0 To oSites.Count - 1
                    oOneSite = oSites.Item(i)
                    aAllFeatureLines = oOneSite.FeatureLines
                    If aAllFeatureLines.Count > 0 Then
                        For ii = 0 To aAllFeatureLines.Count - 1
                            cFLColl.Add(aAllFeatureLines.Item(ii))
                        Next
                    End If
                Next
            End If
            ' Returns Nothing, not an empty list, when no site has feature lines, which is why
            ' callers test for Nothing.
            If cFLColl.Count = 0 Then
                Return Nothing
            End If

            Return cFLColl
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function
    'Convert from AcadObject to AeccFeatureLine
    Public Function solleRen_Imp2FeatureLine(obj As DBObject) As AeccLandFeatureLine
        Dim qFeatureLine As AeccLandFeatureLine = Nothing
        solleRen_Civil3DObtained()
        Try
            ' Returns Nothing for a null object, for any other DXF class, when no handle matches,
            ' or after showing a message on an exception.
            If obj IsNot Nothing Then
                Dim p As DBObject = obj
                ' Only feature lines under sites are searched, and the lookup uses the same
                ' hex-handle match as solleRen_Imp2AeccPoint.
                If obj.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then
                    Dim str_handle As String = Hex(p.Handle.Value)
                    Dim cFLColl As List(Of AeccLandFeatureLine) = solleRen_GetAllFeatureLines()
                    If cFLColl IsNot Nothing AndAlso cFLColl.Count > 0 Then
                        For i = 0 To cFLColl.Count - 1
                            If cFLColl(i).Handle = str_handle Then qFeatureLine = cFLColl(i)
                        Next
                    End If
                    Return qFeatureLine
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return Nothing
        End Try
    End Function
    'Get  Site by name
    Public Function solleRen_GetSiteByName(SiteName As String) As AeccSite
        ' Exact, case-sensitive name comparison against the sites of ceApp's active database; the
        ' last match wins, and the result is Nothing when none matches.
        Dim retSite As AeccSite = Nothing
        For Each oneSite As AeccSite In ceApp.AeccCOMApp.ActiveDocument.Database.Sites
            If oneSite.Name = SiteName Then retSite = oneSite
        Next
        Return retSite
    End Function
    'Get array of Parcels From Site
    Public Function solleRen_GetParcelsListBySite(q_RetSite As AeccSite) As String()
        ' The array is sized Count - 1, so a site without parcels yields an empty array with upper
        ' bound -1. Names follow parcel index order. A Nothing site makes this line throw.
        ReDim solleRen_GetParcelsListBySite(q_RetSite.Parcels.Count - 1)
        For i = 0 To q_RetSite.Parcels.Count - 1 Step 1
            solleRen_GetParcelsListBySite.SetValue(q_RetSite.Parcels(i).Name, i)
        Next
    End Function
    'Get array of Parcels From Site By Name
    Public Function solleRen_GetParcelsListBySite(q_Name As String) As String()
        ' An empty name or an unknown site returns Nothing; otherwise the array is filled in the
        ' same way as in the site overload.
        If q_Name <> "" Then
            Dim q_RetSite As AeccSite = solleRen_GetSiteByName(q_Name)
            If q_RetSite Is Nothing Then Return Nothing
            ReDim solleRen_GetParcelsListBySite(q_RetSite.Parcels.Count - 1)
            For i = 0 To q_RetSite.Parcels.Count - 1 Step 1
                solleRen_GetParcelsListBySite.SetValue(q_RetSite.Parcels(i).Name, i)
            Next
        Else
            Return Nothing
        End If
    End Function
    'Get  Surface by name
    Public Function solleRen_GetSurfaceByName(q_Name As String) As AeccSurface
        ' Case-insensitive because both names are upper-cased; the last match wins, and the result
        ' is Nothing when no surface matches.
        Dim retSurf As AeccSurface = Nothing
        For Each oneSurf As AeccSurface In ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
            If oneSurf.Name.ToUpper = q_Name.ToUpper Then retSurf = oneSurf
        Next
        Return retSurf
    End Function
    'Get DbObject by hex handle
    Public Function solleRen_GetDbObjByHex(q_hex As String) As DBObject


        ' Adds the Visual Basic hex prefix so that CLng parses the text as hexadecimal, e.g.
        ' "12AB" becomes "&H12AB", which is 4779. Text already containing "&H" anywhere is left
        ' unchanged.
        If Not q_hex.Contains("&H") Then q_hex = "&H" & q_hex
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim acDB As Database = acDoc.Database
        Dim h As New Handle(CLng(q_hex))
        Dim Id As ObjectId = acDB.GetObjectId(False, h, 0)
        Dim acObj As DBObject = Nothing
        ' The object is opened ForRead inside a Using block, so its transaction is disposed by the
        ' time the object is returned.
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            acObj = acTrans.GetObject(Id, OpenMode.ForRead)
        End Using
        Return acObj
    End Function
    ''' <summary>
    ''' Profile views are reached only through alignments, in the same order as
    ''' solleRen_GetAllAlignments.
    ''' </summary>
    Public Function solleRen_GetAllProfileViews() As List(Of AeccProfileView)
        Dim qConColl As List(Of AeccAlignment) = solleRen_GetAllAlignments()
        Dim qRet As New List(Of AeccProfileView)
        For Each con In qConColl
            ' Adds one entry per profile view; alignments without views contribute nothing.
            For Each pV As AeccProfileView In con.ProfileViews
                qRet.Add(pV)
            Next
        Next
        Return qRet

    End Function

End Module
