' Exposes AutoLISP-callable functions on the entry-point class. Two write a string as extended
' data on an entity, two show modal forms and hand the form's ResultBuffer back to Lisp, and one
' flattens an alignment's superelevation critical stations into a nested Lisp list. The rest send
' licence queries to the LicChecker field, which each licence path creates on first use and keeps
' for later calls, so contact details set by one call remain on the checker for the next.
' Arguments arrive as ResultBuffers read by position. Contact details are looked up by group name
' only when more than three items are passed.
Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Takes three Lisp arguments, an ObjectId, an application name and a text value, and writes
    ''' them as one XData pair on the entity through the COM object model. Every rejected input and
    ''' the successful write return Nothing, so Lisp receives nil in both cases.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_ExtendedData2")>
    Public Shared Function CE_ExtendedData2(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        'this function writes extended data to civil3d objects

        If args Is Nothing Then
            Return Nothing
        End If

        ' UBound gives the last index, so 2 means exactly three items; a call with two or four
        ' arguments is turned away here.
        If UBound(args.AsArray) <> 2 Then
            Return Nothing
        End If

        If args.AsArray(0).Value Is Nothing Then Return Nothing

        ' Value is typed Object and is converted implicitly, so a first argument that is not an
        ' entity name raises a cast error instead of returning nil.
        Dim lo_Input As Autodesk.AutoCAD.DatabaseServices.ObjectId = args.AsArray(0).Value
        Dim appname As String = args.AsArray(1).Value
        Dim extStr As String = args.AsArray(2).Value
        Dim Strings(1) As String
        Dim ExtDataType(1) As Short

        ' The ObjectId's old id, widened to a 64-bit integer, is the form ObjectIdToObject
        ' expects; the write then runs on the ActiveX entity rather than inside a managed
        ' transaction.
        Dim beam As Autodesk.AutoCAD.Interop.Common.AcadEntity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lo_Input.OldIdPtr.ToInt64)
        ' The two arrays are parallel and the application name must come first in extended data.
        ' For example, appname "APP1" and text "abc" become the pairs 1001:"APP1" then 1000:"abc".
        ExtDataType(0) = 1001
        Strings(0) = appname
        ExtDataType(1) = 1000
        Strings(1) = extStr
        beam.SetXData(ExtDataType, Strings)

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the same kind of name and text pair as CE_ExtendedData2, but through Util.WriteXData
    ''' with the managed ObjectId. Arguments are read by position with no count check, so fewer than
    ''' three items raise an index error instead of returning nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_ldata_put")>
    Public Shared Function ce_ldata_put(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        If args Is Nothing Then Return Nothing
        If args.AsArray(0).Value Is Nothing Then Return Nothing
        Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = args.AsArray(0).Value
        Dim i As Long = objId.OldIdPtr.ToInt64
        Dim result As Object

        result = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(i)
        ' ToString is used on the values, so the text written is the string form of each
        ' value rather than a cast of it.
        Dim RegAppName As String = args.AsArray(1).Value.ToString
        Dim DataString As String = args.AsArray(2).Value.ToString
        ' The function ends after this write without a Return statement, so its default value
        ' Nothing goes back and Lisp receives nil.
        Util.WriteXData(objId, RegAppName, DataString)

    End Function

    ''' <summary>
    ''' Shows the corridor feature line picker modally and returns the point buffer the form builds
    ''' when the user accepts; any other exit gives nil. An optional first argument sets the form's
    ''' selection mode, but only when it is a string; any other type, or an empty call, leaves the
    ''' form's own default.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_SelectCorridorFeatureLine")>
    Public Shared Function CE_SelectCorridorFeatureLine(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Dim myform As New frmSelectCorridorFeatureLine
        If args IsNot Nothing Then
            ' UBound is -1 for an empty buffer, so this guards the read of the first item.
            If UBound(args.AsArray) >= 0 Then
                Dim tv As Autodesk.AutoCAD.DatabaseServices.TypedValue = args.AsArray(0)
                ' Checking the type code keeps a number or entity name from being forced through
                ' CStr.
                If tv.TypeCode = CivilEssentialsEntryPoint.RTSTR Then
                    myform.SetSelectMode(CStr(tv.Value))
                End If
            End If
        End If
        ' ShowModalDialog blocks until the form closes, so ExitCondition has been set by the time
        ' it is read below.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myform)

        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Only the exact text "OK" counts as acceptance; any other value returns nil.
        If myform.ExitCondition = "OK" Then
            ' The points are read before Close and Dispose, while the form still holds its state.
            rb = myform.GetCorridorFeatureLinePoints()
        Else
            rb = Nothing
        End If
        ' The form is closed and disposed after the result has been taken from it, whichever way
        ' the dialog ended.
        myform.Close()
        'dispose form
        myform.Dispose()
        myform = Nothing

        Return rb

    End Function
    ''' <summary>
    ''' Follows the same modal pattern as the feature line picker. The difference is that the whole
    ''' argument buffer, when present, is handed to the form to preset its fields, and the result
    ''' comes from the form's ReturnBuffer.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_SelectProfileDrawTangents")>
    Public Shared Function CE_SelectProfileDrawTangents(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Dim myform As New frmSelectProfileDrawTangent
        If args IsNot Nothing Then
            myform.SetInitialValues(args)
        End If
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myform)

        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If myform.ExitCondition = "OK" Then
            ' ReturnBuffer is read only on "OK"; any other exit leaves rb as Nothing.
            rb = myform.ReturnBuffer
        Else
            rb = Nothing
        End If
        myform.Close()
        'dispose form
        myform.Dispose()
        myform = Nothing

        Return rb

    End Function


    ''' <summary>
    ''' Registered for Lisp under a name that differs from the .NET method name. Takes an alignment
    ''' ObjectId and returns a list holding the text "SuperelevStaList" followed by a list of
    ''' station sublists. Any exception on the way, such as missing arguments, an id that is not an
    ''' alignment or a failing property call, is swallowed and the caller gets nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorGetSuperelevationInfo")>
    Public Shared Function CET_GetSuperelevationInfo(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Try
            ' A Nothing or empty argument buffer throws here or at tvs(0), and control goes to the
            ' empty Catch.
            Dim tvs = args.AsArray.ToList

            Dim AlignmentId As Autodesk.AutoCAD.DatabaseServices.ObjectId = tvs(0).Value
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr = db.TransactionManager.StartTransaction()

                ' GetObject uses the transaction started just above. TryCast yields Nothing for an
                ' object that is not an alignment, and the loop below then throws and is caught.
                Dim aeccAlign As Autodesk.Civil.DatabaseServices.Alignment = TryCast(AlignmentId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)

                ' Return inside the inner Using disposes the lock and then the transaction, so
                ' both are released on the success path as well.
                Using doclock = doc.LockDocument()
                    Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing
                    ' The leading string and the RTLB that follows give Lisp ("SuperelevStaList"
                    ' (...)), where the inner list holds one sublist per station.
                    rb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(Convert.ToInt32(CivilEssentialsEntryPoint.RTSTR), "SuperelevStaList")})
                    rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTLB))
                    ' Each station becomes a sublist of 27 items in fixed order: station type
                    ' name, station, transition description, eight slopes, eight smoothing lengths
                    ' and eight grade-break flags. The eight cross segments always run left out
                    ' lane, left in lane, right in lane and right out lane, then the same four for
                    ' shoulders, so Lisp code must read them by position.
                    For Each scs As Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation In aeccAlign.SuperelevationCriticalStations
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTLB))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.StationType.ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.Station))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.TransitionDescription))
                        ' An exception from any of these per-segment calls ends the whole call in
                        ' the Catch, so the caller gets nil rather than a partial list.
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightInLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightInShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSlopeWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutShoulder)))

                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightInLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutLane)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightInShoulder)))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTREAL, scs.GetSmoothingLengthWithCheck(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutShoulder)))

                        ' Grade-break flags are sent as Boolean.ToString text, so Lisp sees "True"
                        ' or "False" strings, not T and nil.
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutLane).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInLane).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.RightInLane).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutLane).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.LeftOutShoulder).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.LeftInShoulder).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.RightInShoulder).ToString))
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTSTR, scs.IsGradeBreak(Autodesk.Civil.SuperelevationCrossSegmentType.RightOutShoulder).ToString))
                        ' This RTLE closes the current station's sublist; the one after the loop
                        ' closes the outer list.
                        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTLE))
                    Next
                    ' With no critical stations the outer RTLB and RTLE enclose nothing, and Lisp
                    ' receives ("SuperelevStaList" nil).
                    rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTLE))

                    Return rb
                End Using
            End Using
        Catch ex As Exception

        End Try
        ' Reached only after an exception, because the success path returns inside the Using
        ' blocks; a lone RTNIL makes Lisp receive nil.
        Dim rblist As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(CivilEssentialsEntryPoint.RTNIL)})
        Return rblist


    End Function

    ''' <summary>
    ''' Takes the host application's version string, reduces it through GetVersionNumberFromString
    ''' and asks the checker with that value, so the caller supplies only the product. The Lisp
    ''' entry points below pass the caller's version text instead.
    ''' </summary>
    Private Function IsRegistered(Product As String) As Integer

        Dim Global_Version As String
        Dim Version_Number As String
        Global_Version = ceApp.AeccCOMApp.Application.Version
        Version_Number = GetVersionNumberFromString(Global_Version)

        ' Every licence path creates LicChecker here on demand, so whichever runs first builds it
        ' and later calls reuse the same instance.
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        Return LicChecker.IsRegistered(Product, Version_Number)
    End Function
    ''' <summary>
    ''' Same version derivation as IsRegistered, but the query goes to the checker's
    ''' IsRegisteredNo30Day.
    ''' </summary>
    Private Function IsRegisteredNo30Day(Product As String) As Integer

        Dim Global_Version As String
        Dim Version_Number As String
        Global_Version = ceApp.AeccCOMApp.Application.Version
        Version_Number = GetVersionNumberFromString(Global_Version)
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        Return LicChecker.IsRegisteredNo30Day(Product, Version_Number)
    End Function


    ''' <summary>
    ''' Needs at least a product and a version; with fewer than two items it prints an error and
    ''' returns 0. CDbl raises an exception on version text that is not numeric, so such input never
    ''' reaches the checker.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_IsRegistered")>
    Public Function CE_IsRegistered(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer

        Dim Result As Integer
        If args.AsArray.Length < 2 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return 0
        End If
        Dim Product As String = args.AsArray(0).Value
        Dim Version As String = args.AsArray(1).Value
        Dim Databuild As Double = CDbl(Version)
        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        ' Optional contact details are looked up only when more than three items are passed. For
        ' example, product, version and three more items give a length of 5 and run every lookup,
        ' while exactly three items skip them all.
        If args.AsArray.Length > 3 Then
            rb = ceResultBuffer.GetGroup(args, "company")
            Dim Company As String
            ' Each local starts as Nothing, so a group that is missing leaves the checker's
            ' current value in place, and values set by an earlier call persist.
            If rb IsNot Nothing Then Company = rb.AsArray(0).Value
            If Company IsNot Nothing Then LicChecker.Company = Company

            rb = ceResultbuffer.GetGroup(args, "telephone1")
            Dim telephone1 As String
            If rb IsNot Nothing Then telephone1 = rb.AsArray(0).Value
            If telephone1 IsNot Nothing Then LicChecker.telephone1 = telephone1

            rb = ceResultbuffer.GetGroup(args, "telephone2")
            Dim telephone2 As String
            If rb IsNot Nothing Then telephone2 = rb.AsArray(0).Value
            If telephone2 IsNot Nothing Then LicChecker.telephone2 = telephone2

            rb = ceResultbuffer.GetGroup(args, "website")
            Dim website As String
            If rb IsNot Nothing Then website = rb.AsArray(0).Value
            If website IsNot Nothing Then LicChecker.WebSite = website

            rb = ceResultbuffer.GetGroup(args, "Email")
            Dim Email As String
            ' VB identifiers ignore case, so eMail and Email are the same variable.
            If rb IsNot Nothing Then eMail = rb.AsArray(0).Value
            If Email IsNot Nothing Then LicChecker.Email = eMail

            rb = ceResultbuffer.GetGroup(args, "Fax")
            Dim Fax As String
            If rb IsNot Nothing Then Fax = rb.AsArray(0).Value
            If Fax IsNot Nothing Then LicChecker.Fax = Fax
        End If
        ' The checker receives the version text exactly as Lisp passed it, not the host-derived
        ' number used by the private IsRegistered.
        Result = LicChecker.IsRegistered(Product, Version)
        Return Result

    End Function
    ''' <summary>
    ''' Validates arguments, parses the version and applies contact details exactly as
    ''' CE_IsRegistered does. Result is not assigned anywhere here, so the Integer default 0 is what
    ''' Lisp receives once the checks pass.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_IsRegistered10Day")>
    Public Function CE_IsRegistered10Day(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer

        Dim Result As Integer
        If args.AsArray.Length < 2 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return 0
        End If
        Dim Product As String = args.AsArray(0).Value
        Dim Version As String = args.AsArray(1).Value
        Dim Databuild As Double = CDbl(Version)
        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray.Length > 3 Then
            rb = ceResultBuffer.GetGroup(args, "company")
            Dim Company As String
            If rb IsNot Nothing Then Company = rb.AsArray(0).Value
            If Company IsNot Nothing Then LicChecker.Company = Company

            rb = ceResultbuffer.GetGroup(args, "telephone1")
            Dim telephone1 As String
            If rb IsNot Nothing Then telephone1 = rb.AsArray(0).Value
            If telephone1 IsNot Nothing Then LicChecker.telephone1 = telephone1

            rb = ceResultbuffer.GetGroup(args, "telephone2")
            Dim telephone2 As String
            If rb IsNot Nothing Then telephone2 = rb.AsArray(0).Value
            If telephone2 IsNot Nothing Then LicChecker.telephone2 = telephone2

            rb = ceResultbuffer.GetGroup(args, "website")
            Dim website As String
            If rb IsNot Nothing Then website = rb.AsArray(0).Value
            If website IsNot Nothing Then LicChecker.WebSite = website

            rb = ceResultbuffer.GetGroup(args, "Email")
            Dim Email As String
            If rb IsNot Nothing Then eMail = rb.AsArray(0).Value
            If Email IsNot Nothing Then LicChecker.Email = eMail

            rb = ceResultbuffer.GetGroup(args, "Fax")
            Dim Fax As String
            If rb IsNot Nothing Then Fax = rb.AsArray(0).Value
            If Fax IsNot Nothing Then LicChecker.Fax = Fax
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Requires at least three items, one more than CE_IsRegistered, though only the first two are
    ''' read by position. With exactly three, the third counts toward the minimum but is not read.
    ''' The query goes to the checker's IsRegisteredNo30Day with the caller's version text.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_IsRegisteredNo30day")>
    Public Function CE_IsRegisteredNo30day(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        Dim Result As Integer
        If args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return 0
        End If
        Dim Product As String = args.AsArray(0).Value
        Dim Version As String = args.AsArray(1).Value
        ' As in the other entry points, a version that is not numeric stops the call here with an
        ' exception.
        Dim Databuild As Double = CDbl(Version)
        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray.Length > 3 Then
            rb = ceResultBuffer.GetGroup(args, "company")
            Dim Company As String
            If rb IsNot Nothing Then Company = rb.AsArray(0).Value
            If Company IsNot Nothing Then LicChecker.Company = Company

            rb = ceResultbuffer.GetGroup(args, "telephone1")
            Dim telephone1 As String
            If rb IsNot Nothing Then telephone1 = rb.AsArray(0).Value
            If telephone1 IsNot Nothing Then LicChecker.telephone1 = telephone1

            rb = ceResultbuffer.GetGroup(args, "telephone2")
            Dim telephone2 As String
            If rb IsNot Nothing Then telephone2 = rb.AsArray(0).Value
            If telephone2 IsNot Nothing Then LicChecker.telephone2 = telephone2

            rb = ceResultbuffer.GetGroup(args, "website")
            Dim website As String
            If rb IsNot Nothing Then website = rb.AsArray(0).Value
            If website IsNot Nothing Then LicChecker.WebSite = website

            rb = ceResultbuffer.GetGroup(args, "Email")
            Dim Email As String
            If rb IsNot Nothing Then eMail = rb.AsArray(0).Value
            If Email IsNot Nothing Then LicChecker.Email = eMail

            rb = ceResultbuffer.GetGroup(args, "Fax")
            Dim Fax As String
            If rb IsNot Nothing Then Fax = rb.AsArray(0).Value
            If Fax IsNot Nothing Then LicChecker.Fax = Fax
        End If
        Result = LicChecker.IsRegisteredNo30Day(Product, Version)
        Return Result

    End Function
    ''' <summary>
    ''' Argument rules and contact handling match CE_IsRegisteredNo30day; the query goes to the
    ''' checker's IsRegisteredNo30DayNoPrompt.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_IsRegisteredNo30dayNoPrompt")>
    Public Function CE_IsRegisteredNo30dayNoPrompt(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        Dim Result As Integer
        If args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return 0
        End If
        Dim Product As String = args.AsArray(0).Value
        Dim Version As String = args.AsArray(1).Value
        Dim Databuild As Double = CDbl(Version)
        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray.Length > 3 Then
            rb = ceResultBuffer.GetGroup(args, "company")
            Dim Company As String
            If rb IsNot Nothing Then Company = rb.AsArray(0).Value
            If Company IsNot Nothing Then LicChecker.Company = Company

            rb = ceResultbuffer.GetGroup(args, "telephone1")
            Dim telephone1 As String
            If rb IsNot Nothing Then telephone1 = rb.AsArray(0).Value
            If telephone1 IsNot Nothing Then LicChecker.telephone1 = telephone1

            rb = ceResultbuffer.GetGroup(args, "telephone2")
            Dim telephone2 As String
            If rb IsNot Nothing Then telephone2 = rb.AsArray(0).Value
            If telephone2 IsNot Nothing Then LicChecker.telephone2 = telephone2

            rb = ceResultbuffer.GetGroup(args, "website")
            Dim website As String
            If rb IsNot Nothing Then website = rb.AsArray(0).Value
            If website IsNot Nothing Then LicChecker.WebSite = website

            rb = ceResultbuffer.GetGroup(args, "Email")
            Dim Email As String
            If rb IsNot Nothing Then eMail = rb.AsArray(0).Value
            If Email IsNot Nothing Then LicChecker.Email = eMail

            rb = ceResultbuffer.GetGroup(args, "Fax")
            Dim Fax As String
            If rb IsNot Nothing Then Fax = rb.AsArray(0).Value
            If Fax IsNot Nothing Then LicChecker.Fax = Fax
        End If
        Result = LicChecker.IsRegisteredNo30DayNoPrompt(Product, Version)
        Return Result

    End Function
    ''' <summary>
    ''' Same three-item minimum and contact handling as the No30day entry points, but without the
    ''' CDbl step, so the version text reaches CheckShareware with no numeric check.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_CheckShareware")>
    Public Function CE_CheckShareware(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer

        Dim Result As Integer
        If args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return 0
        End If
        Dim Product As String = args.AsArray(0).Value
        Dim Version As String = args.AsArray(1).Value
        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray.Length > 3 Then
            rb = ceResultBuffer.GetGroup(args, "company")
            Dim Company As String
            If rb IsNot Nothing Then Company = rb.AsArray(0).Value
            If Company IsNot Nothing Then LicChecker.Company = Company

            rb = ceResultbuffer.GetGroup(args, "telephone1")
            Dim telephone1 As String
            If rb IsNot Nothing Then telephone1 = rb.AsArray(0).Value
            If telephone1 IsNot Nothing Then LicChecker.telephone1 = telephone1

            rb = ceResultbuffer.GetGroup(args, "telephone2")
            Dim telephone2 As String
            If rb IsNot Nothing Then telephone2 = rb.AsArray(0).Value
            If telephone2 IsNot Nothing Then LicChecker.telephone2 = telephone2

            rb = ceResultbuffer.GetGroup(args, "website")
            Dim website As String
            If rb IsNot Nothing Then website = rb.AsArray(0).Value
            If website IsNot Nothing Then LicChecker.WebSite = website

            rb = ceResultbuffer.GetGroup(args, "Email")
            Dim Email As String
            If rb IsNot Nothing Then eMail = rb.AsArray(0).Value
            If Email IsNot Nothing Then LicChecker.Email = eMail

            rb = ceResultbuffer.GetGroup(args, "Fax")
            Dim Fax As String
            If rb IsNot Nothing Then Fax = rb.AsArray(0).Value
            If Fax IsNot Nothing Then LicChecker.Fax = Fax
        End If
        Result = LicChecker.CheckShareware(Product, Version)
        Return Result
    End Function

    ''' <summary>
    ''' Ignores its arguments, runs the checker's diagnostics and returns 0 whatever they report.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_ThirtyDayDiagnostics")>
    Public Function CE_ThirtyDayDiagnostics(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.ThirtyDayDiagnostics()
        Return 0
    End Function

    ''' <summary>
    ''' Ignores its arguments and releases the licences held by the checker. It then clears the
    ''' field so that the next licence call builds a new checker instance.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_ReleaseAllLicences")>
    Public Function CE_ReleaseAllLicences(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.ReleaseAllLicences()
        ' A checker is created just before release when none exists, so the release call always
        ' has an instance to act on.
        LicChecker = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Ignores its arguments, opens the checker's settings editing and returns 0 whatever the
    ''' outcome.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_EditSettings")>
    Public Function CE_EditSettings(args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.EditSettings()
        Return 0
    End Function

End Class
