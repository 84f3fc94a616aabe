Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Excel = Microsoft.Office.Interop.Excel
Imports CivilEssentials.CutTypeEnum
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Path

Partial Public Class CivilEssentialsEntryPoint
    Public Const RT3DPOINT As Integer = 5009
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019

    '-Dos Api command
    <LispFunction("CE_ComboList")>
    Public Shared Function DOS_ComboList(ByVal args As ResultBuffer) As ResultBuffer
        If args.AsArray.Length < 3 Then
            Call Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        End If
        'get the title and prompt as the first two args
        Dim Title As String = CStr(args.AsArray()(0).Value)

        Dim Intro As String = CStr(args.AsArray()(1).Value)

        Dim ListItems As New List(Of String)
        ' List items start at index 3 because index 2 must hold the RTLB that opens the quoted
        ' list.
        Dim indx As Integer = 3

        ' A third argument that is not a list is treated as too few arguments.
        If args.AsArray()(2).TypeCode = RTLB Then
            Do While CInt(args.AsArray()(indx).TypeCode) <> RTLE
                ListItems.Add(CStr(args.AsArray()(indx).Value))
                indx = indx + 1
            Loop
        Else
            Call Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        End If

        ' An empty quoted list gives no items to show, so nil is returned.
        If ListItems.Count = 0 Then
            Call Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        End If

        Dim sDefItem As String = ""
        ' The default item is the element right after the closing RTLE. For (CE_ComboList "Gender"
        ' "Select Gender" '("Male" "Female") "Female") the array is title, intro, RTLB, Male,
        ' Female, RTLE, Female; indx stops at 5, the length 7 exceeds 6, so the default is element
        ' 6.
        If args.AsArray.Length > indx + 1 Then
            sDefItem = CStr(args.AsArray()(indx + 1).Value)
        End If


        Dim OBJ As New frmDosListBox(Title, Intro, ListItems, sDefItem, frmDosListBox.ListType.Combo)

        Util.ShowModalDialog(OBJ)

        ' Support both responses from the Combobox (null when escape is selected)
        'ex: (setq Gender (CE_ComboList "Gender" "Select Gender" '("Male" "Female") nil))
        Dim ReturnBuffer = OBJ.ReturnVal
        ' The return value is read before disposing the form.
        OBJ.Dispose()
        Return DirectCast(ReturnBuffer, ResultBuffer)
    End Function

    ''' <summary>
    ''' Returns the current working directory
    ''' </summary>
    <CommandMethod("CurrentWorkDir")>
    Public Shared Sub CurrentWorkDir()

        Util.Print_To_Command_Line(Environment.CurrentDirectory)

    End Sub

    ''' <summary>
    ''' Check if path is a network path
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns>'T' if True. 'nil' if False.</returns>
    <LispFunction("CE_IsNetworkPath")>
    Public Shared Function CE_IsNetworkPath(ByVal args As ResultBuffer) As Boolean
        If args.AsArray.Length < 1 Then
            Call Util.Print_To_Command_Line("; error: too few arguments")
            Return False
        ElseIf args.AsArray.Length > 1 Then
            Call Util.Print_To_Command_Line("; error: too many arguments")
            Return False
        End If

        Dim fpath As String = CStr(args.AsArray()(0).Value)

        Try
            ' Any failure to resolve the root or drive, such as a malformed path, yields False
            ' (nil in LISP) rather than an error.
            Dim root As String = System.IO.Directory.GetDirectoryRoot(fpath)
            Dim drive As New System.IO.DriveInfo(root)
            If drive.DriveType = DriveType.Network Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            Return False
        End Try

    End Function

    '-Subsite manager tool
    <CommandMethod("ce_SubsiteManager")>
    Public Sub ce_SubsiteManager()

        ' Proceeds only when the check returns 2.
        If IsRegisteredNo30Day("Many Areas") <> 2 Then Exit Sub

        Dim fSubsiteManager As New frmSubsiteManager()
        With fSubsiteManager
            .ShowDialog()
            .Close()
            .Dispose()
        End With

    End Sub

    '-Subsite manager tool
    <LispFunction("ceSubsiteManager")>
    Public Shared Sub ceSubsiteManager(ByVal args As ResultBuffer)

        ' Unlike the ce_SubsiteManager command, this LISP entry makes no registration check.
        Dim fSubsiteManager As New frmSubsiteManager()
        With fSubsiteManager
            .ShowDialog()
            .Close()
            .Dispose()
        End With
    End Sub

    '-Corridor report tool
    <CommandMethod("ce_CorridorReport")>
    Public Sub ce_CorridorReport()

        If IsRegisteredNo30Day("Many Areas") <> 2 Then Exit Sub

        Dim fCorridorReport = New frmCorridorReport()

        With fCorridorReport
            Application.ShowModalDialog(fCorridorReport)
            .Close()
            .Dispose()
        End With
    End Sub

    <CommandMethod("ce_XMLAddition")>
    Public Sub ce_XMLAddition()

        If IsRegisteredNo30Day("Many Areas") <> 2 Then Exit Sub

        'Run addition to report command
        QuantityReport.RunCommand()
    End Sub

    ''' <summary>
    ''' returns a datum list of point data
    ''' </summary>
    ''' <param name="args">0-Corridor Object Id, 1-Link Code</param>
    ''' <returns>data in quick edit array format: Station, Offset, Elevation, Point Number List</returns>
    ''' <History>
    ''' Ticket 204  2013-08-29  Phase 5 changes to lisp code
    ''' Ticket 704  2013-10-18  borrowed this code to attempt to get code linked points
    ''' </History>
    <LispFunction("NET_SeldadorGetCorridorStationOffsetElevationPoints")>
    Public Shared Function CET_GetCorridorStationOffsetElevationPoints(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim inputArgs = args.AsArray().ToList()
            Dim corId As ObjectId = inputArgs(0).Value
            Dim lnkCode = inputArgs(1).Value.ToString()
            ' The transaction is only read from and never committed, so disposing it changes
            ' nothing.
            Using t = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim lnks = (TryCast(corId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Corridor)).GetCorridorLinkCodes(lnkCode)
                Dim EO_resultsBuff As ResultBuffer = Nothing
                ' The result has the shape ("DatumList" ((p1 p2 ...) (p1 p2 ...))), with one inner
                ' list of station, offset and elevation points per link.
                EO_resultsBuff = New ResultBuffer(New TypedValue(RTSTR, "DatumList"))
                EO_resultsBuff.Add(New TypedValue(RTLB))
                For Each lnk In lnks
                    EO_resultsBuff.Add(New TypedValue(RTLB))
                    For Each p In lnk.LinkPointsSOE
                        EO_resultsBuff.Add(New TypedValue(RT3DPOINT, p))
                    Next
                    EO_resultsBuff.Add(New TypedValue(RTLE))
                Next
                EO_resultsBuff.Add(New TypedValue(RTLE))
                Return EO_resultsBuff
            End Using
        Catch ex As System.Exception
        End Try
        ' Any failure, such as a non-corridor id or a missing argument, returns nil.
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    ''' <param name="args">0-Corridor Id (kidPtr), 1-Target Feature Line string</param>
    ''' <returns>List of Points in Station Offset Elevation format, with station at ground surface.</returns>
    <LispFunction("ce_CorridorPointList")>
    Public Function ce_CorridorPointList(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As New ResultBuffer
        Dim myArgument As TypedValue
        Dim sCorridor As String
        Dim sTarget As String

        myArgument = args.AsArray()(0)
        sCorridor = CStr(myArgument.Value)
        ' The feature line argument is optional. Without it an empty target string is passed on.
        If UBound(args.AsArray) > 0 Then
            myArgument = args.AsArray()(1)
            sTarget = CStr(myArgument.Value)
        Else
            sTarget = ""
        End If

        Return ceCorridor.GetCorridorFeatureLinePoints(sCorridor, sTarget)
    End Function

    ''' <param name="args">0-Corridor Id (kidPtr), 1-Target Feature Line string</param>
    <LispFunction("ce_CorridorStations")>
    Public Function ce_CorridorStations(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As New ResultBuffer
        Dim myArgument As TypedValue
        Dim sCorridor As String
        Dim sTarget As String

        myArgument = args.AsArray()(0)
        sCorridor = CStr(myArgument.Value)
        If UBound(args.AsArray) > 0 Then
            myArgument = args.AsArray()(1)
            sTarget = CStr(myArgument.Value)
        Else
            sTarget = ""
        End If

        Return ceCorridor.GetCorridorStations(sCorridor, sTarget)

    End Function

    ''' <param name="args">0-Corridor Id (kidPtr), 1-Target Feature Line string, 2-Station we want to find elevation for.</param>
    <LispFunction("ce_CorridorPointListByStation")>
    Public Function ce_CorridorPointListByStation(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As New ResultBuffer
        Dim myArgument As TypedValue
        Dim sCorridor As String
        Dim sTarget As String
        Dim sCLStation As Double


        myArgument = args.AsArray()(0)
        sCorridor = CStr(myArgument.Value)
        If UBound(args.AsArray) > 0 Then
            myArgument = args.AsArray()(1)
            sTarget = CStr(myArgument.Value)
        Else
            sTarget = ""
        End If
        ' The station is required, so fewer than three arguments return nil.
        If UBound(args.AsArray) > 1 Then
            myArgument = args.AsArray()(2)
            sCLStation = CDbl(myArgument.Value)
        Else
            Return Nothing
        End If

        Return ceCorridor.GetCorridorFeatureLinePointsByStation(sCorridor, sTarget, sCLStation)

    End Function

    ''' <summary>
    ''' Export one or more corridor codes to excel
    ''' </summary>
    ''' <param name="args">
    ''' 0-Corridor ObjectId, 
    ''' 1-Comma delimited list of A codes, 
    ''' 2-Comma delimited list of B2 codes, 
    ''' 3-Comma delimited list of B1 codes, 
    ''' 4-Comma delimited list of A blvd codes, 
    ''' 5-Comma delimited list of C daylight codes, 
    ''' 6-Comma delimited list of B1 daylight codes, 
    ''' 7-Comma delimited list of xslope fall links
    ''' 8-(Optional) Exact path of the Excel file
    ''' </param>
    ''' <returns>String "Success" or error message</returns>
    ''' <history>
    ''' 2016-06-15 Added ability to hand a file path to the command call
    ''' </history>
    <LispFunction("NET_SeldadorTableFromCorridor")>
    Public Shared Function CET_GetTableFromCorridor(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim inputArgs = args.AsArray().ToList()
            Dim corId As ObjectId
            Dim A_Codes, B2_Codes, B1_Codes, A_BlvdCodes, F_DaylCodes, G_DaylCodes, XSLope_fallLinks As String
            Dim ExcelFName As String

            ' Any missing or mistyped argument among the first eight returns this message instead
            ' of raising a LISP error.
            Try
                corId = CType(inputArgs(0).Value, ObjectId)
                A_Codes = CStr(inputArgs(1).Value)
                B2_Codes = CStr(inputArgs(2).Value)
                B1_Codes = CStr(inputArgs(3).Value)
                A_BlvdCodes = CStr(inputArgs(4).Value)
                F_DaylCodes = CStr(inputArgs(5).Value)
                G_DaylCodes = CStr(inputArgs(6).Value)
                XSLope_fallLinks = CStr(inputArgs(7).Value)
            Catch
                Return New ResultBuffer(New TypedValue(RTSTR, "Error Converting passed values."))
            End Try

            Dim myExcel As CorridorExportToExcel
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using t = db.TransactionManager.StartTransaction()
                Dim c As Autodesk.Civil.DatabaseServices.Corridor = TryCast(corId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Corridor)
                ' The file path is optional. The first eight arguments must be present or the
                ' conversion above fails.
                If inputArgs.Count > 8 Then
                    ExcelFName = CStr(inputArgs(8).Value)
                Else
                    ' Without a ninth argument the workbook goes next to the drawing, so
                    ' C:\jobs\site.dwg exports to C:\jobs\site.xlsx.
                    ExcelFName = System.IO.Path.ChangeExtension(db.OriginalFileName, ".xlsx")
                End If

                myExcel = New CorridorExportToExcel

                Try
                    'make lists
                    Dim tempList As List(Of String)
                    Dim tmpstr As String
                    ' An empty or missing code string skips that group. Otherwise each
                    ' comma-separated code adds its points to the list.
                    If Not String.IsNullOrEmpty(A_Codes) Then
                        tempList = A_Codes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_A_EOSPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If

                    If Not String.IsNullOrEmpty(F_DaylCodes) Then
                        tempList = F_DaylCodes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_B2_DitchOutPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If

                    If Not String.IsNullOrEmpty(B1_Codes) Then
                        tempList = B1_Codes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_B1_DitchInPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If

                    If Not String.IsNullOrEmpty(B2_Codes) Then
                        tempList = B2_Codes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_A_BlvdBreakPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If

                    If Not String.IsNullOrEmpty(G_DaylCodes) Then
                        tempList = G_DaylCodes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_C_DaylightCutPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If


                    If Not String.IsNullOrEmpty(A_BlvdCodes) Then
                        tempList = A_BlvdCodes.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.Corridor_B1_DaylightFillPtList.AddRange(c.GetCorridorPointCodes(tmpstr))
                        Next
                    End If

                    If Not String.IsNullOrEmpty(XSLope_fallLinks) Then
                        tempList = XSLope_fallLinks.Split(",").ToList()
                        For Each tmpstr In tempList
                            myExcel.CorridorXFallLinks.AddRange(c.GetCorridorLinkCodes(tmpstr))
                        Next
                    End If
                Catch
                    ' A failure while reading any code group stops the export before Excel is
                    ' opened.
                    Return New ResultBuffer(New TypedValue(RTSTR, "Error getting corridor data."))
                End Try

                ' Stations are collected only after every point and link list is filled, since
                ' writing uses that station list.
                myExcel.CollectStationList()

                Try
                    myExcel.OpenExcel(ExcelFName)
                    myExcel.WriteHeaderValues()
                    myExcel.WriteStationValues()
                Catch ex As System.Exception
                    ' The Excel error text goes to the command line, while LISP receives only the
                    ' generic message.
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("" & Chr(10) & ex.Message)
                    Return New ResultBuffer(New TypedValue(RTSTR, "Error exporting to Excel."))
                End Try

                Return New ResultBuffer(New TypedValue(RTSTR, "Success"))
            End Using
        Catch ex As System.Exception
        End Try
        ' Reached only when an error escapes the inner handlers. The caller then gets nil rather
        ' than a message string.
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    <CommandMethod("ceProfileEditor")>
    Public Sub ce_frmPprofileEdit()

        If IsRegisteredNo30Day("Profile Tools") <> 2 Then Exit Sub

        Dim fProfileEdit As New frmProfileEdit()
        Try
            ' The dialog opens only if grid setup found a profile. Otherwise the command ends
            ' quietly.
            fProfileEdit.q_GridInit()
            If Not fProfileEdit.qGL_Profile Is Nothing Then
                fProfileEdit.ShowDialog()
            End If
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Disposal runs on both success and error paths.
            fProfileEdit.Dispose()
            fProfileEdit = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Add XData to Civil 3D Objects.
    ''' Return nil on Success, return error message on fail.
    ''' </summary>
    ''' <param name="args">0-CoglifeID of Object to attach data to, Extended data to be added in the form: 1-"PassMainQTY" 2-"270"</param>
    <LispFunction("CE_ExtendedData")>
    Public Shared Function CE_ExtendedData(ByVal args As ResultBuffer) As ResultBuffer

        'Do #args checks
        If args Is Nothing Then Return Nothing
        ' Exactly three arguments are required: the object id, the application name and the string
        ' value.
        If UBound(args.AsArray()) <> 2 Then Return Nothing

        'VB 0 based indexing
        Dim argumentCogLifeId As TypedValue
        argumentCogLifeId = args.AsArray()(0)
        If argumentCogLifeId.Value Is Nothing Then Return Nothing

        Dim CoglifeID As ObjectId
        CoglifeID = argumentCogLifeId.Value
        Dim myArgument As TypedValue
        Dim App As String
        myArgument = args.AsArray()(1)
        App = CStr(myArgument.Value)

        Dim entstring As String
        myArgument = args.AsArray()(2)
        entstring = CStr(myArgument.Value)

        Dim parameters(0 To 1) As Object
        Dim ptparams(0 To 1) As Short
        Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
        Dim pt As Object = Nothing

        ' The COM document looks objects up by the old 64-bit id pointer, not by the managed
        ' ObjectId.
        pt = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CoglifeID.OldIdPtr.ToInt64()) 'Trying to update to work with TinPoints
        Dim cadpt As Autodesk.AutoCAD.Interop.Common.AcadObject
        ' An id that does not resolve to an AcadObject returns nil without writing any data.
        If TypeOf (pt) Is Autodesk.AutoCAD.Interop.Common.AcadObject Then
            cadpt = DirectCast(pt, Autodesk.AutoCAD.Interop.Common.AcadObject)
        Else
            Return Nothing
        End If
        ' The 1001 application name must come before the 1000 string value, since extended data
        ' groups start with their application name.
        parameters(0) = App : ptparams(0) = 1001
        parameters(1) = entstring : ptparams(1) = 1000
        'e0 is 1001, group code 1000 defines the xdata is of type string,
        cadpt.SetXData(ptparams, parameters)
        ' Always returns nil, whether or not data was written.
        Return Nothing
    End Function

    ''' <summary>
    ''' Add XData to Civil 3D Objects.
    ''' Return nil on Success, return error message on fail.
    ''' </summary>
    ''' <param name="args">0-CoglifeID of Object to attach data to, Extended data to be added in the form: 1-"PassMainQTY" 2-"270"</param>
    <LispFunction("CE_ExtendedData2")>
    Public Shared Function CE_ExtendedData2(ByVal args As ResultBuffer) As ResultBuffer

        'We haven't got an accurate way to tell if a parcel has been added to civil 3d. Accessing the coglifeid fails as we only add the row ID. We always ge row ID 0. (Can we know the rows that have
        'been added to the database)

        'Do #args checks
        If args Is Nothing Then Return Nothing
        ' Exactly three arguments are required: the object id, the application name and the string
        ' value.
        If UBound(args.AsArray()) <> 2 Then Return Nothing

        'VB 0 based indexing
        Dim argumentCogLifeId As TypedValue
        argumentCogLifeId = args.AsArray()(0)
        If argumentCogLifeId.Value Is Nothing Then Return Nothing

        Dim CoglifeID As ObjectId
        CoglifeID = argumentCogLifeId.Value
        Dim myArgument As TypedValue
        Dim App As String
        myArgument = args.AsArray()(1)
        App = CStr(myArgument.Value)

        Dim entstring As String
        myArgument = args.AsArray()(2)
        entstring = CStr(myArgument.Value)

        Dim ptValues(0 To 1) As String
        Dim ptParams(0 To 1) As Short
        Dim CadObj As Autodesk.AutoCAD.Interop.Common.AcadEntity
        CadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CoglifeID.OldIdPtr.ToInt64()) 'Trying to update to work with TinPoints

        ' Same group code order as CE_ExtendedData: application name first, then the string.
        ptParams(0) = 1001
        ptValues(0) = App
        ptParams(1) = 1000
        ptValues(1) = entstring

        CadObj.SetXData(ptParams, ptValues)
        Return Nothing
    End Function

    ''' <summary>
    ''' Place ObjectID into Cogo Point Entity Data for associating Cogopoints with Points. COGO# DESCRIP ELEV CoglifeID
    ''' </summary>
    ''' <param name="args">args(O) = Pointid coglife_ID args(1) = Attachment name args(2) = value to place in entity data</param>
    ''' <returns>Returns ResultBuffer</returns>
    '''<History>
    ''' 2014-02-11 Added documentation
    ''' </History>
    <LispFunction("ce_ldata_put")>
    Public Shared Function ce_ldata_put(ByVal args As ResultBuffer) As ResultBuffer

        ' Argument 0 must be an entity name. Arguments 1 and 2 give the attachment name and the
        ' value passed to WriteXData.
        If args Is Nothing Then Return Nothing
        Dim CoglifeID As Long
        Dim argumentCogLifeId As TypedValue
        argumentCogLifeId = args.AsArray()(0)
        If argumentCogLifeId.Value Is Nothing Then Return Nothing
        Dim objid As ObjectId
        objid = argumentCogLifeId.Value
        CoglifeID = objid.OldIdPtr.ToInt64()
        Dim trypoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CoglifeID)
        Dim AttachmentName As String
        AttachmentName = CStr(args.AsArray()(1).Value)

        Dim IDTAG As String
        IDTAG = CStr(args.AsArray()(2).Value)

        Util.WriteXData(objid, AttachmentName, IDTAG)
        Return Nothing
    End Function


    <LispFunction("CE_SelectCorridorFeatureLine")>
    Public Shared Function CE_SelectCorridorFeatureLine(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As ResultBuffer
        Dim myarg As TypedValue
        Dim frm As New frmSelectCorridorFeatureLine

        If Not args Is Nothing Then
            If UBound(args.AsArray) >= 0 Then
                myarg = args.AsArray()(0)
                ' Only a string first argument sets the selection mode. Other types keep the
                ' form's default.
                If myarg.TypeCode = RTSTR Then
                    frm.SetSelectMode(CStr(myarg.Value))
                End If
            End If
        End If

        Application.ShowModalDialog(frm)

        ' Option Compare Text makes this comparison case-insensitive. Any other exit condition,
        ' such as cancel, returns nil.
        If frm.ExitCondition = "OK" Then
            result = frm.GetCorridorFeatureLinePoints()
        Else
            result = Nothing
        End If


        ' The result is taken before the form is closed and disposed.
        frm.Close()
        frm.Dispose()
        frm = Nothing
        Return result
    End Function

    <LispFunction("CE_SelectProfileDrawTangents")>
    Public Shared Function CE_SelectProfileDrawTangents(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As ResultBuffer
        Dim frm As New frmSelectProfileDrawTangent

        If Not args Is Nothing Then
            frm.SetInitialValues(args)
        End If

        Application.ShowModalDialog(frm)

        ' Option Compare Text makes this comparison case-insensitive. Any other exit condition
        ' returns nil.
        If frm.ExitCondition = "OK" Then
            result = frm.ReturnBuffer
        Else
            result = Nothing
        End If


        frm.Close()
        frm.Dispose()
        frm = Nothing
        Return result
    End Function

End Class
