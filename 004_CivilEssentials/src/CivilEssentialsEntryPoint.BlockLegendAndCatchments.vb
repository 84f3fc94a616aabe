' Bridges AutoLISP callers and AutoCAD commands to licensing and debug dialogs, block legends, UDP
' list saving, photo GPS blocks, survey UDP data, folder drawing-reference listing, catchment
' property queries and several input forms. Lisp functions take a ResultBuffer, read values by
' position or by named group through ceResultBuffer.GetGroup, and return ResultBuffers built from
' the AutoLISP type codes declared below. Object reads run inside a transaction on the active
' document's database. Many functions turn exceptions into a single nil value, so a Lisp caller
' sees nil rather than an error. Option Compare Text makes the string comparisons here, such as
' against "OK" and "", case-insensitive.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' AutoLISP result type codes used to build return buffers: RTLB and RTLE open and close a
    ''' nested list, RTNIL returns nil and RTT is the T atom.
    ''' </summary>
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019
    Public Const RTT As Integer = 5021

    <LispFunction("SSE_CheckRegistration")>
    Public Function SSE_CheckRegistration(ByVal args As ResultBuffer) As Object
        ' productCode keeps its own copy of the requested product, because the dialog only
        ' receives it when a non-empty code was passed.
        Dim regCode As New CivilEssentialsLicense.ExchangeRegistrationCode()
        Dim productCode As String = ""
        Dim forceDialog As Boolean = False

        ' Each named group counts only when its first value has the expected type, so a
        ' ForceDialog group holding anything but T leaves forceDialog False.
        Dim group As ResultBuffer = ceResultBuffer.GetGroup(args, "ForceDialog")
        If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTT Then
            forceDialog = True
        End If

        group = ceResultBuffer.GetGroup(args, "ProductCode")
        ' ProductRequested is set here, before IsValid is read at the check below, so the validity
        ' check runs after the product has been assigned.
        If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
            regCode.ProductRequested = CStr(group.AsArray()(0).Value)
            productCode = CStr(group.AsArray()(0).Value)
        End If

        ' Or does not short-circuit, so IsValid is read even when the dialog is forced; the dialog
        ' appears when validation returns anything other than "OK" in any letter case, or when
        ' ForceDialog is T.
        If regCode.IsValid <> "OK" Or forceDialog Then
            Dim frm As New CivilEssentialsLicense.frmExchangeRegistration()

            ' Every product detail group is optional; a missing or non-string group leaves that
            ' form property untouched.
            group = ceResultBuffer.GetGroup(args, "ProductName")
            If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
                frm.Product = CStr(group.AsArray()(0).Value)
            End If

            group = ceResultBuffer.GetGroup(args, "ProductDescription")
            If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
                frm.ProductDescription = CStr(group.AsArray()(0).Value)
            End If

            group = ceResultBuffer.GetGroup(args, "ProductURL")
            If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
                frm.ProductURL = CStr(group.AsArray()(0).Value)
            End If

            group = ceResultBuffer.GetGroup(args, "RegistrationURL")
            If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
                frm.RegistrationURL = CStr(group.AsArray()(0).Value)
            End If

            group = ceResultBuffer.GetGroup(args, "AVIURL")
            If group IsNot Nothing AndAlso group.AsArray().Length > 0 AndAlso group.AsArray()(0).TypeCode = RTSTR Then
                frm.AVIURL = CStr(group.AsArray()(0).Value)
            End If

            If productCode <> "" Then
                frm.ProductCode = productCode
            End If

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End If

        ' The result is 1 whether or not the dialog was shown or registration passed, so callers
        ' cannot learn the license state from it.
        Return 1
    End Function

    <CommandMethod("OAL")>
    Public Sub ce_MultipliAlignmentOffset2FeatureLines()
        Dim qca As New FrmMultipliAlignmentOffset2FeatureLines

        ' Init decides whether the form is shown at all; when it returns False the form is
        ' disposed without ever appearing.
        If qca.Init = True Then
            Try
                qca.ShowDialog()
            Catch ex As System.Exception
                MsgBox(ex.ToString)
            Finally
                qca.Dispose()
                qca = Nothing
            End Try
        Else
            qca.Dispose()
        End If

    End Sub

    <LispFunction("DebugDialogBoxSettings")>
    Public Sub qF_DebugSettings(ByVal args As ResultBuffer)
        Dim frm As DebugSetttings = New DebugSetttings()

        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

        ' The form is closed and disposed once the modal dialog returns, so no instance outlives
        ' the call.
        frm.Close()

        frm.Dispose()

    End Sub

    <LispFunction("dddebug")>
    Public Shared Sub qFS_DebugCall(ByVal args As ResultBuffer)
        ' Expects exactly two positional arguments, an integer and then a string; with fewer, the
        ' array indexing throws.
        DebugProc.ddebug(CInt(args.AsArray()(0).Value), CStr(args.AsArray()(1).Value))

    End Sub

    <LispFunction("DebugSettingsSilent")>
    Public Shared Sub qF_DebugSettingsSilent(ByVal args As ResultBuffer)

        ' Six positional arguments are read in a fixed order: length, logging flag, string, then
        ' three flags; each is converted with CInt or CType, so a value of the wrong type throws.
        Dim LenOfDebugString As Integer = CInt(args.AsArray()(0).Value)
        Dim DebugLogging As Boolean = CType(args.AsArray()(1).Value, Boolean)
        Dim NotSavedString As String = CType(args.AsArray()(2).Value, String)
        Dim mDebugConduite As Boolean = CType(args.AsArray()(3).Value, Boolean)
        Dim mDebugTransition As Boolean = CType(args.AsArray()(4).Value, Boolean)
        Dim mDebugRW As Boolean = CType(args.AsArray()(5).Value, Boolean)

        DebugProc.solleRen_DebugSettingsSilent(LenOfDebugString, DebugLogging, NotSavedString, mDebugConduite, mDebugTransition, mDebugRW)
    End Sub

    <LispFunction("BlockLegendFromList")>
    Public Function BlockLegendFromList(ByVal rbfArgs As ResultBuffer) As ResultBuffer

        ' A new BlockLegend is created for each call, so nothing is carried over between Lisp
        ' calls.
        Dim testBL As BlockLegend = New BlockLegend

        Return testBL.BlockLegend_Core(rbfArgs)

    End Function

    <CommandMethod("BlockLegend")>
    Public Sub BlockLegendCommand()

        Try
            Dim testBL As BlockLegend = New BlockLegend

            testBL.RunCommandBlockLegend()

        Catch ex As System.Exception
            ' Any exception from the legend command is reported on the command line instead of
            ' propagating into AutoCAD.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error in Create Feature Line Command: " & ex.Message)
        End Try

    End Sub

    <LispFunction("UDP-LIST-SAVE")>
    Public Function cfunction(rbfArgs As ResultBuffer) As ResultBuffer

        Try

            Using trx As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                Dim droppedEntityList As System.Array = Nothing


                Dim sb As List(Of String) = New List(Of String)()

                ' Every argument becomes one line of text through TypedValue.ToString, ending in a
                ' newline, so the file lists the whole argument list in order.
                droppedEntityList = rbfArgs.AsArray()

                For Each ent In droppedEntityList

                    Dim TErow As TypedValue = ent
                    sb.Add(TErow.ToString() + Environment.NewLine)

                Next

                Dim filename As String = ""

                ' SaveFile sets filename through ByRef to the chosen path, or to Nothing when the
                ' dialog is cancelled.
                SaveFile(sb, filename)

                Dim resbuf As ResultBuffer = New ResultBuffer()

                ' The result is the list ("ProbableSuccess" filename); any exception during the
                ' work returns nil instead.
                resbuf =
                    New ResultBuffer(
                        New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR), "ProbableSuccess"))

                resbuf.Add(
                    New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR), filename))


                trx.Commit()

                Return resbuf

            End Using

        Catch ex As System.Exception

            Return New ResultBuffer(
                        New TypedValue(CivilEssentialsEntryPoint.RTNIL)
                        )

        End Try

    End Function

    ''' <summary>
    ''' Asks for a target through AutoCAD's save dialog and writes the rows with no separator,
    ''' because each row already ends in a newline; returns True after writing, or False with
    ''' fileName cleared when the dialog is not confirmed.
    ''' </summary>
    Public Function SaveFile(ByVal rowsToSave As List(Of String), ByRef fileName As String) As Boolean
        Dim dialog = New Autodesk.AutoCAD.Windows.SaveFileDialog("Save UDP File",
                                                                "UDP-List", "txt",
                                                                "Save File",
                                                                Autodesk.AutoCAD.Windows.SaveFileDialog.SaveFileDialogFlags.AllowAnyExtension)

        If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            fileName = dialog.Filename

            ' StreamWriter with only a path creates or overwrites the file, so choosing an
            ' existing file replaces its content.
            Using writer = New StreamWriter(fileName)
                writer.Write(String.Join("", rowsToSave.ToArray()))
                Return True
            End Using
        Else
            fileName = Nothing
            Return False
        End If
    End Function

    <CommandMethod("cePhotoGPS")>
    Public Sub cePhotoGPS()
        ' The photo block routine runs only when the registration check returns 2; any other
        ' result does nothing and prints nothing.
        If IsRegisteredNo30Day("SurveytoPlan") = 2 Then

            Dim np As New netPhotoGPS

            np.PhotoBlocks()

        End If

    End Sub

#Region "QC Points to UDP"


    <LispFunction("NET_SeldadorSurveyUDP")>
    Public Shared Function CET_GetSurveyUDP(args As ResultBuffer) As ResultBuffer

        Dim surv As New SurveyUDPClass

        Try

            ' The first argument must be an ObjectId; a missing or wrong-typed value throws and
            ' the caller gets nil.
            Dim CogoId As ObjectId = args.AsArray()(0).Value

            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                ' Returning from inside the Using disposes the transaction without a commit, so
                ' any change made during processing is rolled back.
                Return SurveyUDPClass.ProcessCogoPointsForUDP(CogoId)

            End Using
        Catch ex As System.Exception

        End Try

        Return New ResultBuffer(New TypedValue(RTNIL))

    End Function

#End Region

    ''' <summary>
    ''' Returns the first argument as a string, or "" when the buffer is empty, Nothing or its value
    ''' cannot be converted.
    ''' </summary>
    Private Shared Function GetFileNameFromResultBuffer(ByRef args As ResultBuffer) As String
        Try
            Return CStr(args.AsArray(0).Value)
        Catch
            Return ""
        End Try
    End Function

    <LispFunction("NET_FolderXrefAndDataShortcutList")>
    Public Shared Function CET_FolderXrefAndDataShortcutList(ByVal args As ResultBuffer) As ResultBuffer
        Dim solleRen_ListAllDwgName As List(Of DrawingReferenceContent) = New List(Of DrawingReferenceContent)()

        Dim resbuf As ResultBuffer

        Try
            Dim FolderPath As String = GetFileNameFromResultBuffer(args)

            ' A missing folder, including the "" from a failed argument read, is reported as a
            ' string message rather than nil, so callers must check for a string result.
            If Not Directory.Exists(FolderPath) Then
                Return New ResultBuffer(
                          New TypedValue(CivilEssentialsEntryPoint.RTSTR, "Folder Path Doesn't Exist. " & FolderPath))
            End If

            Using tr As Transaction =
                        Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' The reference list is filled inside a transaction that is committed; on any
                ' exception the caller gets an error message string.
                solleRen_ListAllDwgName = FolderDrawingReferences.GetDrawingXrefsAndDataShortcuts(FolderPath)

                tr.Commit()
            End Using
        Catch ex As System.Exception
            Return New ResultBuffer(
                      New TypedValue(CivilEssentialsEntryPoint.RTSTR, "Error Reading Drawing References. " & ex.Message))
        End Try

        ' Builds one nested list per drawing: (name (xrefs...) ((type name)...)). For example,
        ' A.dwg with xref B and one surface shortcut EG yields ("A.dwg" ("B") (("Surface" "EG"))).
        ' Every RTLB below is matched by an RTLE, so the buffer stays balanced.
        resbuf = New ResultBuffer()

        For Each drawing As DrawingReferenceContent In solleRen_ListAllDwgName
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLB))
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, drawing.DWGName))

            ' The xref list is always emitted, even when empty, so each drawing entry keeps three
            ' elements in a fixed position.
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLB))
            For Each xref As String In drawing.XrefList
                resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, xref))
            Next
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLE))

            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLB))
            ' Each data shortcut becomes a two-string sublist of its type and name.
            For Each dataShortcut As DataShortcutReference In drawing.DataShortcutList
                resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLB))
                resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, dataShortcut.DataShortcutType))
                resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, dataShortcut.Name))
                resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLE))
            Next
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLE))

            ' Closes the per-drawing list opened before the drawing name.
            resbuf.Add(New TypedValue(CivilEssentialsEntryPoint.RTLE))
        Next

        Return resbuf
    End Function

#Region "Feature Added with 8371"
    <LispFunction("NET_SeldadorCatchmentArea")>
    Public Shared Function CatchmentArea(args As ResultBuffer) As ResultBuffer
        Try
            Dim parameters As List(Of TypedValue) = args.AsArray().ToList()
            ' The first argument must be the ObjectId of a catchment; reading it as another type
            ' throws and results in nil.
            Dim ID As ObjectId = parameters(0).Value

            Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim Catch_ob As Catchment = ID.GetObject(OpenMode.ForRead)

                Dim mRetBuf As ResultBuffer = Nothing

                ' The area field asks for square meters in a metric drawing and square feet
                ' otherwise, so the returned string follows the drawing units.
                If CivilDocumentExtensions.IsMetricDrawing(CivilApplication.ActiveDocument) Then
                    mRetBuf =
                           New ResultBuffer(
                           New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR),
                                          CatchmentExtensions.GetTextOverrideValue(Catch_ob,
                                                                                   "<[2D Area of Catchment(Usq_m|P8|RN|AP|GC|UN|Sn|OF)]>")))
                Else

                    mRetBuf =
                            New ResultBuffer(
                            New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR),
                                           CatchmentExtensions.GetTextOverrideValue(Catch_ob,
                                                                                    "<[2D Area of Catchment(Usq_ft|P8|RN|AP|GC|UN|Sn|OF)]>")))
                End If

                ' Returning inside the Using disposes the read-only transaction without a commit,
                ' which is fine because nothing is modified.
                Return mRetBuf
            End Using

        Catch ex As System.Exception
            'Do Nothing
        End Try

        Return New ResultBuffer(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
    End Function

    <LispFunction("NET_SeldadorCatchmentCoefficient")>
    Public Shared Function CatchmentCoefficient(args As ResultBuffer) As ResultBuffer
        ' The argument list is read outside the Try, so a null argument buffer throws to the
        ' caller instead of returning nil.
        Dim parameters As List(Of TypedValue) = args.AsArray().ToList()

        Try
            Dim ID As ObjectId = parameters(0).Value

            Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim Catch_ob As Catchment = ID.GetObject(OpenMode.ForRead)

                Return New ResultBuffer(
                        New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR),
                                          CatchmentExtensions.GetTextOverrideValue(Catch_ob,
                                                                                   "<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>")))
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'Do Nothing
        End Try
        Return New ResultBuffer(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
    End Function

    <LispFunction("NET_SeldadorCatchmentInformation")>
    Public Shared Function CatchmentInformation(args As ResultBuffer) As ResultBuffer
        Dim parameters As List(Of TypedValue) = args.AsArray().ToList()

        Try
            Dim ID As ObjectId = parameters(0).Value

            Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim Catch_ob As Catchment = ID.GetObject(OpenMode.ForRead)

                Dim mRetBuf As New ResultBuffer

                ' A separator unlikely to appear in catchment values lets all eleven fields be
                ' evaluated in one GetTextOverrideValue call and then split apart.
                Dim sepString As String = "|]&&[|"

                ' Each field code carries a letter prefix A to K so that no segment is empty;
                ' without it, RemoveEmptyEntries would drop empty values and shift later fields
                ' out of position.
                Dim field As String = String.Join(sepString, New String() {
                                      "A<[Name(CP)]>",
                                      "B<[Description(CP)]>",
                                      "C<[2D Area of Catchment(Usq_m|P2|RN|AP|GC|UN|Sn|OF)]>",
                                      "D<[2D Area of Catchment(Usq_ft|P2|RN|AP|GC|UN|Sn|OF)]>",
                                      "E<[Containing Catchment Group]>",
                                      "F<[Reference Pipe Network]>",
                                      "G<[Reference Pipe Network Structure]>",
                                      "H<[Reference Surface]>",
                                      "I<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>",
                                      "J<[Time Of Concentration Method(CP)]>",
                                      "K<[Time of Concentration(min|P3|RN)]>"
                                      })

                ' Splitting on the separator gives one segment per field in A to K order, as long
                ' as no field value contains the separator.
                Dim res As List(Of String) = Catch_ob.GetTextOverrideValue(field).Split(New String() {sepString}, StringSplitOptions.RemoveEmptyEntries).ToList()

                ' Trim removes surrounding spaces, then Remove(0, 1) strips the letter prefix. For
                ' example, "AC1" becomes "C1" and "B" for an empty description becomes "", so the
                ' eleven strings stay in order.
                For Each item As String In res
                    mRetBuf.Add(New TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR),
                                               item.Trim.Remove(0, 1)))
                Next

                Return mRetBuf
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'Do Nothing
        End Try
        ' Reached only after a caught AutoCAD runtime exception; the caller then gets nil.
        Return New ResultBuffer(New TypedValue(CivilEssentialsEntryPoint.RTNIL))

    End Function

#End Region

    <LispFunction("net_frmFromDesc")> Public Function CE_frmFromDesc(ByVal args As ResultBuffer) As ResultBuffer

        Dim frm As frmFromDesc = New frmFromDesc()

        ' The form receives the raw argument array and puts its result in qGL_RetVal, which
        ' becomes the Lisp return value.
        frm.qGL_Data = args.AsArray()

        Try

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            ' If ShowModalDialog throws, this assignment is skipped, the message box shows the
            ' error and the function returns Nothing.
            CE_frmFromDesc = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)

        Finally
            ' Disposal runs in Finally so the form is released whether the dialog returned
            ' normally or threw.
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing

        End Try

    End Function

    <LispFunction("net_frmVolGridTic3d")> Public Function CE_frmVolGridTic3d(ByVal args As ResultBuffer) As Object

        Dim frm As frmVolGridTic3d = New frmVolGridTic3d()

        ' Same pattern as the other form bridges: pass the arguments in, show the form modally,
        ' then return qGL_RetVal and dispose.
        frm.qGL_Data = args.AsArray()

        Try

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            CE_frmVolGridTic3d = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)

        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing

        End Try

    End Function

    <LispFunction("net_frmVolprism3d")> Public Function CE_frmVolPrism3d(ByVal args As ResultBuffer) As Object

        Dim frm As frmVolprism3d = New frmVolprism3d()

        ' Arguments reach the form only through qGL_Data, which is set before the dialog is shown.
        frm.qGL_Data = args.AsArray()

        Try

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            CE_frmVolPrism3d = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)

        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing

        End Try

    End Function

    <LispFunction("net_frmasbuilt3d")> Public Function CE_frmasbuilt3d(ByVal args As ResultBuffer) As Object

        Dim frm As frmAsbuilt3d = New frmAsbuilt3d()

        ' An exception while showing the form is reported in a message box and the function
        ' returns Nothing.
        frm.qGL_Data = args.AsArray()

        Try

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            CE_frmasbuilt3d = frm.qGL_RetVal

        Catch ex As System.Exception
            MsgBox(ex.ToString)

        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing

        End Try

    End Function

    <LispFunction("net_frmSurf")> Public Function CE_frmSurf(ByVal args As ResultBuffer) As Object

        ' This form gets no Lisp arguments; its only exchange with the caller is the qGL_RetVal
        ' buffer read after the dialog closes.
        Dim frm As frmSurf = New frmSurf()

        Dim Variable_Values As New ResultBuffer()

        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        ' qGL_RetVal is read before Dispose, so the returned buffer is taken while the form is
        ' still alive.
        Dim risbuff As ResultBuffer = frm.qGL_RetVal

        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return risbuff
    End Function

    <LispFunction("net_frmRiver")>
    Public Function CE_frmRiver(ByVal args As ResultBuffer) As Object
        ' Unlike the earlier form bridges, there is no Try here, so an exception from the dialog
        ' reaches the Lisp caller and the form is not disposed.
        Dim frm As frmRiver = New frmRiver()
        Dim Variable_Values As New ResultBuffer()
        frm.qGL_Data = args.AsArray()

        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        Dim risbuff As ResultBuffer = frm.qGL_RetVal

        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return risbuff
    End Function

End Class
