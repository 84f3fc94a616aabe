' Exposes AutoLISP-callable functions and one command that connect LISP callers to pipe-network
' creation in CatchBasin and to several modal dialogs. The pipe functions read positional
' TypedValues from the incoming ResultBuffer and run the CatchBasin call inside a transaction on
' the active document's database. They commit, then return the resulting ObjectIds as entity
' names. On an exception they write the message to the command line and return a buffer holding a
' single nil. The dialog functions show a form modally, read a result buffer from it after it
' closes, dispose it and return that buffer. NET_Inters is pure geometry and intersects two lines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Expects start point, end point and object id at positions 0 to 2, plus an optional part
    ''' name. Returns a two-item list: the first id, or nil when it is ObjectId.Null, then the
    ''' second id. If fewer than two ids come back, the indexing throws and the caller gets nil.
    ''' </summary>
    <LispFunction("NET_SeldadorCatchBasinPipeAndStructure")> _
    Public Shared Function CET_ImportCatchBasinPipeAndStructure(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim startPoint As Point3d = DirectCast(values(0).Value, Point3d)
            Dim endPoint As Point3d = DirectCast(values(1).Value, Point3d)
            Dim objId As ObjectId = DirectCast(values(2).Value, ObjectId)
            Dim partName As String = ""
            ' Without a fourth argument an empty part name is passed on.
            If values.Count > 3 Then partName = CStr(values(3).Value)
            Dim ids As New List(Of ObjectId)
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim rb As ResultBuffer
            ' If CreateCatchBasinAndStructure throws, Commit is skipped and disposing the
            ' transaction aborts it, so none of its changes are kept.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ids = CatchBasin.CreateCatchBasinAndStructure(startPoint, endPoint, objId, partName)
                tr.Commit()
            End Using
            rb = New ResultBuffer
            ' A null first id becomes nil, so LISP receives (nil ename) rather than an invalid
            ' entity name.
            If ids(0) = ObjectId.Null Then
                rb.Add(New TypedValue(RTNIL))
            Else
                rb.Add(New TypedValue(RTENAME, ids(0)))
            End If
            rb.Add(New TypedValue(RTENAME, ids(1)))
            Return rb
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Dim rbError As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return rbError
        End Try
    End Function

    ''' <summary>
    ''' Splits an existing pipe at splitPoint, with an optional part name at position 2. The first
    ''' two list items are returned as in the catch basin function above, followed by length as a
    ''' real.
    ''' </summary>
    <LispFunction("NET_SeldadorCatchBasinPipeAndStructureExtend")> _
    Public Shared Function CET_ImportCatchBasinPipeAndStructureExtend(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim splitPoint As Point3d = DirectCast(values(0).Value, Point3d)
            Dim pipeId As ObjectId = DirectCast(values(1).Value, ObjectId)
            Dim partName As String = ""
            If values.Count > 2 Then partName = CStr(values(2).Value)
            Dim ids As New List(Of ObjectId)
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim length As Double = 0
            Dim rb As ResultBuffer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ids = CatchBasin.SplitExistingPipe(splitPoint, pipeId, partName)
                tr.Commit()
            End Using
            rb = New ResultBuffer
            If ids(0) = ObjectId.Null Then
                rb.Add(New TypedValue(RTNIL))
            Else
                rb.Add(New TypedValue(RTENAME, ids(0)))
            End If
            rb.Add(New TypedValue(RTENAME, ids(1)))
            rb.Add(New TypedValue(RTREAL, length))
            Return rb
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Dim rbError As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return rbError
        End Try
    End Function

    ''' <summary>
    ''' Expected arguments are the network name, a LISP list of points and a help topic, in that
    ''' order. Every point becomes one end of a segment, and segments are built in order, each
    ''' attached to the last id produced by the one before it.
    ''' </summary>
    <LispFunction("NET_SeldadorCreatePipeNetwork")> _
    Public Shared Function CET_ImportCreatePipeNetwork(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim networkName As String = DirectCast(values(0).Value, String)
            Dim segments As New List(Of Tuple(Of Point3d, Point3d))
            Dim count As Integer = 1
            ' The second item must open the point list and the second-to-last must close it.
            ' Otherwise a usage message is printed and Nothing is returned instead of the nil
            ' buffer used for exceptions.
            If Not values(1).TypeCode = RTLB Or Not values(values.Count - 2).TypeCode = RTLE Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Usage : NET_SeldadorCreatePipeNetwork networkname listofpipes helptopic")
                Return Nothing
            End If
            ' Consecutive points are paired with overlap, so the points form a chain. For name, (,
            ' A, B, C, ), topic, Count is 7 and index runs from 2 to 3, giving segments (A,B) and
            ' (B,C).
            For index As Integer = 2 To values.Count - 4
                Dim segment As New Tuple(Of Point3d, Point3d)(DirectCast(values(index).Value, Point3d), DirectCast(values(index + 1).Value, Point3d))
                segments.Add(segment)
                count += 1
            Next
            ' The help topic is taken from the last value whatever its type, through ToString.
            Dim helpTopic As String = values.Last().Value.ToString()
            Dim ids As New List(Of ObjectId)
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim networkId As ObjectId = CatchBasin.GetNetworkIdByName(networkName)
                ' Shared state on CatchBasin is cleared before any segment is processed in this
                ' run.
                CatchBasin.CatchBasinFormDict = Nothing
                ' On the first segment previousId is still the default ObjectId. Each later
                ' segment receives the last id of the previous segment's result, which links the
                ' chain. An empty result list would make Last throw.
                Dim previousId As ObjectId
                For Each segment As Tuple(Of Point3d, Point3d) In segments
                    Dim startPoint As Point3d = segment.Item1
                    Dim endPoint As Point3d = segment.Item2
                    Dim newIds As List(Of ObjectId) = CatchBasin.CreatePipesAndStructures(startPoint, endPoint, previousId, networkId, helpTopic)
                    previousId = newIds.Last()
                    ids.AddRange(newIds)
                Next
                tr.Commit()
            End Using
            ' Every id from every segment is returned flat, in creation order.
            Dim rb As New ResultBuffer
            For Each id As ObjectId In ids
                rb.Add(New TypedValue(RTENAME, id))
            Next
            Return rb
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Dim rbError As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return rbError
        End Try
    End Function

    ''' <summary>
    ''' Arguments are part name, network id, pipe size, start point, end point, start structure and
    ''' end structure. A structure given as a nil value becomes ObjectId.Null.
    ''' </summary>
    <LispFunction("NET_SeldadorCreatePipe")> _
    Public Shared Function CET_CreatePipe(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim partName As String = values(0).Value.ToString()
            Dim networkId As ObjectId = DirectCast(values(1).Value, ObjectId)
            Dim pipeSize As Double = CDbl(values(2).Value)
            Dim startPoint As Point3d = DirectCast(values(3).Value, Point3d)
            Dim endPoint As Point3d = DirectCast(values(4).Value, Point3d)
            Dim startStructureId As ObjectId = If(IsNothing(values(5).Value), ObjectId.Null, DirectCast(values(5).Value, ObjectId))
            Dim endStructureId As ObjectId = If(IsNothing(values(6).Value), ObjectId.Null, DirectCast(values(6).Value, ObjectId))
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim rb As New ResultBuffer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim pipeId As ObjectId = CatchBasin.CreatePipe(partName, networkId, startPoint, endPoint, pipeSize, startStructureId, endStructureId)
                tr.Commit()
                ' The entity name is added after Commit, so it is only returned once the pipe is
                ' committed.
                rb.Add(New TypedValue(RTENAME, pipeId))
            End Using
            Return rb
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Dim rbError As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return rbError
        End Try
    End Function

    ''' <summary>
    ''' Arguments are part name, network id, size, location, four reals and three ids that may be
    ''' nil. All eleven positions are read, so a shorter list throws and returns nil. The four reals
    ''' go to CreateStructure in the same order.
    ''' </summary>
    <LispFunction("NET_SeldadorCreateStructure")> _
    Public Shared Function CET_CreateStructure(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim partName As String = values(0).Value.ToString()
            Dim networkId As ObjectId = DirectCast(values(1).Value, ObjectId)
            Dim structureSize As Double = CDbl(values(2).Value)
            Dim location As Point3d = DirectCast(values(3).Value, Point3d)
            Dim value1 As Double = CDbl(values(4).Value)
            Dim value2 As Double = CDbl(values(5).Value)
            Dim value3 As Double = CDbl(values(6).Value)
            Dim value4 As Double = CDbl(values(7).Value)
            Dim connectedId1 As ObjectId = If(IsNothing(values(8).Value), ObjectId.Null, DirectCast(values(8).Value, ObjectId))
            Dim connectedId2 As ObjectId = If(IsNothing(values(9).Value), ObjectId.Null, DirectCast(values(9).Value, ObjectId))
            Dim connectedId3 As ObjectId = If(IsNothing(values(10).Value), ObjectId.Null, DirectCast(values(10).Value, ObjectId))
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim rb As New ResultBuffer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim structureId As ObjectId = CatchBasin.CreateStructure(partName, networkId, location, value1, value2, value3, value4)
                tr.Commit()
                rb.Add(New TypedValue(RTENAME, structureId))
            End Using
            Return rb
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Dim rbError As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return rbError
        End Try
    End Function

    ''' <summary>
    ''' Interactive loop that keeps placing catch basins until CatchBasin returns False. It returns
    ''' one real per successful pass, followed by a status string.
    ''' </summary>
    <LispFunction("NET_SeldadorCatchBasinPipeAndStructureCmd")> _
    Public Shared Function CET_ImportCatchBasinPipeAndStructureCmd(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As String = "Success"
        Dim rb As New ResultBuffer
        ' The current object snap mode is saved so the Finally block can restore it whether the
        ' loop ends normally or by an exception.
        Dim osMode As Integer = CInt(Application.GetSystemVariable("osmode"))
        Application.SetSystemVariable("osmode", 512)
        Dim partName As String = ""
        ' An optional part name is read from the first argument when any arguments are given.
        If args IsNot Nothing Then partName = CStr(args.AsArray()(0).Value)
        Try
            Dim keepGoing As Boolean = True
            Dim firstTime As Boolean = True
            Dim resultValue As Double = 0
            ' firstTime is True only on the first call. resultValue is reset to 0 before every
            ' pass, so each pass reports its own value.
            While keepGoing
                resultValue = 0
                keepGoing = CatchBasin.CreateCatchBasinAndStructure(firstTime, partName, resultValue)
                If keepGoing Then rb.Add(New TypedValue(RTREAL, resultValue))
                firstTime = False
            End While
        Catch ex As System.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Select Case ex.Message
                ' These four CatchBasin messages count as a normal end and keep the status
                ' "Success". Any other message produces "Error" followed by the message. Reals
                ' gathered before the exception are still returned.
                Case CatchBasin.CoverError, CatchBasin.PipeNetworkPartValuesError, CatchBasin.SurfaceSelectionError, CatchBasin.CBPointSelectionError
                    result = "Success"
                Case Else
                    result = "Error" & ex.Message
            End Select
        Finally
            Application.SetSystemVariable("osmode", osMode)
        End Try
        rb.Add(New TypedValue(RTSTR, result))
        Return rb
    End Function

    ''' <summary>
    ''' Shows the join alignments dialog only when IsRegistered("Pipe Tools") returns 2, and
    ''' otherwise does nothing.
    ''' </summary>
    <CommandMethod("CET_JOINAlignment")> _
    Public Sub Join_Alignment()
        If IsRegistered("Pipe Tools") = 2 Then
            Dim frm As New frmJoinAlignments
            Application.ShowModalDialog(frm)
            frm.Dispose()
            frm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the same dialog as the command without the IsRegistered check, and always returns nil
    ''' to LISP.
    ''' </summary>
    <LispFunction("NET_JOINAlignment")> _
    Public Shared Function NET_JoinAlignment(ByVal args As ResultBuffer) As ResultBuffer
        Dim frm As New frmJoinAlignments
        Application.ShowModalDialog(frm)
        frm.Dispose()
        frm = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Intersects the line through the first two points with the line through the last two points.
    ''' Fewer than four arguments throw here, because this function has no Try block.
    ''' </summary>
    <LispFunction("NET_Inters")> _
    Public Function Intersection3D(ByVal args As ResultBuffer) As ResultBuffer
        Dim xi As Integer = 0
        Dim yi As Integer = 1
        Dim zi As Integer = 2
        Dim p1(2) As Double
        Dim p2(2) As Double
        Dim p3(2) As Double
        Dim p4(2) As Double
        Dim unused As Integer = 0
        ' Each point is copied into a three-element array indexed by xi, yi and zi.
        Dim tv As TypedValue = args.AsArray()(0)
        Dim pt As Point3d = CType(tv.Value, Point3d)
        p1(xi) = pt.X
        p1(yi) = pt.Y
        p1(zi) = pt.Z
        tv = args.AsArray()(1)
        pt = CType(tv.Value, Point3d)
        p2(xi) = pt.X
        p2(yi) = pt.Y
        p2(zi) = pt.Z
        tv = args.AsArray()(2)
        pt = CType(tv.Value, Point3d)
        p3(xi) = pt.X
        p3(yi) = pt.Y
        p3(zi) = pt.Z
        tv = args.AsArray()(3)
        pt = CType(tv.Value, Point3d)
        p4(xi) = pt.X
        p4(yi) = pt.Y
        p4(zi) = pt.Z
        Dim dir1(2) As Double
        Dim dir2(2) As Double
        dir1(xi) = p2(xi) - p1(xi)
        dir1(yi) = p2(yi) - p1(yi)
        dir1(zi) = p2(zi) - p1(zi)
        dir2(xi) = p4(xi) - p3(xi)
        dir2(yi) = p4(yi) - p3(yi)
        dir2(zi) = p4(zi) - p3(zi)
        ' t1 and t2 are solved from X and Y only, like a 2D line intersection, and Z is checked
        ' afterwards. For p1 (0,0,0), p2 (2,2,0), p3 (0,2,0) and p4 (2,0,0), dir1 is (2,2,0) and
        ' dir2 is (2,-2,0). That gives t2 = 4/8 = 0.5 and t1 = -4/-8 = 0.5, so both lines reach
        ' (1,1,0). If the lines are parallel in plan, both denominators are zero and Double
        ' division yields infinity or NaN rather than an exception.
        Dim t2 As Double = (dir1(xi) * (p3(yi) - p1(yi)) - dir1(yi) * (p3(xi) - p1(xi))) / (dir2(xi) * dir1(yi) - dir1(xi) * dir2(yi))
        Dim t1 As Double = (dir2(xi) * (p1(yi) - p3(yi)) - dir2(yi) * (p1(xi) - p3(xi))) / (dir1(xi) * dir2(yi) - dir2(xi) * dir1(yi))
        Dim pointOnLine1(2) As Double
        Dim pointOnLine2(2) As Double
        ' Both lines are evaluated in 3D, so lines that cross in plan but sit at different heights
        ' give points whose Z values differ.
        pointOnLine1(xi) = p1(xi) + dir1(xi) * t1
        pointOnLine1(yi) = p1(yi) + dir1(yi) * t1
        pointOnLine1(zi) = p1(zi) + dir1(zi) * t1
        pointOnLine2(xi) = p3(xi) + dir2(xi) * t2
        pointOnLine2(yi) = p3(yi) + dir2(yi) * t2
        pointOnLine2(zi) = p3(zi) + dir2(zi) * t2
        ' A point is returned only when the two lines meet within 0.000001 in X, Y and Z. The t
        ' values are not limited to 0..1, so a crossing beyond either pair of picked points is
        ' still accepted.
        If pointOnLine1(xi).ApproximatelyEquals(pointOnLine2(xi)) And pointOnLine1(yi).ApproximatelyEquals(pointOnLine2(yi)) And pointOnLine1(zi).ApproximatelyEquals(pointOnLine2(zi)) Then
            ' The point is returned as the LISP list (x y z), bracketed by list-begin and list-end
            ' codes.
            Dim rb As New ResultBuffer
            rb.Add(New TypedValue(RTLB, -1))
            rb.Add(New TypedValue(RTREAL, pointOnLine1(xi)))
            rb.Add(New TypedValue(RTREAL, pointOnLine1(yi)))
            rb.Add(New TypedValue(RTREAL, pointOnLine1(zi)))
            rb.Add(New TypedValue(RTLE, -1))
            Return rb
        Else
            ' Nothing reaches LISP as nil.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Opens the lot line designer
    ''' </summary>
    <LispFunction("CE_LotLineDesigner")> _
    Public Function CE_LotLineDesigner(ByVal args As ResultBuffer) As ResultBuffer
        ' The incoming arguments are loaded into the form before it is shown. ReturnCode is read
        ' after the dialog closes but before the form is disposed.
        Dim frmLLD As New frmLotLineDesignerOld
        frmLLD.LoadData(args)
        Application.ShowModalDialog(frmLLD)
        Dim rb As ResultBuffer = frmLLD.ReturnCode
        frmLLD.Dispose()
        frmLLD = Nothing
        Return rb
    End Function
    ''' <summary>
    ''' Opens the lot line designer
    ''' </summary>
    <LispFunction("CE_LotLineDesignerNew")> _
    Public Function CE_LotLineDesignerNew(ByVal args As ResultBuffer) As ResultBuffer
        ' DataWindowInfo carries the LISP arguments in and the result out, so the same property is
        ' set before and read after the dialog.
        Dim frmLLD As New frmLotLineDesigner
        frmLLD.DataWindowInfo = args
        Application.ShowModalDialog(frmLLD)
        Dim rb As ResultBuffer = frmLLD.DataWindowInfo
        frmLLD.Dispose()
        frmLLD = Nothing
        Return rb
    End Function


    <LispFunction("CE_LotLineDesignerLotLineEditor")> _
    Public Shared Function CE_LotLineDesignerLotLineEditor(ByVal args As ResultBuffer) As ResultBuffer

    End Function

    ''' <summary>
    ''' ReturnResult is read after the modal dialog closes and before the form is disposed.
    ''' </summary>
    <LispFunction("CE_CreateMultipleProfiles")> _
    Public Shared Function CE_CreateMultipleProfiles(ByVal args As ResultBuffer) As ResultBuffer
        Dim frm As New frmCreateMultipleProfiles
        Application.ShowModalDialog(frm)
        Dim rb As New ResultBuffer
        rb = frm.ReturnResult()
        frm.Dispose()
        frm.Close()
        frm = Nothing
        Return rb
    End Function

    <LispFunction("CE_frmAttributeTool")> _
    Public Shared Function CE_frmAttributeTool(ByVal args As ResultBuffer) As ResultBuffer
        Dim frm As New frmAttributeTool
        Dim rb As ResultBuffer = Nothing
        ' The attribute tool's buffer is returned only when the dialog ends with OK. Any other
        ' result gives nil.
        Dim isOk As Boolean = Util.ShowModalDialog(frm) = DialogResult.OK
        If isOk Then rb = frm.RbRet
        frm.Dispose()
        frm = Nothing
        If Not isOk Then
            Return Nothing
        Else
            Return rb
        End If
    End Function

    <LispFunction("CE_frmMhsAndInverts")> _
    Public Shared Function CE_frmMhsAndInverts(ByVal args As ResultBuffer) As ResultBuffer
        Dim frm As New frmMHSandInverts
        Dim rb As ResultBuffer = Nothing
        Application.ShowModalDialog(frm)
        ' ReturnResult is read however the dialog was closed, so the caller gets whatever the form
        ' holds at that point.
        rb = frm.ReturnResult
        frm.Dispose()
        frm = Nothing
        Return rb
    End Function
End Class
