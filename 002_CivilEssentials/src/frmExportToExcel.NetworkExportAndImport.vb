' Moves pipe data between a Civil 3D pipe network and an Excel worksheet in both directions, and
' is compiled only when BricsCAD is not defined. Export starts in qF_ExportSelectedNetworks: each
' pipe run marked as downstream is flattened, together with its upstream runs, into
' PipeImportExportItem entries that are handed to ExportASinglePipe_Step2. Import starts in
' cmdImport_Click, which opens a document lock and a transaction around ImportAllNetworks.
' ImportAllNetworks reads the pipe-name column row by row through ImportASinglePipe_Step1 and
' ImportASinglePipe_Step2. Both paths share ExcelWorkSheet, CurrentExcelRow, PipeNetwork and the
' column-letter fields, and they need ExcelWorkBook and PipeDoc to be set beforehand.
#If BricsCAD Then
#Else
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set at the start of each export, from the drawing units: "metric" only when the units are
    ''' meters, and "imperial" for every other unit type.
    ''' </summary>
    Private MetricOrImperial As String

    Private PipeDoc As IAeccPipeDocument
    Private ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Private ExcelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    Private TemplateRange As Microsoft.Office.Interop.Excel.Range
    ''' <summary>
    ''' Shared row cursor. Export, import and the part-family listing each reset it to their own
    ''' start row and then move it forward.
    ''' </summary>
    Private CurrentExcelRow As Integer
    ''' <summary>
    ''' Reassigned for every imported row and for each part-family listing, so it holds whichever
    ''' network was used last.
    ''' </summary>
    Private PipeNetwork As AeccPipeNetwork

    ' Variables Holding The Names of Excel Fields
    Private txtPipeName As String
    ''' <summary>
    ''' Pipe user-defined property names that FillUDPNames copies into a UDPNames.
    ''' </summary>
    Private txtPipeUDP1Name As String
    Private txtPipeUDP2Name As String
    Private txtPipeUDP3Name As String
    Private txtPipeUDP4Name As String
    ''' <summary>
    ''' Structure user-defined property names. An empty name turns off the matching running-total
    ''' column in WriteEndManholeTotalUDP.
    ''' </summary>
    Private txtMUDP1name As String
    Private txtMUDP2name As String
    Private txtMUDP3name As String
    Private txtMUDP4name As String

    ''' <summary>
    ''' Recreated empty at the start of every export.
    ''' </summary>
    Private updTotalValuesList As List(Of UDPTotals)
    ''' <summary>
    ''' Holds the name of the run that is currently being exported. It is set before any pipe of
    ''' that run is written.
    ''' </summary>
    Private currentPipeRunName As String

    ''' <summary>
    ''' Column letters for the structure running totals. Each is joined with a row number to form a
    ''' cell address, such as "K" and 12 giving "K12".
    ''' </summary>
    Private txtEMUDPTotal1 As String
    Private txtEMUDPTotal2 As String
    Private txtEMUDPTotal3 As String
    Private txtEMUDPTotal4 As String

    ''' <summary>
    ''' Row where the export begins. It replaces the start row typed in txtStartRow once that value
    ''' has been checked.
    ''' </summary>
    Public qGL_StartIndexRow As Integer
    Public qGL_ListOfPipeRuns As List(Of PipeRun)
    Public PipeNtwrkPartValues As PipeNetworkPartValues
    Private WithEvents SelectPipe As ceSelectPipe
    Private SelectedPipesList As List(Of PipeRunPipe)

    ''' <summary>
    ''' Set after the first part-family listing so that later calls return early.
    ''' </summary>
    Private HasPartFamiliesBeenExportedAlready As Boolean

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtStartRow As System.Windows.Forms.TextBox
    Friend WithEvents cboWorksheetName As System.Windows.Forms.ComboBox
    Friend WithEvents txtTemplateRow As System.Windows.Forms.TextBox
    Friend WithEvents txtFamiliesColumn As System.Windows.Forms.TextBox
    Friend WithEvents txtFamiliesStartRow As System.Windows.Forms.TextBox
    Friend WithEvents cboWorkSheetNameFamilies As System.Windows.Forms.ComboBox
    Friend WithEvents chkExportListOfFamilies As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents CheckBoxIgnoreNullStructures As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInsertEmptyLineBetweenRuns As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' For each of the four total columns that is valid and has a structure property name, adds
    ''' TempStructure's property value to the matching running total in udpTotalValues and writes
    ''' the total to row WhereToPutPipeData. A structure whose name equals HighStructure's is not
    ''' added, but the existing total is still written. For example, with a total of 5 and a value
    ''' of 3, a different name writes 8 and the same name writes 5. A null TempStructure writes
    ''' nothing.
    ''' </summary>
    Private Sub WriteEndManholeTotalUDP(ByRef TempStructure As AeccStructure, ByRef WhereToPutPipeData As Integer, ByRef HighStructure As AeccStructure, ByRef udpTotalValues As UDPTotals)
        Dim fullCellName As String
        Dim HighStructureName As String
        ' Uses an empty name when there is no HighStructure, so the name comparisons below never
        ' have to test for null.
        If HighStructure IsNot Nothing Then
            HighStructureName = HighStructure.Name
        Else
            HighStructureName = ""
        End If

        If TempStructure IsNot Nothing Then

            'Let's use the Total UDP Structure Value
            If (Check_Column(txtEMUDPTotal1) And txtMUDP1name <> "") Then
                fullCellName = txtEMUDPTotal1 & WhereToPutPipeData
                ' The sum is kept in udpTotalValues, so the total keeps growing across calls that
                ' receive the same object.
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble
                SetExcelCell(fullCellName, udpTotalValues.UDPTotalStructureUDPValue1.ToString)
            End If

            If (Check_Column(txtEMUDPTotal2) And txtMUDP2name <> "") Then
                fullCellName = txtEMUDPTotal2 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble
                SetExcelCell(fullCellName, udpTotalValues.UDPTotalStructureUDPValue2.ToString)
            End If

            If (Check_Column(txtEMUDPTotal3) And txtMUDP3name <> "") Then
                fullCellName = txtEMUDPTotal3 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble
                SetExcelCell(fullCellName, udpTotalValues.UDPTotalStructureUDPValue3.ToString)
            End If

            If (Check_Column(txtEMUDPTotal4) And txtMUDP4name <> "") Then
                fullCellName = txtEMUDPTotal4 & WhereToPutPipeData
                If TempStructure.Name <> HighStructureName Then udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble
                SetExcelCell(fullCellName, udpTotalValues.UDPTotalStructureUDPValue4.ToString)
            End If

        End If
    End Sub

    ''' <summary>
    ''' When the target cell has a percent number format and the value is numeric, divides the value
    ''' by 100 so Excel shows the same figure; for example, "25" is stored as 0.25 and shown as 25%.
    ''' Any other value gets a "0.00" format. With chkSkipFormulas checked, cells that contain a
    ''' formula are not touched at all.
    ''' </summary>
    Private Sub SetExcelCellPercent(ByVal CellName As String, ByVal Value As String)
        Dim WasPercentfound As Boolean = False
        Dim NumFormat As String = ExcelWorkSheet.Range(CellName).NumberFormat
        If IsNumeric(Value) And NumFormat.Contains("%") Then
            Dim dValue As Double = Value
            dValue = Value / 100
            Value = dValue
            WasPercentfound = True
        End If

        If chkSkipFormulas.Checked = True Then
            If Not ExcelWorkSheet.Range(CellName).HasFormula Then
                ExcelWorkSheet.Range(CellName).Value = Value
                If Not WasPercentfound Then ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
            End If
        Else
            ExcelWorkSheet.Range(CellName).Value = Value
            If Not WasPercentfound Then ExcelWorkSheet.Range(CellName).NumberFormat = "0.00"
        End If
    End Sub

    ''' <summary>
    ''' Writes the value as it is. With chkSkipFormulas checked, cells that contain a formula keep
    ''' their formula.
    ''' </summary>
    Private Sub SetExcelCell(ByVal CellName As String, ByVal Value As String)
        If chkSkipFormulas.Checked = True Then
            If Not ExcelWorkSheet.Range(CellName).HasFormula Then ExcelWorkSheet.Range(CellName).Value = Value
        Else
            ExcelWorkSheet.Range(CellName).Value = Value
        End If
    End Sub

    ''' <summary>
    ''' Searches down the pipe-name column from txtStartRow. On a match it returns True with that
    ''' row. Otherwise it stops after 11 blank cells in a row and returns False with the first row
    ''' of that blank stretch, which is a free row for new data. Any non-matching name resets the
    ''' blank count, so gaps of up to 10 blank rows are crossed. For example, from start row 5 with
    ''' names in rows 5–6 and rows 7–17 empty, it returns False with row 7. txtStartRow must hold an
    ''' integer, or CInt throws.
    ''' </summary>
    Private Function FindAPipeinExcel(ByVal PipeName As String, ByRef ReturnedRow As Integer) As Boolean
        'PipeName is the text being looked for in that Excel Cell
        Dim FindNotBlankCellRow As Integer
        Dim NbCelle As Integer = 0
        Dim FirstBlankRow As Integer = -1
        Dim PipeFound As Boolean = False
        FindNotBlankCellRow = CInt(txtStartRow.Text)

        While PipeFound = False And NbCelle <= 10
            Dim CellName As String = txtPipeName & FindNotBlankCellRow
            ' An empty cell's Value converts to an empty String, so it counts as blank.
            Dim CurrentCell As String = ExcelWorkSheet.Range(CellName).Value
            If CurrentCell = "" Then
                NbCelle += 1
                If FirstBlankRow = -1 Then FirstBlankRow = FindNotBlankCellRow
                FindNotBlankCellRow += 1
            ElseIf CurrentCell = PipeName Then
                PipeFound = True
            Else
                FindNotBlankCellRow += 1
                FirstBlankRow = -1
                NbCelle = 0
            End If
        End While

        If PipeFound = False Then
            'Excel Row where we can put values
            ReturnedRow = FirstBlankRow
            Return False
        Else
            'Excel Row where the pipe is already there
            ReturnedRow = FindNotBlankCellRow
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes every included pipe run to the chosen worksheet, starting at qGL_StartIndexRow. Runs
    ''' not flagged IncludeAsDownStreamPipeRun are skipped; their pipes appear only when they are
    ''' upstream of an included run.
    ''' </summary>
    Public Sub qF_ExportSelectedNetworks()
        Dim ExcelSheets As Microsoft.Office.Interop.Excel.Sheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = ExcelSheets(cboWorksheetName.Text)
        ' A non-numeric template row leaves TemplateRange as it was from any earlier call.
        If Check_Numeric(txtTemplateRow.Text) = True Then
            TemplateRange = ExcelWorkSheet.Rows(CInt(txtTemplateRow.Text))
        End If
        ' This value only decides whether the export goes ahead, because CurrentExcelRow is
        ' replaced by qGL_StartIndexRow further down.
        If Check_Numeric(txtStartRow.Text) = True Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If

        If PipeDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = AeccDrawingUnitType.aeccDrawingUnitMeters Then
            MetricOrImperial = "metric"
        Else
            MetricOrImperial = "imperial"
        End If

        ' No need to listen if pipe does not exist in the drawing
        ' But listen if it does exist.
        Setup_Array_of_Not_Loaded_Pipes()

        ' Setting the initial Excel Row to the start row read from gui, ie where to put the first pipe
        CurrentExcelRow = qGL_StartIndexRow

        ' If we are exporting Pipe Runs selection it is going to be better to do WITHOUT the pipes that are underneath
        ' So we gotta check if any of those selected pipes ends up on a structure and is part of another piperun.
        ' if so we remove it from the final list of pipes.
        Dim FinalPipeList As List(Of PipeRunPipe) = PipeRun.GetUniquePipeList(SelectedPipesList)

        ' Passed to ExportASinglePipe_Step2 and cleared after every item. It is set only after the
        ' blank separator row, so only the first item of the next included run receives True.
        Dim TwoLinesHaveBeenInserted As Boolean = False
        Dim udpTotalValues As UDPTotals = New UDPTotals
        updTotalValuesList = New List(Of UDPTotals)

        Dim udpNameValues As UDPNames = New UDPNames
        FillUDPNames(udpNameValues)

        ' GetSelectedPipesListAsPipeImportExportItems also brings in the pipes of upstream runs,
        ' so they are exported inside the downstream run.
        For Each currentPipeRun As PipeRun In qGL_ListOfPipeRuns
            If currentPipeRun.IncludeAsDownStreamPipeRun = True Then

                ' Setting this globally because Sumdeterminate seems to be unable to otherwise
                currentPipeRunName = currentPipeRun.PipeRunName
                Dim exportItemsList As List(Of PipeImportExportItem) = GetSelectedPipesListAsPipeImportExportItems(currentPipeRun)

                'This is only necessary if we want only the pipes whose EITHER side is fixed to a structure
                'These structures or non-existant or hidden excel row
                'We donly want pipesgroups and we will export pipegroups only if upstream or structure is null and downstream is not
                If CheckBoxIgnoreNullStructures.Checked = True Then
                    Dim ExportList As List(Of PipeRunPipe) = New List(Of PipeRunPipe)
                    Dim validPipeGroupsList As New List(Of PipeRunPipe)

                    For Each eachPipeGroup As PipeImportExportItem In exportItemsList
                        validPipeGroupsList.AddRange(eachPipeGroup.ExportPipeGroup)
                        ExportList.AddRange(eachPipeGroup.ExportPipeGroup)
                    Next

                    Try
                        For Each eachPipeGroup As PipeImportExportItem In exportItemsList
                            ' A group with no pipes would fail at index 0 and end up in the
                            ' generic error message.
                            If validPipeGroupsList.Contains(eachPipeGroup.ExportPipeGroup(0)) Then
                                ' Adds Extra Pipes, remaining on the same pipegroup line
                                GetConnectedPipes(eachPipeGroup, validPipeGroupsList, ExportList, False)

                                ExportASinglePipe_Step2(eachPipeGroup, TwoLinesHaveBeenInserted, FinalPipeList)
                                TwoLinesHaveBeenInserted = False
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
                    For Each SelectedPipe As PipeImportExportItem In exportItemsList
                        ExportASinglePipe_Step2(SelectedPipe, TwoLinesHaveBeenInserted, FinalPipeList)
                        TwoLinesHaveBeenInserted = False
                    Next

                End If

                ' Leaves one empty row after each included run.
                If CheckBoxInsertEmptyLineBetweenRuns.Checked Then
                    TwoLinesHaveBeenInserted = True
                    CurrentExcelRow += 1
                End If
            End If
        Next

        ' Reached only when no run failed.
        lblStatus.Text = "Export Completed"

    End Sub

    Private Sub FillUDPNames(ByRef udpNameValues As UDPNames)
        udpNameValues.StructureUDPName1 = txtMUDP1name
        udpNameValues.StructureUDPName2 = txtMUDP2name
        udpNameValues.StructureUDPName3 = txtMUDP3name
        udpNameValues.StructureUDPName4 = txtMUDP4name

        udpNameValues.PipeUDPName1 = txtPipeUDP1Name
        udpNameValues.PipeUDPName2 = txtPipeUDP2Name
        udpNameValues.PipeUDPName3 = txtPipeUDP3Name
        udpNameValues.PipeUDPName4 = txtPipeUDP4Name
    End Sub

    ''' <summary>
    ''' Lists the names of the pipe-domain part families in the reference part list of the network
    ''' chosen in SelectPipe. Names go one per row down txtFamiliesColumn on the families worksheet.
    ''' It does nothing when the checkbox is off, when the start row or column is invalid, or when
    ''' the families have already been exported.
    ''' </summary>
    Private Sub ExportListOfPartFamilies()
        If chkExportListOfFamilies.Checked = False Then Exit Sub
        If Check_Numeric(txtFamiliesStartRow.Text) = True Then
            ' CurrentExcelRow is overwritten before the already-exported check, so a call that
            ' returns early still moves the shared row cursor.
            CurrentExcelRow = CInt(txtFamiliesStartRow.Text)
        Else
            Exit Sub
        End If
        If Check_Column(txtFamiliesColumn.Text) = False Then Exit Sub

        If HasPartFamiliesBeenExportedAlready = True Then Exit Sub
        Dim ExcelSheets As Microsoft.Office.Interop.Excel.Sheets = ExcelWorkBook.Sheets
        Dim FamiliesWorkSheet As Microsoft.Office.Interop.Excel.Worksheet = ExcelSheets(cboWorkSheetNameFamilies.Text)
        PipeNetwork = PipeDoc.PipeNetworks.Item(SelectPipe.cboNetworks.Text)

        Dim PartList As AeccPartList = PipeNetwork.ReferencePartList
        Dim ListOfFamilies As Integer = PartList.Count
        Dim CurrentPart As AeccPartFamily
        Dim CellName As String
        Dim i As Integer
        ' Index loop over PartList.Count. An empty part list writes nothing, and structure
        ' families are skipped.
        For i = 0 To ListOfFamilies - 1
            CurrentPart = PartList.Item(i)
            If CurrentPart.Domain = AeccPipeNetworkDomain.aeccDomPipe Then
                CellName = txtFamiliesColumn.Text & CurrentExcelRow
                FamiliesWorkSheet.Range(CellName).Value = CurrentPart.Name
                CurrentExcelRow = CurrentExcelRow + 1
            End If
        Next
        'This flag is here so we export families only once.
        HasPartFamiliesBeenExportedAlready = True
    End Sub

    ''' <summary>
    ''' Gathers the run's pipes and all of its upstream runs into a new list, in the order they are
    ''' to be exported.
    ''' </summary>
    Private Function GetSelectedPipesListAsPipeImportExportItems(ByVal currentPipeRun As PipeRun) As List(Of PipeImportExportItem)
        Dim exportRunPipes As New List(Of PipeImportExportItem)
        AddSelectedPipesAsPipeImportExportItems(currentPipeRun, exportRunPipes)
        Return exportRunPipes
    End Function

    ''' <summary>
    ''' Depth-first: each pipe is added, followed at once by every pipe of its upstream run,
    ''' recursively. For example, run A with pipes P1 and P2, where P1 has upstream run B holding
    ''' Q1, gives the order P1, Q1, P2.
    ''' </summary>
    Private Sub AddSelectedPipesAsPipeImportExportItems(ByVal currentPipeRun As PipeRun, ByRef exportRunPipes As List(Of PipeImportExportItem))
        For Each pipeWithPlusSign As PipeRunPipe In currentPipeRun.PipeRunPipeList
            exportRunPipes.Add(pipeWithPlusSign.ToPipeImportExportItem)

            If pipeWithPlusSign.UpstreamPipeRun IsNot Nothing Then
                AddSelectedPipesAsPipeImportExportItems(pipeWithPlusSign.UpstreamPipeRun, exportRunPipes)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Disables the tabs while the import runs and always enables them again in Finally. The import
    ''' and SaveSettings run under a document lock and one transaction. Commit is reached only when
    ''' both succeed; if either throws, the transaction is disposed without a commit, which rolls
    ''' back the drawing changes.
    ''' </summary>
    Private Sub cmdImport_Click(sender As Object, e As EventArgs)

        Try
            Me.TabControl1.Enabled = False
            Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Using l = adoc.LockDocument

                Using trans As Transaction = db.TransactionManager.StartTransaction

                    ' We will do it Per Excel Row.
                    ' Execute only once
                    If PipeNtwrkPartValues Is Nothing Then
                        ' PipeNetworkPartValues is built only on the first import and then kept on
                        ' the form. DoEvents lets the status label repaint before the slow setup.
                        lblStatus.Text = "Please wait .... setting up..."
                        System.Windows.Forms.Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                        lblStatus.Text = ""
                    End If

                    ImportAllNetworks()
                    SaveSettings()
                    trans.Commit()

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
            Me.TabControl1.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Reads rows from txtStartRow onward and stops after 51 rows in a row that could not be
    ''' imported. A successful row resets the count. For example, if the last pipe is on row 20,
    ''' rows 21 through 71 are read before the loop ends.
    ''' </summary>
    Private Sub ImportAllNetworks()
        ' It is possible we may have pipes skipped so blank, since we are going to keep importing until a 50 count of blank cells.
        Dim PipeCellSkipped As Integer = 0
        Dim ExcelSheets As Microsoft.Office.Interop.Excel.Sheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = ExcelSheets(cboWorksheetName.Text)

        If Check_Numeric(txtStartRow.Text) = True Then
            CurrentExcelRow = CInt(txtStartRow.Text)
        Else
            MsgBox("You must supply a numeric value for the Start Row")
            Exit Sub
        End If


        ' The pipe-name column is required because every row is identified by the name in that
        ' column.
        If Check_Column(txtPipeName) = False Then
            MsgBox("You must supply a a Pipe Name Column")
            Exit Sub
        End If

        ' ImportASinglePipe_Step1
        ' ImportSearchAndFillPipeUI (This subroutine fills the values)
        ' ImportASinglePipe_Step2

        ' No need to listen if pipe does not exist in the drawing
        ' But listen if it does exist.
        Setup_Array_of_Not_Loaded_Pipes()


        While PipeCellSkipped <= 50
            ' DoEvents on each row keeps the form responsive and lets the row counter repaint.
            lblStatus.Text = "Importing row " & CurrentExcelRow.ToString
            System.Windows.Forms.Application.DoEvents()

            If ImportASinglePipe_Step1() = False Then
                PipeCellSkipped += 1
            Else
                PipeCellSkipped = 0
            End If
            CurrentExcelRow += 1
        End While

        lblStatus.Text = "Import Completed"

    End Sub

    ''' <summary>
    ''' Imports the row at CurrentExcelRow. It returns False, which counts as a skipped row, when no
    ''' network name comes back for the cell text. Otherwise it builds the pipe selection and passes
    ''' it to ImportASinglePipe_Step2.
    ''' </summary>
    Private Function ImportASinglePipe_Step1() As Boolean
        ' ImportASinglePipe_Step1
        ' ImportSearchAndFillPipeUI 
        ' ImportASinglePipe_Step2

        Dim CellName As String = txtPipeName & CurrentExcelRow
        Dim CurrentCell As String = ExcelWorkSheet.Range(CellName).Value
        Dim NetworkName As String = GetNetworkNamefromPipeName(CurrentCell)

        If NetworkName = "" Then Return False

        ' The network is resolved from the full cell text, so every name in a joined cell is
        ' looked up in this one network.
        PipeNetwork = PipeDoc.PipeNetworks.Item(NetworkName)

        Dim SelectedPipes As PipeImportExportItem

        ' A cell that joins several names with "~~" describes one pipe group. For example,
        ' "P1~~P2" becomes two PipeRunPipe entries in a single PipeImportExportItem, and empty
        ' pieces are dropped.
        If CurrentCell.Contains("~~") = True Then
            Dim PipeRunPipeList As List(Of PipeRunPipe) = New List(Of PipeRunPipe)
            Dim SplitPipeNames As List(Of String) = CurrentCell.Split(New String() {"~~"}, StringSplitOptions.RemoveEmptyEntries).ToList

            For Each EachPipeName As String In SplitPipeNames
                Dim APipe As AeccPipe = PipeNetwork.Pipes.Item(EachPipeName)
                PipeRunPipeList.Add(New PipeRunPipe(APipe))
            Next
            SelectedPipes = New PipeImportExportItem(PipeRunPipeList)
        Else
            SelectedPipes = PipeNetwork.Pipes.Item(CurrentCell).ToPipeImportExportItem
        End If

        ImportASinglePipe_Step2(SelectedPipes)
        Return True
    End Function

End Class
#End If
