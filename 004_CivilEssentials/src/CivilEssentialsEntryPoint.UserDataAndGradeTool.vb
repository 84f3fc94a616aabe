' Bridges AutoLISP and AutoCAD commands to Civil 3D data and dialogs. The user-data functions turn
' an ObjectId from Lisp into a parcel or COGO point and return user-defined property values as
' ResultBuffers filled by ceResultBuffer; parcels are reached through the Civil 3D COM API, points
' through a .NET transaction. The dialog functions load a form with the Lisp arguments, show it
' and hand back the form's result. The block-placement and grade-tool entry points restore their
' window position from one shared registry key under HKCU, and block placement also saves it back.
' A few commands exercise helpers in qM_GeomUtility and related modules interactively.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Windows.Data
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

#Region "NET funcs for uder data"
    ''' <summary>
    ''' Returns one user-defined property value of a parcel. It needs exactly two Lisp arguments,
    ''' the parcel's ObjectId and the property name; any other count, a nil item or an object that
    ''' is not an AeccParcel yields Nothing.
    ''' </summary>
    <LispFunction("NET_ParcelUserData_notworking")>
    Public Function NET_ParcelUserData_notworking(args As ResultBuffer) As Object

        If args Is Nothing Then Return Nothing

        If UBound(args.AsArray) <> 1 Then Return Nothing

        Dim objid As ObjectId

        Dim obj As Object

        Dim tv As TypedValue

        Dim l As Long

        tv = args.AsArray(0)

        If tv.Value Is Nothing Then Return Nothing 'if nothing come from input, nothing return

        objid = tv.Value

        ' OldIdPtr as Int64 is the integer id that the COM ObjectIdToObject call takes, bridging
        ' the .NET ObjectId to the COM parcel object.
        l = objid.OldIdPtr.ToInt64

        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(l)

        'check if obj is assignable to the AeccParcel type


        Dim aecobj As Autodesk.AECC.Interop.Land.AeccParcel

        If TypeOf obj Is Autodesk.AECC.Interop.Land.AeccParcel Then

            aecobj = obj

        Else

            Return Nothing

        End If

        If aecobj Is Nothing Then Return Nothing 'if nothing is not created Return

        tv = args.AsArray(1)

        If tv.Value Is Nothing Then Return Nothing 'if nothing comes from input Return

        'the second value that comes from lisp is the userdefined property, the user can choose

        Dim s As String

        s = tv.Value

        Dim propval As Object 'this should be string or integer, but I dont ave to specify

        ' A failing lookup is swallowed, so propval keeps its default Nothing and Lisp receives
        ' nil.
        Try
            propval = aecobj.GetUserDefinedPropertyValue(s)
        Catch ex As System.Exception
        End Try

        Return propval

    End Function

    ''' <summary>
    ''' Returns every user-defined property of a parcel as name/value pairs. It takes exactly one
    ''' Lisp argument, the parcel ObjectId (UBound 0 means one item); nil input, a different count
    ''' or a non-parcel object yields Nothing.
    ''' </summary>
    <LispFunction("NET_ParcelUserData")>
    Public Function NET_ParcelUserData(args As ResultBuffer) As ResultBuffer

        If args Is Nothing Then Return Nothing

        If UBound(args.AsArray) <> 0 Then Return Nothing

        Dim objid As ObjectId

        Dim obj As Object

        Dim tv As TypedValue

        Dim l As Long

        tv = args.AsArray(0)

        If tv.Value Is Nothing Then Return Nothing 'if nothing come from input, nothing return

        objid = tv.Value

        l = objid.OldIdPtr.ToInt64

        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(l)

        'check if obj is assignable to the AeccParcel type


        Dim aecobj As Autodesk.AECC.Interop.Land.AeccParcel

        If TypeOf obj Is Autodesk.AECC.Interop.Land.AeccParcel Then

            aecobj = obj

        Else

            Return Nothing

        End If

        If aecobj Is Nothing Then Return Nothing 'if nothing is not created Return

        Dim rb As New ResultBuffer

        With ceApp.AeccCOMApp.ActiveDocument.Database

            'load the classifications
            Dim i As Integer = 0
            Dim n As Integer = .ParcelUserDefinedPropertyClassifications.Count
            ' Before any values are read, the Unclassified classification is applied to all
            ' parcels of the first site through the ApplyAll mode, so this call writes to the
            ' drawing.
            .Sites.Item(0).Parcels.Properties.SetUserDefinedPropertyClassification(
                                                    Autodesk.AECC.Interop.Land.AeccUDPClassificationApplyWay.aeccUDPClassificationApplyAll,
                                                    "Unclassified")

            ' The outer loop walks each classification and the inner loop each of its properties,
            ' giving one pair per property across all classifications: two classifications with 3
            ' and 2 properties yield 5 pairs.
            While i < n

                Dim parcudpc As Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification = .ParcelUserDefinedPropertyClassifications.Item(i)

                Dim k As Integer = parcudpc.UserDefinedProperties.Count
                Dim j As Integer = 0


                Dim propval As Object = parcudpc.Name 'this should be string or integer, but I dont ave to specify

                While j < k
                    Dim parcudp As Autodesk.AECC.Interop.Land.AeccUserDefinedProperty = parcudpc.UserDefinedProperties.Item(j)
                    propval = aecobj.GetUserDefinedPropertyValue(parcudp.Name)
                    ' Appends the property name with the parcel's value to rb.
                    ceResultBuffer.AddObjectToResult(rb, parcudp.Name, propval)
                    j += 1
                End While




                i += 1

            End While

        End With

        Return rb

    End Function

    ''' <summary>
    ''' Returns all point user-defined properties of one COGO point as name/value pairs typed by UDP
    ''' kind. The first Lisp argument must be the point's ObjectId; this cast runs outside the Try,
    ''' so bad input reaches the caller rather than a message box.
    ''' </summary>
    <LispFunction("NET_CogoUserData")>
    Public Function ReadUDPOfCoGoPoint(args As ResultBuffer) As ResultBuffer

        Dim myCogoPoint As ObjectId

        myCogoPoint = CType(args.AsArray.ToList.Item(0).Value, ObjectId)


        Dim rb As New ResultBuffer

        Try

            Using trx = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                Dim myCogoPointEntity As Autodesk.Civil.DatabaseServices.CogoPoint

                ' If the id is not a CogoPoint, TryCast yields Nothing, and the first value read
                ' fails into the general handler below.
                myCogoPointEntity = TryCast(trx.GetObject(myCogoPoint, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.CogoPoint)


                ' Walks the document-wide point UDP definitions, matches each by concrete type and
                ' reads it with the matching typed GetUDPValue overload, so the Lisp value keeps
                ' its type; definitions of any other UDP type are skipped.
                For Each udp As Autodesk.Civil.DatabaseServices.UDP In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.PointUDPs

                    If TypeOf udp Is Autodesk.Civil.DatabaseServices.UDPString Then
                        Dim udpString As Autodesk.Civil.DatabaseServices.UDPString = Nothing
                        udpString = TryCast(udp, Autodesk.Civil.DatabaseServices.UDPString)

                        Dim thedata As String

                        thedata = myCogoPointEntity.GetUDPValue(udpString)
                        ceResultBuffer.AddStringToResult(rb, udp.Name, thedata)

                    ElseIf TypeOf udp Is Autodesk.Civil.DatabaseServices.UDPInteger Then

                        Dim udpInteger As Autodesk.Civil.DatabaseServices.UDPInteger = Nothing
                        udpInteger = TryCast(udp, Autodesk.Civil.DatabaseServices.UDPInteger)

                        Dim theint As Integer
                        theint = myCogoPointEntity.GetUDPValue(udpInteger)
                        ceResultBuffer.AddIntegerToResult(rb, udp.Name, theint)

                    ElseIf TypeOf udp Is Autodesk.Civil.DatabaseServices.UDPBoolean Then

                        Dim udpbool As Autodesk.Civil.DatabaseServices.UDPBoolean = Nothing
                        udpbool = TryCast(udp, Autodesk.Civil.DatabaseServices.UDPBoolean)

                        Dim thebool As Boolean
                        thebool = myCogoPointEntity.GetUDPValue(udpbool)
                        ceResultBuffer.AddBooleanToResult(rb, udp.Name, thebool)

                    ElseIf TypeOf udp Is Autodesk.Civil.DatabaseServices.UDPDouble Then

                        Dim udpdouble As Autodesk.Civil.DatabaseServices.UDPDouble = Nothing
                        udpdouble = TryCast(udp, Autodesk.Civil.DatabaseServices.UDPDouble)

                        Dim thedouble As Double
                        thedouble = myCogoPointEntity.GetUDPValue(udpdouble)
                        ceResultBuffer.AddDoubleToResult(rb, udp.Name, thedouble)

                    End If

                Next


                ' The transaction only reads; committing ends it normally rather than aborting.
                trx.Commit()

            End Using

        Catch ex1 As InvalidOperationException
            ' After either handler, rb still holds the pairs added before the failure and is
            ' returned.
            MessageBox.Show("Probably, this point does not have the MM1 property set")
        Catch ex2 As System.Exception
            MessageBox.Show("Exception in ReadUDPOfCoGoPoint():" & vbCrLf & ex2.Message)
        End Try

        Return rb

    End Function
#End Region

    <CommandMethod("GetHatches")>
    Public Sub test3()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim searchAllDirectories As IObservable(Of String) = Autodesk.AutoCAD.Windows.Data.HatchPatterns.Instance.AllPatterns

    End Sub

    ''' <summary>
    ''' Command qaa: asks for a point, then for an alignment and a point on it, and prints the
    ''' alignment length from its start to the first point, with tolerance 0.00001.
    ''' </summary>
    <CommandMethod("qaa")>
    Public Sub test1()

        Dim pt3 As Point3d = qM_AutoCADcommands.solleRen_GetPoint("Third")

        ' The helper returns an ArrayList whose item 0 is the picked object and item 1 the picked
        ' point.
        Dim z As ArrayList = qM_PickAndConvert.solleRen_ObjOnScrAdnPoint("AECC_ALIGNMENT", " station on highlighted Alignment: ")
        Dim o As DBObject = z(0)
        Dim q As Point3d = z(1)

        Dim sopra As Double
        ' The alignment is handed to the helper as its COM object through AcadObject.
        sopra = qM_GeomUtility.solleRen_GetAlignmentLengthFrom0toPT(o.AcadObject, pt3, 0.00001)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & sopra.ToString)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()

    End Sub

    ''' <summary>
    ''' Command qaz: asks for a first ray point, a corner and a second ray point, and shows the
    ''' counter-clockwise angle in radians swept from the first ray to the second.
    ''' </summary>
    <CommandMethod("qaz")> _
    Public Sub test()
        Dim _RayPt1 As Point3d = qM_AutoCADcommands.solleRen_GetPoint("q_RayPt1 ")
        Dim _CornerPt3 As Point3d = qM_AutoCADcommands.solleRen_GetPoint("q_CornerPt3")
        Dim _RayPt2 As Point3d = qM_AutoCADcommands.solleRen_GetPoint("q_RayPt2")

        'answer_ang is the angle between the Corner to first ray and the corner to second ray
        'the angle from corner to first ray should be smaller than the angle to the second ray
        'in ccw direction

        Dim fromCornerToFirstRay As Double = qM_GeomUtility.solleRen_GetAngle(_CornerPt3, _RayPt1)
        Dim fromCornerToSecondRay As Double = qM_GeomUtility.solleRen_GetAngle(_CornerPt3, _RayPt2)

        Dim answer_ang As Double

        ' When the first direction angle exceeds the second, the sweep crosses angle zero, so a
        ' full turn is added: 5.0 and 1.0 give 2π − 5.0 + 1.0 ≈ 2.283, while 1.0 and 2.5 give 1.5.
        If fromCornerToFirstRay <= fromCornerToSecondRay Then
            answer_ang = (fromCornerToSecondRay - fromCornerToFirstRay)
        Else
            answer_ang = (2 * Math.PI - fromCornerToFirstRay + fromCornerToSecondRay)
        End If

        MsgBox(answer_ang.ToString)
    End Sub

#Region "PLAE BLOCKS"

    ''' <summary>
    ''' Shows the block-placement dialog modally, loaded through SetInitialValues, and returns what
    ''' getInitialValues reports after it closes. The window position comes from and goes back to
    ''' the Grade Tool key under HKCU, which the grade-tool entry points also read.
    ''' </summary>
    <LispFunction("net_frmPlaceBlock")>
    Public Function ce_frmPlaceBlock(args As ResultBuffer) As ResultBuffer

        Dim frm As New frmPlaceBlock()
        frm.SetInitialValues(args)
        Dim acMainWindow = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow

        Dim xAxis As Integer
        Dim yAxis As Integer
        Dim rk As Microsoft.Win32.RegistryKey = Nothing
        rk = Microsoft.Win32.Registry.CurrentUser
        ' Opened writable so the same handle can store the new position after the dialog; a
        ' missing x or y converts to 0.
        Dim rk1 As Microsoft.Win32.RegistryKey = rk.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
        If rk1 IsNot Nothing Then
            xAxis = rk1.GetValue("x")
            yAxis = rk1.GetValue("y")
            frm.Left = xAxis
            frm.Top = yAxis
        Else
            ' With no saved position, the dialog opens at the screen origin.
            frm.Left = 0
            frm.Top = 0
        End If

        Application.ShowModalDialog(frm)

        Dim rb = frm.getInitialValues
        ' The key is created on first use so the position persists to the next call; values are
        ' written as DWORDs to match the integer reads above.
        If rk1 Is Nothing Then
            rk1 = rk.CreateSubKey("Software\Civil Essentials\Grade Tool")
        End If
        If rk1 IsNot Nothing Then
            rk1.SetValue("x", frm.Left, Microsoft.Win32.RegistryValueKind.DWord)
            rk1.SetValue("y", frm.Top, Microsoft.Win32.RegistryValueKind.DWord)
            rk1.Close()
        End If
        frm.Close()
        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return rb

    End Function
#End Region

#Region "GradeTool"
    ''' <summary>
    ''' Shows the grade-tool form modelessly at the saved position. ShowModelessDialog returns at
    ''' once, so this function ends while the form stays open and returns no value from it; the
    ''' position is read but not saved here.
    ''' </summary>
    <LispFunction("net_frmGradeTool")>
    Public Function ce_frmGradeTool(args As ResultBuffer) As ResultBuffer

        Dim frm As New frmGradeTool()
        frm.SetInitialValues(args)
        Dim acMainWindow = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow

        Dim xAxis As Integer
        Dim yAxis As Integer
        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
        If rk IsNot Nothing Then
            xAxis = rk.GetValue("x")
            yAxis = rk.GetValue("y")
            rk.Close()
            frm.Left = xAxis
            frm.Top = yAxis
        Else
            frm.Left = 0
            frm.Top = 0
        End If
        Application.ShowModelessDialog(frm)

    End Function

    ''' <summary>
    ''' Command ce_GradeTool: the user picks two blocks in order through GradeTool, and only when
    ''' both picks succeed does a modeless form open at the saved position; any exception is written
    ''' to the command line.
    ''' </summary>
    <CommandMethod("ce_GradeTool")>
    Public Sub ce_GradeTool()

        Try
            Dim tool As New GradeTool()
            If Not tool.PickBlock1() Then
                Return
            End If
            If Not tool.PickBlock2() Then
                Return
            End If

            ' The form is given the tool instance, so it works on the two blocks already picked.
            Dim frm As New frmGradeToolModeless(tool)
            Dim acMainWindow = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow

            Dim xAxis As Integer
            Dim yAxis As Integer
            Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Civil Essentials\Grade Tool", True)
            If rk IsNot Nothing Then
                xAxis = rk.GetValue("x")
                yAxis = rk.GetValue("y")
                frm.Left = xAxis
                frm.Top = yAxis
            Else
                frm.Left = 0
                frm.Top = 0
            End If
            Application.ShowModelessDialog(frm)
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error: " & ex.Message)
        End Try

    End Sub
#End Region

#Region "form Point To Line"

    ''' <summary>
    ''' Point-to-line dialog for Lisp: arguments go in through qGL_Data and the modal result comes
    ''' back from qGL_RetVal; an exception is shown and yields an empty ResultBuffer.
    ''' </summary>
    <LispFunction("net_frmP2L")> _
    Public Function CE_frmP2L(ByVal args As ResultBuffer) As Object

        Dim frm As New frmP2L
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray
        'chiama la funzione che apre la finestra e ne assegna il risultato a di scrizione


        Try
            Call Application.ShowModalDialog(frm)

            ret_buff = frm.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function

#End Region

#Region "Split Parcels"

    ''' <summary>
    ''' LoadDataOnForm receives the whole ResultBuffer before the form is shown, and the result is
    ''' read from RetBuff rather than qGL_RetVal.
    ''' </summary>
    <LispFunction("net_lotremainder")>
    Public Function net_lotremainder(args As ResultBuffer) As Object

        'the parcel cannot be passed as an argument from autolisp
        'so you nedd to pass somethign unique through a key grip

        Dim frm As New frmLotRemainder
        Dim ret_buff As New ResultBuffer
        'Create the variables on form creation
        frm.LoadDataOnForm(args)


        'chiama la funzione che apre la finestra e ne assegna il risultato a di scrizione
        Try
            Call Application.ShowModalDialog(frm)

            ret_buff = frm.RetBuff
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function


#End Region

#Region "Form STA DIST RTN"

    ''' <summary>
    ''' Exposed as net_frmSDR, with the same qGL_Data in and qGL_RetVal out exchange as the other
    ''' dialogs.
    ''' </summary>
    <LispFunction("net_frmSDR")> _
    Public Function CE_frmSDR(ByVal args As ResultBuffer) As Object

        Dim frm As New frmSDR
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray
        'chiama la funzione che apre la finestra e ne assegna il risultato a di scrizione

        Try
            Call Application.ShowModalDialog(frm)

            ret_buff = frm.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function
#End Region

#Region "Form Line Picker"

    ''' <summary>
    ''' Exposed as net_frmLPick; errors are shown and an empty buffer is returned.
    ''' </summary>
    <LispFunction("net_frmLPick")> _
    Public Function CE_frmLPick(ByVal args As ResultBuffer) As Object

        'chiama la funzione che crea oggetto in memoria con passaggio dei valori che vengono dallo script di autolisp
        Dim frm As New frmLPick
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray
        'chiama la funzione che apre la finestra e ne assegna il risultato a di scrizione

        Try
            Call Application.ShowModalDialog(frm)

            ret_buff = frm.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function

#End Region

#Region "Add from to"
    ''' <summary>
    ''' The Args property carries the Lisp arguments into the form and is read back as the result,
    ''' so if the form leaves Args unchanged, Lisp gets its own arguments back.
    ''' </summary>
    <LispFunction("net_frmAddFromTo")> _
    Public Function net_frmAddFromTo(ByVal args As ResultBuffer) As Object

        Dim frm As New frmAddFromTo
        Dim ret_buff As New ResultBuffer

        frm.Args = args

        Call Application.ShowModalDialog(frm)

        ret_buff = frm.Args

        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return ret_buff

    End Function

#End Region

#Region "Find Parcel Point At Given Offset"

    ''' <summary>
    ''' Exposed as net_frmPLOffset, with the same qGL_Data and qGL_RetVal exchange.
    ''' </summary>
    <LispFunction("net_frmPLOffset")>
    Public Function CE_frmPLOffset(ByVal args As ResultBuffer) As Object

        Dim frm As New frmPLOffset
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray

        Try
            Call Application.ShowModalDialog(frm)

            ret_buff = frm.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function
#End Region

End Class
