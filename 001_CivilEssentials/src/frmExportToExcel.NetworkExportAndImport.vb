' This partial form class moves pipe network data between the active Civil 3D drawing and an Excel
' worksheet in both directions. Export checks the start row, reads the drawing units, and walks
' each downstream pipe run together with its nested upstream runs. Each resulting pipe group goes
' to ExportASinglePipe_Step2, and pipes joined by null structures can optionally be merged first.
' Import locks the document, opens a transaction, reads the worksheet row by row, and sends each
' named pipe or pipe group to ImportASinglePipe_Step2. Both directions share ExcelWorkSheet,
' CurrentExcelRow, PipeNetwork and the column-letter and UDP-name fields, so these must be set
' before either path runs.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set during export to "metric" when the drawing units are meters and to "imperial" for any
    ''' other unit.
    ''' </summary>
    Private MetricOrImperial As String

    Private PipeDoc As IAeccPipeDocument
    Private ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Private ExcelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    Private TemplateRange As Microsoft.Office.Interop.Excel.Range
    ''' <summary>
    ''' The row now being read or written; export, import and the part family export each reset it,
    ''' so it holds no meaning between runs.
    ''' </summary>
    Private CurrentExcelRow As Integer

    '+++++++++++++++++++++++++ THESE ARE USED FOR EXPORTING TO EXCEL
    Private PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' Column letters; each cell address is this letter joined with a row number, for example "B"
    ''' &amp; 12 gives "B12".
    ''' </summary>
    Private txtPipeName As String
    Private txtPipeUDP1Name As String
    Private txtPipeUDP2Name As String
    Private txtPipeUDP3Name As String
    Private txtPipeUDP4Name As String
    ''' <summary>
    ''' Structure UDP names; an empty name turns off the matching running-total column in
    ''' WriteEndManholeTotalUDP.
    ''' </summary>
    Private txtMUDP1name As String
    Private txtMUDP2name As String
    Private txtMUDP3name As String
    Private txtMUDP4name As String


    ''' <summary>
    ''' Recreated empty at the start of each export.
    ''' </summary>
    Private updTotalValuesList As List(Of UDPTotals)
    Private currentPipeRunName As String


    ''' <summary>
    ''' Column letters for the four running structure UDP totals written by WriteEndManholeTotalUDP.
    ''' </summary>
    Private txtEMUDPTotal1 As String
    Private txtEMUDPTotal2 As String
    Private txtEMUDPTotal3 As String
    Private txtEMUDPTotal4 As String


    ''' <summary>
    ''' Export starts writing at this row, replacing the value parsed from txtStartRow once that
    ''' value has passed validation.
    ''' </summary>
    Public qGL_StartIndexRow As Integer
    Public qGL_ListOfPipeRuns As List(Of PipeRun) 'THESE ARE WHAT SHOULD BE DISPLAYED IN THE TREEVIEW ON THE FORM
    Public PipeNtwrkPartValues As PipeNetworkPartValues
    ''' <summary>
    ''' Source for the unique pipe list that is built once per export and passed to every
    ''' ExportASinglePipe_Step2 call.
    ''' </summary>
    Private SelectedPipesList As List(Of PipeRunPipe) 'THESE ARE THE PIPE LIST OF ALL PIPES (FOR LOOPING)
    'THESE ARE USED TO STORE ALL PIPES IN A RUN IN MEMORY (SO WE KNOW UDPS, STRUCTURES, PARTS ETC)

    Private HasPartFamiliesBeenExportedAlready As Boolean

    ''' <summary>
    ''' The text of its network combo box picks the network whose part list ExportListOfPartFamilies
    ''' writes.
    ''' </summary>
    Private Property SelectPipe As ceSelectPipe

    ''' <summary>
    ''' For each of the four total slots whose column passes Check_Column and whose structure UDP
    ''' name is set, the structure's UDP value is added to the running total in udpTotalValues,
    ''' unless the structure has the same name as HighStructure. The total is then written to that
    ''' column on row WhereToPutPipeData, whether or not it changed. For example, a running total of
    ''' 2.5 and a structure value of 1.0 write "3.5". Nothing is written when TempStructure is
    ''' Nothing.
    ''' </summary>
    Private Sub WriteEndManholeTotalUDP(ByRef TempStructure As AeccStructure, ByRef WhereToPutPipeData As Integer, ByRef HighStructure As AeccStructure, ByRef udpTotalValues As UDPTotals)


        Dim CellLocationName As String
        Dim HighStructureName As String

        ' With no HighStructure the name to skip is empty, so every named structure adds to the
        ' totals.
        If HighStructure IsNot Nothing Then
            HighStructureName = HighStructure.Name
        Else
            HighStructureName = ""
        End If
        If TempStructure IsNot Nothing Then


            If Check_Column(txtEMUDPTotal1) And txtMUDP1name <> "" Then
                CellLocationName = txtEMUDPTotal1 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble()
                End If
                SetExcelCell(CellLocationName, udpTotalValues.UDPTotalStructureUDPValue1.ToString())
            End If
            If Check_Column(txtEMUDPTotal2) And txtMUDP2name <> "" Then
                CellLocationName = txtEMUDPTotal2 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble()
                End If
                SetExcelCell(CellLocationName, udpTotalValues.UDPTotalStructureUDPValue2.ToString())
            End If
            If Check_Column(txtEMUDPTotal3) And txtMUDP3name <> "" Then
                CellLocationName = txtEMUDPTotal3 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble()
                End If
                SetExcelCell(CellLocationName, udpTotalValues.UDPTotalStructureUDPValue3.ToString())
            End If
            If Check_Column(txtEMUDPTotal4) And txtMUDP4name <> "" Then
                CellLocationName = txtEMUDPTotal4 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble()
                End If
                SetExcelCell(CellLocationName, udpTotalValues.UDPTotalStructureUDPValue4.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' When Value is numeric and the cell's current number format contains "%", the value is
    ''' divided by 100, so "25" becomes 0.25 and the cell shows 25%. Any other value is written as
    ''' given and the cell format is set to "0.00".
    ''' </summary>
    Private Sub SetExcelCellPercent(CellName As String, Value As String)

        Dim ReplaceValueWithNumber As Boolean = False
        ' The format is read before anything is written, so the template sheet's existing format
        ' decides whether the value is scaled.
        Dim curform As String = ExcelWorkSheet.Range(CellName).NumberFormat
        If IsNumeric(Value) And curform.Contains("%") Then
            Dim current = CDbl(Value)
            Value = current / 100
            ReplaceValueWithNumber = True
        End If

        ' With skip-formulas checked, a cell that holds a formula is left alone, and its format
        ' stays unchanged as well.
        If chkSkipFormulas.Checked Then

            If Not CBool(ExcelWorkSheet.Range(CellName).HasFormula) Then
                ExcelWorkSheet.Range(CellName).Value = Value

                ' EXCEL stores all written/read values as double, put always gets double value, that matches what you want to set regardless of locale
                If Not ReplaceValueWithNumber Then
                    ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
                End If

            End If


        Else
            ExcelWorkSheet.Range(CellName).Value = Value

            ' EXCEL stores all written/read values as double, put always gets double value, that matches what you want to set regardless of locale
            If Not ReplaceValueWithNumber Then
                ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same formula guard as SetExcelCellPercent but writes the text as given and leaves
    ''' the cell format untouched.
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
    ''' Scans the pipe name column downward from txtStartRow. On a match it returns True with
    ''' ReturnedRow set to that row. Otherwise the scan stops after 11 blank cells in a row and
    ''' returns False, with ReturnedRow set to the first blank row after the last non-empty name.
    ''' For example, with names in rows 5 and 6 only, the scan checks rows 7 to 17 and returns False
    ''' with row 7.
    ''' </summary>
    Private Function FindAPipeinExcel(ByVal PipeName As String, ByRef ReturnedRow As Integer) As Boolean
        Dim BlankCellCtr As Integer
        Dim CheckingRow As Integer

        '++++++++++++++++++++++++++++++++++++++
        'Now, see if that pipename is in the spreadsheet
        '++++++++++++++++++++++++++++++++++++++
        BlankCellCtr = 0
        ReturnedRow = -1  'Row where to write data... if new cell.... will be filled in below
        Dim foundPipeName As Boolean
        foundPipeName = False
        CheckingRow = CInt(txtStartRow.Text)
        Dim PipeNameCell As String
        Dim CellValue As String
        ' Gaps of up to 10 blank rows are skipped over, so a name that appears below such a gap is
        ' still found.
        While Not foundPipeName And BlankCellCtr <= 10
            PipeNameCell = txtPipeName & CStr(CheckingRow)
            CellValue = CStr(ExcelWorkSheet.Range(PipeNameCell).Value)

            If CellValue = "" Then
                BlankCellCtr += 1
                If ReturnedRow = -1 Then ReturnedRow = CheckingRow
                CheckingRow += 1
            ElseIf (CellValue = PipeName) Then
                foundPipeName = True
            Else
                CheckingRow += 1
                ' A name that does not match clears the candidate row, so a blank gap inside the
                ' list is never offered as the place to append.
                ReturnedRow = -1
                BlankCellCtr = 0
            End If

        End While
        If Not foundPipeName Then
            FindAPipeinExcel = False
        Else
            ' CheckingRow is not advanced on a match, so it still points at the matching row.
            ReturnedRow = CheckingRow
            FindAPipeinExcel = True
        End If

    End Function

    Public Sub qF_ExportSelectedNetworks()
        Dim AllWorksheets As Microsoft.Office.Interop.Excel.Sheets

        AllWorksheets = ExcelWorkBook.Sheets
        ' The sheet is looked up by the name shown in the combo box.
        ExcelWorkSheet = AllWorksheets(cboWorksheetName.Text)

        If Check_Numeric(txtTemplateRow.Text) Then
            ' TemplateRange is only replaced when the template row is numeric; otherwise it keeps
            ' whatever it held before.
            TemplateRange = ExcelWorkSheet.Rows(CInt(txtTemplateRow.Text))
        End If
        If Check_Numeric(txtStartRow.Text) Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If

        If CType(CType(PipeDoc.Settings, IAeccSettingsRoot).DrawingSettings, IAeccSettingsDrawing).
            UnitZoneSettings.DrawingUnits() = AeccDrawingUnitType.aeccDrawingUnitMeters Then
            MetricOrImperial = "metric"
        Else
            MetricOrImperial = "imperial"
        End If

        Setup_Array_of_Not_Loaded_Pipes()
        ' The row check above only validates the input; writing actually begins at
        ' qGL_StartIndexRow.
        CurrentExcelRow = qGL_StartIndexRow
        Dim uniquePipeList As List(Of PipeRunPipe) = PipeRun.GetUniquePipeList(SelectedPipesList)

        ' Becomes True only after a blank separator row has been inserted, and is cleared again
        ' after the next exported item.
        Dim FirstPipeRunIteration As Boolean = False

        Dim tempUDPTotalValues As New UDPTotals
        updTotalValuesList = New List(Of UDPTotals)()

        Dim udpNameValues As New UDPNames
        FillUDPNames(udpNameValues)

        For Each thisPipeRun As PipeRun In Me.qGL_ListOfPipeRuns

            ' Runs not flagged as downstream are skipped here; their pipes are still exported when
            ' they hang upstream of a run that is flagged.
            If thisPipeRun.IncludeAsDownStreamPipeRun Then
                currentPipeRunName = thisPipeRun.PipeRunName

                Dim exportPipeRun As List(Of PipeImportExportItem) = GetSelectedPipesListAsPipeImportExportItems(thisPipeRun)
                ' Every pipe in the run is copied into two lists. A group is exported only while
                ' its first pipe is still in allExportPipes. This loop passes that list to
                ' GetConnectedPipes, which is the only code here that can change it.
                If CheckBoxIgnoreNullStructures.Checked Then

                    Dim allConnectorPipes As New List(Of PipeRunPipe)
                    Dim allExportPipes As New List(Of PipeRunPipe)
                    For Each currentExportPipeItem As PipeImportExportItem In exportPipeRun
                        allExportPipes.AddRange(currentExportPipeItem.ExportPipeGroup)
                        allConnectorPipes.AddRange(currentExportPipeItem.ExportPipeGroup)
                    Next

                    Try
                        For Each clump As PipeImportExportItem In exportPipeRun


                            If allExportPipes.Contains(clump.ExportPipeGroup(0)) Then
                                GetConnectedPipes(clump, allExportPipes, allConnectorPipes, False)
                                ExportASinglePipe_Step2(clump, FirstPipeRunIteration, uniquePipeList)
                                FirstPipeRunIteration = False


                            End If
                        Next
                    Catch ex As System.Exception

                        ' Errors are matched by exact message text. Any error ends the whole
                        ' export without setting the completed status, and rows already written
                        ' stay in the sheet.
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


                    For Each item As PipeImportExportItem In exportPipeRun
                        ExportASinglePipe_Step2(item, FirstPipeRunIteration, uniquePipeList)
                        FirstPipeRunIteration = False
                    Next
                End If

                ' Adds one extra row after each exported run when the option is checked, and marks
                ' the next item as following a separator.
                If CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
                    FirstPipeRunIteration = True
                    CurrentExcelRow += 1
                End If

            End If

        Next

        lblStatus.Text = "Export Completed"

    End Sub

    Private Sub FillUDPNames(ByRef udpNameValues As UDPNames)
        udpNameValues.StructureUDPName1 = Me.txtMUDP1name
        udpNameValues.StructureUDPName2 = Me.txtMUDP2name
        udpNameValues.StructureUDPName3 = Me.txtMUDP3name
        udpNameValues.StructureUDPName4 = Me.txtMUDP4name
        udpNameValues.PipeUDPName1 = Me.txtPipeUDP1Name
        udpNameValues.PipeUDPName2 = Me.txtPipeUDP2Name
        udpNameValues.PipeUDPName3 = Me.txtPipeUDP3Name
        udpNameValues.PipeUDPName4 = Me.txtPipeUDP4Name
    End Sub

#Region "Testing Values"

    ''' <summary>
    ''' Writes the names of pipe-domain families from the selected network's reference part list
    ''' down one column of a separate worksheet. The list is written at most once per form instance
    ''' because of the flag. An invalid row or column exits without any message, and the method
    ''' overwrites CurrentExcelRow.
    ''' </summary>
    Private Sub ExportListOfPartFamilies()

        Dim CurrentExcelCell As String
        Dim ExcelFamiliesWorksheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim MyPartList As AeccPartList
        Dim thisPartFamily As AeccPartFamily
        Dim MyCtr As Integer


        '++++++++++++++++++++++++++++++++++++++++++++++++
        'WHERE DO WE PUT PART LIST NAMES? MUST BE ANOTHER WORKSHEET (aka TAB)
        '++++++++++++++++++++++++++++++++++++++++++++++++

        If chkExportListOfFamilies.Checked Then
            If Check_Numeric(txtFamiliesStartRow.Text) Then
                CurrentExcelRow = CInt(txtFamiliesStartRow.Text)
            Else
                Exit Sub
            End If
            If Check_Column(txtFamiliesColumn.Text) Then
            Else
                Exit Sub
            End If

            ExcelFamiliesWorksheet = ExcelWorkBook.Sheets(cboWorkSheetNameFamilies.Text)

            If HasPartFamiliesBeenExportedAlready = False Then
                PipeNetwork = PipeDoc.PipeNetworks.Item(SelectPipe.cboNetworks.Text)

                MyPartList = PipeNetwork.ReferencePartList
                For MyCtr = 0 To MyPartList.Count - 1
                    thisPartFamily = MyPartList.Item(MyCtr)
                    ' Families outside the pipe domain, such as structure families, are skipped
                    ' and use no row.
                    If thisPartFamily.Domain = AeccPipeNetworkDomain.aeccDmnPipe Then
                        CurrentExcelCell = txtFamiliesColumn.Text & CStr(CurrentExcelRow)
                        ExcelFamiliesWorksheet.Range(CurrentExcelCell).Value = thisPartFamily.Name
                        CurrentExcelRow += 1
                    End If
                Next
                HasPartFamiliesBeenExportedAlready = True
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns the run's pipes in depth-first order, one export item per pipe.
    ''' </summary>
    Private Function GetSelectedPipesListAsPipeImportExportItems(currentPipeRun As PipeRun) As List(Of PipeImportExportItem)

        Dim exportRunPipes As New List(Of PipeImportExportItem)
        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, exportRunPipes)

        Return exportRunPipes

    End Function

    ''' <summary>
    ''' Each pipe is added and then followed at once by its whole upstream run. For example, a run
    ''' P1, P2 where P1 has an upstream run Q1, Q2 yields P1, Q1, Q2, P2.
    ''' </summary>
    Private Sub AddSelectedPipesAsPipeImportExportItems(currentPipeRun As PipeRun, ByRef exportRunPipes As List(Of PipeImportExportItem))

        For Each item As PipeRunPipe In currentPipeRun.PipeRunPipeList
            exportRunPipes.Add(item.ToPipeImportExportItem)

            If item.UpstreamPipeRun IsNot Nothing Then
                AddSelectedPipesAsPipeImportExportItems(item.UpstreamPipeRun, exportRunPipes)
            End If

        Next

    End Sub


    Private Sub cmdImport_Click(sender As Object, e As EventArgs)

        Try
            ' Disabled for the whole import and turned back on in Finally, even when the import
            ' fails.
            TabControl1.Enabled = False

            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database =
                Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase

            ' The active document is locked before any drawing changes are made from this form
            ' event.
            Using docLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = doc.LockDocument()

                Using trans As Transaction = db.TransactionManager.StartTransaction()

                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."
                        ' DoEvents lets the status label repaint before the slow setup below.
                        System.Windows.Forms.Application.DoEvents()

                        ' Built once and cached on the form, so later imports skip this setup.
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)

                        lblStatus.Text = ""
                    End If

                    ImportAllNetworks()

                    SaveSettings()

                    ' Commit is reached only when the import and SaveSettings both finish. If an
                    ' exception occurs, the transaction is disposed without a commit and its
                    ' drawing changes are discarded.
                    trans.Commit()

                End Using
            End Using

        Catch ex As System.Exception

            ' The error messages are the same as in export, because the import path can raise the
            ' same checks on pipes joined by null structures.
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


        Finally
            TabControl1.Enabled = True
        End Try


    End Sub

    Private Sub ImportAllNetworks()
        Dim BlankCellCtr As Integer
        Dim AllWorksheets As Microsoft.Office.Interop.Excel.Sheets

        BlankCellCtr = 0
        AllWorksheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = AllWorksheets(cboWorksheetName.Text)
        If Check_Numeric(txtStartRow.Text) Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If
        If Check_Column(txtPipeName) = False Then
            MsgBox("You must supply a a Pipe Name Column")
            Exit Sub
        End If
        Setup_Array_of_Not_Loaded_Pipes()
        ' The import stops after 51 rows in a row that give no network name, so gaps of up to 50
        ' unusable rows are crossed.
        While BlankCellCtr <= 50
            lblStatus.Text = "Importing row " & CurrentExcelRow.ToString
            ' Keeps the status label current, and also processes other pending UI input.
            System.Windows.Forms.Application.DoEvents()
            If ImportASinglePipe_Step1() = False Then
                BlankCellCtr += 1
            Else
                BlankCellCtr = 0
            End If
            CurrentExcelRow += 1
        End While
        lblStatus.Text = "Import Completed"
    End Sub

    ''' <summary>
    ''' Reads the pipe name cell on CurrentExcelRow and finds the network for that name. It returns
    ''' False when no network name comes back, so the caller counts the row as empty. Otherwise it
    ''' builds the export item and applies the row through ImportASinglePipe_Step2.
    ''' </summary>
    Private Function ImportASinglePipe_Step1() As Boolean

        Dim PipeNameCell As String
        Dim PipeNameInCell As String
        Dim PipeNameNetwork As String
        Dim SinglePipeImportExport As PipeImportExportItem

        PipeNameCell = txtPipeName & CStr(CurrentExcelRow)
        PipeNameInCell = CStr(ExcelWorkSheet.Range(PipeNameCell).Value)
        PipeNameNetwork = GetNetworkNamefromPipeName(PipeNameInCell)
        If PipeNameNetwork <> "" Then
            ' PipeNetwork is reassigned on every row, so one sheet can hold pipes from several
            ' networks.
            PipeNetwork = PipeDoc.PipeNetworks.Item(PipeNameNetwork)
            ' A cell holding several names separated by "~~" is imported as one connected group,
            ' for example "P1~~P2" gives one item holding two pipes.
            If PipeNameInCell.Contains("~~") Then
                Dim connectedPipes As New List(Of PipeRunPipe)
                Dim separatorString = {"~~"}
                ' RemoveEmptyEntries drops the empty pieces left by a doubled or trailing
                ' separator.
                Dim splitMe As List(Of String) = PipeNameInCell.Split(separatorString, StringSplitOptions.RemoveEmptyEntries).ToList

                For Each pipeName As String In splitMe
                    connectedPipes.Add(New PipeRunPipe(PipeNetwork.Pipes.Item(pipeName)))

                Next
                SinglePipeImportExport = New PipeImportExportItem(connectedPipes)

            Else

                SinglePipeImportExport = PipeNetwork.Pipes.Item(PipeNameInCell).ToPipeImportExportItem()

            End If
            ImportASinglePipe_Step2(SinglePipeImportExport)
            Return True
        Else
            Return False
        End If


    End Function


End Class
