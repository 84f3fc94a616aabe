' Registers AutoCAD commands and LISP-callable functions, most of which open a dialog form, pass
' it the LISP arguments and return the form's result to the caller as a ResultBuffer. Each modal
' wrapper follows the same order: create the form, load the input (through qGL_Data,
' SetInitialValues, ReturnValue with LoadData, Args or LoadDataOnForm), show it, read the result
' property after the dialog closes, then dispose it. The grade-tool dialogs share a per-user
' registry subkey holding the last x/y screen position, which is read before showing and, for the
' place-block dialog, written back afterwards. The remaining functions look up a pipe network name
' through the COM API or set a label's rotation inside a database transaction.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application
Imports Pipe = Autodesk.AECC.Interop.Pipe

Partial Public Class CivilEssentialsEntryPoint

#Region "Sub-Classes"

#End Region


    ''' <summary>
    ''' Reports the angle swept from the ray corner→first point to the ray corner→second point,
    ''' wrapped so the result is never negative.
    ''' </summary>
    <CommandMethod("qaz")>
    Public Sub test()


        Dim pt1 As Point3d = solleRen_GetPoint("q_RayPt1 ")
        Dim pt2 As Point3d = solleRen_GetPoint("q_CornerPt3")
        Dim point As Point3d = solleRen_GetPoint("q_RayPt2")
        Dim ang1 = qM_GeomUtility.solleRen_GetAngle(pt2, pt1)
        Dim angle = qM_GeomUtility.solleRen_GetAngle(pt2, point)
        Dim difference As Double

        ' Example: ang1 = 1, angle = 2 gives 1; ang1 = 5.5, angle = 0.5 takes the Else branch and
        ' gives 2π − 5.5 + 0.5 ≈ 1.283, the sweep across the zero direction.
        If ang1 <= angle Then
            difference = angle - ang1
        Else
            difference = Math.PI * 2 - ang1 + angle
        End If
        MsgBox(difference.ToString)

    End Sub

    <CommandMethod("ce_GradeTool")>
    Public Sub ce_GradeTool()

        Try
            Dim gt As New GradeTool
            ' Both picks must succeed in order; a result other than True from either ends the
            ' command before any form is created.
            If gt.PickBlock1() <> True Then
                Exit Sub
            End If


            If gt.PickBlock2() <> True Then
                Exit Sub
            End If

            'Now open the Modeless Dialog Form
            Dim gtForm As New frmGradeToolModeless(gt)
            Dim mainwindow As Autodesk.AutoCAD.Windows.Window = Application.MainWindow
            Dim X, Y As Integer
            Dim k As Microsoft.Win32.RegistryKey = Nothing
            k = Microsoft.Win32.Registry.CurrentUser
            Dim sKey As Microsoft.Win32.RegistryKey = k.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
            ' GetValue returns Object and is converted implicitly; a missing value name yields
            ' Nothing, which converts to 0. With no subkey at all, the form opens at the screen
            ' origin.
            If sKey IsNot Nothing Then

                X = sKey.GetValue("x")
                Y = sKey.GetValue("y")
                gtForm.Left = X
                gtForm.Top = Y
            Else
                gtForm.Left = 0
                gtForm.Top = 0
            End If
            ' Modeless: the command returns at once while the form stays open, and this path never
            ' saves the form's position.
            AcadApplication.ShowModelessDialog(gtForm)
        Catch ex As System.Exception
            ' Any failure in picking or opening the form is reported on the command line rather
            ' than thrown to AutoCAD.
            AcadApplication.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Modal dialog whose screen position is restored before showing and saved after it closes, so
    ''' the next grade-tool dialog opens where this one was left.
    ''' </summary>
    <LispFunction("net_frmPlaceBlock")>
    Public Function ce_frmPlaceBlock(ByVal args As ResultBuffer) As ResultBuffer

        Dim frm As New frmPlaceBlock
        frm.SetInitialValues(args)

        Dim mainwindow As Autodesk.AutoCAD.Windows.Window = Application.MainWindow
        Dim X, Y As Integer
        Dim k As Microsoft.Win32.RegistryKey = Nothing
        k = Microsoft.Win32.Registry.CurrentUser
        Dim sKey As Microsoft.Win32.RegistryKey = k.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
        If sKey IsNot Nothing Then

            X = sKey.GetValue("x")
            Y = sKey.GetValue("y")
            frm.Left = X
            frm.Top = Y
        Else
            frm.Left = 0
            frm.Top = 0
        End If

        ' ShowModalDialog blocks until the user closes the form, so getInitialValues below reads
        ' the final entries.
        AcadApplication.ShowModalDialog(frm)

        Dim RB As ResultBuffer = frm.getInitialValues()
        ' Creates the subkey on first use so that a position can be stored even when none existed
        ' before.
        If sKey Is Nothing Then
            sKey = k.CreateSubKey("Software\Civil Essentials\Grade Tool")
        End If

        If sKey IsNot Nothing Then
            ' Stored as DWORD so the implicit Integer conversion on the next read round-trips the
            ' value.
            sKey.SetValue("x", frm.Left, Microsoft.Win32.RegistryValueKind.DWord)
            sKey.SetValue("y", frm.Top, Microsoft.Win32.RegistryValueKind.DWord)
            sKey.Close()
        End If

        frm.Close()

        If (frm IsNot Nothing) Then
            frm.Dispose()

        End If
        frm = Nothing

        Return RB

    End Function

    ''' <summary>
    ''' Unlike the place-block wrapper, this opens modelessly, only reads the saved position and
    ''' leaves the form open after the function returns.
    ''' </summary>
    <LispFunction("net_frmGradeTool")>
    Public Function ce_frmGradeTool(ByVal args As ResultBuffer) As ResultBuffer

        Dim frm As New frmGradeTool
        frm.SetInitialValues(args)

        Dim mainwindow As Autodesk.AutoCAD.Windows.Window = Application.MainWindow
        Dim X, Y As Integer
        Dim k As Microsoft.Win32.RegistryKey = Nothing
        k = Microsoft.Win32.Registry.CurrentUser
        Dim sKey As Microsoft.Win32.RegistryKey = k.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
        If sKey IsNot Nothing Then

            X = sKey.GetValue("x")
            Y = sKey.GetValue("y")
            sKey.Close()
            frm.Left = X
            frm.Top = Y
        Else
            frm.Left = 0
            frm.Top = 0
        End If

        AcadApplication.ShowModelessDialog(frm)

    End Function


    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmP2L")>
    Public Function CE_frmP2L(args As ResultBuffer)

        Dim Form = New frmP2L
        ' Starts as an empty buffer, so if showing the form throws, the message box reports it and
        ' the caller receives this empty buffer.
        Dim RetBuffer As New ResultBuffer


        ' The form gets the raw TypedValue array; qGL_RetVal is read only after the modal dialog
        ' has closed.
        Form.qGL_Data = args.AsArray

        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            ' Finally disposes the form whether or not the dialog threw.
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_lotremainder")>
    Public Function net_lotremainder(args As ResultBuffer)

        Dim Form = New frmLotRemainder
        Dim RetBuffer As New ResultBuffer

        ' LoadDataOnForm runs outside the Try, so an exception while loading reaches the LISP
        ' caller instead of the message box.
        Form.LoadDataOnForm(args)

        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.RetBuff
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmSDR")>
    Public Function CE_frmSDR(args As ResultBuffer)

        Dim Form = New frmSDR
        Dim RetBuffer As New ResultBuffer


        Form.qGL_Data = args.AsArray

        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmLPick")>
    Public Function CE_frmLPick(args As ResultBuffer)

        Dim Form = New frmLPick
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray

        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer

    End Function

    <LispFunction("net_frmAddFromTo")>
    Public Function net_frmAddFromTo(args As ResultBuffer)

        ' Args carries the input in and is read back as the result, so if the form leaves it
        ' unchanged the caller gets its own arguments back.
        Dim Form As New frmAddFromTo
        Dim ResBuff As New ResultBuffer
        Form.Args = args
        ' No Try here: an exception from the dialog propagates and the Dispose below is not
        ' reached.
        Application.ShowModalDialog(Form)
        ResBuff = Form.Args
        If (Form IsNot Nothing) Then
            Form.Dispose()
        End If
        Form = Nothing
        Return ResBuff

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmPLOffset")>
    Public Function CE_frmPLOffset(args As ResultBuffer)

        Dim Form = New frmPLOffset
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray

        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmVolumeBySlice")>
    Public Function CE_frmVolumeBySlice(args As ResultBuffer)

        Dim Form = New frmVolumeBySlice
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray
        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmTaper")>
    Public Function CE_frmTaper(args As ResultBuffer)

        Dim Form = New frmTaper
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray
        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmEditUtilTable")>
    Public Function CE_frmEditUtilTable(args As ResultBuffer)

        Dim Form = New frmEditUtilTable
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray
        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmPVD")>
    Public Function CE_frmPVD(args As ResultBuffer)

        Dim Form = New frmPVD
        Dim RetBuffer As New ResultBuffer

        Form.qGL_Data = args.AsArray
        Try
            AcadApplication.ShowModalDialog(Form)
            RetBuffer = Form.qGL_RetVal
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            If (Form IsNot Nothing) Then
                Form.Dispose()
            End If
            Form = Nothing
        End Try
        Return RetBuffer
    End Function

    <CommandMethod("CE_LandprojectRotate")>
    Public Sub CE_LandprojectRotate()
        ' Runs only when IsRegistered returns 2 for this name; any other value ends the command
        ' silently.
        If IsRegistered("Point Groups") = 2 Then
            Dim rp As New rotator
            rp.RotPoint()
            rp = Nothing
        End If
    End Sub


    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmZCL")>
    Public Function CE_frmZCL(args As ResultBuffer)

        Dim form As New frmZCL
        Dim ResultBuffer As New ResultBuffer
        ' ReturnValue is seeded with the arguments before LoadData, so the form reads its input
        ' from the same property it later fills with the result.
        form.ReturnValue = args
        form.LoadData()

        AcadApplication.ShowModalDialog(form)
        ResultBuffer = form.ReturnValue
        If (form IsNot Nothing) Then
            form.Dispose()
        End If
        form = Nothing

        Return ResultBuffer
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmStationOffset")>
    Public Function CE_frmStationOffset(args As ResultBuffer)

        Dim form As New frmStationOffset
        Dim ResultBuffer As New ResultBuffer
        form.ReturnValue = args
        form.LoadData()

        AcadApplication.ShowModalDialog(form)
        ResultBuffer = form.ReturnValue
        If (form IsNot Nothing) Then
            form.Dispose()
        End If
        form = Nothing

        Return ResultBuffer
    End Function


    'ce_acad - network data



    <Autodesk.AutoCAD.Runtime.LispFunction("net_frmAskSanitaryorStormNetwork")>
    Public Function ce_frmAskSanitaryorStormNetwork(args As ResultBuffer)

        Dim form As New frmAskStormAndSanitaryNetwork
        Dim ResultBuffer As New ResultBuffer
        form.InputArgs = args
        form.LoadData()

        ' Shown with the WinForms ShowDialog rather than AutoCAD's ShowModalDialog; input goes in
        ' through InputArgs and the result comes from a separate ReturnValue.
        form.ShowDialog()
        ResultBuffer = form.ReturnValue
        If (form IsNot Nothing) Then
            form.Dispose()
        End If
        form = Nothing

        Return ResultBuffer
    End Function

    <LispFunction("net_GetNetworkName")>
    Public Function net_GetNetworkName(args As ResultBuffer)

        ' The first argument is the entity's ObjectId; its OldIdPtr as Int64 is the key the COM
        ' document's ObjectIdToObject uses to return the COM object.
        Dim networkID As ObjectId = args.AsArray.First.Value
        Dim opid = networkID.OldIdPtr.ToInt64()
        Dim obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(opid)
        ' Pipes and structures both go to cePipe.GetNetworkName; any other object type falls
        ' through to Return Nothing.
        If TypeOf (obj) Is Pipe.AeccPipe Then
            Dim pipeObj As Pipe.AeccPipe = obj
            Dim name As String
            name = cePipe.GetNetworkName(pipeObj)
            Return name
        ElseIf TypeOf (obj) Is Pipe.AeccStructure Then
            Dim struc As Pipe.AeccStructure = obj
            Dim name As String
            name = cePipe.GetNetworkName(struc)
            Return name
        End If

        Return Nothing

    End Function


    <LispFunction("net_frmAddProf")>
    Public Function net_frmAddProf(args As ResultBuffer)

        Dim Form As New frmAddProf
        Dim ResBuff As New ResultBuffer
        Form.ReturnValue = args

        Form.LoadData()

        Application.ShowModalDialog(Form)
        ResBuff = Form.ReturnValue
        If (Form IsNot Nothing) Then
            Form.Dispose()
        End If
        Form = Nothing
        Return ResBuff

    End Function

    <LispFunction("NET_rotateDotNet")>
    Public Function NET_rotateDotNet(ByVal myLispArgs As ResultBuffer) As Object


        Dim db As Database
        Dim cd As CivilDocument
        db = HostApplicationServices.WorkingDatabase
        cd = CivilApplication.ActiveDocument

        ' Arguments by position: a surface label style id, the label id and a rotation value
        ' converted with CDbl.
        Dim tvs As TypedValue() = myLispArgs.AsArray

        Dim surfaceLabelStyleId As ObjectId = tvs(0).Value
        Dim labelId As ObjectId = tvs(1).Value

        Dim rotation = CDbl(tvs(2).Value)


        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim surfaceElevationLabelIDS As ObjectIdCollection
                ' The label is changed only if its id appears in this collection; otherwise the
                ' loop does nothing, the transaction still commits and "done" is returned.
                surfaceElevationLabelIDS = SurfaceElevationLabel.GetAvailableSurfaceElevationLabelIds(surfaceLabelStyleId)

                For Each SurfElevLabelID As ObjectId In surfaceElevationLabelIDS


                    If labelId = SurfElevLabelID Then
                        Dim elevationLabel As SurfaceElevationLabel = labelId.GetObject(DatabaseServices.OpenMode.ForWrite)
                        ' Labels that cannot rotate are left unchanged and only a message box
                        ' reports it.
                        If elevationLabel.CanRotate = True Then
                            elevationLabel.RotationAngle = rotation
                        Else
                            MsgBox("CanRotate = false")
                        End If
                    End If
                Next

                tr.Commit()
            End Using
        Catch e As System.Exception
            ' Errors are shown in a message box and "done" is returned whether or not the rotation
            ' succeeded.
            MsgBox(e.ToString)
        End Try
        Return "done"
    End Function

    <LispFunction("NET_rotateDotNetStructure")>
    Public Function NET_rotateDotNetStructure(ByVal myLispArgs As ResultBuffer) As Object

        Dim db As Database
        Dim cd As CivilDocument
        db = HostApplicationServices.WorkingDatabase
        cd = CivilApplication.ActiveDocument

        Dim tvs As TypedValue() = myLispArgs.AsArray
        Dim labelId As ObjectId = tvs(0).Value
        Dim rotation = CDbl(tvs(1).Value)


        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction


                ' The label is opened directly by id with no availability check, so a wrong object
                ' type surfaces as an exception in the Catch below.
                Dim strucLabel As StructureLabel = labelId.GetObject(DatabaseServices.OpenMode.ForWrite)
                If strucLabel.CanRotate = True Then
                    strucLabel.RotationAngle = rotation
                Else
                    MsgBox("CanRotate = false")
                End If
                tr.Commit()
            End Using
        Catch e As System.Exception
            MsgBox(e.ToString)
        End Try
        Return "done"
    End Function

    <LispFunction("NET_SeldadorRotateLabel")>
    Public Shared Function CET_SeldadorRotateLabel(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim typedValueList As List(Of TypedValue) = args.AsArray.ToList()
            Dim id As ObjectId = DirectCast(typedValueList.Item(0).Value, ObjectId)
            Dim rotation As Double = CDbl(typedValueList.Item(1).Value)

            Dim doc As Document = AcadApplication.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Dim resbuf As ResultBuffer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' The object is tried as a Label first; if the cast fails it is opened again as a
                ' CogoPoint and its LabelRotation is set instead. An id that is neither leaves p
                ' as Nothing, and the resulting exception is caught below.
                Dim label As Autodesk.Civil.DatabaseServices.Label = TryCast(id.GetObject(DatabaseServices.OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Label)
                If label Is Nothing Then
                    Dim p As CogoPoint = TryCast(id.GetObject(DatabaseServices.OpenMode.ForWrite), CogoPoint)
                    p.LabelRotation = rotation
                Else
                    label.RotationAngle = rotation
                End If
                tr.Commit()
            End Using

            resbuf = New ResultBuffer()
            ' Success and failure both return a buffer holding a single RTNIL value, so the LISP
            ' result cannot tell them apart; errors show only on the command line.
            resbuf.Add(New TypedValue(RTNIL))

            Return resbuf
        Catch ex As System.Exception
            AcadApplication.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf + ex.Message)
            Dim res As New ResultBuffer(New TypedValue() {New TypedValue(RTNIL)})
            Return res
        End Try
    End Function

End Class
