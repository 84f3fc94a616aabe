Option Compare Text
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime.DynamicLinker
Imports Autodesk.AECC.Interop
Imports ManagedMapApi
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.Aec.Interop
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Windows
Imports System.Runtime.InteropServices
Imports Autodesk.Civil

Imports CivSurface = Autodesk.Civil.DatabaseServices.TinSurface
Imports CivApp = Autodesk.Civil.ApplicationServices.CivilApplication
Imports DatabaseServices = Autodesk.AutoCAD.DatabaseServices
Imports ApplicationServices = Autodesk.AutoCAD.ApplicationServices
Imports Core = Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.Gis.Map.Utilities
Imports Autodesk.AutoCAD.Customization
Imports System.Linq
Imports Autodesk.Civil.DynamicSection
Imports Autodesk.AutoCAD.ApplicationServices.Core

Partial Public Class CivilEssentialsEntryPoint

    '*************************************************************************************************************************
    '****************************************    AutoCAD Lisp Functions    ***************************************************
    '*************************************************************************************************************************
#Region "Lisp Function"

#Region "  Defined Constants  "
    ''' <summary>
    ''' AutoLISP result type codes as they appear in a ResultBuffer: RTLB and RTLE open and close a
    ''' list, RTT and RTNIL are the Lisp T and nil atoms, RTREAL is a real and RTNONE carries no
    ''' value. The list parsers below find nesting only through RTLB and RTLE.
    ''' </summary>
    Public Const RTNONE As Integer = 5000
    Public Const RTREAL As Integer = 5001
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019
    Public Const RTT As Integer = 5021
#End Region
#Region "Lookup Spanning Pipes Starting at a Manhole"
    ''' <summary>
    ''' Takes a start structure name and, optionally, an end structure name. On success the buffer
    ''' holds the start structure's ObjectId tagged "StartStructure", followed by whatever
    ''' GetPipeSpanWithNullStructures adds. It returns Nothing (nil to Lisp) when a name argument is
    ''' nil or the start structure is not found. On an exception it appends "Error: " and the
    ''' message after any entries already added.
    ''' </summary>
    <LispFunction("ce_pipeSpanningDownStream")> _
Public Function ce_pipeSpanningDownStream(ByVal args As ResultBuffer) As ResultBuffer
        Dim aa_Tvstructurename As TypedValue
        Dim aa_Tvendstructurename As TypedValue
        Dim aa_ReturnBuffer As New ResultBuffer
        Dim bl_UseEndStructure As Boolean = False

        Try
            aa_Tvstructurename = args.AsArray(0)
            If aa_Tvstructurename.Value Is Nothing Then Return Nothing
            ' Only exactly two arguments turns on the end-structure mode; with three or more,
            ' everything after the first is ignored and the open-ended span is returned.
            If args.AsArray.GetUpperBound(0) = 1 Then
                aa_Tvendstructurename = args.AsArray(1)
                If aa_Tvendstructurename.Value Is Nothing Then Return Nothing
                bl_UseEndStructure = True
            End If

            If UBound(args.AsArray) >= 0 Then
                ' The transaction is never committed, so disposing it at End Using aborts it; the
                ' lookup only reads the drawing.
                Using trans As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                    'Get the start structure
                    Dim st_structurename As String = CStr(aa_Tvstructurename.Value)
                    Dim lo_CivilDocument As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
                    Dim lo_Startstructure As Autodesk.Civil.DatabaseServices.Structure
                    lo_Startstructure = lo_CivilDocument.GetStructureByName(st_structurename)
                    If lo_Startstructure = Nothing Then
                        Return Nothing
                    End If
                    If bl_UseEndStructure = True Then
                        'An End Structure was Passed, so Move all of the structures between the two into the result buffer
                        Dim st_endstructurename As String = CStr(aa_Tvendstructurename.Value)
                        Dim lo_Endstructure As Autodesk.Civil.DatabaseServices.Structure
                        lo_Endstructure = lo_CivilDocument.GetStructureByName(st_endstructurename)

                        ' If the end name does not resolve, nothing is added and the empty buffer
                        ' is returned rather than Nothing.
                        If lo_Endstructure <> Nothing Then
                            ceResultBuffer.AddObjectToResult(aa_ReturnBuffer, "StartStructure", lo_Startstructure.ObjectId)

                            StructureExtensions.GetPipeSpanWithNullStructures(lo_Startstructure, lo_Endstructure, aa_ReturnBuffer, 1, False)
                        End If

                    Else
                        ceResultBuffer.AddObjectToResult(aa_ReturnBuffer, "StartStructure", lo_Startstructure.ObjectId)
                        StructureExtensions.GetPipeSpanWithNullStructures(lo_Startstructure, aa_ReturnBuffer, 1, False)

                    End If
                    Return aa_ReturnBuffer
                End Using
            End If
        Catch ex As System.Exception
            ceResultBuffer.AddStringToResult(aa_ReturnBuffer, "Error: ", ex.Message)
            Return aa_ReturnBuffer
        End Try
        Return Nothing
    End Function
#End Region
#Region "Pipe Thickness Table"
    ''' <summary>
    ''' Lisp passes a list of rows, each row a list of strings, as the first argument, and the rows
    ''' fill the thickness form's grid. When the user leaves with OK, the edited table comes back in
    ''' the same list-of-lists shape; otherwise the result is nil.
    ''' </summary>
    <LispFunction("CE_PipeThicknessTable")> _
    Public Function ce_PipeThicknessTable(ByVal args As ResultBuffer) As ResultBuffer

        'Turn the frmPipeThickness table form and move the data into it
        Dim ThicknessForm As New frmPipeThcknessTable
        Dim aa_Array(,) As String

        Dim ui As Integer = 0
        ' Parsing starts at index 0, so the first argument must be the opening RTLB of the table;
        ' a mismatch shows a message and leaves DataArray as Nothing.
        aa_Array = Me.MoveResultBufferListTo2DimensionalStringArray(args, ui)
        ThicknessForm.DataArray = aa_Array

        ShowModalDialog(ThicknessForm)

        Dim aa_Result As ResultBuffer = Nothing
        ' Only an OK exit returns the edited table; any other exit method returns Nothing, which
        ' Lisp receives as nil.
        If ThicknessForm.ExitMethod = "OK" Then
            aa_Result = Me.Move2DimensionalStringArraytoResultBuffer(ThicknessForm.DataArray)
        End If
        ' Disposal comes only after DataArray has been copied into the result, since the buffer is
        ' built from that form property.
        ThicknessForm.Dispose()
        Return aa_Result
    End Function
#End Region
#Region "No Longer Used Excel Connection"
    ''' <summary>
    ''' Opens the export form modally only when the first argument matches a fixed string; every
    ''' path returns Nothing, so Lisp always gets nil.
    ''' </summary>
    <LispFunction("NET_SeldadorExportPipesToExcel_OLD")>
    Public Shared Function CET_ExportPipesToExcel(ByVal args As ResultBuffer)
        Dim frmMyForm As New frmExportToExcel
        Dim tv As TypedValue = args.AsArray(0)

        If tv.Value <> "!Seldador0R0CKS#" Then Return Nothing
        ShowModalDialog(frmMyForm)
        frmMyForm.Dispose()
        frmMyForm = Nothing
        Return Nothing
    End Function
#End Region

#Region "Dictionary Entry Change to Keep Updating This Form"
    ''' <summary>
    ''' Opens the export form modeless, prefilled from settings saved in the drawing's named
    ''' dictionary, and returns nil to Lisp immediately. Specific exception messages raised while
    ''' preparing or showing the form are turned into longer error boxes.
    ''' </summary>
    <LispFunction("NET_SeldadorExportPipesToExcel")>
    Public Shared Function CET_ExportPipesToExcelRestart(ByVal args As ResultBuffer)
        Dim myForm As New frmExportToExcel

        Dim sCurrentFileName As String = Core.Application.DocumentManager.MdiActiveDocument.Database.Filename
        ' Registration under the active drawing's file name happens before any loading, so the
        ' form stays registered even when loading throws below.
        ImportExportToExcelFormWatcher.AddFormToDictionary(sCurrentFileName, myForm)

        Try
            GetDrawingInformationAndPrepForm(myForm) 'Check for database changes and load dictionary text boxes.
            ' Modeless with the main window as owner: this call returns while the form stays open,
            ' so nothing the user does in it reaches the Lisp result.
            ShowModelessDialog(Core.Application.MainWindow.Handle, myForm, False)
            ' Resizing is done only after the form has been shown.
            myForm.ForceResize() 'Make sure the form looks right.
        Catch ex As System.Exception
            ' Errors are matched on their exact message text, with case ignored. Any other
            ' exception is shown as it is.
            Select Case ex.Message
                Case "Alignment Name Different" : Util.MessageBoxError("Connected pipes joined by null structure possess different alignments.")
                Case "Diameter Different" : Util.MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
                Case "Height Different" : Util.MessageBoxError("Connected pipes joined by null structure possess different heights.")
                Case "Wall Thickness Different" : Util.MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
                Case "Has Duplicate Area XData" : Util.MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
                Case Else : Util.MessageBoxError(ex.Message)
            End Select
        End Try

        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Restores the last export setup from four "Civil Essentials" dictionary entries. If any entry
    ''' is missing, the form is left untouched. Otherwise the file name and network are applied and
    ''' the pipe lists are loaded, and the form jumps to its last tab only when both saved worksheet
    ''' names are found in their combo boxes.
    ''' </summary>
    Private Shared Sub GetDrawingInformationAndPrepForm(ByRef o_form As frmExportToExcel)
        Dim ts_ExcelFileName As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "ExcelFileName")
        Dim ts_WorkSheetName As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "WorksheetName")
        Dim ts_WorkSheetNameFamilies As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "WorkSheetNameFamilies")
        Dim ts_NetworkName As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "SelectedNetwork")

        'Check for nulls before continuing.  If any settting info is not in the dictionary, stop.
        If ts_ExcelFileName Is Nothing Or ts_WorkSheetName Is Nothing Or ts_WorkSheetNameFamilies Is Nothing Or ts_NetworkName Is Nothing Then Exit Sub

        ' Only the first value of each stored entry is used.
        Dim sFileName As String = ts_ExcelFileName.AsArray(0).Value
        Dim sNetworkName As String = ts_NetworkName.AsArray(0).Value
        Dim sWorksheetName As String = ts_WorkSheetName.AsArray(0).Value
        Dim sWorksheetNameFamilies As String = ts_WorkSheetNameFamilies.AsArray(0).Value
        o_form.txtExcelFile.Text = sFileName
        o_form.AssignPipeNetwork(sNetworkName)
        o_form.ListSelectedPipes()
        o_form.LoadSelectPipeListForExport()
        ' FindStringExact ignores case and gives -1 when no item matches, for example when the
        ' saved worksheet is absent from the list the form now shows.
        Dim NetworkNameIndex As Integer = o_form.cboWorksheetName.FindStringExact(sWorksheetName)
        Dim NetworkNameIndexFamilies As Integer = o_form.cboWorkSheetNameFamilies.FindStringExact(sWorksheetNameFamilies)
        If NetworkNameIndex = -1 Or NetworkNameIndexFamilies = -1 Then
            Exit Sub 'Not saved into the dictionary
        Else
            ' When both names are found, the form jumps to the last tab and ShouldMakeLarge is
            ' cleared. If either is missing, the tab and ShouldMakeLarge keep whatever values the
            ' form already has.
            o_form.SetLastTab()
            o_form.ShouldMakeLarge = False
        End If

    End Sub

#Region "Check Network Flow Direction"
    ''' <summary>
    ''' Command entry that hands straight over to
    ''' CorrectPipeFlowDirection.CorrectFlowDirectionCommand.
    ''' </summary>
    <CommandMethod("CorrectPipeFlowDirection")>
    Public Sub CorrectFlowDirectionCommand()
        CorrectPipeFlowDirection.CorrectFlowDirectionCommand()
    End Sub
#End Region
#Region "Create New Pipe Network"
    ''' <summary>
    ''' Builds a pipe network from a flat Lisp list: network name, alignment name, two elements that
    ''' are not read, then structure records followed by pipe records. It returns ("Success") after
    ''' CreateNetworks.CreateNetwork runs. It returns ("Error" message) if parsing or creation
    ''' throws, including an index past the end when the list is shorter than a record needs.
    ''' </summary>
    <LispFunction("NET_SeldadorCreateNetwork")>
    Public Shared Function CET_CreateNetwork(ByVal args As ResultBuffer)

        Try
            Dim olo_List As List(Of TypedValue) = args.AsArray.ToList
            ' True while structure records are being read; it turns False once the structure
            ' section's closing RTLE is seen.
            Dim bl_foundStart As Boolean = True
            Dim st_NetworkName As String = olo_List(0).Value.ToString
            Dim st_alignmentName As String = olo_List(1).Value.ToString

            Dim lo_pipesList As New List(Of PipeInformation)
            Dim lo_StructureList As New List(Of StructureInformation)

            ' Changing i inside the loop is how records are stepped over, and the For adds 1 more
            ' on each pass. Example: a first structure name at 4 gives x at 5, y at 6, sump at 7
            ' and rim at 8; element 9 is not read, the check looks at 10, and the next structure
            ' name is read at 11.
            For i As Integer = 4 To olo_List.Count - 1

                If bl_foundStart Then
                    Dim lo_StructureInfo As New StructureInformation
                    lo_StructureInfo.Name = olo_List(i).Value.ToString
                    lo_StructureInfo.dX = olo_List(i + 1).Value.ToString.ToDouble
                    lo_StructureInfo.dY = olo_List(i + 2).Value.ToString.ToDouble
                    lo_StructureInfo.Sump = olo_List(i + 3).Value.ToString.ToDouble
                    lo_StructureInfo.Rim = olo_List(i + 4).Value.ToString.ToDouble
                    lo_StructureList.Add(lo_StructureInfo)

                    ' An RTLE two places after the record's last read value closes the structure
                    ' section, so pipe records follow it.
                    If olo_List(i + 6).TypeCode = RTLE Then
                        bl_foundStart = False
                        ' This extra 2, the 6 below and the loop's 1 move i by 9 places: from a
                        ' name at 11 with RTLE at 17, the first pipe name is read at 20.
                        i = i + 2 'skip the for update segment
                    End If
                    i = i + 6 'this offset + the for i offset 1 (+6)
                Else
                    Dim lo_PipeInfo As New PipeInformation

                    lo_PipeInfo.Name = olo_List(i).Value.ToString
                    lo_PipeInfo.MH_Start = CStr(olo_List(i + 1).Value.ToString)
                    lo_PipeInfo.MH_End = CStr(olo_List(i + 2).Value.ToString)

                    lo_PipeInfo.PipeSize = olo_List(i + 3).Value.ToString.ToDouble
                    lo_PipeInfo.InvStart = olo_List(i + 4).Value.ToString.ToDouble
                    lo_PipeInfo.InvEnd = olo_List(i + 5).Value.ToString.ToDouble
                    lo_PipeInfo.Roughness = olo_List(i + 6).Value.ToString.ToDouble
                    lo_pipesList.Add(lo_PipeInfo)

                    ' Each pipe record spans 9 places: name, start and end structure names, size,
                    ' start and end inverts, roughness, then two places that are not read. A pipe
                    ' name at 20 sends the next one to 29.
                    i = i + 8
                End If
            Next

            ' Nothing is created until every record has been parsed, so a parse failure never
            ' reaches network creation.
            CreateNetworks.CreateNetwork(st_alignmentName, lo_StructureList, lo_pipesList, st_NetworkName)

        Catch ex As System.Exception
            Dim rbError As New ResultBuffer(New TypedValue(RTSTR, "Error"))
            rbError.Add(New TypedValue(RTSTR, ex.Message))
            Return rbError
        End Try
        Dim rbSuccess As New ResultBuffer(New TypedValue(RTSTR, "Success"))

        Return rbSuccess

    End Function
#End Region
#Region "ResultBuffer to Arrays"
    ''' <summary>
    ''' Reads one flat Lisp list starting at index i, which must be RTLB, into a string array.
    ''' Because i is passed by reference and ends one past the closing RTLE, a caller can read
    ''' several lists in sequence.
    ''' </summary>
    Private Function MoveResultBufferListToStringArray(ByVal args As ResultBuffer, ByRef i As Integer) As String()
        Dim j As Integer = 0
        Dim tv As TypedValue = args.AsArray(i)
        If tv.TypeCode <> RTLB Then
            MsgBox("List Start Missing")
            Return Nothing
        End If
        i += 1
        tv = args.AsArray(i)
        ' An empty list still returns a one-element array whose only entry is Nothing.
        Dim sa(0) As String
        ' A list without its RTLE runs off the end of the buffer and throws.
        Do Until tv.TypeCode = RTLE
            ReDim Preserve sa(j)
            sa(j) = tv.Value
            i += 1
            j += 1
            tv = args.AsArray(i)
        Loop
        i += 1
        Return sa
    End Function
    ''' <summary>
    ''' Same walk as the string version, but each value is converted to Double; a missing RTLB
    ''' returns Nothing without a message, and a value that cannot be converted throws.
    ''' </summary>
    Private Function MoveResultBufferListToDoubleArray(ByVal args As ResultBuffer, ByRef i As Integer) As Double()
        Dim j As Integer = 0
        Dim tv As TypedValue = args.AsArray(i)
        If tv.TypeCode <> RTLB Then Return Nothing
        i += 1
        tv = args.AsArray(i)
        Dim da(0) As Double
        Do Until tv.TypeCode = RTLE
            ReDim Preserve da(j)
            da(j) = tv.Value
            i += 1
            j += 1
            tv = args.AsArray(i)
        Loop
        i += 1
        Return da
    End Function

    ''' <summary>
    ''' Fills an array of rank 2, 3 or 4, chosen from the depth that CalculateNumberOfDimensions
    ''' returns in element 99; any other depth returns Nothing. Like the other readers, it advances
    ''' i past the closing RTLE.
    ''' </summary>
    Private Function MoveResultBufferListToMultiDimensionalStringArray(ByVal args As ResultBuffer, ByRef i As Integer) As Object
        Dim a_i_index As Integer() = New Integer(99) {}
        Dim a_o_returnObjects(,) As Object
        Dim a_o_returnObjects3D(,,) As Object
        Dim a_o_returnObjects4D(,,,) As Object
        Dim a_i_dims() As Integer
        Dim a_i_curdim As Integer = -1
        Dim a_tv_Item As TypedValue

        a_tv_Item = args.AsArray(i)
        If a_tv_Item.TypeCode <> RTLB Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        'Calcuate the number of dimensions.  If this is a jagged list
        'return nothing and try to process with lsp commands
        a_i_dims = CalculateNumberOfDimensions(args, i) '99 is max number of dimensions +1

        a_i_curdim = 0
        If a_i_dims(99) = 2 Then
            ReDim a_o_returnObjects(a_i_dims(0), a_i_dims(1))
        ElseIf a_i_dims(99) = 3 Then
            ReDim a_o_returnObjects3D(a_i_dims(0), a_i_dims(1), a_i_dims(2))
        ElseIf a_i_dims(99) = 4 Then
            ReDim a_o_returnObjects4D(a_i_dims(0), a_i_dims(1), a_i_dims(2), a_i_dims(3))
        End If
        While a_i_curdim > -1
            i += 1
            a_tv_Item = args.AsArray(i)
            If a_tv_Item.TypeCode = RTLB Then
                a_i_curdim += 1
            End If
            If a_tv_Item.TypeCode = RTLE Then
                a_i_curdim -= 1
            End If
            If a_tv_Item.TypeCode <> RTLE And a_tv_Item.TypeCode <> RTLB Then
                If a_i_dims(99) = 2 Then
                    a_o_returnObjects(a_i_index(0), a_i_index(1)) = a_tv_Item.Value
                ElseIf a_i_dims(99) = 3 Then
                    a_o_returnObjects3D(a_i_index(0), a_i_index(1), a_i_index(2)) = a_tv_Item.Value
                ElseIf a_i_dims(99) = 4 Then
                    a_o_returnObjects4D(a_i_index(0), a_i_index(1), a_i_index(2), a_i_index(3)) = a_tv_Item.Value
                End If
                a_i_index(a_i_curdim) += 1
            End If
        End While
        i += 1
        If a_i_dims(99) = 2 Then
            Return a_o_returnObjects
        ElseIf a_i_dims(99) = 3 Then
            Return a_o_returnObjects3D
        ElseIf a_i_dims(99) = 4 Then
            Return a_o_returnObjects4D
        End If

    End Function
    ''' <summary>
    ''' Reads a list of rows, each a list of atoms, into a String(,) of rows by columns, advancing i
    ''' past the outer RTLE. Example: ((a b) (c d)) fills (0,0)=a, (0,1)=b, (1,0)=c and (1,1)=d.
    ''' Rows shorter than the longest leave their last cells as Nothing.
    ''' </summary>
    Private Function MoveResultBufferListTo2DimensionalStringArray(ByVal args As ResultBuffer, ByRef i As Integer) As String(,)
        Dim a_ia_index(99) As Integer
        Dim a_ia_dims() As Integer

        Dim a_o_returnObjects(,) As String
        Dim a_i_curdim As Integer = -1
        Dim a_tv_Item As TypedValue

        a_tv_Item = args.AsArray(i)
        If a_tv_Item.TypeCode <> RTLB Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        'Calcuate the number of dimensions.  If this is a jagged list
        'return nothing and try to process with lsp commands
        a_ia_dims = CalculateNumberOfDimensions(args, i) '99 is max number of dimensions +1

        a_i_curdim = 0
        ' A depth of 1 means a list of flat sublists. The dimension entries are element counts, so
        ' 2 rows of at most 3 values become upper bounds (1, 2).
        If a_ia_dims(99) = 1 Then
            ReDim a_o_returnObjects(a_ia_dims(0) - 1, a_ia_dims(1) - 1)
        Else
            MsgBox("MoveResultBufferListTo2DimensionalStringArray - wrong number of dimensions")
            Return Nothing
        End If
        While a_i_curdim > -1   'Loop while have opened "(" without closing ")"
            i += 1
            a_tv_Item = args.AsArray(i)
            ' Opening a row resets its column index to 0.
            If a_tv_Item.TypeCode = RTLB Then
                a_i_curdim += 1
                a_ia_index(a_i_curdim) = 0
            End If
            If a_tv_Item.TypeCode = RTLE Then
                a_i_curdim -= 1
                ' Closing a row moves on to the next row; closing the outer list drops the depth
                ' to -1, which ends the loop.
                If a_i_curdim >= 0 Then
                    a_ia_index(a_i_curdim) = a_ia_index(a_i_curdim) + 1
                End If

            End If
            If a_tv_Item.TypeCode <> RTLE And a_tv_Item.TypeCode <> RTLB Then
                ' Each atom lands at the current row and column, and then the index at the current
                ' depth moves on; inside a row, that index is the column.
                a_o_returnObjects(a_ia_index(0), a_ia_index(1)) = a_tv_Item.Value
                a_ia_index(a_i_curdim) = a_ia_index(a_i_curdim) + 1
            End If
        End While
        ' Steps past the outer RTLE so the caller's index points at whatever follows the table.
        i += 1
        Return a_o_returnObjects

    End Function

    'Move2DimensionalStringArraytoResultBuffer
    'List will be a two dimensional list with list(0) in .bas as the current record, and list(1,0) as the first item in the current record
    Private Function Move2DimensionalStringArraytoResultBuffer(ByVal InputString(,) As String) As ResultBuffer
        Dim ReturnBuffer As New ResultBuffer
        ReturnBuffer.Add(New TypedValue(RTLB, -1))
        For row As Integer = 0 To UBound(InputString, 1)
            ReturnBuffer.Add(New TypedValue(RTLB, -1))
            For col As Integer = 0 To UBound(InputString, 2)
                ReturnBuffer.Add(New TypedValue(RTSTR, InputString(row, col)))
            Next
            ReturnBuffer.Add(New TypedValue(RTLE, -1))
        Next
        ReturnBuffer.Add(New TypedValue(RTLE, -1))
        Return ReturnBuffer
    End Function

    '---------------------------------------------------------------------------------------------------
    Private Function CalculateNumberOfDimensions(ByVal args As ResultBuffer, ByVal i As Integer) As Integer()
        ' Sized to 101 entries so that slot 99 can carry the depth while the lower slots carry
        ' counts.
        Dim a_ia_index(100) As Integer
        Dim a_ia_Dimensions(100) As Integer
        Dim a_i_curdim As Integer = -1
        Dim a_i_maxdim As Integer = -1
        Dim a_tv_Item As TypedValue

        a_tv_Item = args.AsArray(i)
        If a_tv_Item.TypeCode <> RTLB Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        a_i_curdim = 0
        a_i_maxdim = 0

        While a_i_curdim > -1   'Loop while have opened "(" without closing ")"
            i += 1
            a_tv_Item = args.AsArray(i)
            If a_tv_Item.TypeCode = RTLB Then
                ' A sublist counts as one element of its parent before the scan descends into it.
                a_ia_index(a_i_curdim) = a_ia_index(a_i_curdim) + 1
                If a_ia_index(a_i_curdim) > a_ia_Dimensions(a_i_curdim) Then
                    a_ia_Dimensions(a_i_curdim) = a_ia_index(a_i_curdim)
                End If
                a_i_curdim += 1
                a_ia_index(a_i_curdim) = 0
            End If
            If a_tv_Item.TypeCode = RTLE Then
                a_i_curdim -= 1
            End If
            If a_tv_Item.TypeCode <> RTLE And a_tv_Item.TypeCode <> RTLB Then
                a_ia_index(a_i_curdim) = a_ia_index(a_i_curdim) + 1
            End If
            ' Tracks the deepest nesting below the outer list, so a flat list gives 0 and a list
            ' of rows gives 1.
            If a_i_curdim > a_i_maxdim Then
                a_i_maxdim = a_i_curdim
            End If
            ' Skipped once the outer RTLE takes the depth to -1.
            If a_i_curdim >= 0 Then
                If a_ia_index(a_i_curdim) > a_ia_Dimensions(a_i_curdim) Then
                    a_ia_Dimensions(a_i_curdim) = a_ia_index(a_i_curdim)
                End If
            End If
        End While
        a_ia_Dimensions(99) = a_i_maxdim
        Return a_ia_Dimensions
    End Function

#End Region

#Region "Pond - Storage vs Stage"
    <CommandMethod("ce_pondvol")> _
Public Sub PondStageStorage()
        ' Opens the pond stage-storage form only when IsRegistered("Many Areas") returns 2; any
        ' other value exits silently.
        Dim myform As New frmPondStageStorage
        Dim a_s_permissionreturn As Integer = 0

        a_s_permissionreturn = IsRegistered("Many Areas")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If
        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub
    End Sub
#End Region
#Region "Pond - Storage vs Stage - Seldador Express"
    <CommandMethod("ce_pondvol_express")> _
Public Sub PondStageStorageExpress()
        ' Same form as ce_pondvol, gated by a different registration name.
        Dim myform As New frmPondStageStorage
        Dim a_s_permissionreturn As Integer = 0

        a_s_permissionreturn = IsRegistered("Seldador Express")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If
        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Hands the Lisp arguments to the pond form in "DataOnly" mode. It returns whatever Formdata
    ''' holds once the dialog closes, which is the incoming buffer unless the form replaced it.
    ''' </summary>
    <LispFunction("net_pondvol")> _
Public Function net_pondvol(ByVal args As ResultBuffer) As ResultBuffer
        Dim lo_form As New frmPondStageStorage
        Dim lo_resultbuffer As ResultBuffer

        lo_form.Formdata = args
        lo_form.DataOnly_or_Run = "DataOnly"
        ShowModalDialog(lo_form)

        lo_resultbuffer = lo_form.Formdata
        lo_form.Dispose()
        lo_form.Close()
        Return lo_resultbuffer
    End Function

#End Region
#Region "Intersect By Grade"
    <LispFunction("net_intersectbygrade")> _
    Public Function net_intersectbygrade(ByVal args As ResultBuffer) As ResultBuffer
        Dim myform As New frmInstersectByGrade
        Dim lo_resultbuffer As ResultBuffer

        ' The form loads its fields from the Lisp arguments before showing, and SaveFormData is
        ' read only after the dialog closes, so the returned buffer is built from the closed
        ' form's state.
        myform.LoadFormData(args)
        ShowModalDialog(myform)

        lo_resultbuffer = myform.SaveFormData
        myform.Dispose()
        myform.Close()
        Return lo_resultbuffer
    End Function

#End Region
#Region "Rotate Points"
    <LispFunction("net_rotatepoints")> _
Public Function net_rotatepoints(ByVal args As ResultBuffer) As ResultBuffer
        ' Shows the point-rotation form modally.
        Dim myform As New frmRotatePoints
        Dim lo_resultbuffer As ResultBuffer
        ShowModalDialog(myform)
        myform.Dispose()
        myform.Close()
        Return lo_resultbuffer
    End Function

#End Region

#Region "Lot Staying Out"
    <CommandMethod("ce_LotStakeOut")> _
Public Sub ce_LotStakeOut()
        ' Lot stakeout form, opened only when IsRegistered("LayoutTools") returns 2.
        Dim myform As New frmLotStakeout
        Dim a_s_permissionreturn As Integer = 0

        a_s_permissionreturn = IsRegistered("LayoutTools")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If

        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub

    End Sub
#End Region
#Region "Lot Staying Out - Land Point"
    <CommandMethod("lp_LotStakeOut")> _
Public Sub lp_LotStakeOut()
        ' Same lot stakeout form, gated on the "LandPointTools" registration instead.
        Dim myform As New frmLotStakeout
        Dim a_s_permissionreturn As Integer = 0


        a_s_permissionreturn = IsRegistered("LandPointTools")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If

        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub

    End Sub
#End Region
#Region "Road Stakeout"
    <CommandMethod("ce_RoadStakeOut")>
    Public Sub ce_RoadStakeOut()
        ' Road stakeout form, opened only when IsRegistered("LayoutTools") returns 2.
        Dim myform As New frmRoadStakeOut
        Dim a_s_permissionreturn As Integer = 0

        a_s_permissionreturn = IsRegistered("LayoutTools")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If

        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub

    End Sub
#End Region
#Region "Road Stakeout - Land Point"
    <CommandMethod("lp_RoadStakeOut")>
    Public Sub lp_RoadStakeOut()
        ' Same road stakeout form, gated on the "LandPointTools" registration instead.
        Dim myform As New frmRoadStakeOut
        Dim a_s_permissionreturn As Integer = 0


        a_s_permissionreturn = IsRegistered("LandPointTools")
        If a_s_permissionreturn = 2 Then
        Else
            Exit Sub
        End If

        ShowModalDialog(myform)
        myform.Dispose()
        Exit Sub

    End Sub
#End Region
#Region "ET_GridtoGround"
    ''' <summary>
    ''' Returns a Lisp list whose first item is the form's ReturnCode. Only for "OK" does it add, in
    ''' order: the selected source surface, new surface name, offset text, description, layer and
    ''' style as strings; then T or nil for triangles, contours and grid; and finally the grid size
    ''' as a real.
    ''' </summary>
    <LispFunction("NET_GridToGround")> _
Public Function NET_GridToGround(ByVal args As ResultBuffer) As ResultBuffer
        Dim myform_GridToGround As New frmGridToGround
        ShowModalDialog(myform_GridToGround)

        'Return information
        Dim oResults As New ResultBuffer()
        oResults.Add(New TypedValue(RTSTR, myform_GridToGround.ReturnCode))
        If myform_GridToGround.ReturnCode = "OK" Then
            ' These read SelectedItem, so each list and combo box must have a selection when OK is
            ' returned, or the ToString call fails.
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.lstSurface.SelectedItem.ToString))
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.txtSurfaceName.Text))
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.txtOffsetAmount.Text))
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.txtDescription.Text))
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.cboLayer.SelectedItem.ToString))
            oResults.Add(New TypedValue(RTSTR, myform_GridToGround.cboSurfaceStyle.SelectedItem.ToString))
            If myform_GridToGround.chkTriangles.Checked Then

                oResults.Add(New TypedValue(RTT))
            Else
                oResults.Add(New TypedValue(RTNIL))
            End If
            If myform_GridToGround.chkContours.Checked Then

                oResults.Add(New TypedValue(RTT))
            Else
                oResults.Add(New TypedValue(RTNIL))
            End If
            If myform_GridToGround.chkGrid.Checked Then
                oResults.Add(New TypedValue(RTT))
            Else
                oResults.Add(New TypedValue(RTNIL))
            End If
            ' CDbl throws on grid-size text that is not a number, and that exception is not caught
            ' here.
            oResults.Add(New TypedValue(RTREAL, CDbl(myform_GridToGround.txtGridSize.Text)))
        End If

        myform_GridToGround.Dispose()
        myform_GridToGround.Close()
        myform_GridToGround = Nothing
        Return oResults
    End Function
#End Region
#End Region
#Region "New Relationship Object Framework"
#Region " 'Diagnose/Add all the relationship known by the reactors' "
    ''' <summary>
    ''' Add all the relationship known by the reactors
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("CEShowRelationship")>
    Public Sub CE_Show_Relationship()
        ' Lets the user pick entities one at a time and shows each one's relationship details in a
        ' reused dialog.
        Dim ab_Keep_Going As Boolean = True
        Dim myForm As New frmRelationshipDiagnose
        Dim ent As AcadEntity
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor

        Dim myACADAPP As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
        ' The COM document is what turns a picked ObjectId into the COM entity the form is filled
        ' from.
        Dim MyDoc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        ' Pressing Enter or Escape at the prompt, or cancelling the command, ends the loop. After
        ' a pick, the form's PickMore decides whether to continue. Any other status prompts again.
        Do While ab_Keep_Going
            Dim peo As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "Select a entity: ")
            peo.AllowNone = True
            Dim per As PromptEntityResult = ed.GetEntity(peo)
            If per.Status = PromptStatus.None Or per.Status = PromptStatus.Cancel Then
                ab_Keep_Going = False
            ElseIf per.Status = PromptStatus.OK Then
                ' OldIdPtr supplies the native object id that the COM ObjectIdToObject call takes.
                ent = MyDoc.ObjectIdToObject(per.ObjectId.OldIdPtr)
                ' The same form instance is refilled for each pick and is disposed only after the
                ' loop.
                myForm.FillForm(ent)
                ShowModalDialog(myForm)
                ab_Keep_Going = myForm.PickMore

            End If
        Loop
        myForm.Dispose()
        myForm.Close()
        myForm = Nothing
    End Sub
#End Region
#Region "Display a form that shows the queue and checks status"
    <CommandMethod("CERelationshipProcess")>
    Public Sub CERelationshipProcess()
        ' Shows the reactor queue's process form.
        Global_Relationship.myReactorQueue.ShowfrmReactorProcess()
    End Sub
#End Region
#Region "Update the next item in the queue if it's set to 'Update'"
    <CommandMethod("CEUpdateOneRelationshipObject")>
    Public Sub CEUpdateOneRelationshipObject()
        ' Delegates to Global_Relationship.UpdateAnObject.
        Global_Relationship.UpdateAnObject()
    End Sub
#End Region

#End Region
End Class
