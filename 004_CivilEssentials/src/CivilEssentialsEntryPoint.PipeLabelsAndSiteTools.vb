' Exposes Civil 3D tools to AutoLISP and the command line. LISP functions read the incoming
' ResultBuffer by position, work on drawing objects inside a transaction on the active document,
' and reply with a ResultBuffer built from AutoLISP type codes, using list-begin/list-end pairs
' for nested data. Several entries only open a modal form: they hand it the incoming buffer
' through a property and return whatever that property holds once the dialog closes. Commands
' first pass a registration or version gate. Option Compare Text makes every = string comparison
' in this file case-insensitive, including the label component name match and the exception
' message test.
Option Compare Text
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' AutoLISP result-buffer type codes used to read arguments and build replies: string, list
    ''' begin, list end and nil.
    ''' </summary>
    Public Const RTSTR As Int32 = 5005
    Public Const RTLB = 5016    ' list begin
    Public Const RTLE = 5017    ' list end
    Public Const RTNIL = 5019

    ''' <summary>
    ''' Needs exactly two string arguments, and each one goes to the cePipe constructor. A wrong
    ''' count or type prints an AutoLISP-style error and returns 0. The profile view is picked
    ''' before any pipe is built, so a cancelled pick returns 0 without creating pipes. Errors while
    ''' building the pipes or the label are sent to DebugProc.ddebug rather than back to LISP, so
    ''' every path that returns gives 0.
    ''' </summary>
    <LispFunction("NET_Update_Label_Pipe_Crossing")>
    Public Function NET_Update_Label_Pipe_Crossing(ByVal args As ResultBuffer) As Int32
        ' A call with no arguments arrives as Nothing; the empty array lets the count check report
        ' too few arguments instead of failing on a null buffer.
        Dim myarguments() As TypedValue = If(args Is Nothing, New TypedValue() {}, args.AsArray)
        If myarguments.Length > 2 Then
            Call Print_To_Command_Line("; error: too many arguments")
            Return (0)
        End If
        If myarguments.Length < 2 Then
            Call Print_To_Command_Line("; error: too few arguments")
            Return (0)
        End If
        ' The type checks run only after the count is known to be exactly 2, so indexing 0 and 1
        ' is in range.
        If myarguments(0).TypeCode <> RTSTR Then
            Call Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", myarguments(0).Value))
            Return (0)
        ElseIf myarguments(1).TypeCode <> RTSTR Then
            Call Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", myarguments(1).Value))
            Return (0)
        Else
            Dim plinehand As String = CStr(myarguments(0).Value)
            Dim plinehand2 As String = CStr(myarguments(1).Value)
            Dim oPipe1, oPipe2 As cePipe
            Dim Label1 As ceProfileView = New ceProfileView
            If Label1.Pick_From_Drawing = False Then
                Return 0
            End If
            Try
                oPipe1 = New cePipe(plinehand)
                oPipe2 = New cePipe(plinehand2)
                Dim C3DLabel As LabelPipeCrossing = New LabelPipeCrossing
                Call C3DLabel.Create_Pipe_Crossing_Label(oPipe1, oPipe2, Label1)
            Catch ex As System.Exception
                DebugProc.ddebug(1, String.Format("LabelPipeCrossing.UpdateLabelPipeCrossing Error:{0}\n\r{1}", ex.Message, ex.StackTrace))
            End Try
            Return (0)
        End If
    End Function
    ''' <summary>
    ''' Converts the first argument's value to a string and constructs a cePipe from it; any effect
    ''' comes from the cePipe constructor.
    ''' </summary>
    <LispFunction("NET_New_Cepipe")>
    Public Function NET_New_Cepipe(ByVal args As ResultBuffer)
        Dim plinehand As String = CStr(args.AsArray()(0).Value)
        Dim NewPipe As cePipe = New cePipe(plinehand)
    End Function
    ''' <summary>
    ''' Registered to LISP as NET_Get_Label_Info. Opens the object whose ObjectId is the first
    ''' argument and returns one outer list holding a sublist for each text component: name, style
    ''' content, label content, override flag and override text. For a label with two components the
    ''' buffer reads RTLB, RTLB, six values, RTLE, RTLB, six values, RTLE, RTLE. Any exception
    ''' returns a single nil, including an object that is not a Label, since the TryCast then leaves
    ''' oLabel as Nothing.
    ''' </summary>
    <LispFunction("NET_Get_Label_Info")>
    Public Function NET_Get_Label_Components(args As ResultBuffer) As ResultBuffer
        Try
            Dim labelObjId As ObjectId = DirectCast(args.AsArray()(0).Value, ObjectId)
            Dim oLabel As Label
            Dim oResultBuffer As ResultBuffer
            Using acTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                oLabel = TryCast(labelObjId.GetObject(OpenMode.ForRead), Label)

                Dim labelComponents As List(Of TextComponentInformation) = oLabel.GetTextOverrideValues
                oResultBuffer = New ResultBuffer
                ' Opens the outer list that wraps all of the component sublists.
                oResultBuffer.Add(New TypedValue(RTLB))
                For Each Component As TextComponentInformation In labelComponents
                    oResultBuffer.Add(New TypedValue(RTLB))
                    oResultBuffer.Add(New TypedValue(RTSTR, Component.Name))
                    oResultBuffer.Add(New TypedValue(RTSTR, Component.LabelStyleContent))
                    oResultBuffer.Add(New TypedValue(RTSTR, Component.LabelContent))
                    ' Type code 290 carries the Boolean IsOverride value instead of a string.
                    oResultBuffer.Add(New TypedValue(290, Component.IsOverride))
                    oResultBuffer.Add(New TypedValue(RTSTR, Component.LabelOverrideContent))
                    oResultBuffer.Add(New TypedValue(RTLE))
                Next
                oResultBuffer.Add(New TypedValue(RTLE))
                ' Returning inside the Using disposes the transaction without a commit; the label
                ' was only read.
                Return oResultBuffer
            End Using
        Catch ex As System.Exception

        End Try
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function
    ''' <summary>
    ''' Registered as NET_Set_Label_Info. Takes the label ObjectId, the component name and the new
    ''' text, in that order. Walks the label's text component ids and overrides the first one whose
    ''' General.Name matches, then commits. Returns the string Success or Component Not Found, or
    ''' the exception message as a string, so callers must test the text because no nil comes back.
    ''' </summary>
    <LispFunction("NET_Set_Label_Info")>
    Public Function NET_Set_Label_Components(args As ResultBuffer) As ResultBuffer
        Try
            Dim Args_ As List(Of TypedValue) = args.AsArray.ToList
            Dim labelObjId As ObjectId = DirectCast(Args_(0).Value, ObjectId)
            Dim ComponentName As String = Args_(1).Value.ToString
            Dim ComponentValue As String = Args_(2).Value.ToString
            Dim oLabel As Label
            Using acTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                oLabel = TryCast(labelObjId.GetObject(OpenMode.ForWrite), Label)
                Dim returnValue As String = "Component Not Found"
                For Each labelComponent As ObjectId In oLabel.GetTextComponentIds
                    Dim oComp As LabelStyleTextComponent = TryCast(labelComponent.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                    If oComp.General.Name = ComponentName Then
                        oLabel.SetTextComponentOverride(labelComponent, ComponentValue)
                        returnValue = "Success"
                        Exit For
                    End If
                Next
                ' The commit also runs when no name matched; in that case the label was opened for
                ' write but not changed.
                acTrans.Commit()
                Return New ResultBuffer(New TypedValue(RTSTR, returnValue))
            End Using
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTSTR, ex.Message))

        End Try
    End Function

    ''' <summary>
    ''' Shows the rim elevation form only when IsRegistered returns 2 for Pipe Tools; any other
    ''' value exits silently.
    ''' </summary>
    <CommandMethod("CE_Rim_Elevation_Update")>
    Sub CE_Rim_Elevation_Update()
        If IsRegistered("Pipe Tools") <> 2 Then
            Exit Sub
        End If
        Dim form As New frmRimElevationUpdate
        Call Application.ShowModalDialog(form)
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same Pipe Tools gate as CE_Rim_Elevation_Update, then passes the prompt text to
    ''' Pick_From_Profile.
    ''' </summary>
    <CommandMethod("CE_Move_Structure_Labels")>
    Sub CE_Move_Structure_Labels()
        If IsRegistered("Pipe Tools") <> 2 Then
            Exit Sub
        End If
        Dim MovePipeLabields As New MovePipeLabels
        MovePipeLabields.Pick_From_Profile("Pick a sample label to move")
    End Sub

    ''' <summary>
    ''' Registered as NET_SeldadorDragLabel. Takes an object id, a start point and an end point, and
    ''' drags the label by the vector from the first point to the second: (0,0,0) to (5,2,0) moves
    ''' it by (5,2,0). An object that is not a Label is retried as a CogoPoint. Returns Success
    ''' after the commit, or nil on any exception, including an id that is neither type.
    ''' </summary>
    <LispFunction("NET_SeldadorDragLabel")>
    Public Shared Function CET_DragLabel(ByVal Args As ResultBuffer) As ResultBuffer
        Try
            Dim Args_ As List(Of TypedValue) = Args.AsArray.ToList
            Dim labelObjId As ObjectId = DirectCast(Args_(0).Value, ObjectId)
            Dim Label1 As Point3d = DirectCast(Args_(1).Value, Point3d)
            Dim Label2 As Point3d = DirectCast(Args_(2).Value, Point3d)
            Using acTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim oLabel As Label = TryCast(labelObjId.GetObject(OpenMode.ForWrite), Label)
                If oLabel Is Nothing Then
                    Dim oCogoPoint As CogoPoint = TryCast(labelObjId.GetObject(OpenMode.ForWrite), CogoPoint)
                    oCogoPoint.DragLabel(Label1.GetVectorTo(Label2))
                Else
                    oLabel.DragLabel(Label1.GetVectorTo(Label2))
                End If
                acTrans.Commit()
                Return New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Success"))
            End Using
        Catch ex As System.Exception

        End Try
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    <CommandMethod("CE_Pack_Points")>
    Public Sub CE_Pack_Poings()
        ' The version is parsed from the COM application version string, and anything below 17.2
        ' stops with a message before the registration check.
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 17.2 Then
            MsgBox("Civil 3d Pack Points is only available in Civil 3d 2009 or later.")
            Exit Sub
        End If
        ' The pack points form opens only when IsRegistered returns 2 for Point Groups.
        If IsRegistered("Point Groups") = 2 Then
            Dim form As New frmPackPoints
            Call Application.ShowModalDialog(form)
            form.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' LISP entry to the same form without the version or registration checks; the arguments are
    ''' ignored and Nothing is returned.
    ''' </summary>
    <LispFunction("Net_Pack_Points")>
    Public Function Net_Pack_Poings(ByVal Args As ResultBuffer)

        Dim form As New frmPackPoints
        Call Application.ShowModalDialog(form)
        form.Dispose()

        Return Nothing
    End Function

    <CommandMethod("CE_PurgeStyles")>
    Public Sub CET_PurgeStyles_By_SeldadorSoftware()
        ' The parsed version number is stored as a string because CheckShareware takes it in that
        ' form.
        Dim sSubApp As String = GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)
        ' LicChecker is created on first use and then reused by later calls.
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        Call LicChecker.CheckShareware("Site Express Tools", sSubApp)
        Dim frmStylePurge As New frmPurgeStyles
        Call Application.ShowModalDialog(frmStylePurge)
        frmStylePurge.Close()
        frmStylePurge.Dispose()
    End Sub

    ''' <summary>
    ''' Form round trip: the incoming buffer is placed on the form's Arguments property, the form
    ''' runs modally, and whatever the form leaves in Arguments becomes the LISP result. The form
    ''' therefore owns both the argument parsing and the reply format. CE_frmLotPT_DCL_ldd,
    ''' CE_EBlock, CE_PlaceAService and CE_LotLine follow the same pattern.
    ''' </summary>
    <LispFunction("CE_frmLotPT_DCL")>
    Public Shared Function CE_frmLotPT_DCL(ByVal Args As ResultBuffer) As ResultBuffer
        Dim frmCE_LotPT_DCL As New frmLotPt_DCL
        frmCE_LotPT_DCL.Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(frmCE_LotPT_DCL)
        ' This is read after ShowModalDialog returns, so it holds the form's reply rather than the
        ' original input.
        ReturnBuffer = frmCE_LotPT_DCL.Arguments
        frmCE_LotPT_DCL.Close()
        frmCE_LotPT_DCL.Dispose()
        Return ReturnBuffer
    End Function

    <LispFunction("CE_frmLotPT_DCL_ldd")>
    Public Shared Function CE_frmLotPT_DCL_ldd(ByVal Args As ResultBuffer) As ResultBuffer
        Dim oFrm As New frmLotPt_DCL_ldd
        oFrm.Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(oFrm)
        ReturnBuffer = oFrm.Arguments
        oFrm.Close()
        oFrm.Dispose()
        Return ReturnBuffer
    End Function

    ''' <summary>
    ''' Same round trip as CE_frmLotPT_DCL, but through the qGl_Arguments property.
    ''' </summary>
    <LispFunction("CE_frmPtGrToPrfl")>
    Public Shared Function CE_frmPointGroupsToProfile(Args As ResultBuffer) As ResultBuffer
        Dim oFrm As New frmPtGroups2Profile_DCL
        oFrm.qGl_Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(oFrm)
        ReturnBuffer = oFrm.qGl_Arguments
        oFrm.Close()
        oFrm.Dispose()
        Return ReturnBuffer
    End Function

    <LispFunction("CE_EBlock")>
    Public Shared Function ce_Eblock(ByVal Args As ResultBuffer) As ResultBuffer
        Dim frmEBlock As New frmEBlock
        frmEBlock.Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(frmEBlock)
        ReturnBuffer = frmEBlock.Arguments
        frmEBlock.Close()
        frmEBlock.Dispose()
        Return ReturnBuffer
    End Function

    <LispFunction("CE_PlaceAService")>
    Public Shared Function CE_PlaceAService(ByVal Args As ResultBuffer) As ResultBuffer
        Dim frmPlaceAService As New frmPlaceAService
        frmPlaceAService.Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(frmPlaceAService)
        ReturnBuffer = frmPlaceAService.Arguments
        frmPlaceAService.Close()
        frmPlaceAService.Dispose()
        Return ReturnBuffer
    End Function


    ''' <summary>
    ''' Registered as NET_SeldadorGetMappings. Passes the argument list to FieldMappingToOBD and
    ''' shows the mapping form. On OK it returns the default table name followed by a list of
    ''' field-name and table-field-name pairs, for example "T", RTLB, RTLB, "F1", "C1", RTLE, RTLE.
    ''' Any other dialog result returns a fixed string. An exception with the message No Object Data
    ''' Tables in Drawing is returned as that string, and any other exception gives nil.
    ''' </summary>
    <LispFunction("NET_SeldadorGetMappings")>
    Public Shared Function CET_GetObjectDataFieldMappings(ByVal Args As ResultBuffer) As ResultBuffer
        Try
            Dim Args_ As List(Of TypedValue) = Args.AsArray.ToList
            Dim oMappingsList As New List(Of FieldObjectDataMapping)
            Dim oNewMappings As New DefaultFieldObjectDataTable
            Dim oDialogMappings As New FieldMappingToOBD(Args_)
            Using acTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Using oFrm As New frmFieldMappingToOBD(oDialogMappings)
                Application.ShowModalDialog(oFrm)
                If oFrm.DialogResult = DialogResult.OK Then
                    Dim oResult As ResultBuffer = Nothing
                    ' The table name sits at the top level ahead of the mapping list, so the reply
                    ' has two top-level elements.
                    oResult = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), oFrm.NewMappedValues.DefaultObjectDataTableName))
                    oResult.Add(New TypedValue(RTLB))
                    For Each mapping In oFrm.NewMappedValues.MappingsList
                        oResult.Add(New TypedValue(RTLB))
                        oResult.Add(New TypedValue(RTSTR, mapping.FieldName))
                        oResult.Add(New TypedValue(RTSTR, mapping.DataTableFieldName))
                        oResult.Add(New TypedValue(RTLE))
                    Next
                    oResult.Add(New TypedValue(RTLE))
                    Return oResult
                Else
                    Return New ResultBuffer(New TypedValue(RTSTR, "User didn't save value"))
                End If
                End Using
            End Using
        Catch ex As System.Exception
            ' Under Option Compare Text this match ignores letter case.
            If ex.Message = "No Object Data Tables in Drawing" Then
                Return New ResultBuffer(New TypedValue(RTSTR, "No Object Data Tables in Drawing"))
            End If
        End Try
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    <LispFunction("CE_LotLine")> Public Shared Function CE_LotLine(ByVal Args As ResultBuffer) As ResultBuffer
        Dim frmCE_LotLine As New frmLotLine
        frmCE_LotLine.Arguments = Args
        Dim ReturnBuffer As ResultBuffer = Nothing
        Application.ShowModalDialog(frmCE_LotLine)
        ReturnBuffer = frmCE_LotLine.Arguments
        frmCE_LotLine.Close()
        frmCE_LotLine.Dispose()
        Return ReturnBuffer
    End Function

    ''' <summary>
    ''' Reads the first argument into an Integer and passes it as the third argument of
    ''' AddFromPolyline on the first site's alignments through the COM API, with the fixed name test
    ''' and layer 0.
    ''' </summary>
    <LispFunction("CE_CreateProfileFromArc")> Public Shared Function CE_CreateProfileFromArc(ByVal Args As ResultBuffer) As ResultBuffer
        Dim ArcRadius As Integer
        Dim oDC As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        ArcRadius = Args.AsArray()(0).Value
        oDC.Sites.Item(0).Alignments.AddFromPolyline("test", "0", ArcRadius, "Standard", "Standard", False, True)
    End Function

    ''' <summary>
    ''' Takes, in order, the polyline id, alignment name, site name, layer, style name and label set
    ''' name. An empty site name is turned into Nothing before Alignment.Create is called. Returns
    ''' the new alignment id after the commit, or Nothing on any exception.
    ''' </summary>
    <LispFunction("NET_CreateAlignmentFromPolyline")>
    Public Shared Function NET_CreateAlignmentFromPolyline(args As ResultBuffer) As ObjectId
        Try
            Dim Args_ As List(Of TypedValue) = args.AsArray.ToList
            Dim oDocCivil As CivilDocument = CivilApplication.ActiveDocument
            Dim plineId As ObjectId = DirectCast(Args_(0).Value, ObjectId)
            Dim alignmentName As String = DirectCast(Args_(1).Value, String)
            Dim sitename As String = DirectCast(Args_(2).Value, String)
            Dim layername As String = DirectCast(Args_(3).Value, String)
            Dim styleName As String = DirectCast(Args_(4).Value, String)
            Dim labelSetName As String = DirectCast(Args_(5).Value, String)

            If sitename = "" Then
                sitename = Nothing
            End If

            Using myTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim alOptions As PolylineOptions
                ' Only these three fields are set: no curves are added between tangents, the
                ' source polyline is kept, and the polyline id is supplied.
                alOptions.AddCurvesBetweenTangents = False
                alOptions.EraseExistingEntities = False
                alOptions.PlineId = plineId
                Dim newAlignmentId As ObjectId = Alignment.Create(oDocCivil, alOptions, alignmentName, sitename, layername, styleName, labelSetName)
                myTrans.Commit()
                Return newAlignmentId
            End Using
        Catch ex As System.Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs Pipe3DPoly.RunCommand and returns the string it produces as a single LISP string.
    ''' </summary>
    <LispFunction("NET_SeldadorCreatePipe3DPolys")>
    Public Shared Function CET_CreatePipe3DPolys(ByVal Args As ResultBuffer) As ResultBuffer
        Return New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), Pipe3DPoly.RunCommand))
    End Function

    ''' <summary>
    ''' Registered as NET_SeldadorStyles. Takes the name of a style collection and returns a flat
    ''' buffer with one string per style name. The name pressurepipestyles, compared in lower case,
    ''' is read through the pressure pipe styles extension, and every other name goes to
    ''' GetStyleCollectionByName. Any exception returns nil.
    ''' </summary>
    <LispFunction("NET_SeldadorStyles")> Public Shared Function NET_SeldadorStyles(Args As ResultBuffer) As ResultBuffer
        Try

            Using myTrans As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim Args_ As List(Of TypedValue) = Args.AsArray.ToList
                Dim StyleTypeName As TypedValue = Args_(0)
                Dim oStyleTypeName As String = CStr(StyleTypeName.Value)
                Dim oDocCivil As CivilDocument = CivilApplication.ActiveDocument
                Dim oStyles As StyleCollectionBase
                If oStyleTypeName.ToLower = "pressurepipestyles" Then
                    oStyles = StylesRootPressurePipesExtension.GetPressurePipeStyles(oDocCivil.Styles)
                Else
                    oStyles = oDocCivil.GetStyleCollectionByName(oStyleTypeName)
                End If

                Dim oResultBuffer As New ResultBuffer
                For Each oStyleIds In oStyles
                    ' Each element of the collection is an ObjectId; it is opened for read and
                    ' cast to StyleBase to reach its Name.
                    Dim oStyle As StyleBase = TryCast(oStyleIds.GetObject(OpenMode.ForRead), StyleBase)
                    oResultBuffer.Add(New TypedValue(RTSTR, oStyle.Name))
                Next

                Return oResultBuffer
            End Using
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function



End Class
