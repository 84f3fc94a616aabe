' Lets AutoLISP callers and the command line reach licence checks, dialogs, debug settings and
' Civil 3D object edits, passing the work to other classes and forms. LISP arguments arrive as a
' ResultBuffer: some functions look up named groups with ceResultBuffer.GetGroup and use only a
' leading string (or T) item, while others read AsArray by fixed position. Functions that touch
' drawing objects open a transaction on the active document's database, then read or write section
' views, catchments or COGO data and return a text ResultBuffer. When anything throws, most of
' them return a single RTNIL buffer instead. The folder function builds nested LISP lists from
' RTLB/RTLE markers.
#Region " Imports "

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Net
Imports System.IO


#End Region

Partial Public Class CivilEssentialsEntryPoint


#Region "Live Release"


#Region "CheckRegistration"

    ' Check the user's entitlement for the app online.
    <LispFunction("SSE_CheckExchangeRegistration")>
    Public Function SSE_CheckExchangeRegistration(args As ResultBuffer) As Object
        ' productId stays Nothing unless the "ProductID" group exists, is non-empty and starts
        ' with a string; it is later sent as the appid query value.
        Dim productId As String = Nothing
        Dim tempRestultBuffer As ResultBuffer

        ' The lookup may yield Nothing or an empty buffer, so each level is checked before the
        ' first item is read.
        tempRestultBuffer = ceResultBuffer.GetGroup(args, "ProductID")

        If tempRestultBuffer IsNot Nothing Then
            If tempRestultBuffer.AsArray.Length > 0 Then
                If tempRestultBuffer.AsArray()(0).TypeCode = RTSTR Then productId = tempRestultBuffer.AsArray()(0).Value
            End If
        End If

        ' productName defaults to empty and is used only as the title of the expiry message box.
        Dim productName As String = ""
        tempRestultBuffer = ceResultBuffer.GetGroup(args, "ProductName")

        If tempRestultBuffer IsNot Nothing Then
            If tempRestultBuffer.AsArray.Length > 0 Then
                If tempRestultBuffer.AsArray()(0).TypeCode = RTSTR Then productName = tempRestultBuffer.AsArray()(0).Value
            End If
        End If

        ' Community App License Check 
        Dim ed As Editor
        ' Without an active document there is no editor to report to, so nil goes back to LISP
        ' before any network call is made.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then
            Return Nothing
        Else
            ed = doc.Editor
        End If

        Dim appId As String = productId
        ' ONLINEUSERID holds the signed-in account id; an empty value stops the check with a
        ' message and returns Nothing.
        Dim online_id As String = DirectCast(Application.GetSystemVariable("ONLINEUSERID"), String)

        If String.IsNullOrEmpty(online_id) Then 'In case one is using an earlier version that doesn't support the ONLINEUSERID system variable
            ed.WriteMessage(vbLf & "You are not logged in to the AutoCAD Account Store. Please Log into your Autodesk Account")
            MsgBox("Your license for this software could not be verified because you are not logged into your Autodesk account. Please log into your Autodesk account and try again." & vbNewLine & vbNewLine & "For help or support please contact us at support@vendor.example", MsgBoxStyle.OkOnly, "Unable to check your license")
            Return Nothing
        End If

        ' The client is disposed in Finally on every exit path, including the early Return True
        ' inside the Try.
        Dim client As New WebClient()
        Try
            ' Both ids are escaped before they go into the query string, and the whole response
            ' body is kept as plain text.
            Dim s As String = client.DownloadString(String.Format("https://apps.autodesk.com/webservices/checkentitlement?userid={0}&appid={1}", Uri.EscapeUriString(online_id), Uri.EscapeUriString(appId)))
            ' This is a literal substring test, so the body must contain exactly the characters
            ' "IsValid":true with no space between them to count as valid.
            If s.Contains("""IsValid"":true") Then
                Return True
            End If

            ' Reached for any reply without that flag; the user sees a dialog, the command line
            ' gets both ids, and the function then returns False after Finally runs.
            MsgBox("Your subscription for this App has expired, or is not valid." & vbNewLine & vbNewLine & "For help or support please contact us at support@vendor.example", MsgBoxStyle.OkOnly, productName)
            ed.WriteMessage(vbLf & "Your subscription for this App has expired Or Is Not valid (Appid:  " & appId & " , AUID:" & online_id & ")")

        Catch wex As WebException
            ' Only WebException is caught, so a network failure returns False with a command-line
            ' note and no dialog; other exception types propagate to the caller.
            ed.WriteMessage(vbLf & "Could Not access the online entitlement API." & vbLf)

            Return False
        Finally
            If client IsNot Nothing Then
                client.Dispose()
            End If

        End Try

        Return False

    End Function

    <LispFunction("SSE_CheckRegistration")>
    Public Function SSE_CheckRegistration(args As ResultBuffer) As Object

        ' IsValid is read only after ProductRequested has been set from the "ProductCode" group
        ' below, so the check depends on that group being present.
        Dim mylicense As New CivilEssentialsLicense.ExchangeRegistrationCode
        Dim lastproduct As String = ""
        Dim ForceDialog As Boolean = False

        ' Let us know if we need to show the dialog. if we are in do we want the user to see a dialog
        ' or just to be told to restart.
        Dim tmpRBF As ResultBuffer = ceResultBuffer.GetGroup(args, "ForceDialog")
        ' ForceDialog becomes True only when the group's first item is the LISP T symbol (RTT);
        ' any other value leaves it False.
        If Not tmpRBF Is Nothing Then
            If tmpRBF.AsArray.Length > 0 Then
                If tmpRBF.AsArray()(0).TypeCode = RTT Then
                    ForceDialog = True
                End If
            End If
        End If

        ' ProductCode is kept twice: on the licence object for validation and in lastproduct to
        ' hand on to the form.
        tmpRBF = ceResultBuffer.GetGroup(args, "ProductCode")
        If Not tmpRBF Is Nothing Then
            If tmpRBF.AsArray.Length > 0 Then
                If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                    mylicense.ProductRequested = tmpRBF.AsArray()(0).Value
                    lastproduct = tmpRBF.AsArray()(0).Value
                End If
            End If
        End If

        ' If we have an unregistered version of the app, display the dialog, even if we aren't forcing the dialog box.
        ' we only do this if the dialog is not already open.
        ' you could also put a timer here, so that the dialog only occured every x number of minutes.
        If Not (mylicense.IsValid = "OK") Or (ForceDialog) Then
            ' The dialog opens when IsValid is not "OK" or when it is forced; each optional group
            ' below fills a form property only when it is present as a string, otherwise the form
            ' keeps its own value.
            Dim myFormToShow As New CivilEssentialsLicense.frmExchangeRegistration
            tmpRBF = ceResultBuffer.GetGroup(args, "ProductName")
            If Not tmpRBF Is Nothing Then
                If tmpRBF.AsArray.Length > 0 Then
                    If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                        myFormToShow.Product = tmpRBF.AsArray()(0).Value
                    End If
                End If
            End If

            tmpRBF = ceResultBuffer.GetGroup(args, "ProductDescription")
            If Not tmpRBF Is Nothing Then
                If tmpRBF.AsArray.Length > 0 Then
                    If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                        myFormToShow.ProductDescription = tmpRBF.AsArray()(0).Value
                    End If
                End If
            End If

            tmpRBF = ceResultBuffer.GetGroup(args, "ProductURL")
            If Not tmpRBF Is Nothing Then
                If tmpRBF.AsArray.Length > 0 Then
                    If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                        myFormToShow.ProductURL = tmpRBF.AsArray()(0).Value
                    End If
                End If
            End If

            tmpRBF = ceResultBuffer.GetGroup(args, "RegistrationURL")
            If Not tmpRBF Is Nothing Then
                If tmpRBF.AsArray.Length > 0 Then
                    If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                        myFormToShow.RegistrationURL = tmpRBF.AsArray()(0).Value
                    End If
                End If
            End If

            tmpRBF = ceResultBuffer.GetGroup(args, "AVIURL")
            If Not tmpRBF Is Nothing Then
                If tmpRBF.AsArray.Length > 0 Then
                    If tmpRBF.AsArray()(0).TypeCode = RTSTR Then
                        myFormToShow.AVIURL = tmpRBF.AsArray()(0).Value
                    End If
                End If
            End If

            ' An empty lastproduct means no ProductCode string was given, so the form's
            ' ProductCode is left untouched.
            If Not lastproduct = "" Then
                myFormToShow.ProductCode = lastproduct
            End If

            ' ShowModalDialog blocks until the user closes the form.
            Application.ShowModalDialog(myFormToShow)

        End If

        ' Always returns 1, whatever the licence result or the user's choice in the dialog, so
        ' LISP callers cannot read the outcome from this value.
        Return (1)

    End Function

#End Region


#Region "Offset Alignments"

    <CommandMethod("OAL")>
    Public Sub ce_MultipliAlignmentOffset2FeatureLines()
        ' Init runs before the form is shown; when it returns False the dialog is skipped and the
        ' form is disposed at once.
        Dim frmOffset As New FrmMultipliAlignmentOffset2FeatureLines
        If frmOffset.Init() Then
            Try
                ' The dialog result is not acted on here.
                If frmOffset.ShowDialog() = Windows.Forms.DialogResult.OK Then
                End If
            Catch ex As System.Exception
                ' Any exception raised while the dialog runs is shown in full text, then Finally
                ' disposes the form.
                MsgBox(ex.ToString())
            Finally
                frmOffset.Dispose()
                frmOffset = Nothing
            End Try
        Else
            frmOffset.Dispose()
        End If
    End Sub

#End Region

#End Region


#Region "Debug"

    <LispFunction("DebugDialogBoxSettings")>
    Public Sub qF_DebugSettings(args As ResultBuffer)
        Dim frmDebug As New DebugSetttings
        ' The form is closed and disposed after the modal call returns, so each call builds a
        ' fresh dialog.
        Application.ShowModalDialog(frmDebug)

        frmDebug.Close()
        frmDebug.Dispose()
        frmDebug = Nothing
    End Sub

    <LispFunction("dddebug")>
    Public Shared Sub qFS_DebugCall(args As ResultBuffer)
        ' Expects two positional arguments, an integer level first and a string second; with fewer
        ' items AsArray indexing throws and there is no catch here.
        Call DebugProc.ddebug(CInt(args.AsArray(0).Value), CStr(args.AsArray(1).Value))
    End Sub

    <LispFunction("DebugSettingsSilent")>
    Public Shared Sub qF_DebugSettingsSilent(args As ResultBuffer)

        ' qF_DebugSettingsSilent 0 t "Test Debug App from LISP" nil nil$
        Dim DebugLevel As Integer = CInt(args.AsArray(0).Value)
        ' The six arguments are read by fixed position in this order, matching the sample call
        ' above; a short list throws before the settings are passed on.
        Dim Logging As Boolean = CBool(args.AsArray(1).Value)
        Dim Title As String = CStr(args.AsArray(2).Value)
        Dim TitleOverride As Boolean = CBool(args.AsArray(3).Value)
        Dim LoggingOverride As Boolean = CBool(args.AsArray(4).Value)
        Dim DebugOverride As Boolean = CBool(args.AsArray(5).Value)

        DebugProc.solleRen_DebugSettingsSilent(DebugLevel, Logging, Title, TitleOverride, LoggingOverride, DebugOverride)

    End Sub

#End Region


#Region "Block Legend"


    <LispFunction("BlockLegendFromList")>
    Public Function BlockLegendFromList(rbfArgs As ResultBuffer) As ResultBuffer
        ' A new BlockLegend is built on each call, so no state is carried from one LISP call to
        ' the next.
        Dim qFL_BlockLegend As New BlockLegend
        Return qFL_BlockLegend.BlockLegend_Core(rbfArgs)
    End Function

    <CommandMethod("BlockLegend")>
    Public Sub BlockLegendCommand()
        Try
            Dim qFL_BlockLegend As New BlockLegend
            qFL_BlockLegend.RunCommandBlockLegend()

        Catch ex As System.Exception
            ' Errors are written to the command line instead of being rethrown, so the command
            ' ends quietly.
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage("Error in Create Feature Line Command: " & ex.Message)
        End Try

    End Sub

#End Region


#Region "UDP List Save"

    <LispFunction("UDP-LIST-SAVE")>
    Public Function cfunction(rbfArgs As ResultBuffer) As ResultBuffer

        Try
            'Get the current drawing and start a transaction
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using trans As Transaction = db.TransactionManager.StartTransaction

                'Create a new array object
                Dim collArrayIn As Array = Nothing
                Dim collToWrite As New List(Of String)
                collArrayIn = rbfArgs.AsArray

                ' Each argument item becomes one text line, in the order given, because every
                ' entry already ends with a newline.
                For Each val As TypedValue In collArrayIn
                    collToWrite.Add(val.ToString & Environment.NewLine)
                Next

                Dim fileName As String = ""
                ' fileName is filled ByRef by SaveFile and is Nothing when the dialog is
                ' cancelled; the Boolean result is not checked, so the reply below is still built
                ' after a cancel.
                SaveFile(collToWrite, fileName)

                'Create a new result buffer to return
                Dim rbfSuccess As New ResultBuffer
                ' The reply is a two-item list: the "ProbableSuccess" marker, then the chosen
                ' path.
                rbfSuccess = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "ProbableSuccess"))
                rbfSuccess.Add(New TypedValue(Convert.ToInt32(LispDataType.Text), fileName))

                trans.Commit()

                Return rbfSuccess
            End Using


        Catch
            ' Any exception, including a failed write, collapses to a single nil.
            Dim rbfNull As New ResultBuffer(New TypedValue(RTNIL))
            Return rbfNull
        End Try

    End Function

    Function SaveFile(rowsToSave As List(Of String), ByRef fileName As String) As Boolean
        ' The dialog suggests the name UDP-List with a txt extension, and AllowAnyExtension lets
        ' the user pick another extension.
        Dim SaveFileDialog1 As New Autodesk.AutoCAD.Windows.SaveFileDialog("Save UDP File", "UDP-List", "txt", "Save File", Autodesk.AutoCAD.Windows.SaveFileDialog.SaveFileDialogFlags.AllowAnyExtension)

        'Show save file dialog box
        Dim result As Windows.Forms.DialogResult = SaveFileDialog1.ShowDialog()

        'Process save file dialog box results 
        If result = Windows.Forms.DialogResult.OK Then
            'Save document
            fileName = SaveFileDialog1.Filename
            ' StreamWriter creates or overwrites the file; returning inside Using still disposes
            ' the writer and flushes the text.
            Using outputFile As New StreamWriter(fileName)

                ' Rows already carry their own newlines, so they are joined with an empty
                ' separator.
                outputFile.Write(String.Join("", rowsToSave.ToArray))
                Return True
            End Using
        Else
            fileName = Nothing
            Return False
        End If
    End Function


#End Region

    <CommandMethod("cePhotoGPS")>
    Public Sub cePhotoGPS()
        ' Check a Registration
        If Not (IsRegisteredNo30Day("SurveytoPlan") = 2) = True Then Exit Sub
        ' Reached only when IsRegisteredNo30Day("SurveytoPlan") returns 2; any other value exits
        ' without a message.
        Dim netPhoto As New netPhotoGPS
        netPhoto.PhotoBlocks()

    End Sub

    <LispFunction("NET_SeldadorChangeViewportOffsets")>
    Public Shared Function CET_ChangeViewportOffsets(args As ResultBuffer) As ResultBuffer

        ' UBound = 2 means exactly three arguments: object id, left offset, right offset. Any
        ' other count returns Nothing rather than the nil buffer.
        If (UBound(args.AsArray) = 2) Then

            Try

                ' Get the custom section argument first.
                Dim oId As ObjectId = args.AsArray(0).Value
                Dim tmps As String = args.AsArray(1).Value.ToString
                Dim offL As Double
                ' Each value goes through ToString and TryParse, so a LISP real or a numeric
                ' string both work; text that won't parse silently leaves 0, e.g. "abc" sets that
                ' offset to 0.
                Double.TryParse(tmps, offL)

                tmps = args.AsArray(2).Value.ToString
                Dim offR As Double
                Double.TryParse(tmps, offR)

                Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    ' TryCast yields Nothing when the id is not a section view; the property
                    ' writes then throw, and the catch below turns that into nil.
                    Dim grvp As SectionView = TryCast(oId.GetObject(OpenMode.ForWrite), SectionView)

                    ' we need to set the left and right offsets.
                    grvp.IsOffsetRangeAutomatic = False
                    grvp.OffsetLeft = offL
                    grvp.OffsetRight = offR

                    ' Commit happens before the reply is built; if anything throws earlier, Using
                    ' disposes the uncommitted transaction, which aborts the changes.
                    tr.Commit()

                    Dim rbfResult As ResultBuffer = Nothing
                    rbfResult = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))
                    Return rbfResult

                End Using


            Catch ex As System.Exception

            End Try

            ' Otherwise Return a null value
            Dim rbfNull As New ResultBuffer(New TypedValue(RTNIL))
            ' Returned for every failure once the argument count matched.
            Return rbfNull

        End If

        Return Nothing

    End Function

    <LispFunction("NET_SeldadorChangeViewportElevations")>
    Public Shared Function CET_ChangeViewportElevations(args As ResultBuffer) As ResultBuffer

        ' Unlike the offset function, the argument count is not checked first; missing items throw
        ' inside the Try and give nil.
        Try

            ' Get the custom section argument first.
            Dim oId As ObjectId = args.AsArray(0).Value
            Dim tmps As String = args.AsArray(1).Value.ToString
            Dim ElevMin As Double
            ' An unparsable minimum or maximum silently becomes 0, so the applied range can differ
            ' from what the caller meant.
            Double.TryParse(tmps, ElevMin)

            tmps = args.AsArray(2).Value.ToString
            Dim ElevMax As Double
            Double.TryParse(tmps, ElevMax)

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim grvp As SectionView = TryCast(oId.GetObject(OpenMode.ForWrite), SectionView)

                ' we need to set the maximum and minimum elevations.
                grvp.IsElevationRangeAutomatic = False
                grvp.ElevationMin = ElevMin
                grvp.ElevationMax = ElevMax

                ' Both elevation limits are committed together after automatic ranging has been
                ' switched off.
                tr.Commit()

                Dim rbfResult As ResultBuffer = Nothing
                rbfResult = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))
                Return rbfResult

            End Using


        Catch ex As System.Exception

        End Try

        ' Otherwise Return a null value
        Dim rbfNull As New ResultBuffer(New TypedValue(RTNIL))
        Return rbfNull

    End Function

    ' Survey UDP
    <LispFunction("NET_SeldadorSurveyUDP")>
    Public Shared Function CET_GetSurveyUDP(args As ResultBuffer) As ResultBuffer

        Dim sud As New SurveyUDPClass
        Try

            ' Get the custom section argument first.
            Dim oId As ObjectId = args.AsArray(0).Value

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' The result is returned from inside Using, so the transaction ends without Commit
                ' and is aborted; the caller gets whatever ProcessCogoPointsForUDP built.
                Return SurveyUDPClass.ProcessCogoPointsForUDP(oId)

            End Using


        Catch ex As System.Exception
            'Display error message
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ' The error text is echoed, then nil is returned below.
            ed.WriteMessage(vbLf & ex.Message)
        End Try

        ' Otherwise Return a null value
        Dim rbfNull As New ResultBuffer(New TypedValue(RTNIL))
        Return rbfNull

    End Function

    ' Return all the Data Shortcuts and Xrefs from a Folder. Allows us to iterate through a Folder with Lisp
    ' (setq naf3 (NET_FolderXrefAndDataShortcutList "C:\Temp\Data")))
    <LispFunction("NET_FolderXrefAndDataShortcutList")>
    Public Shared Function CET_FolderXrefAndDataShortcutList(args As ResultBuffer) As ResultBuffer

        ' Starts empty, so a folder with no matching drawings produces an empty ResultBuffer.
        Dim collToRet As List(Of DrawingReferenceContent) = New List(Of DrawingReferenceContent)
        Try

            ' Get the folder path argument first.
            Dim folderPath As String = GetFileNameFromResultBuffer(args)

            ' GetFileNameFromResultBuffer returns "" when no argument is given, and
            ' Directory.Exists("") is False, so that case also gets this message string. Callers
            ' must tell a single string apart from a list.
            If Not System.IO.Directory.Exists(folderPath) Then
                Return New ResultBuffer(New TypedValue(RTSTR, "Folder Path Doesn't Exist. " & folderPath))
            End If

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' If this throws, the error message is shown and returned as a single string.
                collToRet = FolderDrawingReferences.GetDrawingXrefsAndDataShortcuts(folderPath)

                tr.Commit()

            End Using


        Catch ex As System.Exception
            'Display error message
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & ex.Message)
            Return New ResultBuffer(New TypedValue(RTSTR, "Error Reading Drawing References. " & ex.Message))
        End Try

        ' Each drawing becomes one nested list; e.g. a drawing A.dwg with xref X1 and one shortcut
        ' of type T1 named N1 yields ("A.dwg" ("X1") (("T1" "N1"))).
        Dim rbfResult As New ResultBuffer()

        For Each itm As DrawingReferenceContent In collToRet

            ' Opens the list for one drawing; it is closed by the last RTLE in this loop body, so
            ' the RTLB and RTLE counts must stay balanced.
            rbfResult.Add(New TypedValue(RTLB))

            rbfResult.Add(New TypedValue(RTSTR, itm.DWGName))

            ' Xref Names
            rbfResult.Add(New TypedValue(RTLB))

            For Each xrefname As String In itm.XrefList

                rbfResult.Add(New TypedValue(RTSTR, xrefname))

            Next

            ' Closes the xref-name list; a drawing with no xrefs still gets an empty list here.
            rbfResult.Add(New TypedValue(RTLE))

            ' Data Shortcuts Names
            rbfResult.Add(New TypedValue(RTLB))

            For Each ds As DataShortcutReference In itm.DataShortcutList

                ' Each data shortcut is its own two-item list: type first, then name.
                rbfResult.Add(New TypedValue(RTLB))

                rbfResult.Add(New TypedValue(RTSTR, ds.DataShortcutType))
                rbfResult.Add(New TypedValue(RTSTR, ds.Name))

                rbfResult.Add(New TypedValue(RTLE))

            Next

            rbfResult.Add(New TypedValue(RTLE))

            ' Closes the drawing's list opened at the top of this loop body.
            rbfResult.Add(New TypedValue(RTLE))

        Next

        Return rbfResult

    End Function

    ' Get the first value of the result buffer as a file name
    Private Shared Function GetFileNameFromResultBuffer(ByRef args As ResultBuffer) As String

        Dim outval As String
        Try

            ' The first item is converted to String; an empty or Nothing buffer, or a value that
            ' can't convert, is caught and yields an empty string.
            outval = args.AsArray(0).Value
            Return outval

        Catch ex As System.Exception

            Return ""

        End Try

    End Function


    <LispFunction("NET_SeldadorCatchmentArea")>
    Public Shared Function CatchmentArea(args As ResultBuffer) As ResultBuffer

        Try
            ' An empty argument list throws here, inside the Try, which then returns nil.
            Dim collective As List(Of TypedValue) = args.AsArray.ToList
            ' The first argument is taken as the catchment's ObjectId; any other kind of value
            ' throws and ends in nil.
            Dim oId As ObjectId = collective(0).Value
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' The object is opened ForRead and assigned to Catchment; an id for some other
                ' kind of object throws here.
                Dim catchmentItem As Catchment = oId.GetObject(OpenMode.ForRead)

                Dim doc As CivilDocument = CivilApplication.ActiveDocument

                ' Determine if the current drawing is Imperial or Metric and get the Catchment Area in sqm or sqft
                ' Work with units interpreted with the drawing settings.
                Dim rbfResult As ResultBuffer = Nothing
                ' The drawing's unit setting picks between the square-metre and square-foot form
                ' of the same label expression.
                If (doc.IsMetricDrawing) = True Then

                    ' GetTextOverrideValue evaluates the label expression against this catchment
                    ' and returns the formatted text, which is passed back to LISP as a string.
                    rbfResult = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), catchmentItem.GetTextOverrideValue("<[2D Area of Catchment(Usq_m|P8|RN|AP|GC|UN|Sn|OF)]>")))

                Else
                    rbfResult = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), catchmentItem.GetTextOverrideValue("<[2D Area of Catchment(Usq_ft|P8|RN|AP|GC|UN|Sn|OF)]>")))

                End If

                ' Returned from inside Using, so the read-only transaction ends without Commit.
                Return rbfResult

            End Using


        Catch ex As System.Exception
        End Try

        Dim rbfNull As New ResultBuffer(New TypedValue(RTNIL))
        ' Reached only after an exception, and any failure gives the same single nil.
        Return rbfNull

    End Function


End Class
