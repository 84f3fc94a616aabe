' Exposes pipe-network, alignment, lot-line, profile, feature-line and parcel tools as AutoLISP
' functions and AutoCAD commands, mostly as thin wrappers. The Lisp entry points read their
' ResultBuffer by position, call CatchBasin, CEUtil or a modal form, and return a ResultBuffer of
' entity names, reals or list markers. The pipe and structure creators return a single nil on any
' caught failure. The form wrappers share one pattern: put args into a property, show the dialog
' modally, then read the result property before Dispose. Option Compare Text makes string
' comparisons in this file case-insensitive, including the Select Case on exception messages.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Net.Configuration


Partial Public Class CivilEssentialsEntryPoint
    ' List of types for LISP commands

    Public Const RTREAL As Integer = 5001 'Real number type code for AutoLisp result buffers
    Public Const RTENAME As Integer = 5006 'Entity name code for AutoLisp result buffers
    Public Const RTLB As Integer = 5016 'Start of a list
    Public Const RTLE As Integer = 5017 'End of a list
    Public Const RTNIL As Integer = 5019 'Nil

#Region "Create Catch basin and structure"

    ''' <summary>
    ''' Expects the arguments as network name, RTLB, a run of points, RTLE, help topic, so the list
    ''' marker must be at index 1 and the end marker second from last.
    ''' </summary>
    <LispFunction("NET_SeldadorCreatePipeNetwork")>
    Public Shared Function CET_ImportCreatePipeNetwork(args As ResultBuffer) As ResultBuffer
        Try
            Dim Data = args.AsArray.ToList
            Dim NetName = DirectCast(Data(0).Value, String)
            Dim Points As New List(Of Tuple(Of Point3d, Point3d))
            Dim counter As Integer = 1
            If Data(1).TypeCode <> RTLB Or Data(Data.Count - 2).TypeCode <> RTLE Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Usage : NET_SeldadorCreatePipeNetwork networkname listofpipes helptopic")
                Return Nothing
            End If
            ' Pairs each point with the next one, so n points give n-1 segments. Example: seven
            ' entries (name, RTLB, p1, p2, p3, RTLE, topic) give Count-4 = 3, so i runs 2..3 and
            ' yields (p1,p2) and (p2,p3).
            For i = 2 To Data.Count - 4
                Dim PointTuple As New Tuple(Of Point3d, Point3d)(DirectCast(Data(i).Value, Point3d), DirectCast(Data(i + 1).Value, Point3d))
                Points.Add(PointTuple)

                counter += 1
            Next
            Dim HelpTopic As String = Data.Last.Value.ToString

            'Need to create a list of aecc objects
            Dim CreatedObjects As New List(Of ObjectId)
            ' Starts as ObjectId.Null, so the first segment is created with no predecessor. After
            ' each segment it holds the last id returned for that segment, which chains the next
            ' segment onto it.
            Dim LastID As ObjectId
            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim netID As ObjectId = CatchBasin.GetNetworkIdByName(NetName)
                ' The shared dictionary is cleared once per call, before any segment is built, so
                ' a batch does not start from state left by an earlier call.
                CatchBasin.CatchBasinFormDict = Nothing

                For Each xPt In Points
                    Dim AeccObjects As List(Of ObjectId) = CatchBasin.CreatePipesAndStructures(xPt.Item1, xPt.Item2, LastID, netID, HelpTopic)
                    ' An empty list from CreatePipesAndStructures makes Last throw. The Catch then
                    ' returns nil, and the transaction is disposed without Commit, which aborts
                    ' it.
                    LastID = AeccObjects.Last
                    CreatedObjects.AddRange(AeccObjects)
                Next
                tr.Commit()
            End Using
            ' Every created id is returned to Lisp in creation order as an entity name, segment by
            ' segment.
            Dim List = New ResultBuffer
            For Each Obj In CreatedObjects
                List.Add(New TypedValue(RTENAME, Obj))
            Next
            Return List

        Catch ex As Exception
            ' Any failure (a short list, a wrong value type, a creation error) is reported to Lisp
            ' only as a single nil.
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    <LispFunction("NET_SeldadorCreatePipe")>
    Public Shared Function CET_CreatePipe(args As ResultBuffer) As ResultBuffer
        Try
            Dim Data = args.AsArray.ToList
            ' Positional arguments: network name, part id, slope, start point, end point, then the
            ' two structure ids. A nil in either structure slot becomes ObjectId.Null.
            Dim NetworkName As String = Data(0).Value.ToString
            Dim PartId As ObjectId = DirectCast(Data(1).Value, ObjectId)
            Dim Slope As Double = CDbl(Data(2).Value)
            Dim P1, P2 As Point3d
            P1 = DirectCast(Data(3).Value, Point3d)
            P2 = DirectCast(Data(4).Value, Point3d)
            Dim StructureOD As ObjectId = If(IsNothing(Data(5).Value), ObjectId.Null, DirectCast(Data(5).Value, ObjectId))
            Dim StructureDD As ObjectId = If(IsNothing(Data(6).Value), ObjectId.Null, DirectCast(Data(6).Value, ObjectId))
            Dim DB As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim List = New ResultBuffer
            Using tr As Transaction = DB.TransactionManager.StartTransaction
                Dim NewPipe As ObjectId = CatchBasin.CreatePipe(NetworkName, PartId, P1, P2, Slope, StructureOD, StructureDD)
                ' The commit happens before the entity name is queued, so an exception in
                ' CreatePipe or Commit returns nil rather than a dangling id.
                tr.Commit()
                List.Add(New TypedValue(RTENAME, NewPipe))
            End Using
            Return List
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    <LispFunction("NET_SeldadorCreateStructure")>
    Public Shared Function CET_CreateStructure(args As ResultBuffer) As ResultBuffer
        Try
            Dim Data = args.AsArray.ToList
            ' Needs all eleven positional entries. Fewer entries raise an index error, which is
            ' caught and returned as nil.
            Dim NetworkName As String = Data(0).Value.ToString
            Dim PartId As ObjectId = DirectCast(Data(1).Value, ObjectId)
            Dim SurfaceOD As Double = CDbl(Data(2).Value)
            Dim P1 As Point3d
            P1 = DirectCast(Data(3).Value, Point3d)
            Dim DD As Double = CDbl(Data(4).Value)
            Dim PD As Double = CDbl(Data(5).Value)
            Dim SOD As Double = CDbl(Data(6).Value)
            Dim SDD As Double = CDbl(Data(7).Value)
            Dim StructureOD As ObjectId = If(Not IsNothing(Data(8).Value), DirectCast(Data(8).Value, ObjectId), ObjectId.Null)
            Dim StructureDD As ObjectId = If(Not IsNothing(Data(9).Value), DirectCast(Data(9).Value, ObjectId), ObjectId.Null)
            Dim ContainingObject As ObjectId = If(Not IsNothing(Data(10).Value), DirectCast(Data(10).Value, ObjectId), ObjectId.Null)

            Dim DB As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim List = New ResultBuffer
            Using tr As Transaction = DB.TransactionManager.StartTransaction
                ' Only the network name, part id, point and the four doubles DD, PD, SOD and SDD
                ' are passed on to CatchBasin.CreateStructure.
                Dim NewStructure As ObjectId = CatchBasin.CreateStructure(NetworkName, PartId, P1, DD, PD, SOD, SDD)
                tr.Commit()
                List.Add(New TypedValue(RTENAME, NewStructure))
            End Using
            Return List
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    <LispFunction("NET_SeldadorCatchBasinPipeAndStructureCmd")>
    Public Shared Function CET_ImportCatchBasinPipeAndStructureCmd(ByVal args As ResultBuffer) As ResultBuffer
        Dim Result As String = "Success" 'String returned to Lisp function
        Dim Output = New ResultBuffer 'Output to be returned to the Lisp program
        Const RTREAL = 5001 'Real number type code for AutoLisp result buffers

        'Turn off object tracking
        Dim SysVar As Integer = Application.GetSystemVariable("osmode")
        ' The current OSMODE is saved first and restored in Finally, whichever way the loop ends.
        Application.SetSystemVariable("osmode", 512)

        Dim ImportDesc As String = ""
        ' Only the first argument is read, as the import description. With no arguments the
        ' description stays empty.
        If args IsNot Nothing Then ImportDesc = args.AsArray()(0).Value
        Try
            Dim CBCreated As Boolean = True
            Dim ProcessFirstCB As Boolean = True
            Dim CBSurface As Double = 0
            ' Repeats until CreateCatchBasinAndStructure returns False. Only the first call gets
            ' ProcessFirstCB = True. Each success appends its CBSurface as a real, so two basins
            ' followed by a stop give (real real "Success").
            While CBCreated
                CBSurface = 0
                CBCreated = CatchBasin.CreateCatchBasinAndStructure(ProcessFirstCB, ImportDesc, CBSurface)
                If CBCreated Then Output.Add(New TypedValue(RTREAL, CBSurface))
                ProcessFirstCB = False
            End While

        Catch ex As Exception
            ' These four CatchBasin messages still report Success, with the reals gathered so far.
            ' Any other message is appended directly after "Error" with no separator.
            Select Case ex.Message
                Case CatchBasin.CoverError,
                     CatchBasin.PipeNetworkPartValuesError,
                     CatchBasin.SurfaceSelectionError,
                     CatchBasin.CBPointSelectionError
                    Result = "Success"
                Case Else
                    Result = "Error" & ex.Message
            End Select
        Finally
            Application.SetSystemVariable("osmode", SysVar)
        End Try
        ' The status string is always the last element, after any surface values.
        Output.Add(New TypedValue(RTSTR, Result))
        Return Output
    End Function

#End Region
    <CommandMethod("CET_JOINAlignment")>
    Public Sub Join_Alignment()
        'Protection Code
        Dim FeatureSetName As String = "Pipe Tools"
        ' The dialog opens only when IsRegistered returns 2 for this feature set.
        If IsRegistered(FeatureSetName) <> 2 Then Exit Sub

        Dim PlineSelection As frmJoinAlignments = New frmJoinAlignments
        Application.ShowModalDialog(PlineSelection)
        PlineSelection.Dispose()
        Return

    End Sub
    <LispFunction("NET_JOINAlignment")>
    Public Shared Function NET_JoinAlignment(ByVal args As ResultBuffer) As ResultBuffer
        ' Shows the same join-alignment dialog as the command and always returns nil to Lisp.
        Dim PlineSelection As frmJoinAlignments = New frmJoinAlignments
        Application.ShowModalDialog(PlineSelection)
        PlineSelection.Dispose()
        Return Nothing
    End Function

    'This code takes the intersection of 2 lines in 3
    'Dimensions. It can be used when setting a coordinate
    'by snapping between object
    'The name is preceded by NET_ so that is becomes visible 
    'as a function in lisp
    <LispFunction("NET_Inters")> _
    Public Function Intersection3D(ByVal args As ResultBuffer) As ResultBuffer
        'set certain variables
        Dim x As Integer = 0
        Dim y As Integer = 1
        Dim z As Integer = 2
        Dim e1 As Double() = New Double(2) {}
        Dim e2 As Double() = New Double(2) {}
        Dim p3 As Double() = New Double(2) {}
        Dim p4 As Double() = New Double(2) {}
        'This example uses two points from line 1
        'p1 and p2, and two points from line 2
        'p3 and p4

        'Get the points from the lisp call
        Dim typedV1 As TypedValue = args.AsArray()(0)
        Dim pnt1 As Point3d = CType(typedV1.Value, Point3d)
        e1(x) = pnt1.X
        e1(y) = pnt1.Y
        e1(z) = pnt1.Z

        Dim typedV2 As TypedValue = args.AsArray()(1)
        Dim pnt2 As Point3d = CType(typedV2.Value, Point3d)
        e2(x) = pnt2.X
        e2(y) = pnt2.Y
        e2(z) = pnt2.Z

        Dim typedV3 As TypedValue = args.AsArray()(2)
        Dim pnt3 As Point3d = CType(typedV3.Value, Point3d)
        p3(x) = pnt3.X
        p3(y) = pnt3.Y
        p3(z) = pnt3.Z

        Dim typedV4 As TypedValue = args.AsArray()(3)
        Dim pnt4 As Point3d = CType(typedV4.Value, Point3d)
        p4(x) = pnt4.X
        p4(y) = pnt4.Y
        p4(z) = pnt4.Z

        'all variables that follow must be changed if you program
        'into a format other than the one implied above
        Dim ea As Double() = New Double(2) {}
        Dim eb As Double() = New Double(2) {}
        '------- Calculations -----------
        ea(x) = e2(x) - e1(x)
        ea(y) = e2(y) - e1(y)
        ea(z) = e2(z) - e1(z)

        eb(x) = p4(x) - p3(x)
        eb(y) = p4(y) - p3(y)
        eb(z) = p4(z) - p3(z)

        ' t1 and t2 come from the X and Y components only, so they solve the plan-view crossing of
        ' the two infinite lines. The parameters are not limited to 0..1, so the crossing may lie
        ' beyond either segment.
        Dim t1 As Double = (ea(x) * (p3(y) - e1(y)) - ea(y) * (p3(x) - e1(x))) / (eb(x) * ea(y) - ea(x) * eb(y))
        Dim t2 As Double = (eb(x) * (e1(y) - p3(y)) - eb(y) * (e1(x) - p3(x))) / (ea(x) * eb(y) - eb(x) * ea(y))
        '------- End Calculations ---- 
        Dim returnpt1 As Double() = New Double(2) {}
        Dim returnpt2 As Double() = New Double(2) {}
        returnpt1(x) = e1(x) + ea(x) * t2
        returnpt1(y) = e1(y) + ea(y) * t2
        returnpt1(z) = e1(z) + ea(z) * t2

        returnpt2(x) = p3(x) + eb(x) * t1
        returnpt2(y) = p3(y) + eb(y) * t1
        returnpt2(z) = p3(z) + eb(z) * t1

        'If both point returned are not the same, they do not intersect so return nil
        If returnpt1(x).ApproximatelyEquals(returnpt2(x)) And returnpt1(y).ApproximatelyEquals(returnpt2(y)) And returnpt1(z).ApproximatelyEquals(returnpt2(z)) Then
            Dim list = New ResultBuffer
            'Add the data to the result buffer we build
            list.Add(New TypedValue(RTLB, -1))
            list.Add(New TypedValue(RTREAL, returnpt1(x)))
            list.Add(New TypedValue(RTREAL, returnpt1(y)))
            list.Add(New TypedValue(RTREAL, returnpt1(z)))
            list.Add(New TypedValue(RTLE, -1))
            Return list
        Else
            Return Nothing
        End If
    End Function

    <LispFunction("CE_LotLineDesigner")>
    Public Function CE_LotLineDesigner(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmLotLineDesignerOld
        ' The older designer receives args through LoadData. Its ReturnCode is read before
        ' Dispose.
        form.LoadData(args)
        Application.ShowModalDialog(form)
        Dim ReturnCode As ResultBuffer = form.ReturnCode
        form.Dispose()


        Return ReturnCode
    End Function

    <LispFunction("CE_LotLineDesignerNew")>
    Public Function CE_LotLineDesignerNew(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmLotLineDesigner
        ' The same property carries the input in and the result out. If the form never reassigns
        ' it, Lisp receives the buffer it passed.
        form.DataWindowInfo = args
        Application.ShowModalDialog(form)
        Dim ReturnCode As ResultBuffer = form.DataWindowInfo
        form.Dispose()
        Return ReturnCode
    End Function
    <LispFunction("CE_LotLineDesignerLotLineEditor")>
    Public Shared Function CE_LotLineDesignerLotLineEditor(ByVal args As ResultBuffer) As ResultBuffer


    End Function


    <LispFunction("CE_CreateMultipleProfiles")>
    Public Shared Function CE_CreateMultipleProfiles(ByVal args As ResultBuffer) As ResultBuffer
        Dim CreateMultpleForm As New frmCreateMultipleProfiles
        Application.ShowModalDialog(CreateMultpleForm)
        Dim ReturnBuffer As New ResultBuffer
        ' The buffer created on the line above is replaced by the form's ReturnResult, read before
        ' the form is disposed.
        ReturnBuffer = CreateMultpleForm.ReturnResult
        CreateMultpleForm.Dispose()
        CreateMultpleForm.Close()
        Return ReturnBuffer

    End Function
    <LispFunction("CE_frmAttributeTool")>
    Public Shared Function CE_frmAttributeTool(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmAttributeTool
        Dim Re As ResultBuffer = Nothing
        ' A result is returned only when the dialog closes with OK. Any other result gives nil.
        Dim Ok As Boolean = Util.ShowModalDialog(form) = DialogResult.OK
        If Ok Then
            Re = form.RbRet
        End If
        form.Dispose()
        form = Nothing
        If Ok Then Return Re Else Return Nothing
    End Function

    <LispFunction("CE_frmMhsAndInverts")>
    Public Shared Function CE_frmMhsAndInverts(ByVal args As ResultBuffer) As ResultBuffer
        Dim FormMHSandInverts As New frmMHSandInverts
        Dim ReturnResult As ResultBuffer = Nothing

        Application.ShowModalDialog(FormMHSandInverts)

        ReturnResult = FormMHSandInverts.ReturnResult
        FormMHSandInverts.Dispose()
        Return ReturnResult

    End Function

    <LispFunction("CE_frmBlocksAtLotEndpointsParcels")>
    Public Shared Function CE_frmBlocksAtLotEndpointsParcels(ByVal args As ResultBuffer) As ResultBuffer
        ' Arguments is both input and output: it is set before the dialog and read back
        ' afterwards, so Lisp gets whatever the form leaves in it.
        Dim form As New frmBlocksAtLotEndpoints_Parcels With {.Arguments = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Arguments
        form.Dispose()
        Return retval

    End Function
    <LispFunction("CE_frmAddBySideshot")>
    Public Shared Function CE_frmAddBySideshot(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmAddBySideshot With {.Arguments = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Arguments
        form.Dispose()
        Return retval
    End Function

    <CommandMethod("ce_borrowlicense")>
    Public Sub BorrowLicense()
        Dim form As New frmBorrow()
        Application.ShowModalDialog(form)
        form.Dispose()
    End Sub

    <LispFunction("CE_Create_Pline")>
    Public Shared Function CE_Create_Pline(args As ResultBuffer) As Integer
        ' Arguments must be a positive multiple of three numbers, read as x y z triples. Otherwise
        ' a message is printed and 0 is returned.
        If args = Nothing OrElse args.AsArray.Length = 0 OrElse (args.AsArray.Length Mod 3) <> 0 Then
            'Print error message to command line (doesn't show up if debugging in VS)
            Util.Print_To_Command_Line("; error: too less arguments")

            Return 0
        End If
        Dim pl_vertices As New Point3dCollection
        Dim i As Integer
        ' Each step of three builds one vertex. Example: six arguments 0 0 0 10 0 0 give two
        ' vertices.
        For i = 0 To args.AsArray.Length - 1 Step 3
            Dim pt As New Point3d(CDbl(args.AsArray(i).Value), CDbl(args.AsArray(i + 1).Value), CDbl(args.AsArray(i + 2).Value))
            pl_vertices.Add(pt)
        Next
        Dim Pl_id As ObjectId = CEUtil.Draw_Polyline(pl_vertices)
        If Pl_id <> ObjectId.Null Then
            ' The 64-bit OldIdPtr value is converted to bytes and the first four are read back, so
            ' Lisp receives the low 32 bits as an integer.
            Return BitConverter.ToInt32(BitConverter.GetBytes(Pl_id.OldIdPtr.ToInt64()), 0)
        Else
            ' -1 marks a Null id from Draw_Polyline, as distinct from the 0 returned for bad
            ' arguments.
            Return -1
        End If
    End Function

    <LispFunction("CE_frmPlacePointsOnFeatureLines")>
    Public Shared Function CE_frmPlacePointsOnFeatureLines(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmPlacePointsOnFeatureLines With {.Arguments = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Arguments
        form.Dispose()
        Return retval
    End Function

    <LispFunction("CE_EditFeatureLinesByDelta")>
    Public Shared Function CE_EditFeatureLineByDelta(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmEditFeatureLinesByDelta With {.Arguments = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Arguments
        form.Dispose()
        Return retval
    End Function


    <LispFunction("CE_ParkingIslands")>
    Public Shared Function CE_ParkingIslands(ByVal args As ResultBuffer) As ResultBuffer
        Dim form As New frmParkingIslands With {.Arguments = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Arguments
        form.Dispose()
        Return retval
    End Function

    <LispFunction("CE_DynamicVolumes")>
    Public Shared Function CE_DynamicVolumes(ByVal args As ResultBuffer) As ResultBuffer
        ' This form uses a property named Args instead of Arguments, but follows the same round
        ' trip.
        Dim form As New frmDynamicVolumes With {.Args = args}
        Dim retval As ResultBuffer = Nothing

        Application.ShowModalDialog(form)

        retval = form.Args
        form.Dispose()
        Return retval
    End Function


    <CommandMethod("CE_Drop_Pipe")>
    Public Sub CE_Drop_Pipe()
        ' Runs only when IsRegistered returns 2 for "Pipe Tools", the same gate as the two label
        ' commands below.
        If IsRegistered("Pipe Tools") <> 2 Then Exit Sub
        Dim DropPipe = New DropPipe
        DropPipe.MakeDropPipe()
    End Sub

    <CommandMethod("CE_Label_Pipe_Crossing")>
    Public Sub CE_Label_Pipe_Crossing()
        If IsRegistered("Pipe Tools") <> 2 Then Exit Sub
        Dim makeLabel = New LabelPipeCrossing
        makeLabel.MakeLabelPipeCrossing()
    End Sub

    <LispFunction("NET_Label_Pipe_Crossing")>
    Public Function NET_Label_Pipe_Crossing(args As ResultBuffer) As Integer
        Dim makeLabel = New LabelPipeCrossing
        makeLabel.MakeLabelPipeCrossing()
        ' Returning Nothing from an Integer function gives Lisp 0.
        Return Nothing
    End Function

    <CommandMethod("CE_Update_Label_Pipe_Crossing")>
    Public Sub CE_Update_Label_Pipe_Crossing()
        If IsRegistered("Pipe Tools") <> 2 Then Exit Sub
        Dim makeLabel = New LabelPipeCrossing
        makeLabel.UpdateLabelPipeCrossing()
    End Sub


End Class
