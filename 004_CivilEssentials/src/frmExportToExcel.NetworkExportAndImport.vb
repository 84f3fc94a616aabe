' Moves pipe network data between the Civil 3D drawing and an Excel worksheet held in the form's
' shared ExcelWorkSheet field. Export walks each pipe run marked for downstream inclusion,
' flattens it with its upstream runs into PipeImportExportItem entries and hands each to
' ExportASinglePipe_Step2, with the shared CurrentExcelRow tracking the write position. Import
' reads the pipe-name column from the start row, rebuilds an item for each named pipe and passes
' it to ImportASinglePipe_Step2, stopping after 51 consecutive rows yield nothing. The cell
' writers and the row search read ExcelWorkSheet, so it must be set from the chosen worksheet
' before they run. Option Compare Text makes every = and <> string test below case-insensitive,
' including pipe-name matches and exception-message checks.
Option Compare Text
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports MapGuidePipeTools
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds up to four structure UDP values into udpTotalValues, passed ByRef so the running totals
    ''' persist across calls, and writes each total to its end-manhole total column at row
    ''' WhereToPutPipeData. A slot is skipped when its column fails Check_Column or its UDP name is
    ''' empty. When TempStructure has the same name as HighStructure, nothing is added but the
    ''' current total is still written: with a total of 12.5 and a structure value of 3 the cell
    ''' gets "15.5", or "12.5" if the names match.
    ''' </summary>
    Private Sub WriteEndManholeTotalUDP(ByRef TempStructure As Autodesk.AECC.Interop.Pipe.AeccStructure,
                                        ByRef WhereToPutPipeData As Integer,
                                        ByRef HighStructure As Autodesk.AECC.Interop.Pipe.AeccStructure,
                                        ByRef udpTotalValues As UDPTotals)
        Dim ExcelCell As String
        Dim HighStructureName As String

        If HighStructure IsNot Nothing Then
            HighStructureName = HighStructure.Name
        Else
            HighStructureName = ""
        End If

        ' With no TempStructure no cell is written and the totals are left as they were.
        If TempStructure IsNot Nothing Then
            If Check_Column(txtEMUDPTotal1) And txtMUDP1name <> "" Then
                ExcelCell = txtEMUDPTotal1 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble()
                SetExcelCell(ExcelCell, udpTotalValues.UDPTotalStructureUDPValue1.ToString())
            End If
            If Check_Column(txtEMUDPTotal2) And txtMUDP2name <> "" Then
                ExcelCell = txtEMUDPTotal2 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble()
                SetExcelCell(ExcelCell, udpTotalValues.UDPTotalStructureUDPValue2.ToString())
            End If
            If Check_Column(txtEMUDPTotal3) And txtMUDP3name <> "" Then
                ExcelCell = txtEMUDPTotal3 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble()
                SetExcelCell(ExcelCell, udpTotalValues.UDPTotalStructureUDPValue3.ToString())
            End If
            If Check_Column(txtEMUDPTotal4) And txtMUDP4name <> "" Then
                ExcelCell = txtEMUDPTotal4 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble()
                SetExcelCell(ExcelCell, udpTotalValues.UDPTotalStructureUDPValue4.ToString())
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the value is numeric and the cell's number format contains "%", the value is divided by
    ''' 100 so the percent display shows the original figure: "25" is stored as 0.25 and shown as
    ''' 25%. Any other value is stored as given and the cell is forced to the "0.00" format.
    ''' </summary>
    Private Sub SetExcelCellPercent(CellName As String, Value As String)
        Dim IsPercentFormat As Boolean = False
        Dim NumberFormat As String = ExcelWorkSheet.Range(CellName).NumberFormat

        If IsNumeric(Value) And NumberFormat.Contains("%") Then
            Dim Dbl As Double = CDbl(Value)
            Value = CStr(CDbl(Value) / 100)
            IsPercentFormat = True
        End If

        ' With chkSkipFormulas checked, a cell that already holds a formula keeps it and is not
        ' written or reformatted.
        If chkSkipFormulas.Checked Then
            If Not CBool(ExcelWorkSheet.Range(CellName).HasFormula) Then
                ExcelWorkSheet.Range(CellName).Value = Value
                If Not IsPercentFormat Then ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
            End If
        Else
            ExcelWorkSheet.Range(CellName).Value = Value
            If Not IsPercentFormat Then ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
        End If

    End Sub

    ''' <summary>
    ''' Writes the value as text; when chkSkipFormulas is checked, cells holding a formula are left
    ''' unchanged.
    ''' </summary>
    Private Sub SetExcelCell(CellName As String, Value As String)

        If chkSkipFormulas.Checked Then
            If Not CBool(ExcelWorkSheet.Range(CellName).HasFormula) Then
                ExcelWorkSheet.Range(CellName).Value = Value
            End If
        Else
            ExcelWorkSheet.Range(CellName).Value = Value
        End If

    End Sub

    ''' <summary>
    ''' Scans the pipe-name column downward from txtStartRow for a cell equal to PipeName. On a
    ''' match it returns True with ReturnedRow set to that row. Otherwise it stops after 11
    ''' consecutive blank cells and returns False with ReturnedRow set to the first row of that
    ''' trailing blank run. Example: start row 5, names in rows 5 to 7, blanks from row 8: the
    ''' counter reaches 11 at row 18, the loop ends, and ReturnedRow is 8.
    ''' </summary>
    Private Function FindAPipeinExcel(ByVal PipeName As String, ByRef ReturnedRow As Integer) As Boolean
        Dim BlankCellCtr As Integer = 0
        Dim CheckingRow As Integer
        Dim QuitRow As Integer = -1
        Dim PipeFound As Boolean = False
        Dim TempExcelVal As String

        ' txtStartRow must hold an integer, because CInt throws otherwise and this method does not
        ' check it.
        CheckingRow = CInt(txtStartRow.Text)
        While PipeFound = False And BlankCellCtr <= 10
            Dim ExcelCell As String = txtPipeName & CStr(CheckingRow)
            TempExcelVal = CStr(ExcelWorkSheet.Range(ExcelCell).Value)
            If TempExcelVal = "" Then
                BlankCellCtr += 1
                ' QuitRow keeps the first blank row of the current blank run and does not move
                ' while the run continues.
                If QuitRow = -1 Then QuitRow = CheckingRow
                CheckingRow += 1
            ElseIf TempExcelVal = PipeName Then
                PipeFound = True
            Else
                CheckingRow += 1
                ' A filled cell resets both the counter and QuitRow, so gaps of up to 10 blank
                ' rows inside the list are scanned past.
                QuitRow = -1
                BlankCellCtr = 0
            End If
        End While

        If PipeFound = False Then
            ReturnedRow = QuitRow
            FindAPipeinExcel = False
        Else
            ReturnedRow = CheckingRow
            FindAPipeinExcel = True
        End If

    End Function

    ''' <summary>
    ''' Selects the worksheet named in cboWorksheetName, keeps the template row for copying, records
    ''' the drawing's unit system, then exports every pipe run whose IncludeAsDownStreamPipeRun is
    ''' set, together with its upstream runs.
    ''' </summary>
    Public Sub qF_ExportSelectedNetworks()

        Dim ExcelWorkSheets As Excel.Sheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = ExcelWorkSheets.Item(cboWorksheetName.Text)

        'grab info for copying rows down.
        If Check_Numeric(txtTemplateRow.Text) Then
            ' TemplateRange is only replaced when the template row is numeric; otherwise it keeps
            ' its earlier value.
            TemplateRange = ExcelWorkSheet.Rows(CInt(txtTemplateRow.Text))
        End If

        If Check_Numeric(txtStartRow.Text) Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If

        ' Meters give "metric"; every other drawing unit gives "imperial".
        If (PipeDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits) = AeccDrawingUnitType.aeccDrawingUnitMeters Then
            MetricOrImperial = "metric"
        Else
            MetricOrImperial = "imperial"
        End If
        Setup_Array_of_Not_Loaded_Pipes()

        ' Replaces the row taken from txtStartRow, so that value only acts as a numeric check and
        ' writing begins at qGL_StartIndexRow.
        CurrentExcelRow = qGL_StartIndexRow

        ' The unique pipes of the whole selection are passed unchanged to every
        ' ExportASinglePipe_Step2 call.
        Dim networkList As List(Of PipeRunPipe) = PipeRun.GetUniquePipeList(SelectedPipesList)
        Dim NeedToInsertALine As Boolean = False
        Dim updTotalValues As New UDPTotals
        updTotalValuesList = New List(Of UDPTotals)
        Dim udpNameValues As New UDPNames
        FillUDPNames(udpNameValues)

        For Each currentPipeRun As PipeRun In qGL_ListOfPipeRuns
            If currentPipeRun.IncludeAsDownStreamPipeRun = True Then 'only if the box has been checked
                currentPipeRunName = currentPipeRun.PipeRunName
                Dim pipeRunList As List(Of PipeImportExportItem) = GetSelectedPipesListAsPipeImportExportItems(currentPipeRun)
                ' Both lists start with every pipe of every item in the run, including those
                ' pulled in from upstream runs.
                If CheckBoxIgnoreNullStructures.Checked Then
                    Dim allConnectedPipesList As New List(Of PipeRunPipe)
                    Dim allUniquePipeList As New List(Of PipeRunPipe)
                    For Each pipeImportExportItem As PipeImportExportItem In pipeRunList
                        allUniquePipeList.AddRange(pipeImportExportItem.ExportPipeGroup)
                        allConnectedPipesList.AddRange(pipeImportExportItem.ExportPipeGroup)
                    Next
                    Try
                        For Each pipeImportExportItem As PipeImportExportItem In pipeRunList
                            ' An item is exported only while its first pipe is still in
                            ' allUniquePipeList. Since that list is handed to GetConnectedPipes
                            ' for each exported item, whatever that call leaves in it decides
                            ' which later items are exported.
                            If allUniquePipeList.Contains(pipeImportExportItem.ExportPipeGroup(0)) Then
                                GetConnectedPipes(pipeImportExportItem, allUniquePipeList, allConnectedPipesList, False)

                                ExportASinglePipe_Step2(pipeImportExportItem, NeedToInsertALine, networkList)

                                ' Only the first item exported after a run break sees
                                ' NeedToInsertALine as True.
                                NeedToInsertALine = False
                            End If
                        Next
                    Catch ex As Exception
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
                            Util.MessageBoxError("Error in command.")
                        End If
                        Exit Sub
                    End Try

                Else
                    For Each pipeImportExportItem As PipeImportExportItem In pipeRunList
                        ExportASinglePipe_Step2(pipeImportExportItem, NeedToInsertALine, networkList)
                        NeedToInsertALine = False
                    Next
                End If

                ' Skipping one row leaves a blank line in the sheet, and the flag tells the next
                ' run's first export about the break.
                If CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
                    NeedToInsertALine = True
                    CurrentExcelRow += 1 'inserts a line
                End If
            End If


        Next


        lblStatus.Text = "Export Completed"

    End Sub
    ''' <summary>
    ''' Copies the four structure and four pipe UDP name fields into udpNameValues.
    ''' </summary>
    Private Sub FillUDPNames(ByRef udpNameValues As UDPNames)
        udpNameValues.StructureUDPName1() = txtMUDP1name
        udpNameValues.StructureUDPName2() = txtMUDP2name
        udpNameValues.StructureUDPName3() = txtMUDP3name
        udpNameValues.StructureUDPName4() = txtMUDP4name
        udpNameValues.PipeUDPName1() = txtPipeUDP1Name
        udpNameValues.PipeUDPName2() = txtPipeUDP2Name
        udpNameValues.PipeUDPName3() = txtPipeUDP3Name
        udpNameValues.PipeUDPName4() = txtPipeUDP4Name
    End Sub

    ''' <summary>
    ''' Writes the names of the pipe-domain part families (other domains are skipped) from the
    ''' reference part list of the network chosen in SelectPipe.cboNetworks, one per row down the
    ''' families column of the cboWorkSheetNameFamilies sheet. It shares CurrentExcelRow and
    ''' PipeNetwork with the rest of the form, so afterwards the row points just below the last
    ''' family written. HasPartFamiliesBeenExportedAlready limits this to one pass.
    ''' </summary>
    Private Sub ExportListOfPartFamilies()

        Dim PartList As Autodesk.AECC.Interop.Pipe.AeccPartList
        Dim PartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily

        Dim ExcelRange As String
        Dim PartNameColumn As String

        If chkExportListOfFamilies.Checked Then
            If Check_Numeric(txtFamiliesStartRow.Text) Then
                CurrentExcelRow = CInt(txtFamiliesStartRow.Text)
                If Check_Column(txtFamiliesColumn.Text) Then
                    If HasPartFamiliesBeenExportedAlready = False Then
                        Dim ExcelSheet As Excel.Worksheet = ExcelWorkBook.Sheets.Item(cboWorkSheetNameFamilies.Text)

                        PipeNetwork = PipeDoc.PipeNetworks.Item(SelectPipe.cboNetworks.Text)
                        PartList = PipeNetwork.ReferencePartList
                        Dim j As Integer
                        ' An empty part list writes nothing, but the flag is still set.
                        For j = 0 To PartList.Count - 1
                            PartFamily = PartList.Item(j)
                            If PartFamily.Domain = Autodesk.AECC.Interop.Pipe.AeccPipeNetworkDomain.aeccDomPipe Then
                                PartNameColumn = txtFamiliesColumn.Text & CStr(CurrentExcelRow)
                                ExcelSheet.Range(PartNameColumn).Value = PartFamily.Name
                                CurrentExcelRow = CurrentExcelRow + 1
                            End If
                        Next


                        HasPartFamiliesBeenExportedAlready = True
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the run's pipes with each upstream run's pipes inserted after the pipe that carries
    ''' it.
    ''' </summary>
    Private Function GetSelectedPipesListAsPipeImportExportItems(currentPipeRun As PipeRun) As List(Of PipeImportExportItem)
        Dim exportRunPipes As New List(Of PipeImportExportItem)
        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, exportRunPipes)
        Return exportRunPipes
    End Function
    ''' <summary>
    ''' Each pipe is added and then its upstream run is expanded right away, so the order is
    ''' depth-first. Example: run A with a1 and a2, where a1 carries upstream run B with b1 and b2,
    ''' gives a1, b1, b2, a2.
    ''' </summary>
    Private Sub AddSelectedPipesAsPipeImportExportItems(currentPipeRun As PipeRun, ByRef exportRunPipes As List(Of PipeImportExportItem))
        Dim runPipes As List(Of PipeRunPipe) = currentPipeRun.PipeRunPipeList
        For Each runPipe As PipeRunPipe In runPipes
            exportRunPipes.Add(runPipe.ToPipeImportExportItem())
            If runPipe.UpstreamPipeRun IsNot Nothing Then AddSelectedPipesAsPipeImportExportItems(runPipe.UpstreamPipeRun, exportRunPipes)

        Next

    End Sub

    ''' <summary>
    ''' Disables the tabs, locks the active document and opens a transaction around the import.
    ''' PipeNtwrkPartValues is built only on the first import and reused after that. Commit is
    ''' reached only if ImportAllNetworks and SaveSettings both finish; on an exception the Using
    ''' block disposes the transaction uncommitted, which aborts it, and the Finally block
    ''' re-enables the tabs.
    ''' </summary>
    Private Sub cmdImport_Click(sender As Object, e As EventArgs)
        Try
            TabControl1.Enabled = False
            Dim docLock As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim workingDatabase As Database = HostApplicationServices.WorkingDatabase
            Using docLock.LockDocument()
                Using transactionAllSurveyFiles As Transaction = workingDatabase.TransactionManager.StartTransaction()

                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."

                        ' Lets the status label repaint before the part values, which may take a
                        ' while to build, are set up.
                        System.Windows.Forms.Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                        lblStatus.Text = ""

                    End If
                    ImportAllNetworks()
                    SaveSettings()
                    transactionAllSurveyFiles.Commit()
                End Using
            End Using
        Catch ex As Exception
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
                Util.MessageBoxError("Error in command.")
            End If
        Finally
            TabControl1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Imports row by row from the start row. EmptyCellStrike counts consecutive rows that import
    ''' nothing and is reset by any successful row. Example: if the last pipe is in row 40, rows 41
    ''' to 91 fail, the strike count reaches 51, and the loop exits with CurrentExcelRow at 92.
    ''' </summary>
    Private Sub ImportAllNetworks()

        Dim EmptyCellStrike As Integer = 0
        Dim ExcelSheets As Excel.Sheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = ExcelSheets.Item(cboWorksheetName.Text)

        If Check_Numeric(txtStartRow.Text) Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If

        If Not Check_Column(txtPipeName) Then
            MsgBox("You must supply a a Pipe Name Column")
            Exit Sub
        End If

        Setup_Array_of_Not_Loaded_Pipes()

        While EmptyCellStrike <= 50

            lblStatus.Text = "Importing row " & CurrentExcelRow.ToString
            ' Pumps window messages so the row counter in the status label stays visible during a
            ' long import.
            System.Windows.Forms.Application.DoEvents()
            If Not ImportASinglePipe_Step1() Then
                EmptyCellStrike += 1

            Else
                'PIPES FOUND
                EmptyCellStrike = 0

            End If

            CurrentExcelRow = CurrentExcelRow + 1
        End While
        lblStatus.Text = "Import Completed"

    End Sub

    ''' <summary>
    ''' Reads the pipe name in CurrentExcelRow and finds its network through
    ''' GetNetworkNamefromPipeName. If no network name is returned, the function gives False and the
    ''' row counts as empty. Otherwise it sets the shared PipeNetwork, which ImportASinglePipe_Step2
    ''' then works against.
    ''' </summary>
    Private Function ImportASinglePipe_Step1() As Boolean


        Dim currentPipeImportExportItem As PipeImportExportItem
        Dim PipeInNetworkExcelName As String
        Dim PipeInNetworkAutoCADName As String
        Dim CellName As String

        CellName = txtPipeName & CStr(CurrentExcelRow)
        PipeInNetworkExcelName = CStr(ExcelWorkSheet.Range(CellName).Value)
        PipeInNetworkAutoCADName = GetNetworkNamefromPipeName(PipeInNetworkExcelName)

        If PipeInNetworkAutoCADName <> "" Then
            PipeNetwork = PipeDoc.PipeNetworks.Item(PipeInNetworkAutoCADName)

            ' A cell holding names joined by "~~" becomes a single item with each named pipe in
            ' order, and empty segments are dropped: "P1~~P2" yields P1 then P2, and all are
            ' looked up in the same network.
            If PipeInNetworkExcelName.Contains("~~") Then
                Dim pipeRunList As New List(Of PipeRunPipe)
                For Each pipeNameString As String In PipeInNetworkExcelName.Split(New String() {"~~"}, StringSplitOptions.RemoveEmptyEntries).ToList
                    pipeRunList.Add(New PipeRunPipe(PipeNetwork.Pipes.Item(pipeNameString)))
                Next
                currentPipeImportExportItem = New PipeImportExportItem(pipeRunList)
            Else
                currentPipeImportExportItem = PipeNetwork.Pipes.Item(PipeInNetworkExcelName).ToPipeImportExportItem()
            End If
            ImportASinglePipe_Step2(currentPipeImportExportItem)
            ImportASinglePipe_Step1 = True
        Else
            ImportASinglePipe_Step1 = False
        End If

    End Function
End Class
