' Exposes AutoLISP functions and AutoCAD commands that wrap file operations, small dialogs, a
' cursor tooltip, and Civil 3D corridor queries and exports. The DosLib wrappers and list dialogs
' unpack their ResultBuffer by position and check the argument count. On bad input they print a ";
' error:" line to the command line and return Nothing, which LISP sees as nil. File work is handed
' to DosLib, dialogs to frmDosListBox and other forms, and corridor data to ceCorridor, Corridor
' extension methods and CorridorExportToExcel. The two NET_Seldador functions open the active
' database in a transaction they never commit, and they read the corridor ForRead. Several
' commands go on only when IsRegisteredNo30Day returns 2 for their feature name.
Imports System.IO
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.ComponentModel
Imports Autodesk.Aec.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports ATTR = AecBase.PropertySetBuiltinDefinitionNames.Attributes
Imports PROFILE = AecBase.PropertySetBuiltinDefinitionNames.Profile
Imports AecBase
Imports PARCEL = AecBase.PropertySetBuiltinDefinitionNames.Parcel
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel
Imports System.Runtime.Serialization.Formatters.Binary
Imports Autodesk.Civil.DatabaseServices
Imports AcSp = Autodesk.AutoCAD.Interop.Common
Imports AECC = Autodesk.Aec.PropertyData.DatabaseServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CE = CivilEssentials

Partial Public Class CivilEssentialsEntryPoint

#Region "dos commands"

    ''' <summary>
    ''' Takes exactly one argument, the directory path. Both count checks run before AsArray(0) is
    ''' read, so that element always exists here. Whatever DosLib.Dos_MkDir returns goes back to
    ''' LISP unchanged, and Nothing becomes nil.
    ''' </summary>
    <LispFunction("CE_MkDir")>
    Public Shared Function DOS_MkDir(args As ResultBuffer) As Object
        If args IsNot Nothing AndAlso args.AsArray.Length > 1 Then
            Util.Print_To_Command_Line($"; error: too many arguments")
            Return Nothing
        End If
        If args Is Nothing OrElse args.AsArray.Length < 1 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim file As String = args.AsArray()(0).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.

        Dim result = DosLib.Dos_MkDir(file)
        If result Is Nothing Then
            Return Nothing
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Shows a modal OK/Cancel box with the first argument as its caption and the second as its
    ''' text. Returns 1 for OK and 0 otherwise. The argument-count errors also return 0, so a LISP
    ''' caller cannot tell a cancel from a bad call.
    ''' </summary>
    <LispFunction("CE_OkCancel")>
    Public Shared Function CE_OkCancel(args As ResultBuffer) As Integer

        If args IsNot Nothing AndAlso args.AsArray.Length > 2 Then
            Util.Print_To_Command_Line($"; error: too many arguments")
            Return 0
        End If
        If args Is Nothing OrElse args.AsArray.Length < 2 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return 0
        End If
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim header As String = args.AsArray()(0).Value
        Dim msg As String = args.AsArray()(1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        If MsgBox(msg, MsgBoxStyle.OkCancel, header) = MsgBoxResult.Ok Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Sets the tooltip text from the first argument and starts the monitor only if it is not
    ''' already running, so repeated calls just replace the message. No count check is made, so at
    ''' least one argument must be passed.
    ''' </summary>
    <LispFunction("CE_SetTooltip")>
    Public Shared Function CE_StartTooltip(args As ResultBuffer) As ResultBuffer
        Tooltip.Message = args.AsArray()(0).Value
        If Not Tooltip.IsTooltipStarted Then
            Tooltip.StartMonitor()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Blanks the message before stopping the monitor. Any arguments are ignored.
    ''' </summary>
    <LispFunction("CE_ClearTooltip")>
    Public Shared Function CE_CleartTooltip(args As ResultBuffer) As ResultBuffer
        Tooltip.Message = ""
        Tooltip.StopMonitor()
        Return Nothing
    End Function


    ''' <summary>
    ''' Takes exactly two arguments, source first and destination second, and returns
    ''' DosLib.Dos_Copy's result, or nil when that result is Nothing.
    ''' </summary>
    <LispFunction("CE_Copy")>
    Public Shared Function DOS_Copy(args As ResultBuffer) As Object

        If args IsNot Nothing AndAlso args.AsArray.Length > 2 Then
            Util.Print_To_Command_Line($"; error: too many arguments")
            Return Nothing
        End If
        If args Is Nothing OrElse args.AsArray.Length < 2 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim source As String = args.AsArray(0).Value
        Dim dest As String = args.AsArray(1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.

        Dim result = DosLib.Dos_Copy(source, dest)
        If result Is Nothing Then
            Return Nothing
        Else
            Return result
        End If

    End Function

    ''' <summary>
    ''' Takes exactly one path and returns DosLib.Dos_Delete's result, or nil when that result is
    ''' Nothing.
    ''' </summary>
    <LispFunction("CE_Delete")>
    Public Shared Function DOS_Delete(args As ResultBuffer) As Object
        If args IsNot Nothing AndAlso args.AsArray.Length > 1 Then
            Util.Print_To_Command_Line($"; error: too many arguments")
            Return Nothing
        End If
        If args Is Nothing OrElse args.AsArray.Length < 1 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim source As String = args.AsArray(0).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim result = DosLib.Dos_Delete(source)
        If result Is Nothing Then
            Return Nothing
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Expects a title, a header, a LISP list of items, and optionally a default after the list.
    ''' Items are read from index 3 up to the matching RTLE, and the element after RTLE, if there is
    ''' one, becomes the default. For (CE_ListBox "T" "H" '("a" "b") "b") the array is T, H, RTLB,
    ''' a, b, RTLE, b. The loop stops with index 5, the length 7 exceeds 6, so the default is
    ''' element 6, "b".
    ''' </summary>
    <LispFunction("CE_ListBox")>
    Public Shared Function DOS_ListBox(args As ResultBuffer) As String

        If args Is Nothing OrElse args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim Title As String = args.AsArray()(0).Value
        Dim Head As String = args.AsArray()(1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.

        Dim values As New List(Of String)()
        Dim index As Integer = 3
#Disable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
        ' The third element must be an RTLB list marker. A plain string in that slot is rejected
        ' as too few arguments.
        If args.AsArray()(2).TypeCode = RTLB Then
#Enable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.

#Disable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
            ' Stops at the first RTLE, so index ends on the closing marker, not past it. The later
            ' default lookup depends on that.
            Do Until args.AsArray()(index).TypeCode = RTLE
                values.Add(args.AsArray()(index).Value)
                index += 1
            Loop

        Else
#Enable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

        ' Catches an RTLB that is immediately followed by RTLE, which leaves no items.
        If values.Count = 0 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

        Dim DefaultValue As String = ""
        ' index + 1 is the slot after the closing RTLE. With no default the array ends at RTLE and
        ' DefaultValue stays empty.
        If args.AsArray().Length > index + 1 Then
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
            DefaultValue = args.AsArray()(index + 1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        End If


        ' ListType.ListBox is the only difference from the form that CE_ComboList builds.
        Dim f = New frmDosListBox(Title, Head, values, DefaultValue, frmDosListBox.ListType.ListBox)

        ' ReturnVal is copied out after the modal dialog closes and before Dispose releases the
        ' form.
        Util.ShowModalDialog(f)
        Dim ret = f.ReturnVal
        f.Dispose()

        ' CStr passes a Nothing ReturnVal through as Nothing, which LISP receives as nil.
        Return CStr(ret)

    End Function

    ''' <summary>
    ''' Uses the same argument layout and parsing as CE_ListBox. It builds the form with
    ''' ListType.Combo and wraps the choice in a ResultBuffer instead of returning a bare string.
    ''' </summary>
    <LispFunction("CE_ComboList")>
    Public Shared Function DOS_ComboList(args As ResultBuffer) As ResultBuffer
        If args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim Title As String = args.AsArray()(0).Value
        Dim Head As String = args.AsArray()(1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.

        Dim values As New List(Of String)()
        Dim index As Integer = 3
#Disable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
        If args.AsArray()(2).TypeCode = RTLB Then
#Enable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.

#Disable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
            Do Until args.AsArray()(index).TypeCode = RTLE
                values.Add(args.AsArray()(index).Value)
                index += 1
            Loop

        Else
#Enable Warning BC42016 ' Conversion from 'Integer' to 'TypeCode' requires a narrowing conversion.
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

        If values.Count = 0 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return Nothing
        End If

        Dim DefaultValue As String = ""
        If args.AsArray().Length > index + 1 Then
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
            DefaultValue = args.AsArray()(index + 1).Value
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        End If


        Dim f = New frmDosListBox(Title, Head, values, DefaultValue, frmDosListBox.ListType.Combo)

        Util.ShowModalDialog(f)
        Dim ret = f.ReturnVal
        f.Dispose()

        ' When ReturnVal is Nothing the result is nil; otherwise it is a one-element buffer
        ' holding the chosen string.
        Return If(ret Is Nothing, Nothing, New ResultBuffer(New TypedValue(RTSTR, ret)))


    End Function

#End Region

    ''' <summary>
    ''' Prints the process's current working directory, which need not be the drawing's folder.
    ''' </summary>
    <CommandMethod("CurrentWorkDir")>
    Public Shared Sub CurrentWorkDir()

        Util.Print_To_Command_Line(System.Environment.CurrentDirectory)

    End Sub

    ''' <summary>
    ''' Returns True when the path lies on a network drive. Directory.GetDirectoryRoot reduces
    ''' C:\jobs\site.dwg to C:\, and DriveInfo on that root reports the DriveType. Any exception
    ''' gives False, the same answer as a local drive, and so do the argument-count errors.
    ''' </summary>
    <LispFunction("CE_IsNetworkPath")>
    Public Shared Function CE_IsNetworkPath(args As ResultBuffer) As Boolean
        If args.AsArray.Length < 1 Then
            Util.Print_To_Command_Line($"; error: too few arguments")
            Return False
        End If
        If args.AsArray.Length > 1 Then
            Util.Print_To_Command_Line($"; error: too many arguments")
            Return False
        End If
#Disable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Dim path = CStr(args.AsArray(0).Value)
#Enable Warning BC43014 ' Option Strict On disallows narrowing from type '...' to type '...' without an explicit cast.
        Try
            Dim rootPath = Directory.GetDirectoryRoot(path)
            Dim myDrive As New DriveInfo(rootPath)

            If myDrive.DriveType = DriveType.Network Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens the subsite manager form modally only when IsRegisteredNo30Day("Many Areas") returns
    ''' 2. Any other value ends the command with no further action.
    ''' </summary>
    <CommandMethod("ce_SubsiteManager")>
    Public Sub ce_SubsiteManager()
        If (IsRegisteredNo30Day("Many Areas") <> 2) Then
            Exit Sub
        End If
        Dim SubFrm As New frmSubsiteManager
        SubFrm.ShowDialog()
        SubFrm.Close()
        SubFrm.Dispose()
        SubFrm = Nothing
    End Sub
    ''' <summary>
    ''' LISP entry that opens the same form without the registration check. The argument buffer is
    ''' ignored.
    ''' </summary>
    <LispFunction("ceSubsiteManager")>
    Public Shared Sub ceSubsiteManager(ByVal args As ResultBuffer)
        Dim SubFrm As New frmSubsiteManager
        SubFrm.ShowDialog()
        SubFrm.Close()
        SubFrm.Dispose()
        SubFrm = Nothing
    End Sub


    ''' <summary>
    ''' Uses Application.ShowModalDialog so that AutoCAD hosts the modal window, then closes and
    ''' disposes the form.
    ''' </summary>
    <CommandMethod("ce_CorridorReport")>
    Public Sub ce_CorridorReport()

        If (IsRegisteredNo30Day("Many Areas") <> 2) Then
            Exit Sub
        End If

        Dim frm As New frmCorridorReport
        Application.ShowModalDialog(frm)
        frm.Close()
        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Uses the same "Many Areas" gate as the other commands, then hands all the work to
    ''' QuantityReport.RunCommand.
    ''' </summary>
    <CommandMethod("ce_XMLAddition")>
    Public Sub ce_XMLAddition()
        If (IsRegisteredNo30Day("Many Areas") <> 2) Then
            Exit Sub
        End If

        QuantityReport.RunCommand()

    End Sub

    ''' <summary>
    ''' Expects a corridor ObjectId followed by a link code. Returns the string "DatumList" and then
    ''' one list that holds a sub-list of 3D points from LinkPointsSOE for each CorridorLinkData.
    ''' With two links of two points each, LISP sees ("DatumList" ((p1 p2) (p3 p4))). Any exception
    ''' is written to the command line and the function falls through to return nil.
    ''' </summary>
    <LispFunction("NET_SeldadorGetCorridorStationOffsetElevationPoints")>
    Public Shared Function CET_GetCorridorStationOffsetElevationPoints(args As ResultBuffer) As ResultBuffer

        Try

            Dim entitylist As List(Of TypedValue) = args.AsArray().ToList

            Dim corridorId = DirectCast(entitylist(0).Value, ObjectId)
            Dim LinkCode = entitylist(1).Value.ToString

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

            ' ObjectId.GetObject needs this top transaction. Disposing it without a commit aborts
            ' it, and nothing here modifies the drawing.
            Using tr As Transaction = db.TransactionManager.StartTransaction

                ' TryCast yields Nothing when the id is not a Corridor.
                Dim civilCorridor As Corridor = TryCast(corridorId.GetObject(OpenMode.ForRead), Corridor)

                Dim SeldadorCorridorLinkCode As List(Of CorridorLinkData) = civilCorridor.GetCorridorLinkCodes(LinkCode)

                Dim returnbuffer As ResultBuffer
                returnbuffer = Nothing
                returnbuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "DatumList"))

                ' This outer RTLB, together with the RTLE after the loop, wraps every link. Each
                ' link also gets its own RTLB/RTLE pair, so its points stay grouped.
                returnbuffer.Add(New TypedValue(RTLB))

                For Each linklist As CorridorLinkData In SeldadorCorridorLinkCode


                    returnbuffer.Add(New TypedValue(RTLB))

                    For Each point3d In linklist.LinkPointsSOE
                        returnbuffer.Add(New TypedValue(RT3DPOINT, point3d))
                    Next

                    returnbuffer.Add(New TypedValue(RTLE))

                Next

                returnbuffer.Add(New TypedValue(RTLE))

                ' Returning inside Using still disposes the transaction.
                Return returnbuffer

            End Using
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ControlChars.Lf + ex.Message)
        End Try

        Return New ResultBuffer(New TypedValue(RTNIL))

    End Function

#Region "Library calls"

    ''' <summary>
    ''' Non-Shared LISP function, so AutoCAD calls it on a per-document instance of the class. Reads
    ''' the first value as CorridorID and an optional second value as point codes, which default to
    ''' an empty string when UBound shows only one element. Returns whatever
    ''' ceCorridor.GetCorridorFeatureLinePoints builds.
    ''' </summary>
    <LispFunction("ce_CorridorPointList")>
    Function ce_CorridorPointList(args As ResultBuffer) As ResultBuffer
        Dim returnresult As New ResultBuffer
        Dim tvalue As TypedValue
        Dim CorridorID As String
        Dim PointCodes As String

        tvalue = args.AsArray(0)
        CorridorID = tvalue.Value
        If UBound(args.AsArray) > 0 Then
            tvalue = args.AsArray(1)
            PointCodes = tvalue.Value
        Else
            PointCodes = ""
        End If

        returnresult = ceCorridor.GetCorridorFeatureLinePoints(CorridorID, PointCodes)

        Return returnresult

    End Function
    ''' <summary>
    ''' Handles its arguments the same way as ce_CorridorPointList and delegates to
    ''' ceCorridor.GetCorridorStations.
    ''' </summary>
    <LispFunction("ce_CorridorStations")>
    Function ce_CorridorStations(args As ResultBuffer) As ResultBuffer
        Dim returnresult As New ResultBuffer
        Dim tvalue As TypedValue
        Dim CorridorID As String
        Dim PointCodes As String

        tvalue = args.AsArray(0)
        CorridorID = tvalue.Value
        If UBound(args.AsArray) > 0 Then
            tvalue = args.AsArray(1)
            PointCodes = tvalue.Value
        Else
            PointCodes = ""
        End If

        returnresult = ceCorridor.GetCorridorStations(CorridorID, PointCodes)

        Return returnresult

    End Function

    ''' <summary>
    ''' The station is the required third argument, and with UBound below 2 the function returns nil
    ''' before calling ceCorridor. Point codes still default to empty when missing, but the station
    ''' check then fails, so three arguments are needed to get a result.
    ''' </summary>
    <LispFunction("ce_CorridorPointListByStation")>
    Function ce_CorridorPointListByStation(args As ResultBuffer) As ResultBuffer
        Dim returnresult As New ResultBuffer
        Dim tvalue As TypedValue
        Dim CorridorID As String
        Dim PointCodes As String
        Dim station As Double
        tvalue = args.AsArray(0)
        CorridorID = tvalue.Value
        If UBound(args.AsArray) > 0 Then
            tvalue = args.AsArray(1)
            PointCodes = tvalue.Value
        Else
            PointCodes = ""
        End If
        If UBound(args.AsArray) > 1 Then
            tvalue = args.AsArray(2)
            station = tvalue.Value
        Else
            Return Nothing
        End If
        returnresult = ceCorridor.GetCorridorFeatureLinePointsByStation(CorridorID, PointCodes, station)

        Return returnresult

    End Function

#End Region
    ''' <summary>
    ''' Exports corridor point and link data to an Excel workbook. The arguments by position are: 0
    ''' corridor ObjectId, 1 EOS codes, 2 BlvdBreak, 3 DitchIn, 4 DayFill, 5 DitchOut, 6 DayLit, 7
    ''' Xfall link codes, and an optional 8 output path. These positions do not follow the order of
    ''' the variable declarations. Each failure stage returns its own message string, success
    ''' returns "Success", and other exceptions return nil.
    ''' </summary>
    <LispFunction("NET_SeldadorTableFromCorridor")>
    Public Shared Function CET_GetTableFromCorridor(args As ResultBuffer) As ResultBuffer

        Try

            Dim entitylist As List(Of TypedValue) = args.AsArray().ToList

            Dim corridorId As ObjectId
            Dim pointCodes As String
            Dim pointCodesBlvdBreak As String
            Dim pointCodesDitchOut As String
            Dim pointCodesDitchIn As String
            Dim pointCodesDayLit As String
            Dim pointCodesDayFill As String
            Dim pointCodesXfall As String
            Dim PathandFile As String

            ' Fewer than eight elements, or a first element that is not an ObjectId, lands in this
            ' Catch and returns the conversion message.
            Try
                corridorId = DirectCast(entitylist(0).Value, ObjectId)
                pointCodes = entitylist(1).Value
                pointCodesBlvdBreak = entitylist(2).Value
                pointCodesDitchIn = entitylist(3).Value
                pointCodesDayFill = entitylist(4).Value
                pointCodesDitchOut = entitylist(5).Value
                pointCodesDayLit = entitylist(6).Value
                pointCodesXfall = entitylist(7).Value
            Catch
                Return New ResultBuffer(New TypedValue(RTSTR, "Error Converting passed values."))
            End Try

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim civilCorridor As Corridor = TryCast(corridorId.GetObject(OpenMode.ForRead), Corridor)

                ' Without a ninth argument the workbook goes beside the drawing: an
                ' OriginalFileName of C:\jobs\road.dwg becomes C:\jobs\road.xlsx.
                If entitylist.Count > 8 Then
                    PathandFile = entitylist(8).Value
                Else
                    PathandFile = System.IO.Path.ChangeExtension(db.OriginalFileName, ".xlsx")
                End If

                Dim export As New CorridorExportToExcel


                Try


                    ' Each category is a comma-separated list, and every code in it is looked up
                    ' separately with its points appended. So "EOS,EOP" adds the EOS points and
                    ' then the EOP points. Split does not trim, so spaces around commas become
                    ' part of a code. An empty string skips the category.
                    If Not String.IsNullOrEmpty(pointCodes) Then
                        Dim plist As List(Of String) = pointCodes.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_A_EOSPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If


                    If Not String.IsNullOrEmpty(pointCodesDitchOut) Then
                        Dim plist As List(Of String) = pointCodesDitchOut.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_B2_DitchOutPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If

                    If Not String.IsNullOrEmpty(pointCodesDitchIn) Then
                        Dim plist As List(Of String) = pointCodesDitchIn.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_B1_DitchInPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If

                    If Not String.IsNullOrEmpty(pointCodesBlvdBreak) Then
                        Dim plist As List(Of String) = pointCodesBlvdBreak.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_A_BlvdBreakPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If

                    If Not String.IsNullOrEmpty(pointCodesDayLit) Then
                        Dim plist As List(Of String) = pointCodesDayLit.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_C_DaylightCutPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If

                    If Not String.IsNullOrEmpty(pointCodesDayFill) Then
                        Dim plist As List(Of String) = pointCodesDayFill.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.Corridor_B1_DaylightFillPtList.AddRange(civilCorridor.GetCorridorPointCodes(pcode))

                        Next
                    End If

                    ' Cross-fall codes are link codes rather than point codes, so they go through
                    ' GetCorridorLinkCodes into CorridorXFallLinks.
                    If Not String.IsNullOrEmpty(pointCodesXfall) Then
                        Dim plist As List(Of String) = pointCodesXfall.Split(CChar(",")).ToList

                        For Each pcode In plist

                            export.CorridorXFallLinks.AddRange(civilCorridor.GetCorridorLinkCodes(pcode))

                        Next
                    End If

                Catch


                    ' Any failure while collecting data returns before the workbook is opened, so
                    ' nothing is written.
                    Return New ResultBuffer(New TypedValue(RTSTR, "Error getting corridor data."))

                End Try

                ' Runs only after every category list has been filled, so it sees the complete
                ' data before anything is written.
                export.CollectStationList()

                ' Opens the workbook, then writes the headers, then the station rows, in that
                ' order. An exception is echoed to the command line and reported as the export
                ' error.
                Try
                    export.OpenExcel(PathandFile)
                    export.WriteHeaderValues()
                    export.WriteStationValues()
                Catch ex As Exception
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ControlChars.Lf + ex.Message)
                    Return New ResultBuffer(New TypedValue(RTSTR, "Error exporting to Excel."))
                End Try

                Dim returnbuffer As ResultBuffer
                returnbuffer = Nothing
                returnbuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Success"))
                Return returnbuffer

            End Using
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ControlChars.Lf + ex.Message)
        End Try

        Return New ResultBuffer(New TypedValue(RTNIL))

    End Function

    ''' <summary>
    ''' Gated on "Profile Tools". q_GridInit runs first, and the dialog opens only if qGL_Profile is
    ''' set by then; otherwise the command ends without showing anything. An OK result has no
    ''' follow-up here. Exceptions appear in a message box, and Finally disposes the form on every
    ''' path.
    ''' </summary>
    <CommandMethod("ceProfileEditor")>
    Public Sub ce_frmPprofileEdit()
        If (IsRegisteredNo30Day("Profile Tools") <> 2) Then
            Exit Sub
        End If

        Dim frm As New frmProfileEdit

        Try
            frm.q_GridInit()

            If Not frm.qGL_Profile Is Nothing Then
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

                End If
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            frm.Dispose()
            frm = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes one XData string through the COM API. It requires exactly three arguments (UBound 2):
    ''' an entity ObjectId, an application name and a string; anything else, or a nil id, returns
    ''' nil. It returns nil in every case, including after a successful write.
    ''' </summary>
    <LispFunction("CE_ExtendedData")>
    Public Shared Function CE_ExtendedData(args As ResultBuffer) As ResultBuffer
        If (args Is Nothing) OrElse (UBound(args.AsArray, 1) <> 2) OrElse args.AsArray(0).Value Is Nothing Then
            Return Nothing
        Else
            Dim objectId = CType(args.AsArray(0).Value, ObjectId)
            Dim appName As String = args.AsArray(1).Value
            Dim XDatatoWrite As String = args.AsArray(2).Value

            Dim Values(1) As Object
            Dim ValueType(1) As Short

            ' Get the COM applications
            Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
            Dim aeccApp As Autodesk.AECC.Interop.UiLand.AeccApplication = ceApp.AeccCOMApp
            Dim aeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = aeccApp.ActiveDocument

            ' The COM lookup takes the object id as an integer, so the managed ObjectId is
            ' converted to Int64 through OldIdPtr.
            Dim acadObj As Object = aeccDoc.ObjectIdToObject(objectId.OldIdPtr.ToInt64)
            Dim AcobjConnect As AcSp.AcadObject

            ' Objects that do not come back as an AcadObject end the call without writing.
            If TypeOf acadObj Is AcSp.AcadObject Then
                AcobjConnect = DirectCast(acadObj, AcSp.AcadObject)
            Else
                Return Nothing
            End If

            ' DXF group code 1001 marks the application name and 1000 marks a string, so the XData
            ' holds the app name followed by one string value.
            Values(0) = appName
            ValueType(0) = 1001
            Values(1) = XDatatoWrite
            ValueType(1) = 1000

            ' SetXData takes the parallel type and value arrays, each declared with upper bound 1
            ' and so holding two entries.
            AcobjConnect.SetXData(ValueType, Values)



        End If


        Return Nothing
    End Function

End Class
