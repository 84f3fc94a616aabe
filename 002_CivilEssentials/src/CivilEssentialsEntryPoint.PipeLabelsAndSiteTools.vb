' Exposes AutoLISP functions and AutoCAD commands. Most of them open a modal dialog, hand it the
' LISP ResultBuffer, and return whatever the dialog leaves in its argument property once it
' closes. The pipe commands run only when IsRegistered("Pipe Tools") returns exactly 2; they then
' hand work to DropPipe, LabelPipeCrossing, MovePipeLabels or frmRimElevationUpdate. The label
' functions open a Civil 3D label by the ObjectId in the first LISP argument, inside a
' transaction, to read its text components, override one, find the object behind it, or drag it.
' Pack Points and Purge Styles first read the Civil 3D version string, and Purge Styles creates
' the shared LicChecker on first use.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Partial Public Class CivilEssentialsEntryPoint



#Region "AutoCAD Value Types"

#End Region


    ''' <summary>
    ''' The dialog is given args through Arguments and may replace it with its result. Because
    ''' ShowModalDialog blocks until the dialog closes, rb holds the dialog's output, or the
    ''' original args if the dialog never reassigned the property.
    ''' </summary>
    <LispFunction("CE_frmBlocksAtLotEndpointsParcels")>
    Public Shared Function CE_frmBlocksAtLotEndpointsParcels(ByVal args As ResultBuffer) As ResultBuffer


        Dim g = New frmBlocksAtLotEndpoints_Parcels

        g.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        ' The result is read before Dispose, so it comes from the form while it is still live.
        rb = g.Arguments

        g.Dispose()
        g = Nothing

        Return rb

    End Function

    ''' <summary>
    ''' Follows the same hand-over pattern: args go in through Arguments, and the property's value
    ''' after the modal dialog closes is returned to LISP.
    ''' </summary>
    <LispFunction("CE_frmAddBySideshot")>
    Public Shared Function CE_frmAddBySideshot(ByVal args As ResultBuffer) As ResultBuffer


        Dim g = New frmAddBySideshot

        g.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        rb = g.Arguments

        g.Dispose()
        g = Nothing

        Return rb

    End Function

    <CommandMethod("ce_borrowlicense")>
    Public Sub BorrowLicense()

        Dim lic As New frmBorrow
        ShowModalDialog(lic)
        lic.Dispose()
        lic = Nothing

    End Sub

#Region "New Drawing Creation Tools"
#Region "Draw polyline from 3D Points"
    ''' <summary>
    ''' Draws a poly line through user specified x, y, z coordinates
    ''' </summary>
    ''' <param name="args">A result buffer that contains a series of 3 numbers which represent the 3 dimensions of a point</param>
    ''' <returns>An Integer</returns>
    <LispFunction("CE_Create_Pline")>
    Public Shared Function CE_Create_Pline(ByVal args As ResultBuffer) As Integer
        ' Input must be a flat list of numbers whose count is a multiple of three. Six values
        ' become two points, while seven values, Nothing or an empty list return 0 before any
        ' point is built.
        If args Is Nothing OrElse args.AsArray.Length = 0 OrElse args.AsArray.Length Mod 3 <> 0 Then
            Util.Print_To_Command_Line("; error: too less arguments")
            Return 0
        End If
        Dim pnts As New Point3dCollection
        Dim i As Integer
        Dim objId As ObjectId 'returned Object Id of the polyline
        For i = 0 To args.AsArray.Length - 1 Step 3
            ' Each consecutive triple becomes one X, Y, Z point. CDbl throws on a non-numeric
            ' value, and nothing in this function catches it.
            Dim tempPnt As New Point3d(CDbl(args.AsArray(i).Value), CDbl(args.AsArray(i + 1).Value), CDbl(args.AsArray(i + 2).Value))
            pnts.Add(tempPnt)
        Next

        objId = CEUtil.Draw_Polyline(pnts)

        ' Lisp sees 0 for bad input, -1 when no polyline was drawn, and otherwise the low 32 bits
        ' of the object's pointer value as an integer.
        If objId <> ObjectId.Null Then
            ' The 64-bit pointer is split into bytes and the first four are read back as an Int32.
            ' On a little-endian machine, 0x1_00002A10 yields 0x2A10 = 10768, and a value with bit
            ' 31 set comes out negative.
            Return BitConverter.ToInt32(BitConverter.GetBytes(objId.OldIdPtr.ToInt64()), 0)
        Else
            Return -1
        End If

    End Function
#End Region

#End Region
    ''' <summary>
    ''' Places points on the feature lines from a user selected corridor based on delta values
    ''' </summary>
    ''' <param name="args">A result buffer containing argument from AutoLISP program</param>
    ''' <returns>The result buffer returned by the dialog</returns>
    <LispFunction("CE_frmPlacePointsOnFeatureLines")>
    Public Shared Function CE_frmPlacePointsOnFeatureLines(ByVal args As ResultBuffer) As ResultBuffer


        ' Same hand-over pattern: the ResultBuffer passes through the dialog's Arguments property
        ' and is returned after the modal dialog closes.
        Dim g = New frmPlacePointsOnFeatureLines

        g.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        rb = g.Arguments

        g.Dispose()
        g = Nothing

        Return rb

    End Function

    <LispFunction("CE_EditFeatureLinesByDelta")>
    Public Shared Function CE_EditFeatureLineByDelta(ByVal args As ResultBuffer) As ResultBuffer


        ' Same hand-over pattern as the other dialog wrappers, using this form's Arguments
        ' property.
        Dim g = New frmEditFeatureLinesByDelta

        g.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        rb = g.Arguments

        g.Dispose()
        g = Nothing

        Return rb


    End Function

    <LispFunction("CE_ParkingIslands")>
    Public Shared Function CE_ParkingIslands(ByVal args As ResultBuffer) As ResultBuffer


        ' Same hand-over pattern as the other dialog wrappers.
        Dim g = New frmParkingIslands

        g.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        rb = g.Arguments

        g.Dispose()
        g = Nothing

        Return rb

    End Function

    <LispFunction("CE_DynamicVolumes")>
    Public Shared Function CE_DynamicVolumes(ByVal args As ResultBuffer) As ResultBuffer

        Dim g = New frmDynamicVolumes

        ' This form carries its input and output through a property named Args rather than
        ' Arguments.
        g.Args = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(g)

        rb = g.Args

        g.Dispose()
        g = Nothing

        Return rb

    End Function

    ''' <summary>
    ''' In VB, comparison binds tighter than Not, so this reads Not (IsRegistered(...) = 2). Any
    ''' result other than exactly 2 ends the command silently.
    ''' </summary>
    <CommandMethod("CE_Drop_Pipe")>
    Public Sub CE_Drop_Pipe()
        'check license
        If Not IsRegistered("Pipe Tools") = 2 Then

            Exit Sub

        End If

        Dim makeDropPipe As DropPipe
        makeDropPipe = New DropPipe()
        makeDropPipe.MakeDropPipe()

    End Sub

    ''' <summary>
    ''' Same registration gate as CE_Drop_Pipe. After it, LabelPipeCrossing drives the labelling
    ''' through MakeLabelPipeCrossing.
    ''' </summary>
    <CommandMethod("CE_Label_Pipe_Crossing")>
    Public Sub CE_Label_Pipe_Crossing()
        'check license
        If Not IsRegistered("Pipe Tools") = 2 Then

            Exit Sub

        End If

        Dim makeLabelPipeCrossing As LabelPipeCrossing
        makeLabelPipeCrossing = New LabelPipeCrossing()
        makeLabelPipeCrossing.MakeLabelPipeCrossing()

    End Sub

    ''' <summary>
    ''' Calls the same MakeLabelPipeCrossing as the command, but without the registration check, and
    ''' never reads args. With no Return statement, LISP receives the Integer default of 0.
    ''' </summary>
    <LispFunction("NET_Label_Pipe_Crossing")>
    Public Function NET_Label_Pipe_Crossing(ByVal args As ResultBuffer) As Integer

        Dim makeLabelPipeCrossing As LabelPipeCrossing
        makeLabelPipeCrossing = New LabelPipeCrossing()
        makeLabelPipeCrossing.MakeLabelPipeCrossing()

    End Function

    ''' <summary>
    ''' Uses the same registration gate, then calls UpdateLabelPipeCrossing instead of
    ''' MakeLabelPipeCrossing.
    ''' </summary>
    <CommandMethod("CE_Update_Label_Pipe_Crossing")>
    Public Sub CE_Update_Label_Pipe_Crossing()
        'check license
        If Not IsRegistered("Pipe Tools") = 2 Then

            Exit Sub

        End If

        Dim makeLabelPipeCrossing As LabelPipeCrossing
        makeLabelPipeCrossing = New LabelPipeCrossing()
        makeLabelPipeCrossing.UpdateLabelPipeCrossing()

    End Sub

    <LispFunction("NET_Update_Label_Pipe_Crossing")>
    Public Function NET_Update_Label_Pipe_Crossing(ByVal args As ResultBuffer) As Integer
        'check for argument incorrect arguments
        If args IsNot Nothing AndAlso args.AsArray.Length > 2 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return 0
        End If
        If args Is Nothing OrElse args.AsArray.Length < 2 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return 0
        End If
        'Making sure the first argument is a string which is the name of the pipe.
        If Not args.AsArray(0).TypeCode = RTSTR Then
            Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(0).Value))
            Return 0
        End If
        'making sure the second argument is a string which is the name of the second pipe.
        If Not args.AsArray(1).TypeCode = RTSTR Then
            Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(1).Value))
            Return 0
        End If

        'Assign arguments to variables
        Dim pipe1Name As String
        pipe1Name = args.AsArray()(0).Value
        Dim pipe2Name As String
        pipe2Name = args.AsArray()(1).Value

        'Pick the profile view and convert it to ceProfile view
        Dim profileView = New ceProfileView
        ' If the user does not pick a profile view, the function returns 0 before any pipe is
        ' looked up.
        If Not profileView.Pick_From_Drawing Then Return 0

        ' Both pipes are built from their names and labelled against the picked view. Any
        ' exception is only logged through DebugProc and is not passed back to LISP.
        Try
            'Make both pipes as cePipes
            Dim pipe1 As cePipe
            pipe1 = New cePipe(pipe1Name)
            Dim pipe2 As cePipe
            pipe2 = New cePipe(pipe2Name)

            'Make a new label pipe crossing
            Dim crossingLabel As LabelPipeCrossing
            crossingLabel = New LabelPipeCrossing

            'Create the pipe crossing label
            crossingLabel.Create_Pipe_Crossing_Label(pipe1, pipe2, profileView)
        Catch ex As Exception
            DebugProc.ddebug(1, $"LabelPipeCrossing.UpdateLabelPipeCrossing Error:{ex.Message}\n\r{ex.StackTrace}")
        End Try

        ' Returning Nothing from an Integer function yields 0, so LISP gets 0 here just as it does
        ' for the rejected inputs above.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a cePipe from the first argument's value without checking the argument count or type.
    ''' LISP always receives nil.
    ''' </summary>
    <LispFunction("NET_New_Cepipe")>
    Public Function NET_New_Cepipe(ByVal args As ResultBuffer) As Object

        Dim pipe1Name As String
        pipe1Name = args.AsArray()(0).Value

        Dim pipe1 As cePipe
        pipe1 = New cePipe(pipe1Name)


        Return Nothing

    End Function

    <LispFunction("NET_Get_Label_Info")>
    Public Function NET_Get_Label_Components(ByVal args As ResultBuffer) As ResultBuffer
        Try
            ' The first LISP argument must be an entity name; its value is converted to the
            ' label's ObjectId.
            Dim vals As List(Of TypedValue) = args.AsArray.ToList()
            Dim labelId As ObjectId = vals(0).Value
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()

                ' The transaction is never committed, so it is rolled back when the Using block
                ' ends, and nothing changed here persists. If the entity is not a Label, TryCast
                ' gives Nothing and the next line throws, which ends in nil.
                Dim label As Label = TryCast(labelId.GetObject(OpenMode.ForWrite), Label)

                'Get Components
                Dim labelcomps As List(Of TextComponentInformation) = label.GetTextOverrideValues

                'Organize into a result buffer
                Dim returnRbuf As New ResultBuffer()
                ' Builds a nested list with one sublist per text component: name, style content,
                ' label content, the override flag typed with group code 290, and override text.
                ' Two components give ((name1 ...) (name2 ...)).
                returnRbuf.Add(New TypedValue(RTLB))
                For Each comp In labelcomps
                    returnRbuf.Add(New TypedValue(RTLB))
                    returnRbuf.Add(New TypedValue(RTSTR, comp.Name))
                    returnRbuf.Add(New TypedValue(RTSTR, comp.LabelStyleContent))
                    returnRbuf.Add(New TypedValue(RTSTR, comp.LabelContent))
                    returnRbuf.Add(New TypedValue(290, comp.IsOverride))
                    returnRbuf.Add(New TypedValue(RTSTR, comp.LabelOverrideContent))

                    returnRbuf.Add(New TypedValue(RTLE))
                Next
                returnRbuf.Add(New TypedValue(RTLE))

                Return returnRbuf
            End Using
        Catch ex As System.Exception
        End Try

        ' Reached only when an exception occurs, such as a missing argument or a non-label entity,
        ' so LISP sees nil for every failure.
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    <LispFunction("NET_Set_Label_Info")>
    Public Function NET_Set_Label_Components(ByVal args As ResultBuffer) As ResultBuffer
        Try
            ' Expects three arguments: the label's entity name, a component name and the
            ' replacement text. The last two are converted with ToString.
            Dim vals As List(Of TypedValue) = args.AsArray.ToList()
            Dim labelId As ObjectId = vals(0).Value
            Dim compName As String = vals(1).Value.ToString
            Dim newText As String = vals(2).Value.ToString
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()

                Dim label As Label = TryCast(labelId.GetObject(OpenMode.ForWrite), Label)


                Dim found As Boolean = False
                ' Stays "Component Not Found" unless a style component's General.Name matches
                ' compName exactly. Only the first match is overridden, because the loop exits
                ' after it.
                Dim val As String = "Component Not Found"
                For Each compId As ObjectId In label.GetTextComponentIds

                    Dim compStyle As LabelStyleTextComponent = TryCast(compId.GetObject(OpenMode.ForRead), LabelStyleTextComponent)

                    If compStyle.General.Name = compName Then
                        label.SetTextComponentOverride(compId, newText)
                        val = "Success"
                        Exit For
                    End If
                Next
                ' The commit is what makes the override persist. It runs even when no component
                ' matched, which leaves the label unchanged.
                trans.Commit()


                Dim res As ResultBuffer = Nothing
                res = New ResultBuffer(New TypedValue(RTSTR, val))

                Return res


            End Using

        Catch ex As System.Exception
            ' The exception text is returned as a string, so a LISP caller tells success from
            ' failure by comparing the text with "Success".
            Return New ResultBuffer(New TypedValue(RTSTR, ex.Message))
        End Try
    End Function

    <LispFunction("NET_Get_Label_Object")>
    Public Function NET_Get_Label_Object(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim vals As List(Of TypedValue) = args.AsArray.ToList()
            Dim labelId As ObjectId = vals(0).Value
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()

                Dim label As Label = TryCast(labelId.GetObject(OpenMode.ForWrite), Label)
                'Get the feature Id
                Dim feid As ObjectId = label.FeatureId
                ' A label in a profile view is attached to a profile-view proxy part. For that DXF
                ' class, the ID is swapped for ModelPartId so that the handle returned is that of
                ' the network part itself.
                If feid.ObjectClass.DxfName.ToUpper = "AECC_GRAPH_PROFILE_NETWORK_PART" Then

                    Dim pvp As ProfileViewPart = TryCast(feid.GetObject(OpenMode.ForRead), ProfileViewPart)
                    feid = pvp.ModelPartId

                End If
                ' Returns the handle under group code 5. The uncommitted transaction only rolls
                ' back the read.
                Return New ResultBuffer(New TypedValue(5, feid.Handle))
            End Using

        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTSTR, ex.Message))
        End Try
    End Function

    <CommandMethod("CE_Rim_Elevation_Update")>
    Public Sub CE_Rim_Elevation_Update()
        'check license
        If Not IsRegistered("Pipe Tools") = 2 Then

            Exit Sub

        End If


        Dim frm = New frmRimElevationUpdate
        ShowModalDialog(frm)
        frm.Dispose()
        frm = Nothing
    End Sub

    <CommandMethod("CE_Move_Structure_Labels")>
    Public Sub CE_Move_Structure_Labels()
        'check license
        If Not IsRegistered("Pipe Tools") = 2 Then

            Exit Sub

        End If

        Dim moveLabels As MovePipeLabels
        moveLabels = New MovePipeLabels()
        moveLabels.Pick_From_Profile("Pick a sample label to move")

    End Sub

    <LispFunction("NET_SeldadorDragLabel")>
    Public Shared Function CET_DragLabel(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim vals As List(Of TypedValue) = args.AsArray.ToList()
            Dim labelId As ObjectId = vals(0).Value
            Dim fromPoint As Point3d = vals(1).Value
            Dim toPoint As Point3d = vals(2).Value
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()

                Dim label As Label = TryCast(labelId.GetObject(OpenMode.ForWrite), Label)
                ' A non-label entity is retried as a COGO point, which is dragged instead. Any
                ' other type makes cPoint Nothing, and the resulting exception leads to the nil
                ' return below.
                If label Is Nothing Then
                    Dim cPoint As CogoPoint = TryCast(labelId.GetObject(OpenMode.ForWrite), CogoPoint)
                    cPoint.DragLabel(fromPoint.GetVectorTo(toPoint))
                Else
                    label.DragLabel(fromPoint.GetVectorTo(toPoint))
                End If

                ' The commit keeps the drag. Only after it does LISP receive "Success".
                trans.Commit()
                'Return result
                Dim rbuf1 As ResultBuffer = Nothing

                rbuf1 = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Success"))
                Return rbuf1
            End Using


        Catch ex As System.Exception
        End Try

        ' Any failure ends here, so LISP sees nil rather than an error message.
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    <CommandMethod("CE_Pack_Points")>
    Public Sub CE_Pack_Poings()
        ' The application's version string is reduced to a number. Values below 17.2, such as
        ' 17.1, stop the command before the license check.
        Dim sDwgVersion As String = ceApp.AeccCOMApp.Application.Version
        Dim sCiv3dVer As String = modGLOBAL.GetVersionNumberFromString(sDwgVersion)

        ' CDbl throws if the extracted version is not numeric, and the command does not catch it.
        If (CDbl(sCiv3dVer) < 17.2) Then
            MsgBox("Civil 3d Pack Points is only available in Civil 3d 2009 or later.")
            Exit Sub
        End If

        'check license
        If Not IsRegistered("Point Groups") = 2 Then

            Exit Sub

        End If

        Dim frm = New frmPackPoints

        ShowModalDialog(frm)

        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' This LISP entry opens the same dialog but skips both the version check and the license
    ''' check. It ignores args and always returns nil.
    ''' </summary>
    <LispFunction("Net_Pack_Points")>
    Public Function Net_Pack_Poings(ByVal args As ResultBuffer) As Object

        Dim frm = New frmPackPoints

        ShowModalDialog(frm)

        frm.Dispose()
        frm = Nothing

        Return Nothing

    End Function

    <CommandMethod("CE_PurgeStyles")>
    Public Sub CET_PurgeStyles_By_SeldadorSoftware()
        'check license
        Dim sDwgVersion As String = ceApp.AeccCOMApp.Application.Version
        Dim sCiv3dVer As String = modGLOBAL.GetVersionNumberFromString(sDwgVersion)

        ' LicChecker is created only on first use and is then reused by later calls.
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If

        ' The outcome of CheckShareware is not tested here, so the dialog below opens after it
        ' whatever the check does.
        LicChecker.CheckShareware("Site Express Tools", sCiv3dVer)

        'Mange the UI
        Dim frm = New frmPurgeStyles
        ShowModalDialog(frm)
        ' The form is closed and then disposed once ShowModalDialog returns.
        frm.Close()
        frm.Dispose()
        frm = Nothing
    End Sub

#Region "LISP functions"
    <LispFunction("CE_frmLotPT_DCL")>
    Public Shared Function CE_frmLotPT_DCL(ByVal args As ResultBuffer) As ResultBuffer
        ' Same hand-over pattern as above, except the form is explicitly closed before being
        ' disposed.
        Dim frmLotPts = New frmLotPt_DCL
        frmLotPts.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(frmLotPts)

        rb = frmLotPts.Arguments

        frmLotPts.Close()
        frmLotPts.Dispose()
        frmLotPts = Nothing

        Return rb

    End Function

    <LispFunction("CE_frmLotPT_DCL_ldd")>
    Public Shared Function CE_frmLotPT_DCL_ldd(ByVal args As ResultBuffer) As ResultBuffer
        Dim lot_pt_lispDIALOG_ldd = New frmLotPt_DCL_ldd
        lot_pt_lispDIALOG_ldd.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(lot_pt_lispDIALOG_ldd)

        rb = lot_pt_lispDIALOG_ldd.Arguments

        lot_pt_lispDIALOG_ldd.Close()
        lot_pt_lispDIALOG_ldd.Dispose()
        lot_pt_lispDIALOG_ldd = Nothing

        Return rb

    End Function
    <LispFunction("CE_frmPtGrToPrfl")>
    Public Shared Function CE_frmPointGroupsToProfile(ByVal args As ResultBuffer) As ResultBuffer
        ' This form exchanges the buffer through qGl_Arguments, which is read back after the
        ' dialog closes.
        Dim frmLotPts = New frmPtGroups2Profile_DCL
        frmLotPts.qGl_Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(frmLotPts)

        rb = frmLotPts.qGl_Arguments

        frmLotPts.Close()
        frmLotPts.Dispose()
        frmLotPts = Nothing

        Return rb

    End Function

    <LispFunction("CE_EBlock")>
    Public Shared Function ce_Eblock(ByVal args As ResultBuffer) As ResultBuffer

        ' Same hand-over pattern through Arguments, with Close called before Dispose.
        Dim frmEB = New frmEBlock

        frmEB.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(frmEB)

        rb = frmEB.Arguments

        frmEB.Close()
        frmEB.Dispose()
        frmEB = Nothing

        Return rb


    End Function

    <LispFunction("CE_PlaceAService")>
    Public Shared Function CE_PlaceAService(ByVal args As ResultBuffer) As ResultBuffer
        ' Same hand-over pattern through Arguments, with Close called before Dispose.
        Dim frmPS = New frmPlaceAService
        frmPS.Arguments = args

        Dim rb As ResultBuffer = Nothing

        ShowModalDialog(frmPS)

        rb = frmPS.Arguments

        frmPS.Close()
        frmPS.Dispose()
        frmPS = Nothing

        Return rb

    End Function

#End Region

End Class
