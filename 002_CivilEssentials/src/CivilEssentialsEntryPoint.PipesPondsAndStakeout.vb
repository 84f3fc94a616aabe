Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials.civApp
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Linq
Imports CivilEssentials.AdjustLabel

Partial Public Class CivilEssentialsEntryPoint

#Region "ce_NET_Pipe_Editor"

    <LispFunction("NET_SeldadorPipeEditor")>
    Public Function CET_PipeEditor_By_SeldadorSoftware(args As ResultBuffer) As ResultBuffer

        ' The first argument must be a string equal to the fixed word. Otherwise the function
        ' returns Nothing and shows no form. With no arguments at all, AsArray(0) throws.
        Dim SecurityWord As TypedValue = args.AsArray(0)
        If SecurityWord.Value <> "!Seldador0R0CKS#" Then
            Exit Function
        End If

        Dim DrawingNetwork As String = ""

        ' The second argument is an optional network name. When it is absent, the form gets an
        ' empty string.
        If args.AsArray.Count > 1 Then
            DrawingNetwork = args.AsArray(1).Value
        End If

        Dim FormEdit4SelectRun As New frmPipeEdit4SelectRun(DrawingNetwork)
        ' The form is modeless, so this returns to Lisp at once, with Nothing, while the form
        ' stays open.
        Application.ShowModelessDialog(FormEdit4SelectRun)

    End Function

    ''' <summary>
    ''' This command shows the same form as the Lisp entry, but modally and with no network name. It
    ''' is disposed once the user closes it.
    ''' </summary>
    <CommandMethod("CE_PipeEditor")>
    Public Sub CET_PipeEditor_By_SeldadorSoftware()
        'This sub is for testing using CAD Commands during development.
        Dim intAccess As Integer = IsRegisteredNo30Day("PipeTools")
        If intAccess <> 2 Then
            Exit Sub
        End If

        Dim DrawingNetwork As String = ""
        Dim FormEdit4SelectRun As New frmPipeEdit4SelectRun(DrawingNetwork)
        Application.ShowModalDialog(FormEdit4SelectRun)
        FormEdit4SelectRun.Close()
        FormEdit4SelectRun.Dispose()
        FormEdit4SelectRun = Nothing
        Exit Sub

    End Sub

    ''' <summary>
    ''' Only a call with exactly one structure name is handled. Two or more names return Nothing.
    ''' The reply starts with a "StartStructure" entry, followed by whatever the span walk adds.
    ''' </summary>
    <LispFunction("ce_pipeSpanningUpStream")>
    Public Function ce_pipeSpanningUpStream(args As ResultBuffer) As ResultBuffer
        Dim returnBuffer As New ResultBuffer
        Dim argStartStructure As TypedValue
        Try
            'args should be one or two MHNames as strings
            argStartStructure = args.AsArray(0)
            ' A nil name returns Nothing before any transaction is opened.
            If argStartStructure.Value Is Nothing Then Return Nothing
            If UBound(args.AsArray()) = 0 Then
                Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
                ' The transaction is never committed. Disposing it at End Using aborts it, so
                ' reading the span leaves the drawing unchanged.
                Using Transaction As Transaction = db.TransactionManager.StartTransaction

                    Dim StructureName As String = argStartStructure.Value
                    Dim CivilDocument As CivilDocument = CivilApplication.ActiveDocument

                    Dim StartObject As [Structure] = CivilDocument.GetStructureByName(StructureName)
                    ' An unknown structure name falls through and returns Nothing.
                    If StartObject IsNot Nothing Then
                        ceResultBuffer.AddObjectToResult(returnBuffer, "StartStructure", StartObject.ObjectId)
                        ' This call passes True as the last flag. The downstream entry passes
                        ' False to the same method.
                        StartObject.GetPipeSpanWithNullStructures(returnBuffer, 1, True)
                        Return returnBuffer
                    End If

                End Using

            End If

        Catch ex As System.Exception
            ceResultBuffer.AddStringToResult(returnBuffer, "Error: ", ex.Message)
            Return returnBuffer
        End Try
        Return Nothing
    End Function
    <LispFunction("ce_pipeSpanningDownStream")>
    Public Function ce_pipeSpanningDownStream(args As ResultBuffer) As ResultBuffer
        Dim returnBuffer As New ResultBuffer
        Dim argStartStructure, argEndStructure As TypedValue
        Dim EndSpecified As Boolean
        Try
            'args should be one or two MHNames as strings
            EndSpecified = False
            argStartStructure = args.AsArray(0)
            If argStartStructure.Value Is Nothing Then Return Nothing
            ' An end structure is taken only when there are exactly two arguments. With three or
            ' more, the span is read as if no end were given.
            If args.AsArray.GetUpperBound(0) = 1 Then
                argEndStructure = args.AsArray(1)
                ' A nil end name returns Nothing, even though the start name was valid.
                If argEndStructure.Value Is Nothing Then Return Nothing
                EndSpecified = True
            End If
            If UBound(args.AsArray()) >= 0 Then
                Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Transaction As Transaction = db.TransactionManager.StartTransaction

                    Dim StructureName As String = argStartStructure.Value
                    Dim CivilDocument As CivilDocument = CivilApplication.ActiveDocument
                    Dim StartObject As [Structure] = CivilDocument.GetStructureByName(StructureName)
                    If StartObject IsNot Nothing Then
                        If EndSpecified Then
                            StructureName = argEndStructure.Value
                            Dim EndObject As [Structure] = CivilDocument.GetStructureByName(StructureName)
                            ' If the end name is not found, nothing is added, and the empty buffer
                            ' is still returned at the Return below rather than Nothing.
                            If EndObject IsNot Nothing Then
                                ceResultBuffer.AddObjectToResult(returnBuffer, "StartStructure", StartObject.ObjectId)
                                StartObject.GetPipeSpanWithNullStructures(EndObject, returnBuffer, 1, False)
                            End If
                        Else
                            ceResultBuffer.AddObjectToResult(returnBuffer, "StartStructure", StartObject.ObjectId)
                            StartObject.GetPipeSpanWithNullStructures(returnBuffer, 1, False)
                        End If
                        Return returnBuffer
                    End If

                End Using
            End If
        Catch ex As System.Exception
            ceResultBuffer.AddStringToResult(returnBuffer, "Error: ", ex.Message)
            Return returnBuffer
        End Try
        Return Nothing
    End Function
#End Region

#Region "Pay Item Reports"
    ''' <summary>
    ''' The arguments must begin with RTLB at index 0, holding a list of row lists. Only an
    ''' ExitMethod of "OK" returns the edited rows. Any other exit returns Nothing.
    ''' </summary>
    <LispFunction("CE_PipeThicknessTable")>
    Public Function ce_PipeThicknessTable(args As ResultBuffer) As ResultBuffer

        Using frm4Selection As New frmPipeThcknessTable

            '~~~~~~~~~~~~~Get Input From Lisp~~~~~~~~~~~~~~~~
            Dim i As Integer = 0
            ' Example: ((a b) (c d)) becomes a 2 x 2 array, with row 0 = a, b.
            frm4Selection.DataArray = MoveResultBufferListTo2DimensionalStringArray(args, i)

            '~~~~~~~~~~~Show Dialog~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            Application.ShowModalDialog(frm4Selection)

            '~~~~~~~~~~~~~~~Convert Data to Pass to Lisp~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            'If Command was "OK" then export Selected Data
            If frm4Selection.ExitMethod = "OK" Then
                Return (Move2DimensionalStringArraytoResultBuffer(frm4Selection.DataArray))
            End If
        End Using

        'if the Exit Method is Cancel, then exit and return no list.
        Return Nothing

    End Function
#End Region

#Region "NET_CE_ExportPipesToExcel"
    <LispFunction("NET_SeldadorExportPipesToExcel_OLD")>
    Public Shared Function CET_ExportPipesToExcel(args As ResultBuffer)
        Dim form As New frmExportToExcel
        Dim SecurityWord As TypedValue = args.AsArray(0)
        If SecurityWord.Value <> "!Seldador0R0CKS#" Then
            Return Nothing
        End If

        Application.ShowModalDialog(form)

        form.Dispose()
        form = Nothing

        Return Nothing
    End Function
    ''' <summary>
    ''' The form is stored under the active drawing's file path before preparation, so it is
    ''' recorded even if preparation throws.
    ''' </summary>
    <LispFunction("NET_SeldadorExportPipesToExcel")>
    Public Shared Function CET_ExportPipesToExcelRestart(args As ResultBuffer)
        Dim form As New frmExportToExcel
        Dim blah As String = Application.DocumentManager.MdiActiveDocument.Database.Filename
        ImportExportToExcelFormWatcher.AddFormToDictionary(blah, form)
        Try
            Call GetDrawingInformationAndPrepForm(form)
            ' Passing False means the form's size and position are not restored from an earlier
            ' session. ForceResize runs only after the form has been shown.
            Application.ShowModelessDialog(Core.Application.MainWindow.Handle, form, False)
            form.ForceResize()

        Catch ex As System.Exception
            ' Messages are matched by exact text. On any exception the form is not shown, and a
            ' message not listed here is shown as it is.
            If ex.Message = "Alignment Name Different" Then
                Util.MessageBoxError("Connected pipes joined by null structure possess different alignments.")
            ElseIf ex.Message = "Diameter Different" Then
                Util.MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
            ElseIf ex.Message = "Height Different" Then
                Util.MessageBoxError("Connected pipes joined by null structure possess different heights.")
            ElseIf ex.Message = "Wall Thickness Different" Then
                Util.MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
            ElseIf ex.Message = "Has Duplicate Area XData" Then
                Util.MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
            Else
                Util.MessageBoxError(ex.Message)
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads four saved settings from the drawing's "Civil Essentials" dictionary. If any one is
    ''' missing, the form is shown with nothing filled in.
    ''' </summary>
    Private Shared Sub GetDrawingInformationAndPrepForm(ByRef o_form As frmExportToExcel)
        Dim FilePathResultBuffer As ResultBuffer
        Dim wsnamesResultBuffer As ResultBuffer
        Dim FamilySheetResultBuffer As ResultBuffer
        Dim HydraulicNetworkResultBuffer As ResultBuffer

        FilePathResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "ExcelFileName")
        wsnamesResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "WorksheetName")
        FamilySheetResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "WorkSheetNameFamilies")
        HydraulicNetworkResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "SelectedNetwork")

        If FilePathResultBuffer Is Nothing Or wsnamesResultBuffer Is Nothing Or FamilySheetResultBuffer Is Nothing Or HydraulicNetworkResultBuffer Is Nothing Then
            Exit Sub
        End If

        Dim FilePath As String = FilePathResultBuffer.AsArray(0).Value
        Dim wsname As String = wsnamesResultBuffer.AsArray(0).Value
        Dim WorkSheetNameFamilies As String = FamilySheetResultBuffer.AsArray(0).Value
        Dim HydraulicNetwork As String = HydraulicNetworkResultBuffer.AsArray(0).Value

        o_form.txtExcelFile.Text = FilePath
        ' The network is assigned first, because listing the pipes and loading the export list
        ' both follow it.
        o_form.AssignPipeNetwork(HydraulicNetwork)
        o_form.ListSelectedPipes()
        o_form.LoadSelectPipeListForExport()

        Dim wsIndex As Integer = o_form.cboWorksheetName.FindStringExact(wsname)
        Dim FamilyIndex As Integer = o_form.cboWorkSheetNameFamilies.FindStringExact(WorkSheetNameFamilies)

        ' FindStringExact returns -1 when a saved sheet name is not in the list. In that case the
        ' form keeps its current tab and size setting.
        If wsIndex = -1 Or FamilyIndex = -1 Then
            Exit Sub
        End If
        o_form.SetLastTab()
        o_form.ShouldMakeLarge = False

    End Sub
#End Region

#Region "CheckFlowDirection"
    <CommandMethod("CorrectPipeFlowDirection")>
    Public Sub CorrectFlowDirectionCommand()
        CorrectPipeFlowDirection.CorrectFlowDirectionCommand()
    End Sub
#End Region

#Region "CE_Create_Network"
    ''' <summary>
    ''' Expected top-level layout: network name, hydraulic network name, a list of structure lists,
    ''' then a list of pipe lists. Each structure list holds exactly 5 values: name, x, y, sump,
    ''' rim. Each pipe list holds exactly 7 values: name, start structure, end structure, size,
    ''' start invert, end invert, roughness.
    ''' </summary>
    <LispFunction("NET_SeldadorCreateNetwork")>
    Public Shared Function CET_CreateNetwork(args As ResultBuffer)
        Try
            Dim listargs = args.AsArray.ToList
            Dim InStructures As Boolean = True 'This is being used as a way to loop from Structure portion to Pipe Portion of Input List.
            '__________________Set Up Shops________________ 
            Dim PipeNetworkName As String = listargs(0).Value.ToString
            Dim HydraulicNetworkName As String = listargs(1).Value.ToString

            '____List of Pipe and Structures both inputs for creating network____
            Dim Pipes As New List(Of PipeInformation)
            Dim Structures As New List(Of StructureInformation)

            ' Indices 2 and 3 are the RTLB of the structure list and the RTLB of the first
            ' structure, so the first name sits at 4. A wrong value count in any record shifts
            ' every later read.
            For i As Integer = 4 To listargs.Count - 1
                If InStructures Then
                    Dim Structure1 As New StructureInformation
                    Structure1.Name = listargs(i).Value.ToString
                    Structure1.dX = listargs(i + 1).Value.ToString.ToDouble
                    Structure1.dY = listargs(i + 2).Value.ToString.ToDouble
                    Structure1.Sump = listargs(i + 3).Value.ToString.ToDouble
                    Structure1.Rim = listargs(i + 4).Value.ToString.ToDouble
                    Structures.Add(Structure1)
                    ' Index i+5 is the closing RTLE of this structure. Index i+6 is either the
                    ' RTLB of the next structure or the RTLE closing the whole structure list.
                    If listargs(i + 6).TypeCode = RTLE Then
                        'if the value 6 indexes higher is RTLE, move the increment to the pipe section.
                        InStructures = False
                        ' The extra 2 skip the RTLE closing the structure list and the RTLB
                        ' opening the pipe list. Example: when the last structure name is at 18,
                        ' the first pipe name is read at 18 + 6 + 2 + 1 = 27.
                        i += 2
                    End If

                    ' Together with the loop's own step of 1, this moves 7 entries: past RTLE and
                    ' RTLB to the next name. Example: 4 goes to 11.
                    i += 6
                Else
                    Dim Pipe2 As New PipeInformation
                    Pipe2.Name = listargs(i).Value.ToString
                    Pipe2.MH_Start = listargs(i + 1).Value.ToString
                    Pipe2.MH_End = listargs(i + 2).Value.ToString
                    Pipe2.PipeSize = listargs(i + 3).Value.ToString.ToDouble
                    Pipe2.InvStart = listargs(i + 4).Value.ToString.ToDouble
                    Pipe2.InvEnd = listargs(i + 5).Value.ToString.ToDouble
                    Pipe2.Roughness = listargs(i + 6).Value.ToString.ToDouble

                    Pipes.Add(Pipe2)
                    ' Skips the pipe's 7 values plus its RTLE and the next RTLB: 8 here, plus the
                    ' loop step. After the last pipe, the two closing RTLEs end the loop.
                    i += 8
                End If

            Next

            Call CreateNetworks.CreateNetwork(HydraulicNetworkName, Structures, Pipes, PipeNetworkName)



        Catch ex As System.Exception
            ' Any parsing or creation failure is reported to Lisp as "Error" followed by the
            ' exception message text instead of "Success".
            Dim LispReturnBuffer As ResultBuffer = Nothing
            LispReturnBuffer = New ResultBuffer(
                New TypedValue(Convert.ToInt32(LispDataType.Text), "Error"))
            LispReturnBuffer.Add(New TypedValue(Convert.ToInt32(LispDataType.Text), ex.Message))
            Return LispReturnBuffer
        End Try

        ' "Success" is returned only when CreateNetwork finished without throwing.
        Dim LispReturnBuffer2 As ResultBuffer = Nothing
        LispReturnBuffer2 = New ResultBuffer(
                New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))
        Return LispReturnBuffer2
    End Function

#End Region

#Region "WaterDemands"

    ''' <summary>
    ''' This function moves a one dimensional list from a Command Lisp Result Buffer into a String Array.
    ''' The String Array is then returned.  i is used to track which element the Result Buffer should be read next.
    ''' This function will set i to the next value of the Result Buffer after the list.  
    ''' </summary>
    ''' <param name="args">Command Lisp Result Buffer with List to be move into an array.</param>
    ''' <param name="i">Integer used to track which element of the Result Buffer is current.</param>
    ''' <returns>Returns a one dimensional string array once the list has been fully added to the string array.</returns>
    Private Function MoveResultBufferListToStringArray(args As ResultBuffer, ByRef i As Integer) As String()
        'This function loads a one dimensional list from a result buffer to a list called outputArray
        'This function expects that the current entry of Result Buffer Array is an RTLB, it will load items starting i+1
        'When done filling the list, it will point to an RTLE.  i will then be incremented to set to next element.

        Dim Index As Integer = 0
        ' i must point at the RTLB. A list with no closing RTLE makes AsArray(i) run past the end
        ' and throw.
        Dim tempTypedValue As TypedValue = args.AsArray(i)
        Dim outputArray As String()

        'Validate the first entry is an RTLB.  If not, it will return nothing.
        If tempTypedValue.TypeCode <> LispDataType.ListBegin Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        'increment from RTLB and load the value into the array
        i += 1
        tempTypedValue = args.AsArray(i)
        ' An empty list still yields a one-element array whose only entry is Nothing.
        ReDim outputArray(0)
        While tempTypedValue.TypeCode <> LispDataType.ListEnd
            ReDim Preserve outputArray(Index)
            outputArray(Index) = tempTypedValue.Value
            i += 1
            Index += 1
            tempTypedValue = args.AsArray(i)
        End While

        'We have reach the end, increment the value and return. 
        i += 1
        Return outputArray
    End Function

    ''' <summary>
    ''' Same rules as the string version, but with no message box when the RTLB is missing.
    ''' </summary>
    Private Function MoveResultBufferListToDoubleArray(args As ResultBuffer, ByRef i As Integer) As Double()
        'This function loads a one dimensional list from a result buffer to a list called outputArray
        'This function expects that the current entry of Result Buffer Array is an RTLB, it will load items starting i+1
        'When done filling the list, it will point to an RTLE.  i will then be incremented to set to next element.

        Dim Index As Integer = 0
        Dim tempTypedValue As TypedValue = args.AsArray(i)
        Dim outputArray As Double()

        'Validate the first entry is an RTLB.  If not, it will return nothing.
        If tempTypedValue.TypeCode <> LispDataType.ListBegin Then
            Return Nothing
        End If

        'increment from RTLB and load the value into the array
        i += 1
        tempTypedValue = args.AsArray(i)
        ReDim outputArray(0)
        While tempTypedValue.TypeCode <> LispDataType.ListEnd
            ReDim Preserve outputArray(Index)
            ' Each value is converted implicitly to Double, so a non-numeric string throws
            ' InvalidCastException.
            outputArray(Index) = tempTypedValue.Value
            i += 1

            tempTypedValue = args.AsArray(i)
            Index += 1
        End While

        'We have reach the end, increment the value and return.
        i += 1
        Return outputArray
    End Function

    Private Function MoveResultBufferListToMultiDimensionalStringArray(args As ResultBuffer, ByRef i As Integer) As Object
        'This function loads a multi-dimensional list from a result buffer to a list called outputArray
        'This function expects that the current entry of Result Buffer Array is an RTLB, it will load items starting i+1
        'When done filling the list, it will point to an RTLE.  i will then be incremented to set to next element.
        Dim ArrayDimension As Integer() 'This variable will store the number of dimensions to the input list.
        Dim DimensionIndex As Integer() = New Integer(99) {} 'This variable is used by the function as a counter to track which index needs to updated and included in the multi-dimensional array.
        Dim DimCount As Integer = 0 'this variable will be used to track the dimension that you are currently looping in.
        Dim Index As Integer = -1 'this index will be used as a place holder to tag what index you are currently working on.
        Dim tempTypedValue As TypedValue = args.AsArray(i)

        Dim Output2DString(,)
        Dim Output3DString(,,)
        Dim Output4DString(,,,)

        'Validate the first input is a RTLB
        If tempTypedValue.TypeCode <> LispDataType.ListBegin Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        'Calculate the Number of Dimensions for the List to be extracted.
        ArrayDimension = CalculateNumberOfDimensions(args, i)

        'Initialize the loop to fill the array
        Index = 0

        'Redimension the Lists
        If ArrayDimension(99) = 2 Then
            ReDim Output2DString(ArrayDimension(0), ArrayDimension(1))
        ElseIf ArrayDimension(99) = 3 Then
            ReDim Output3DString(ArrayDimension(0), ArrayDimension(1), ArrayDimension(2))
        ElseIf ArrayDimension(99) = 4 Then
            ReDim Output4DString(ArrayDimension(0), ArrayDimension(1), ArrayDimension(2), ArrayDimension(3))
        End If


        Do While Index > -1
            'increment the result buffer index
            i += 1
            tempTypedValue = args.AsArray(i)

            'if we run into a RTLB encrease the index. 
            If tempTypedValue.TypeCode = LispDataType.ListBegin Then
                Index += 1
            End If

            'If we hit and RTLE, reduce the index and go to the next one.
            If tempTypedValue.TypeCode = LispDataType.ListEnd Then
                Index -= 1
            End If

            'if value == RTLE OR RTLB nothing to load, we incremented index appropriately.
            ' if value is something else, we need to load list. 
            If tempTypedValue.TypeCode <> LispDataType.ListEnd And tempTypedValue.TypeCode <> LispDataType.ListBegin Then

                'Move Data into List
                If ArrayDimension(99) = 2 Then
                    Output2DString(DimensionIndex(0), DimensionIndex(1)) = tempTypedValue.Value
                ElseIf ArrayDimension(99) = 3 Then
                    Output3DString(DimensionIndex(0), DimensionIndex(1), DimensionIndex(2)) = tempTypedValue.Value
                ElseIf ArrayDimension(99) = 4 Then
                    Output4DString(DimensionIndex(0), DimensionIndex(1), DimensionIndex(2), DimensionIndex(3)) = tempTypedValue.Value
                End If

                'Update DimensionIndex(TheCurrentDimension)
                DimensionIndex(Index) += 1
            End If
        Loop

        'We have now reach the end, increment the value and return.
        i += 1
        If ArrayDimension(99) = 2 Then
            Return (Output2DString)
        ElseIf ArrayDimension(99) = 3 Then
            Return (Output3DString)
        ElseIf ArrayDimension(99) = 4 Then
            Return (Output4DString)
        End If
    End Function

    ''' <summary>
    ''' This function moves a two dimensional list from a Command Lisp Result Buffer into a String Array.
    ''' The String Array is then returned.  i is used to track which element the Result Buffer should be read next.
    ''' This function will set i to the next value of the Result Buffer after the list.  
    ''' </summary>
    ''' <param name="args">Command Lisp Result Buffer with List to be move into an array.</param>
    ''' <param name="i">Integer used to track which element of the Result Buffer is current.</param>
    ''' <returns>Returns a two dimensional string array once the list has been fully added to the string array.</returns>
    Private Function MoveResultBufferListTo2DimensionalStringArray(args As ResultBuffer, ByRef i As Integer) As String(,)
        'This function loads a Two-dimensional list from a result buffer to a list called outputArray
        'This function expects that the current entry of Result Buffer Array is an RTLB, it will load items starting i+1
        'When done filling the list, it will point to an RTLE.  i will then be incremented to set to next element.


        Dim ArrayDimension As Integer() 'This variable will store the number of dimensions to the input list.
        Dim DimensionIndex As Integer() = New Integer(99) {} 'This variable is used by the function as a counter to track which index needs to updated and included in the multi-dimensional array.
        Dim DimCount As Integer = 0 'this variable will be used to track the dimension that you are currently looping in.
        Dim Index As Integer = -1 'this index will be used as a place holder to tag what index you are currently working on.
        Dim tempTypedValue As TypedValue = args.AsArray(i)

        'Validate the first input is a RTLB
        If tempTypedValue.TypeCode <> LispDataType.ListBegin Then
            MsgBox("List Start Missing")
            Return Nothing
        End If

        'Calculate the Number of Dimensions for the List to be extracted.
        ArrayDimension = CalculateNumberOfDimensions(args, i)

        'Initialize the loop to fill the array
        Index = 0

        'ReDim the two Dimensional Array to store the Data. 
        Dim Output2DString(,) As String
        ' Slot 99 holds the nesting depth below the outer list, so a list of rows gives 1. A flat
        ' list such as (a b) gives 0 and is rejected. Slot 0 is the row count and slot 1 the
        ' longest row.
        If ArrayDimension(99) = 1 Then
            ' Shorter rows leave their trailing cells as Nothing.
            ReDim Output2DString(ArrayDimension(0) - 1, ArrayDimension(1) - 1)
        Else
            MsgBox("MoveResultBufferListTo2DimensionalStringArray - wrong number of dimensions")
            Return Nothing
        End If

        While Index > -1
            'increment the result buffer index
            i += 1
            tempTypedValue = args.AsArray(i)

            'if we run into a RTLB encrease the index. 
            If tempTypedValue.TypeCode = LispDataType.ListBegin Then
                Index += 1
                ' Each new row restarts its column counter at 0.
                DimensionIndex(Index) = 0
            End If

            'If we hit and RTLE, reduce the index and go to the next one.
            If tempTypedValue.TypeCode = LispDataType.ListEnd Then
                Index -= 1
                ' The outer list's closing RTLE drops Index to -1, which ends the loop without
                ' advancing the row.
                If Index >= 0 Then
                    DimensionIndex(Index) += 1
                End If

            End If

            'if value == RTLE OR RTLB nothing to load, we incremented index appropriately.
            ' if value is something else, we need to load list. 
            If tempTypedValue.TypeCode <> LispDataType.ListEnd And tempTypedValue.TypeCode <> LispDataType.ListBegin Then

                'Move Data into List
                Output2DString(DimensionIndex(0), DimensionIndex(1)) = tempTypedValue.Value
                'Update DimensionIndex(TheCurrentDimension)
                DimensionIndex(Index) = DimensionIndex(Index) + 1
            End If

        End While

        'We have now reach the end, increment the value and return.
        i += 1
        Return (Output2DString)
    End Function

    'used to move a 2 Demisional String Array Into a Result Buffer
    Private Function Move2DimensionalStringArraytoResultBuffer(InputString(,) As String) As ResultBuffer
        Dim output2DList As New ResultBuffer

        output2DList.Add(New TypedValue(LispDataType.ListBegin, -1))

        Dim Xindex, YIndex As Integer 'counters to loop down the array. 

        For Xindex = 0 To UBound(InputString, 1)
            output2DList.Add(New TypedValue(LispDataType.ListBegin, -1))
            For YIndex = 0 To UBound(InputString, 2)
                output2DList.Add(New TypedValue(LispDataType.Text, InputString(Xindex, YIndex)))

            Next

            output2DList.Add(New TypedValue(LispDataType.ListEnd, -1))
        Next

        output2DList.Add(New TypedValue(LispDataType.ListEnd, -1))


        Return output2DList
    End Function

    ''' <summary>
    ''' Example: ((a b) (c d e)) gives slot 0 = 2 rows, slot 1 = 3 (the longest row) and slot 99 =
    ''' 1. The array is sized 101 so slot 99 can hold the depth.
    ''' </summary>
    Private Function CalculateNumberOfDimensions(args As ResultBuffer, i As Integer) As Integer()
        'This function calculates the dimensions of the list taken from the result buffer.
        'The Integer array Is sized, 101 to accomidate up to 100 dimensions.

        Dim ArrayDimension(100) As Integer 'This variable will store the number of dimensions to the input list.
        Dim TotalNumberOfDimensions As Integer 'I am planning to have the Total number of dimensions stored in in entry of the arraydimension Array.  (index 99)
        Dim DimensionIndex(100) As Integer 'This variable is used by the function as a counter to track which index needs to updated and included in the multi-dimensional array.
        Dim DimCount As Integer = 0 'this variable will be used to track the dimension that you are currently looping in.
        Dim Index As Integer = -1 'this index will be used as a place holder to tag what index you are currently working on.

        Dim tempTypedValue As TypedValue = args.AsArray(i)

        'Validate the first input is a RTLB
        If tempTypedValue.TypeCode <> LispDataType.ListBegin Then
            MsgBox("List Start Missing")
            Return Nothing
        End If


        'Initialize Loop
        DimCount = 0
        TotalNumberOfDimensions = 0
        While DimCount > -1
            'increment the result buffer index
            i += 1
            tempTypedValue = args.AsArray(i)

            'if we run into a RTLB encrease the DimendionIndex. 
            If tempTypedValue.TypeCode = LispDataType.ListBegin Then
                ' Counts how many sublists have been seen at this depth. The largest count becomes
                ' that depth's size.
                DimensionIndex(DimCount) += 1
                'CAPTURE TOTAL DIMENSIONS
                If DimensionIndex(DimCount) > ArrayDimension(DimCount) Then
                    ArrayDimension(DimCount) = DimensionIndex(DimCount)
                End If
                DimCount += 1

                ' Each new sublist restarts the element count one level deeper.
                DimensionIndex(DimCount) = 0
            End If

            'If we hit and RTLE, reduce the index and go to the next one.
            If tempTypedValue.TypeCode = LispDataType.ListEnd Then
                DimCount -= 1
            End If

            'if value == RTLE OR RTLB nothing to load, we incremented DimensionIndex appropriately.
            ' if value is something else, we need to load list. 
            If tempTypedValue.TypeCode <> LispDataType.ListEnd And tempTypedValue.TypeCode <> LispDataType.ListBegin Then
                'Update DimensionIndex(TheCurrentDimension)
                DimensionIndex(DimCount) += 1
            End If
            If DimCount > TotalNumberOfDimensions Then
                TotalNumberOfDimensions = DimCount
            End If
            'if we ever find that DimCount + 1 has a value that is larger than DimensionIndex(DimCount) Update ArrayDimension Value
            If DimCount >= 0 Then
                If DimensionIndex(DimCount) > ArrayDimension(DimCount) Then
                    ArrayDimension(DimCount) = DimensionIndex(DimCount)
                End If
            End If

        End While
        'Capture the total number of Dimensions, and return to user.
        ArrayDimension(99) = TotalNumberOfDimensions
        Return ArrayDimension

    End Function


#End Region

#Region "Pond Volume Calculator"

    <CommandMethod("ce_pondvol")>
    Public Sub PondStageStorage()
        Dim mForm As New frmPondStageStorage
        ' The dialog opens only when IsRegistered returns 2. Any other value exits without a
        ' message.
        If IsRegistered("Many Areas") <> 2 Then
            Exit Sub
        End If

        Application.ShowModalDialog(mForm)

        mForm.Dispose()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Same dialog as ce_pondvol, but gated by a different registration name.
    ''' </summary>
    <CommandMethod("ce_pondvol_express")>
    Public Sub PondStageStorageExpress()
        Dim mForm As New frmPondStageStorage
        If IsRegistered("Seldador Express") <> 2 Then
            Exit Sub
        End If

        Application.ShowModalDialog(mForm)

        mForm.Dispose()

        Exit Sub

    End Sub

    <LispFunction("net_pondvol")>
    Public Function net_pondvol(args As ResultBuffer) As ResultBuffer
        ' The Lisp arguments are handed to the form unchanged. DataOnly mode is set before the
        ' form is shown.
        Dim mForm As New frmPondStageStorage
        mForm.Formdata = args
        mForm.DataOnly_or_Run = "DataOnly"

        Application.ShowModalDialog(mForm)

        Dim FormData As ResultBuffer
        ' Whatever the form left in Formdata after closing is returned to Lisp.
        FormData = mForm.Formdata


        mForm.Dispose()
        mForm.Close()
        mForm = Nothing

        Return FormData

    End Function
#End Region

#Region "Intersect By Grade"
    <LispFunction("net_intersectbygrade")>
    Public Function net_intersectbygrade(args As ResultBuffer) As ResultBuffer
        Dim Frm As New frmInstersectByGrade
        Dim FormData As ResultBuffer
        ' The form is loaded from the Lisp arguments before it is shown, and its saved data is
        ' read only after it closes.
        Frm.LoadFormData(args)
        Application.ShowModalDialog(Frm)

        FormData = Frm.SaveFormData

        Frm.Dispose()
        Frm.Close()
        Frm = Nothing
        Return FormData
    End Function



#End Region

#Region "Rotate Coordinates"
    <LispFunction("net_rotatepoints")>
    Public Function net_rotatepoints(args As ResultBuffer) As ResultBuffer
        Dim Frm As New frmRotatePoints
        Dim FormData As ResultBuffer

        Application.ShowModalDialog(Frm)

        Frm.Dispose()
        Frm.Close()
        Frm = Nothing
        Return FormData

    End Function
#End Region

#Region "Stake Out Tools"

    ''' <summary>
    ''' The ce_ and lp_ stake-out commands open the same forms. They differ only in the registration
    ''' name checked.
    ''' </summary>
    <CommandMethod("ce_LotStakeOut")>
    Public Sub ce_LotStakeOut()
        Dim Form As New frmLotStakeout
        If IsRegistered("LayoutTools") <> 2 Then
            Exit Sub
        End If

        Application.ShowModalDialog(Form)

        Form.Dispose()

        Exit Sub

    End Sub

    <CommandMethod("lp_LotStakeOut")>
    Public Sub lp_LotStakeOut()
        Dim Form As New frmLotStakeout
        If IsRegistered("ZenveBexTools") <> 2 Then
            Exit Sub
        End If

        Application.ShowModalDialog(Form)

        Form.Dispose()

        Exit Sub

    End Sub

    <CommandMethod("ce_RoadStakeOut")>
    Public Sub ce_RoadStakeOut()
        Dim Form As New frmRoadStakeOut
        If IsRegistered("LayoutTools") <> 2 Then
            Exit Sub
        End If
        Application.ShowModalDialog(Form)

        Form.Dispose()

        Exit Sub

    End Sub

    <CommandMethod("lp_RoadStakeOut")>
    Public Sub lp_RoadStakeOut()
        Dim Form As New frmRoadStakeOut
        If IsRegistered("ZenveBexTools") <> 2 Then
            Exit Sub
        End If
        Application.ShowModalDialog(Form)

        Form.Dispose()

        Exit Sub

    End Sub

#End Region

End Class
