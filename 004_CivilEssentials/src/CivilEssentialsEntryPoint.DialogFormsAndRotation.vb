' Exposes AutoLISP functions and AutoCAD commands that open modal dialogs, rotate Civil 3D labels,
' read pipe and pressure-part data, and open Excel workbooks. Most dialog wrappers follow one
' path: the LISP arguments go into the form, the form is shown modally, and a result buffer read
' back from the form is returned to LISP. The rotation functions open the target object for write
' inside a transaction and commit the new angle. The Excel functions store their workbook object
' in the shared o_excel field and replace it on every call. Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.UIState 'used for callbacks.
Imports Autodesk.AECC.Interop.Settings 'used for settings
Imports CivilEssentials.LicenseVerification
Imports System.Windows.Forms

Imports ACAD_APP = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Xml.Serialization
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Colors


Imports System.Security.Permissions

Partial Public Class CivilEssentialsEntryPoint
    'DataTypes
    Public Const RTSTR As Integer = CInt(LispDataType.Text)
    ''' <summary>
    ''' RTENAME and RTNIL, like RTSTR, hold LispDataType values as Integer constants so they can be
    ''' compared with numeric type codes.
    ''' </summary>
    Public Const RTENAME As Integer = CInt(LispDataType.ObjectId)
    Public Const RTNIL As Integer = CInt(LispDataType.Nil)


    <LispFunction("net_frmVolumeBySlice")>
    Public Function CE_frmVolumeBySlice(args As ResultBuffer) As Object
        ' The form is created before the Try so that the Finally block can always reach it and
        ' dispose it.
        Dim frm As New frmVolumeBySlice
        Dim myRB As New ResultBuffer
        ' The raw typed values are handed to the form before it is shown, so the form can read
        ' them while it loads.
        frm.qGL_Data = args.AsArray
        Try


            ACAD_APP.ShowModalDialog(frm) 'Open the form as a modal Dialog.
            myRB = frm.qGL_RetVal

        Catch ex As System.Exception
            ' On any exception the error text is shown and myRB stays the empty buffer created
            ' above, so LISP receives an empty result instead of an error.
            MsgBox(ex.ToString)
        Finally
            If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        End Try

        Return myRB
    End Function

    <LispFunction("net_frmTaper")>
    Public Function CE_frmTaper(args As ResultBuffer) As Object
        ' This follows the same pass-in, show, read-back and dispose pattern as
        ' CE_frmVolumeBySlice.
        Dim frm As New frmTaper()
        Dim myRB As New ResultBuffer
        frm.qGL_Data = args.AsArray
        Try


            ACAD_APP.ShowModalDialog(frm) 'Open the form as a modal Dialog.
            myRB = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        End Try

        Return myRB
    End Function


    <LispFunction("net_frmEditUtilTable")>
    Public Function CE_frmEditUtilTable(args As ResultBuffer) As Object
        ' This follows the same pattern as CE_frmVolumeBySlice, with the form's qGL_RetVal
        ' returned to LISP.
        Dim frm As New frmEditUtilTable()
        Dim myRB As New ResultBuffer
        frm.qGL_Data = args.AsArray
        Try
            ACAD_APP.ShowModalDialog(frm) 'Open the form as a modal dialog.
            myRB = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        End Try

        Return myRB
    End Function


    <LispFunction("net_frmPVD")>
    Public Function CE_frmPVD(args As ResultBuffer) As Object
        ' This follows the same pattern as CE_frmVolumeBySlice.
        Dim frm As New frmPVD()
        Dim myRB As New ResultBuffer
        frm.qGL_Data = args.AsArray
        Try
            ACAD_APP.ShowModalDialog(frm) 'Open the form as a modal dialog.
            myRB = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        End Try

        Return myRB
    End Function


    <CommandMethod("CE_LandprojectRotate")>
    Public Sub CE_LandprojectRotate()
        ' The rotation runs only when IsRegistered returns 2 for "Point Groups"; any other result
        ' ends the command without a message.
        Dim PG As Integer = IsRegistered("Point Groups")
        If PG = 2 Then 'check if point groups installed.
            Dim project As New rotator
            project.RotPoint()
        End If
    End Sub

    <LispFunction("net_frmZCL")>
    Public Function CE_frmZCL(args As ResultBuffer) As Object
        ' ReturnValue carries the LISP arguments into the form and the result back out. LoadData
        ' must run after it is set and before the dialog opens, so that the form starts from those
        ' arguments.
        Dim frm As New frmZCL
        Dim myRB As New ResultBuffer
        frm.ReturnValue = args
        frm.LoadData()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        myRB = frm.ReturnValue
        If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        Return myRB
    End Function


    <LispFunction("net_frmStationOffset")>
    Public Function CE_frmStationOffset(args As ResultBuffer) As Object
        Dim frm As New frmStationOffset
        Dim myRB As New ResultBuffer
        ' This follows the same ReturnValue and LoadData order as CE_frmZCL; there is no Try, so
        ' an exception from the form reaches the LISP caller.
        frm.ReturnValue = args
        frm.LoadData()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        myRB = frm.ReturnValue
        If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        Return myRB
    End Function

    <LispFunction("net_frmAskSanitaryorStormNetwork")>
    Public Function ce_frmAskSanitaryorStormNetwork(args As ResultBuffer) As Object
        Dim frm As New frmAskStormAndSanitaryNetwork
        Dim myRB As New ResultBuffer
        ' Unlike the other wrappers, input goes through InputArgs rather than ReturnValue, and the
        ' dialog is shown with Form.ShowDialog instead of AutoCAD's ShowModalDialog.
        frm.InputArgs = args
        frm.LoadData()
        frm.ShowDialog()
        myRB = frm.ReturnValue
        If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        Return myRB
    End Function

    <LispFunction("net_GetNetworkName")>
    Public Function net_GetNetworkName(args As ResultBuffer) As Object
        Dim myargs As TypedValue() = args.AsArray

        Dim entityId1 As ObjectId
        entityId1 = myargs(0).Value
        ' The managed ObjectId is turned into the COM object through its old pointer, so that the
        ' COM pipe and structure types can be tested below.
        Dim myEnt = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(entityId1.OldIdPtr.ToInt64)

        If TypeOf (myEnt) Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return cePipe.GetNetworkName(CType(myEnt, Autodesk.AECC.Interop.Pipe.AeccPipe))
        ElseIf TypeOf (myEnt) Is Autodesk.AECC.Interop.Pipe.AeccStructure Then
            Return cePipe.GetNetworkName(CType(myEnt, Autodesk.AECC.Interop.Pipe.AeccStructure))
        Else
            ' Any entity that is neither a pipe nor a structure returns Nothing, which LISP
            ' receives as nil.
            Return Nothing
        End If
    End Function
    <LispFunction("net_frmAddProf")>
    Public Function net_frmAddProf(args As ResultBuffer) As Object
        Dim frm As New frmAddProf
        Dim myRB As New ResultBuffer
        frm.ReturnValue = args
        frm.LoadData()
        ACAD_APP.ShowModalDialog(frm)
        myRB = frm.ReturnValue
        If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        Return myRB

    End Function


    <LispFunction("NET_rotateDotNet")>
    Public Function NET_rotateDotNet(myLispArgs As ResultBuffer) As Object

        Dim myDB = HostApplicationServices.WorkingDatabase
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

        Dim args As TypedValue() = myLispArgs.AsArray
        ' The arguments are expected in the order table id, label id, angle; the angle is written
        ' to the label unchanged.
        Dim tableId As ObjectId = CType(args(0).Value, ObjectId)
        Dim targetlabelId As ObjectId = CType(args(1).Value, ObjectId)
        Dim rotate As Double = CType(args(2).Value, Double)

        Try
            ' Start a transaction
            Using acTrans As Transaction = myDB.TransactionManager.StartTransaction()

                Dim surfacelabelIds As ObjectIdCollection = SurfaceElevationLabel.GetAvailableSurfaceElevationLabelIds(tableId)


                ' The target is rotated only if it appears among the ids returned for tableId. If
                ' it is absent, the loop changes nothing and the transaction still commits.
                For Each labelId As ObjectId In surfacelabelIds
                    If targetlabelId = labelId Then
                        ' Open labelstyle
                        Dim asurfaceElevationLabel As SurfaceElevationLabel = targetlabelId.GetObject(OpenMode.ForWrite)
                        If asurfaceElevationLabel.CanRotate = True Then
                            asurfaceElevationLabel.RotationAngle = rotate

                        Else
                            MsgBox("CanRotate = false")
                        End If

                    End If

                Next

                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            MsgBox(ex)
        End Try

        ' This returns "done" in every case, including when the label cannot rotate or an
        ' exception was shown, so the return value does not tell the caller whether the rotation
        ' happened.
        Return "done"

    End Function
    <LispFunction("NET_rotateDotNetStructure")>
    Public Function NET_rotateDotNetStructure(myLispArgs As ResultBuffer) As Object


        Dim myDB = HostApplicationServices.WorkingDatabase
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim args As TypedValue() = myLispArgs.AsArray
        Dim targetlabelId As ObjectId = CType(args(0).Value, ObjectId)
        Dim rotate As Double = CType(args(1).Value, Double)


        Try
            ' Start a transaction
            Using acTrans As Transaction = myDB.TransactionManager.StartTransaction()

                ' The label id is opened directly, with no membership check, and then cast to
                ' StructureLabel.
                Dim astructureLabel As StructureLabel = targetlabelId.GetObject(OpenMode.ForWrite)
                If astructureLabel.CanRotate = True Then
                    astructureLabel.RotationAngle = rotate

                Else
                    MsgBox("CanRotate = false")
                End If


                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            MsgBox(ex)
        End Try

        Return "done"

    End Function



    <LispFunction("NET_SeldadorRotateLabel")>
    Public Shared Function CET_SeldadorRotateLabel(args As ResultBuffer) As ResultBuffer

        Try


            Dim myargs = args.AsArray.ToList

            Dim labelId As ObjectId = DirectCast(myargs(0).Value, ObjectId)
            Dim newAngle As Double = CDbl(myargs(1).Value)
            ' This uses the active document's database, while the functions above use
            ' HostApplicationServices.WorkingDatabase.
            Using tr As Transaction = ACAD_APP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                ' The object is tried as a Label first. Anything that does not cast falls to the
                ' CogoPoint branch, which sets LabelRotation instead of RotationAngle.
                Dim label As Autodesk.Civil.DatabaseServices.Label = TryCast(labelId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Label)
                If label Is Nothing Then
                    'if nothing then try type cogopoint
                    Dim pointlabel As Autodesk.Civil.DatabaseServices.CogoPoint = TryCast(labelId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.CogoPoint)
                    pointlabel.LabelRotation = newAngle

                Else
                    label.RotationAngle = newAngle

                End If

                'Now commit changes to drawing
                tr.Commit()
            End Using

            Dim rb As New ResultBuffer
            ' Success returns the same single nil that the failure path returns.
            rb.Add(New TypedValue(LispDataType.Nil))
            Return rb

        Catch

            ' Any exception lands here. The Using block disposes the transaction without a commit,
            ' so no angle change is kept.
            Return New ResultBuffer(New TypedValue() {
              New TypedValue(LispDataType.Nil)})

        End Try
    End Function

    <LispFunction("NET_PipeDotNet")>
    Public Function PipeProperties(LispArgs As ResultBuffer) As ResultBuffer
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = ACAD_APP.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database


        Dim args As TypedValue() = LispArgs.AsArray
        Dim rb As New ResultBuffer

        ' When no arguments are passed, a text message is returned in place of properties.
        If args.Count = 0 Then
            rb.Add(New TypedValue(LispDataType.Text, "No pipe passed."))
            Return rb
        End If

        Dim pipeid As ObjectId = DirectCast(args(0).Value, ObjectId)

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' The object's class is identified by comparing its DXF name with the DXF name of
                ' each pressure-network class. rb is then replaced by whatever GetProperties
                ' returns for that part.
                Select Case pipeid.ObjectClass.DxfName
                    Case RXObject.GetClass(GetType(PressurePipe)).DxfName
                        Dim curPipe As PressurePipe = tr.GetObject(pipeid, OpenMode.ForRead)
                        rb = curPipe.GetProperties()
                    Case RXObject.GetClass(GetType(PressureFitting)).DxfName
                        Dim curFitting As PressureFitting = pipeid.GetObject(OpenMode.ForRead)
                        rb = curFitting.GetProperties()
                    Case RXObject.GetClass(GetType(PressureAppurtenance)).DxfName
                        Dim curApp As PressureAppurtenance = pipeid.GetObject(OpenMode.ForRead)
                        rb = curApp.GetProperties()
                End Select
            End Using
        Catch ex As System.Exception
            ' After an exception, rb is returned as it stands, which is empty unless GetProperties
            ' had already replaced it. A class matching no Case also leaves rb empty.
            MsgBox(ex.ToString())
        End Try

        Return rb
    End Function



    <CommandMethod("ce_Exceltest")>
    Public Sub ce_ExcelTest()

        Dim frm As New frmExcelCheck

        ' After the modal dialog returns, the form is closed and disposed explicitly.
        ACAD_APP.ShowModalDialog(frm)

        frm.Close()
        frm.Dispose()

    End Sub

    <LispFunction("ce_ExcelOpen")>
    <LispFunction("ce_ExcelOpen")>
    Public Function ce_ExcelOpen(ByVal args As ResultBuffer) As Boolean

        ' o_excel is replaced before the argument is checked, so even a rejected call discards the
        ' previous workbook object.
        o_excel = New ceExcel
        Dim myargs As TypedValue = args.AsArray()(0)
        ' Only the first argument is read; a type code other than 5005 returns False before CStr
        ' is attempted.
        If myargs.TypeCode <> "5005" Then Return False
        Return o_excel.ExcelOpen(CStr(myargs.Value))

    End Function

    <LispFunction("ce_ExcelNew")>
    Public Function ce_ExcelNew(ByVal args As ResultBuffer) As Boolean

        ' This creates a fresh workbook object and returns the Boolean from ExcelNew; the LISP
        ' arguments are ignored.
        o_excel = New ceExcel
        Return o_excel.ExcelNew

    End Function

    <LispFunction("ce_ExcelOpen2")>
    Public Function ce_ExcelOpen2(ByVal args As ResultBuffer) As Boolean
        o_excel = New ceExcel
        ' Exactly two arguments are required, the workbook path then the sheet name. Each must
        ' pass the same type-code check before it is converted.
        If args.AsArray.Length <> 2 Then Return False
        Dim ExcelPath As String, SheetName As String
        Dim myargs As TypedValue = args.AsArray()(0)
        If myargs.TypeCode <> "5005" Then Return False
        ExcelPath = CStr(myargs.Value)
        myargs = args.AsArray()(1)
        If myargs.TypeCode <> "5005" Then Return False
        SheetName = CStr(myargs.Value)
        ' Returns the Boolean from ExcelOpen, with the sheet name passed alongside the path.
        Return o_excel.ExcelOpen(ExcelPath, SheetName)
    End Function


End Class
