' Exposes AutoLISP-callable functions from a Civil 3D add-in: one reads an alignment's
' superelevation critical stations into a nested Lisp list, and the rest run license and
' entitlement checks. The license entry points share one LicenseChecker held in LicChecker,
' created on first use by whichever function runs first and reused afterwards, so contact details
' written onto it by one call stay in place for later calls until CE_ReleaseAllLicences discards
' it. The Lisp checking functions read product and version by position from the first two
' arguments, optionally copy named contact groups onto the checker, and CE_IsRegistered,
' CE_IsRegisteredNo30day, CE_IsRegisteredNo30dayNoPrompt and CE_CheckShareware then hand the
' decision to the checker and return its Integer result to Lisp. SSE_CheckExchangeRegistration
' works apart from the checker, asking the Autodesk App Store entitlement service whether the
' signed-in Autodesk account holds the given app.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports ceApp = CivilEssentials.CivilEssentialsEntryPoint
Imports ceModVisual = CivilEssentials.ModVisual
Imports ceModCone = CivilEssentials.modCone

Imports ceResultBuffer = CivilEssentials.ResultBufferExtensions

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports Autodesk.Civil

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' These mirror the AutoLISP result type codes for a real, list begin, list end and nil, the
    ''' same numbers LispDataType uses for Double, ListBegin, ListEnd and Nil.
    ''' </summary>
    Public Const RTREAL As Integer = 5001
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019


    ''' <summary>
    ''' Returns two items to Lisp, the text SuperelevStaList and a list with one record per
    ''' superelevation critical station of the alignment passed as the first argument; any failure
    ''' falls through to the nil return at the end.
    ''' </summary>
    <LispFunction("NET_SeldadorGetSuperelevationInfo")>
    Public Shared Function CET_GetSuperelevationInfo(args As ResultBuffer) As ResultBuffer
        Try

            ' The first argument's value is taken as an ObjectId with no type check; an empty or
            ' missing buffer, or a value of another type, throws here and the caller gets nil.
            Dim idAlignment As ObjectId = args.AsArray().ToList()(0).Value



            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            ' The transaction is never committed; everything here is only read, and leaving the
            ' Using block, including through the Return below, disposes it.
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' TryCast yields Nothing for an object that is not an alignment, and the first
                ' member access on align below then throws, landing in the Catch.
                Dim align As Alignment = TryCast(idAlignment.GetObject(OpenMode.ForRead), Alignment)
                ' The document lock is held only while the buffer is built and is released, like
                ' the transaction, when the Return leaves the block.
                Using doc.LockDocument()
                    Dim resbuf_superelevStaList As ResultBuffer = Nothing
                    ' The leading text tag lets the Lisp caller recognise the payload; the station
                    ' records follow inside one enclosing list opened on the next line.
                    resbuf_superelevStaList = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "SuperelevStaList"))
                    resbuf_superelevStaList.Add(New TypedValue(LispDataType.ListBegin))


                    ' Each record has 27 values in fixed positions: type, station, description,
                    ' then eight cross slopes, eight smoothing lengths and eight grade-break
                    ' flags, each group in the same segment order; a Lisp reader indexes by
                    ' position, so inserting or reordering a value shifts everything after it.
                    ' With no critical stations the enclosing list is empty, which Lisp reads as
                    ' nil.
                    For Each sta As SuperelevationCriticalStation In align.SuperelevationCriticalStations()
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.ListBegin))

                        ' StationType goes out as its enum name text rather than a number.
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.StationType.ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.Station))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.TransitionDescription))
                        ' Segment order for all three groups is left outside shoulder, left
                        ' outside lane, left inside lane, left inside shoulder, then the same four
                        ' on the right; for example the sixth slope, the right outside lane, is
                        ' the ninth item of the record, nth 8 in Lisp.
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.LeftOutShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.LeftOutLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.LeftInLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.LeftInShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.RightOutShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.RightOutLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.RightInLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSlopeWithCheck(SuperelevationCrossSegmentType.RightInShoulderCrossSlope)))

                        ' Smoothing lengths occupy items 12 to 19, in the same left-then-right
                        ' segment order as the slopes in items 4 to 11.
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.LeftOutShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.LeftOutLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.LeftInLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.LeftInShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.RightOutShoulderCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.RightOutLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.RightInLaneCrossSlope)))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Double, sta.GetSmoothingLengthWithCheck(SuperelevationCrossSegmentType.RightInShoulderCrossSlope)))


                        ' Grade-break flags occupy items 20 to 27 and go out as the text True or
                        ' False from Boolean.ToString, so Lisp must compare strings rather than
                        ' test for nil.
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.LeftOutShoulderCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.LeftOutLaneCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.LeftInLaneCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.LeftInShoulderCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.RightOutShoulderCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.RightOutLaneCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.RightInLaneCrossSlope).ToString))
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.Text, sta.IsGradeBreak(SuperelevationCrossSegmentType.RightInShoulderCrossSlope).ToString))

                        ' Closes this station's record.
                        resbuf_superelevStaList.Add(New TypedValue(LispDataType.ListEnd))
                    Next
                    ' Closes the enclosing list of all station records.
                    resbuf_superelevStaList.Add(New TypedValue(LispDataType.ListEnd))


                    Return resbuf_superelevStaList
                End Using
            End Using
        Catch ex As Exception

        End Try


        ' Reached only after an exception was caught; Lisp sees nil, so the caller cannot tell a
        ' bad argument from a failure while reading stations.
        Return New ResultBuffer(New TypedValue(LispDataType.Nil))
    End Function



    ''' <summary>
    ''' Internal counterpart of CE_IsRegistered that takes the version from the host application's
    ''' COM version string instead of from Lisp arguments and sets no contact fields.
    ''' </summary>
    Private Function IsRegistered(Product As String) As Integer
        Dim version As String


        ' The raw application version string is reduced to the version text the checker expects by
        ' modGLOBAL.GetVersionNumberFromString.
        version = modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)


        ' Lazy creation shared with every other entry point here; whatever contact fields an
        ' earlier Lisp call set on the checker remain in effect for this check.
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If

        IsRegistered = LicChecker.IsRegistered(Product, version)
    End Function
    ''' <summary>
    ''' Same version lookup and lazy checker creation as IsRegistered, delegating to
    ''' IsRegisteredNo30Day instead.
    ''' </summary>
    Private Function IsRegisteredNo30Day(Product As String) As Integer
        Dim version As String
        version = modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If

        IsRegisteredNo30Day = LicChecker.IsRegisteredNo30Day(Product, version)
    End Function


    ''' <summary>
    ''' Command line version of license checking
    ''' new function names begin with CE, e.g. CE_IsRegistered
    ''' </summary>
    ''' <param name="args">product (string), version (string)</param>
    <LispFunction("CE_IsRegistered")>
    Public Function CE_IsRegistered(args As ResultBuffer) As Integer

        ' Fewer than two arguments is reported on the command line and returns False, which
        ' converts to 0 for the Integer result, so Lisp receives 0.
        If args.AsArray().Length < 2 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return False
        End If

        ' Arguments are read by position, product first and version second, and are assigned from
        ' Value through Visual Basic's implicit conversion rather than a type check.
        Dim strProduct As String = args.AsArray()(0).Value
        Dim strVersion As String = args.AsArray()(1).Value
        ' The implicit String-to-Double conversion throws InvalidCastException when the version
        ' text is not numeric, for example R24, so such input never reaches the checker.
        Dim dblVersion As Double = strVersion


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If

        ' Named contact groups are looked for only when there are more than three elements, so a
        ' call with product, version and one more value leaves the checker's contact fields as
        ' they were.
        If args.AsArray().Length > 3 Then

            Dim data As ResultBuffer = Nothing
            Dim company As String = Nothing
            ' For each group found, its first element becomes the field value; an absent group
            ' leaves the earlier value on the shared checker in place, and a group returned with
            ' no elements would make the (0) index throw.
            data = ceResultBuffer.GetGroup(args, "company")
            If (Not (data Is Nothing)) Then
                company = data.AsArray()(0).Value
            End If
            If Not company Is Nothing Then
                LicChecker.Company = company
            End If

            Dim telephone_1 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone1")
            If (Not (data Is Nothing)) Then
                telephone_1 = data.AsArray()(0).Value
            End If
            If Not telephone_1 Is Nothing Then
                LicChecker.telephone1 = telephone_1
            End If


            Dim telephone_2 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone2")
            If (Not (data Is Nothing)) Then
                telephone_2 = data.AsArray()(0).Value
            End If
            If Not telephone_2 Is Nothing Then
                LicChecker.telephone2 = telephone_2
            End If

            Dim website As String = Nothing
            data = ceResultBuffer.GetGroup(args, "website")
            If (Not (data Is Nothing)) Then
                website = data.AsArray()(0).Value
            End If
            If Not website Is Nothing Then
                LicChecker.WebSite = website
            End If


            Dim email As String = Nothing
            ' Group names are passed exactly as spelled here, lower case for company, telephone1,
            ' telephone2 and website but capitalised Email and Fax, and the caller's group names
            ' must match them.
            data = ceResultBuffer.GetGroup(args, "Email")
            If (Not (data Is Nothing)) Then
                email = data.AsArray()(0).Value
            End If
            If Not email Is Nothing Then
                LicChecker.Email = email
            End If

            Dim fax As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Fax")
            If (Not (data Is Nothing)) Then
                fax = data.AsArray()(0).Value
            End If
            If Not fax Is Nothing Then
                LicChecker.Fax = fax
            End If
        End If


        ' The original product and version strings are handed to the checker, and its Integer
        ' result goes straight back to Lisp.
        CE_IsRegistered = LicChecker.IsRegistered(strProduct, strVersion)

    End Function


    ''' <summary>
    ''' Deprecated Command line version 
    ''' </summary>
    ''' <param name="args">product, version</param>
    <LispFunction("CE_IsRegistered10Day")>
    Public Function CE_IsRegistered10Day(args As ResultBuffer) As Integer


        ' Same argument rules as CE_IsRegistered: at least two arguments, a version that converts
        ' to a number, and contact groups only when more than three elements are present.
        If args.AsArray().Length < 2 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return False
        End If

        Dim strProduct As String = args.AsArray()(0).Value
        Dim strVersion As String = args.AsArray()(1).Value
        Dim dblVersion As Double = strVersion


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If


        ' Contact groups are applied to the shared checker exactly as in CE_IsRegistered.
        If args.AsArray().Length > 3 Then

            Dim data As ResultBuffer = Nothing
            Dim company As String = Nothing
            data = ceResultBuffer.GetGroup(args, "company")
            If (Not (data Is Nothing)) Then
                company = data.AsArray()(0).Value
            End If
            If Not company Is Nothing Then
                LicChecker.Company = company
            End If

            Dim telephone_1 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone1")
            If (Not (data Is Nothing)) Then
                telephone_1 = data.AsArray()(0).Value
            End If
            If Not telephone_1 Is Nothing Then
                LicChecker.telephone1 = telephone_1
            End If


            Dim telephone_2 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone2")
            If (Not (data Is Nothing)) Then
                telephone_2 = data.AsArray()(0).Value
            End If
            If Not telephone_2 Is Nothing Then
                LicChecker.telephone2 = telephone_2
            End If

            Dim website As String = Nothing
            data = ceResultBuffer.GetGroup(args, "website")
            If (Not (data Is Nothing)) Then
                website = data.AsArray()(0).Value
            End If
            If Not website Is Nothing Then
                LicChecker.WebSite = website
            End If


            Dim email As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Email")
            If (Not (data Is Nothing)) Then
                email = data.AsArray()(0).Value
            End If
            If Not email Is Nothing Then
                LicChecker.Email = email
            End If

            Dim fax As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Fax")
            If (Not (data Is Nothing)) Then
                fax = data.AsArray()(0).Value
            End If
            If Not fax Is Nothing Then
                LicChecker.Fax = fax
            End If
        End If


        Dim result As Integer
        CE_IsRegistered10Day = result

    End Function
    ''' <summary>
    ''' Command line version of license checking; same as CE_IsRegistered but without 30 day trial possibility
    ''' used in the LP command (check out routine)
    ''' </summary>
    <LispFunction("CE_IsRegisteredNo30day")>
    Public Function CE_IsRegisteredNo30day(args As ResultBuffer) As Integer


        ' Unlike CE_IsRegistered, this entry point demands at least three arguments although only
        ' the first two are read by position; a two-argument call prints the error and returns 0.
        If args.AsArray().Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return False
        End If

        Dim strProduct As String = args.AsArray()(0).Value
        Dim strVersion As String = args.AsArray()(1).Value
        Dim dblVersion As Double = strVersion


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        ' With exactly three arguments no contact groups are read, so the third value only
        ' satisfies the length check above.
        If args.AsArray().Length > 3 Then

            Dim data As ResultBuffer = Nothing
            Dim company As String = Nothing
            data = ceResultBuffer.GetGroup(args, "company")
            If (Not (data Is Nothing)) Then
                company = data.AsArray()(0).Value
            End If
            If Not company Is Nothing Then
                LicChecker.Company = company
            End If

            Dim telephone_1 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone1")
            If (Not (data Is Nothing)) Then
                telephone_1 = data.AsArray()(0).Value
            End If
            If Not telephone_1 Is Nothing Then
                LicChecker.telephone1 = telephone_1
            End If


            Dim telephone_2 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone2")
            If (Not (data Is Nothing)) Then
                telephone_2 = data.AsArray()(0).Value
            End If
            If Not telephone_2 Is Nothing Then
                LicChecker.telephone2 = telephone_2
            End If

            Dim website As String = Nothing
            data = ceResultBuffer.GetGroup(args, "website")
            If (Not (data Is Nothing)) Then
                website = data.AsArray()(0).Value
            End If
            If Not website Is Nothing Then
                LicChecker.WebSite = website
            End If


            Dim email As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Email")
            If (Not (data Is Nothing)) Then
                email = data.AsArray()(0).Value
            End If
            If Not email Is Nothing Then
                LicChecker.Email = email
            End If

            Dim fax As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Fax")
            If (Not (data Is Nothing)) Then
                fax = data.AsArray()(0).Value
            End If
            If Not fax Is Nothing Then
                LicChecker.Fax = fax
            End If
        End If
        ' Delegates to the checker's no-trial check, again passing the version as the original
        ' string.
        CE_IsRegisteredNo30day = LicChecker.IsRegisteredNo30Day(strProduct, strVersion)

    End Function


    <LispFunction("CE_IsRegisteredNo30dayNoPrompt")>
    Public Function CE_IsRegisteredNo30dayNoPrompt(args As ResultBuffer) As Integer


        ' Argument requirements match CE_IsRegisteredNo30day: three or more values to proceed,
        ' four or more before contact groups are read.
        If args.AsArray().Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return False
        End If

        Dim strProduct As String = args.AsArray()(0).Value
        Dim strVersion As String = args.AsArray()(1).Value
        Dim dblVersion As Double = strVersion


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray().Length > 3 Then

            Dim data As ResultBuffer = Nothing
            Dim company As String = Nothing
            data = ceResultBuffer.GetGroup(args, "company")
            If (Not (data Is Nothing)) Then
                company = data.AsArray()(0).Value
            End If
            If Not company Is Nothing Then
                LicChecker.Company = company
            End If

            Dim telephone_1 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone1")
            If (Not (data Is Nothing)) Then
                telephone_1 = data.AsArray()(0).Value
            End If
            If Not telephone_1 Is Nothing Then
                LicChecker.telephone1 = telephone_1
            End If


            Dim telephone_2 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone2")
            If (Not (data Is Nothing)) Then
                telephone_2 = data.AsArray()(0).Value
            End If
            If Not telephone_2 Is Nothing Then
                LicChecker.telephone2 = telephone_2
            End If

            Dim website As String = Nothing
            data = ceResultBuffer.GetGroup(args, "website")
            If (Not (data Is Nothing)) Then
                website = data.AsArray()(0).Value
            End If
            If Not website Is Nothing Then
                LicChecker.WebSite = website
            End If


            Dim email As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Email")
            If (Not (data Is Nothing)) Then
                email = data.AsArray()(0).Value
            End If
            If Not email Is Nothing Then
                LicChecker.Email = email
            End If

            Dim fax As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Fax")
            If (Not (data Is Nothing)) Then
                fax = data.AsArray()(0).Value
            End If
            If Not fax Is Nothing Then
                LicChecker.Fax = fax
            End If
        End If
        ' Only the checker method differs from CE_IsRegisteredNo30day; the difference in behaviour
        ' lies entirely in LicenseChecker.IsRegisteredNo30DayNoPrompt.
        CE_IsRegisteredNo30dayNoPrompt = LicChecker.IsRegisteredNo30DayNoPrompt(strProduct, strVersion)


    End Function
    ''' <summary>
    ''' Command line version; used in the EP command (check in routine)
    ''' </summary>
    <LispFunction("CE_CheckShareware")>
    Public Function CE_CheckShareware(args As ResultBuffer) As Integer


        ' Also needs three arguments; unlike the other checks it converts nothing to Double, so a
        ' non-numeric version text reaches the checker instead of throwing.
        If args.AsArray().Length < 3 Then
            Util.Print_To_Command_Line("Civil Essentials License checking; error: too few arguments")
            Return False
        End If

        Dim strProduct As String = args.AsArray()(0).Value
        Dim strVersion As String = args.AsArray()(1).Value


        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        If args.AsArray().Length > 3 Then

            Dim data As ResultBuffer = Nothing
            Dim company As String = Nothing
            data = ceResultBuffer.GetGroup(args, "company")
            If (Not (data Is Nothing)) Then
                company = data.AsArray()(0).Value
            End If
            If Not company Is Nothing Then
                LicChecker.Company = company
            End If

            Dim telephone_1 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone1")
            If (Not (data Is Nothing)) Then
                telephone_1 = data.AsArray()(0).Value
            End If
            If Not telephone_1 Is Nothing Then
                LicChecker.telephone1 = telephone_1
            End If


            Dim telephone_2 As String = Nothing
            data = ceResultBuffer.GetGroup(args, "telephone2")
            If (Not (data Is Nothing)) Then
                telephone_2 = data.AsArray()(0).Value
            End If
            If Not telephone_2 Is Nothing Then
                LicChecker.telephone2 = telephone_2
            End If

            Dim website As String = Nothing
            data = ceResultBuffer.GetGroup(args, "website")
            If (Not (data Is Nothing)) Then
                website = data.AsArray()(0).Value
            End If
            If Not website Is Nothing Then
                LicChecker.WebSite = website
            End If


            Dim email As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Email")
            If (Not (data Is Nothing)) Then
                email = data.AsArray()(0).Value
            End If
            If Not email Is Nothing Then
                LicChecker.Email = email
            End If

            Dim fax As String = Nothing
            data = ceResultBuffer.GetGroup(args, "Fax")
            If (Not (data Is Nothing)) Then
                fax = data.AsArray()(0).Value
            End If
            If Not fax Is Nothing Then
                LicChecker.Fax = fax
            End If
        End If
        ' Returns the checker's shareware result unchanged.
        CE_CheckShareware = LicChecker.CheckShareware(strProduct, strVersion)

    End Function

    ''' <summary>
    ''' Returns 0 to Lisp, since Nothing returned from an Integer function is 0; the diagnostics
    ''' output itself comes from the checker.
    ''' </summary>
    <LispFunction("CE_ThirtyDayDiagnostics")>
    Public Function CE_ThirtyDayDiagnostics(args As ResultBuffer) As Integer

        'this command is for debugging purposes; it displays the shareware diagnostics

        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.ThirtyDayDiagnostics()

        Return Nothing

    End Function


    ''' <summary>
    ''' If no checker exists yet, one is created solely so that ReleaseAllLicences can run on it.
    ''' </summary>
    <LispFunction("CE_ReleaseAllLicences")>
    Public Function CE_ReleaseAllLicences(args As ResultBuffer) As Integer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.ReleaseAllLicences()
        ' Clearing the field makes the next entry point build a new checker, so contact details
        ' set by earlier calls are gone and must be supplied again.
        LicChecker = Nothing
        Return Nothing
    End Function


    ''' <summary>
    ''' Hands off to the checker's EditSettings and keeps the checker afterwards, so any state it
    ''' holds carries into later checks; Lisp receives 0.
    ''' </summary>
    <LispFunction("CE_EditSettings")>
    Public Function CE_EditSettings(args As ResultBuffer) As Integer
        If LicChecker Is Nothing Then
            LicChecker = New CivilEssentialsLicense.LicenseChecker
        End If
        LicChecker.EditSettings()
        Return Nothing
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object: True when the entitlement service
    ''' reports the app valid, False when it does not or the service cannot be reached, and Nothing,
    ''' nil to Lisp, when there is no active document or no signed-in user.
    ''' </summary>
    <LispFunction("SSE_CheckExchangeRegistration")>
    Public Function SSE_CheckExchangeRegistration(args As ResultBuffer)

        Dim productID As String
        Dim groupProductID As ResultBuffer
        ' ProductID is accepted only when its group exists, is non-empty and starts with a text
        ' value.
        groupProductID = ceResultBuffer.GetGroup(args, "ProductID")


        If Not groupProductID Is Nothing Then

            If groupProductID.AsArray.Length > 0 Then
                If groupProductID.AsArray()(0).TypeCode = LispDataType.Text Then
                    productID = groupProductID.AsArray()(0).Value
                End If
            End If
        End If


        ' ProductName defaults to an empty string and serves only as the title of the
        ' invalid-subscription message box.
        Dim productName As String = ""
        Dim groupProductName As ResultBuffer
        groupProductName = ceResultBuffer.GetGroup(args, "ProductName")

        If Not groupProductName Is Nothing Then

            If groupProductName.AsArray.Length > 0 Then
                If groupProductName.AsArray()(0).TypeCode = LispDataType.Text Then
                    productName = groupProductName.AsArray()(0).Value
                End If
            End If
        End If
        ' The active document's editor is needed for command-line messages, so without a document
        ' the function returns Nothing before any lookup.
        Dim mdiActiveDocument As Object = Core.Application.DocumentManager.MdiActiveDocument
        If mdiActiveDocument Is Nothing Then
            Return Nothing
        End If

        Dim Ed As Object = mdiActiveDocument.Editor
        Dim AppID As Object = productID
        Dim AuthUserID As Object

        'Get the AutoCAD User ID property value
        AuthUserID = DirectCast(Core.Application.GetSystemVariable("ONLINEUSERID"), String)


        ' ONLINEUSERID is empty when no Autodesk account is signed in; that case is reported on
        ' the command line and in a message box and returns Nothing rather than False, so a caller
        ' can tell it apart from an invalid entitlement.
        If String.IsNullOrEmpty(AuthUserID) Then
            Ed.WriteMessage(vbLf & "You are not logged in to the AutoCAD Account Store. Please Log into your Autodesk Account")
            MsgBox("Your license for this software could not be verified because you are not logged into your Autodesk account. Please log into your Autodesk account and try again." + vbCrLf + vbCrLf + "For help or support please contact us at support@vendor.example", MsgBoxStyle.OkOnly, "Unable to check your license")
            Return Nothing
        Else
            Using webclient = New Net.WebClient()
                Try
                    ' Both ids are escaped before going into the query string, so characters such
                    ' as spaces in the user id do not break the request.
                    Dim ensureEntitlement = $"https://apps.autodesk.com/webservices/checkentitlement?userid={Uri.EscapeUriString(AuthUserID)}&appid={Uri.EscapeUriString(AppID)}"

                    Dim entitlementXML As String = (webclient.DownloadString(ensureEntitlement))

                    ' The reply is tested as plain text for the exact substring "IsValid":true
                    ' with no parsing; a reply written as "IsValid": true with a space, or with
                    ' True capitalised, counts as invalid.
                    If entitlementXML.Contains("""IsValid"":true") Then
                        Return True

                    Else

                        ' Invalid entitlement is reported twice, in a message box titled with
                        ' productName and on the command line with the app id and user id
                        ' included.
                        MsgBox("Your subscription for this App has expired, or is not valid." _
                               & vbCrLf & vbCrLf & "For help or support please contact us at support@vendor.example", MsgBoxStyle.OkOnly, productName)
                        Ed.WriteMessage(vbLf & "Your subscription for this App has expired Or Is Not valid (Appid:  " & AppID & " , AUID:" & AuthUserID & ")")
                        ' Jumps to the shared False return at exitMe; leaving the Try and Using
                        ' blocks this way still disposes the WebClient.
                        GoTo exitMe

                    End If


                Catch exWebException As Net.WebException
                    ' Only WebException is caught, which covers failures such as no connection or
                    ' an HTTP error status; it returns False like an invalid entitlement, so the
                    ' caller cannot distinguish the two.
                    Ed.WriteMessage(vbLf & "Could Not access the online entitlement API." & vbLf)
                    Return False
                End Try

            End Using

        End If
' Single exit for the invalid-entitlement path; every other path returns before reaching this
' label.
exitMe:
        Return False

    End Function

End Class
