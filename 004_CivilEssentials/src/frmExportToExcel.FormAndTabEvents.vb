' Event handlers for a tabbed form that sends Civil 3D pipe network data to an Excel workbook and
' reads it back into the drawing. The first tab opens a workbook through OpenExcelAndLoadSettings,
' which starts Excel, fills the worksheet combos and moves to the next tab. Pipe selections raised
' by SelectPipe flow through ListSelectedPipes into pipe runs, the list view, SelectedPipesList
' and qGL_SelectedPipes. The export and import buttons run inside a drawing transaction with the
' tabs disabled, and turn known exception messages into user errors. Option Compare Text makes
' every string comparison here case-insensitive, including those message checks and network-name
' checks.
Option Compare Text

Imports CivilEssentials.Globals
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports CivilEssentials.ceTypes

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking column 0 of a user-defined-property name row or its total row opens the picker. The
    ''' code assumes each total row sits exactly four rows below its name row in both grids.
    ''' </summary>
    Private Sub dgEndManhole_CellClick(ByVal sender As Object, _
                                       ByVal e As DataGridViewCellEventArgs) _
                                       Handles dgEndManhole.CellClick

        Dim UDPSRows As New List(Of Integer) From {intEMUDP1row, intEMUDP2row, _
                                                     intEMUDP3row, intEMUDP4row}
        Dim UDPTotalRows As New List(Of Integer)
        UDPTotalRows.Add(intMUDPTotal1row)
        UDPTotalRows.Add(intMUDPTotal2row)
        UDPTotalRows.Add(intMUDPTotal3row)
        UDPTotalRows.Add(intMUDPTotal4row)

        ' The name rows and total rows are merged so one Contains check accepts a click on either
        ' kind of row.
        UDPSRows.AddRange(UDPTotalRows)
        If UDPSRows.Contains(e.RowIndex) And e.ColumnIndex = 0 Then

            Dim Idx As Integer = 0
            Dim IdxTotal As Integer = 0

            'Determine the type of Row it is and provide the indexes
            If UDPTotalRows.Contains(e.RowIndex) Then
                ' A click on a total row maps back to its name row. For example, a total row at
                ' index 10 gives Idx = 6 and IdxTotal = 10.
                Idx = e.RowIndex - 4
                IdxTotal = e.RowIndex
            Else
                Idx = e.RowIndex
                IdxTotal = e.RowIndex + 4
            End If

            ' The chosen name is written at the same indexes in both the start and end grids, so
            ' the two grids' rows must stay aligned.
            Dim selectUDP As New frmExportToExcelEnterUDP
            ' An empty cell starts the dialog with an empty name instead of throwing on Nothing.
            selectUDP.UDPName = If(dgEndManhole.Rows(Idx).Cells(0).Value Is Nothing, "", _
                                                    dgEndManhole.Rows(Idx).Cells(0).Value.ToString)
            selectUDP.UDPType = "structure"

            If selectUDP.ShowDialog = Windows.Forms.DialogResult.OK Then
                dgStartManhole.Rows(Idx).Cells(0).Value = selectUDP.UDPName
                dgEndManhole.Rows(Idx).Cells(0).Value = selectUDP.UDPName
                dgStartManhole.Rows(IdxTotal).Cells(0).Value = "Total " + selectUDP.UDPName
                dgEndManhole.Rows(IdxTotal).Cells(0).Value = "Total " + selectUDP.UDPName
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' whatever the result.
            selectUDP.Close()
            selectUDP.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Each cancel button only closes the form, which runs both FormClosed handlers below.
    ''' </summary>
    Private Sub cmdCancel22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel2.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel3.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel1.Click
        Me.Close()
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click

        'If the first time exporting we go and set the Null Structure registry value.
        If FirstTimeExport = True Then
            ' The checkbox state is stored as the string "True" or "False" under
            ' HKCU\Software\Civil Essentials. This runs only while FirstTimeExport is True, so
            ' later exports don't rewrite it.
            Using softwareKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software")
                Using settingsKey As RegistryKey = softwareKey.CreateSubKey("Civil Essentials")
                    settingsKey.SetValue("ShouldIngoreNullStructures", CheckBoxIgnoreNullStructures.Checked.ToString)
                End Using
            End Using
            FirstTimeExport = False
        End If

        SetLastTab()

        Try
            ' Export and settings save share one transaction. It commits only if both return
            ' normally; an exception leaves the Using block without Commit, so the transaction is
            ' disposed uncommitted.
            Using AcT As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction

                TabControl1.Enabled = False
                ExportPipes()
                SaveSettings()
                AcT.Commit()
            End Using
        Catch ex As Exception
            ' These messages come from exceptions thrown elsewhere during export. Any other
            ' exception gets the generic message.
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
            ' Re-enabling in Finally keeps the tabs usable after a failed export.
            TabControl1.Enabled = True
        End Try
    End Sub

    Private Sub ExportPipes()
        ' -1 is the sentinel meaning "read the start row from txtStartRow". Any other value means
        ' an earlier export in this session already set the row.
        If qGL_StartIndexRow = -1 Then
            If Check_Numeric(txtStartRow.Text) = True Then
                qGL_StartIndexRow = txtStartRow.Text
            Else
                qGL_StartIndexRow = 2
            End If
        End If

        ' If the text is not numeric, the branch above has already set the row to 2, so a later
        ' call keeps 2 instead of re-reading the box.
        If Not IsNumeric(txtStartRow.Text) Then
            MsgBox("Start row must be a number", MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        ' CurrentExcelRow is seeded before the family list and network export, which read and
        ' advance it.
        CurrentExcelRow = qGL_StartIndexRow
        ExportListOfPartFamilies()
        qF_ExportSelectedNetworks()
        ' The next export starts after the rows just written. For example, start row 2 with 15
        ' selected pipes gives 17. ButtonExportToExcel resets the sentinel instead.
        qGL_StartIndexRow += SelectedPipesList.Count

    End Sub

    Private Sub MyLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If ShouldMakeLarge Then
            Me.Size = New Size(710, 649)
        End If
        ' A 5-pixel tab header height keeps the headers nearly invisible, so movement between
        ' pages relies on the buttons and the guards below.
        TabControl1.ItemSize = New Size(0, 5)

        LoadSelectPipeListForExport()

        ' LoadSettings and later Count checks need a non-null list even when nothing was
        ' preloaded.
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If

        LoadSettings()

    End Sub

    Private Sub cmdTab1Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTab1Next.Click
        If txtExcelFile.Text <> "" Then
            If OpenExcelAndLoadSettings() = False Then
                Exit Sub
            End If

        Else
            MsgBox("You must select an exsisting Excel file before you continue", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' In import mode the second page's button is relabelled Finish. Both branches refresh the
        ' hint labels for the current export process.
        If rbtImportFromExcel.Checked = True Then
            cmdTab2Next.Text = "Finish"
            ExportProcessHelp()
        Else
            ExportProcessHelp()
        End If
    End Sub

    Public Function OpenExcelAndLoadSettings() As Boolean

        If New System.IO.FileInfo(txtExcelFile.Text).Exists Then

            Try
                ' An Excel instance from an earlier call is reused; a new one is started only when
                ' none exists.
                If ExcelApplication Is Nothing Then
                    ExcelApplication = New Excel.Application
                End If
            Catch ex As Exception
                MsgBox("Unable to start excel", MsgBoxStyle.OkOnly)
                Return False
            End Try


            If ExcelApplication Is Nothing Then
                MsgBox("ERROR: EXCEL couldn't be started!")
                Return False
            End If

            ExcelApplication.Visible = True
            ExcelWorkBook = ExcelApplication.Workbooks.Open(txtExcelFile.Text)

            If ExcelWorkBook Is Nothing Then
                MsgBox("ERROR: Could not open selected Excel Workbook")
                ExcelApplication.Quit()
                Return False
            End If

            cboWorksheetName.Items.Clear()
            cboWorkSheetNameFamilies.Items.Clear()
            Dim excelSheets As Excel.Sheets = ExcelWorkBook.Sheets
            ' Excel collections are 1-based, so the loop runs from 1 to Count.
            For i As Integer = 1 To excelSheets.Count
                ' Very hidden sheets are left out, while ordinary hidden sheets are still offered
                ' in both combos.
                If excelSheets.Item(i).Visible <> Excel.XlSheetVisibility.xlSheetVeryHidden Then
                    cboWorksheetName.Items.Add(excelSheets.Item(i).name)
                    cboWorkSheetNameFamilies.Items.Add(excelSheets.Item(i).name)
                End If
            Next i

            cboWorksheetName.SelectedIndex = 0

            cboWorkSheetNameFamilies.SelectedIndex = 0

            ' qGL_NextTab is cleared so TabControl1_SelectedIndexChanged does not revert this
            ' forward move. CurrentSelectedTab is set before SelectTab so TabControl1_Selecting
            ' does not cancel it.
            qGL_NextTab = False
            CurrentSelectedTab = 1
            TabControl1.SelectTab(1)
            qGL_NextTab = True

            ' LoadSettings runs after the worksheet combos are filled.
            LoadSettings()
            Return True

        Else
            MsgBox("You must select an exsisting Excel file before you continue", MsgBoxStyle.OkOnly)
            Return False
        End If

    End Function

    ''' <summary>
    ''' A forward move is reverted whenever qGL_NextTab is True. For example, from tab 1 a jump to
    ''' tab 2 returns to tab 1 and shows the message. Backward moves pass.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If qGL_NextTab = True Then
            If TabControl1.SelectedIndex > qGL_TabI Then
                qGL_NextTab = False

                CurrentSelectedTab = qGL_TabI
                TabControl1.SelectTab(qGL_TabI)
                qGL_NextTab = True
                MsgBox("For changing tab pages from left to right, please use button NEXT", MsgBoxStyle.OkOnly)
            End If
        End If

        ' The index is recorded after any revert, so qGL_TabI always holds the page actually
        ' shown.
        qGL_TabI = TabControl1.SelectedIndex
    End Sub

    Private Sub cboExportProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExportProcess.SelectedIndexChanged
        ExportProcessHelp()

    End Sub

    ''' <summary>
    ''' Each export process index shows one hint label. The template row is enabled only for 1 and
    ''' 4; skip-formulas and empty-line options are enabled only for 2, 3 and 4. An index outside 0
    ''' to 4, such as -1, leaves every control unchanged.
    ''' </summary>
    Private Sub ExportProcessHelp()
        If cboExportProcess.SelectedIndex = 0 Then
            lblExportHintInsertBlank.Visible = True
            lblExportHintCopyTemplate.Visible = False
            lblExportHintOverwrite.Visible = False
            lblExportHintUpdateInsert.Visible = False
            lblExportHintUpdateNoInsert.Visible = False
            txtTemplateRow.Enabled = False
            lblTemplateRow.Enabled = False
            ' The template row text is cleared whenever its box is disabled (indexes 0, 2 and 3)
            ' and kept for 1 and 4.
            txtTemplateRow.Text = ""
            chkSkipFormulas.Enabled = False
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = False
        ElseIf cboExportProcess.SelectedIndex = 1 Then
            lblExportHintInsertBlank.Visible = False
            lblExportHintCopyTemplate.Visible = True
            lblExportHintOverwrite.Visible = False
            lblExportHintUpdateInsert.Visible = False
            lblExportHintUpdateNoInsert.Visible = False
            txtTemplateRow.Enabled = True
            lblTemplateRow.Enabled = True
            chkSkipFormulas.Enabled = False
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = False
        ElseIf cboExportProcess.SelectedIndex = 2 Then
            lblExportHintInsertBlank.Visible = False
            lblExportHintCopyTemplate.Visible = False
            lblExportHintOverwrite.Visible = True
            lblExportHintUpdateInsert.Visible = False
            lblExportHintUpdateNoInsert.Visible = False
            txtTemplateRow.Enabled = False
            lblTemplateRow.Enabled = False
            txtTemplateRow.Text = ""
            chkSkipFormulas.Enabled = True
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = True
        ElseIf cboExportProcess.SelectedIndex = 3 Then
            lblExportHintInsertBlank.Visible = False
            lblExportHintCopyTemplate.Visible = False
            lblExportHintOverwrite.Visible = False
            lblExportHintUpdateInsert.Visible = False
            lblExportHintUpdateNoInsert.Visible = True
            txtTemplateRow.Enabled = False
            lblTemplateRow.Enabled = False
            chkSkipFormulas.Enabled = True
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = True
            txtTemplateRow.Text = ""
        ElseIf cboExportProcess.SelectedIndex = 4 Then
            lblExportHintInsertBlank.Visible = False
            lblExportHintCopyTemplate.Visible = False
            lblExportHintOverwrite.Visible = False
            lblExportHintUpdateInsert.Visible = True
            lblExportHintUpdateNoInsert.Visible = False
            txtTemplateRow.Enabled = True
            lblTemplateRow.Enabled = True
            chkSkipFormulas.Enabled = True
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' All family-list controls follow the checkbox, so unchecking it disables the worksheet, start
    ''' row and column inputs together.
    ''' </summary>
    Private Sub chkExportListOfFamilies_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportListOfFamilies.CheckedChanged
        cboWorkSheetNameFamilies.Enabled = chkExportListOfFamilies.Checked
        txtFamiliesStartRow.Enabled = chkExportListOfFamilies.Checked
        txtFamiliesColumn.Enabled = chkExportListOfFamilies.Checked
        lblFamly1.Enabled = chkExportListOfFamilies.Checked
        lblFamily2.Enabled = chkExportListOfFamilies.Checked
        lblFamily3.Enabled = chkExportListOfFamilies.Checked
        lblFamily4.Enabled = chkExportListOfFamilies.Checked
    End Sub

    ''' <summary>
    ''' Both FormClosed handlers run on close. Clearing CurrentPipeNetwork makes the next
    ''' ListSelectedPipes fetch the network again.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        qGL_SelectedPipes.Clear()
        CurrentPipeNetwork = Nothing
    End Sub

    Private Sub frmExportToExcel_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        CurrentPipeNetwork = Nothing
    End Sub

    Private Sub cmdHelp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp3.Click
        Dim results As String
        Dim currDoc As Database = ceDatabase.GetCurDwg()

        ' FindFile searches the host's support paths for the help file. Any failure in the lookup
        ' or display is swallowed, so a missing file shows nothing.
        Try
            results = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", currDoc, FindFileHint.Default)
            Help.ShowHelp(cmdHelp3, results, "tut_pipe_2excel.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp2.Click
        Dim results As String
        Dim currDoc As Database = ceDatabase.GetCurDwg()

        ' Same lookup and topic as the other help buttons; failures are ignored.
        Try
            results = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", currDoc, FindFileHint.Default)
            Help.ShowHelp(cmdHelp2, results, "tut_pipe_2excel.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp1.Click
        Dim results As String
        Dim currDoc As Database = ceDatabase.GetCurDwg()

        ' Same lookup and topic as the other help buttons; failures are ignored.
        Try
            results = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", currDoc, FindFileHint.Default)
            Help.ShowHelp(cmdHelp1, results, "tut_pipe_2excel.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExportToExcel.Click

        Try
            ' Excel is hidden while rows are written and shown again in Finally.
            ExcelApplication.Visible = False
            Using AcTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                lblStatus.Text = "Please wait ... exporting..... "

                ' The status colour flips between black and magenta on each run, so a repeated
                ' status text still visibly changes.
                If lblStatus.ForeColor <> Color.Black Then
                    lblStatus.ForeColor = Color.Black
                Else
                    lblStatus.ForeColor = Color.Magenta
                End If
                TabControl1.Enabled = False
                ' Resetting the sentinel makes ExportPipes re-read txtStartRow. Resetting again
                ' afterwards stops the next run from appending after this one.
                qGL_StartIndexRow = -1
                ' Forcing process 3 also fires cboExportProcess_SelectedIndexChanged, which
                ' updates the hint labels. Unlike cmdExport, this path does not call SaveSettings.
                cboExportProcess.SelectedIndex = 3
                ExportPipes()
                qGL_StartIndexRow = -1
                AcTrans.Commit()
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
            ExcelApplication.Visible = True
        End Try

    End Sub

    Private Sub ButtonImportToCivil3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImportToCivil3D.Click

        Try

            ' The document lock is taken before the transaction so the import can modify the
            ' drawing from this form's event handler.
            Dim ad As Document = AcadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Using docLock As DocumentLock = ad.LockDocument

                Using AcTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                    ' Part values are built once and reused by later imports. DoEvents lets the
                    ' status label repaint before the slow construction starts.
                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."
                        Windows.Forms.Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                    End If

                    TabControl1.Enabled = False
                    lblStatus.Text = "Please wait .... importing..."
                    If lblStatus.ForeColor <> Color.Black Then
                        lblStatus.ForeColor = Color.Black
                    Else
                        lblStatus.ForeColor = Color.Magenta
                    End If
                    ' The start row sentinel is reset before and after, so each import starts from
                    ' the row typed in txtStartRow.
                    qGL_StartIndexRow = -1
                    ExcelApplication.Visible = False
                    ImportAllNetworks()
                    qGL_StartIndexRow = -1
                    AcTrans.Commit()
                End Using
            End Using

        Catch ex As Exception
            Select Case ex.Message
                Case "Alignment Name Different"
                    Util.MessageBoxError("Connected pipes joined by null structure possess different alignments.")
                Case "Diameter Different"
                    Util.MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
                Case "Height Different"
                    Util.MessageBoxError("Connected pipes joined by null structure possess different heights.")
                Case "Wall Thickness Different"
                    Util.MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
                Case "Has Duplicate Area XData"
                    Util.MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
                Case Else
                    Util.MessageBoxError("Error importing information.")
            End Select
        Finally
            TabControl1.Enabled = True
            ' The status is set in Finally, so it reads "Import Completed" even after an error
            ' message.
            lblStatus.Text = "Import Completed"
            ExcelApplication.Visible = True
        End Try
    End Sub

    Private Sub TabControl1_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
        ' Programmatic SelectTab calls also raise Selecting, which is why callers set
        ' CurrentSelectedTab before switching.
        Dim nd As Integer = e.TabPageIndex
        ' While qGL_StayOnLastTab is True, every tab change is cancelled, including one to
        ' CurrentSelectedTab.
        If qGL_StayOnLastTab = True Then
            e.Cancel = True
        End If

        ' Any selection other than CurrentSelectedTab is cancelled.
        If CurrentSelectedTab <> nd Then
            e.Cancel = True
        End If

    End Sub

    Private Sub Label5_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.DoubleClick

        ' If either dimension is too small, the form is set to exactly 710 by 647. For example,
        ' 800 by 600 becomes 710 by 647, which shrinks the width.
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If

        ' Each double-click toggles between a resizable border and a fixed dialog border.
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog Or Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        End If
    End Sub

    Public Sub ForceSelectFromPlan()

        ' The host version is parsed from the COM application's version string. Anything below
        ' 16.0 gets a message and no selection.
        If modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16.0 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        SelectPipe.ssGetFilter()

    End Sub

    ''' <summary>
    ''' Runs when SelectPipe raises SelectFromPlan. The form is hidden so the user can pick in the
    ''' drawing, then shown again and the pipe list rebuilt from the new selection.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan

        If modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16.0 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Me.Hide()

        ' DoEvents lets the hide finish before the selection prompt starts, and again before the
        ' form is shown.
        Windows.Forms.Application.DoEvents()

        SelectPipe.ssGetFilter()

        Windows.Forms.Application.DoEvents()
        MyBase.Show()
        ListSelectedPipes()
    End Sub

    Public Sub AssignPipeNetwork(ByVal selectedNetwork As String)
        'Assign the pipe network
        SelectPipe.FillPipeNetworks(selectedNetwork)

        ' FindStringExact returns -1 when the name is not in the list, which leaves no network
        ' selected.
        SelectPipe.cboNetworks.SelectedIndex = SelectPipe.cboNetworks.FindStringExact(selectedNetwork)
        ' The selection method is set before ProcessNetworkChange runs, so that call sees both the
        ' network and the method.
        SelectPipe.cboSelectionMethod.SelectedIndex = 6
        SelectPipe.ProcessNetworkChange()
    End Sub

    ''' <summary>
    ''' Also runs whenever SelectPipe raises SelectionChanged. It rebuilds the selected pipes, their
    ''' runs and the list view from scratch.
    ''' </summary>
    Public Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged

        qGL_SelectedPipes.Clear()

        Dim attemptingNetworkSelecetion As String = SelectPipe.SelectedNetwork

        ' The cached network is replaced only when a non-empty, different name is selected. With
        ' Option Compare Text, a name differing only in case counts as the same network.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(attemptingNetworkSelecetion)
        Else
            If SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
                CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(attemptingNetworkSelecetion)
            End If
        End If

        SelectPipe.GetListOfPipes()

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If

        Dim PipeRunNumber As Integer = 0

        If SelectPipe.Count > 0 Then

            ' The selection is wrapped as PipeRunPipe objects, which replaces the cleared list
            ' with a new one.
            SelectedPipesList = SelectPipe.ArrayOfPipes.Select(Function(p As Autodesk.AECC.Interop.Pipe.AeccPipe) New PipeRunPipe(p)).ToList

            TempSortOrder = 0
            qGL_ListOfPipeRuns = PipeRun.SortProvidedAeccPipesIntoRuns(SelectedPipesList)
            ' FillPipeListView clears SelectedPipesList and refills it while walking the runs, so
            ' the final list holds only pipes from included runs, in walk order.
            FillPipeListView(PipeRunNumber)
        End If

        ' The block that follows overrides this one, so cmdExport's final state depends only on
        ' whether any pipe is listed.
        If PipeRunNumber = 1 Then
            cmdExport.Enabled = True
        ElseIf PipeRunNumber = 0 Then
            cmdExport.Enabled = False
        Else
            cmdExport.Enabled = False
        End If

        If SelectedPipesList.Count > 0 Then
            cmdExport.Enabled = True
        Else
            cmdExport.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' NumberOfStraightRuns is incremented once per included run, so callers pass 0 to get a count.
    ''' For example, three runs with IncludeAsDownStreamPipeRun set give 3.
    ''' </summary>
    Private Sub FillPipeListView(ByRef NumberOfStraightRuns As Integer)

        Try
            lstPipe.Items.Clear()
            LastPipesInRun.Clear()
            PipeNames.Clear()
            SelectedPipesList.Clear()
            qGL_SelectedPipes.Clear()
            ' ShouldHideCheckBox is False while items are added and is set back to True after the
            ' loop, even if an exception stopped it.
            ShouldHideCheckBox = False

            For Each oPipeRun In qGL_ListOfPipeRuns

                ' Only runs with IncludeAsDownStreamPipeRun set get a header row. Runs reached as
                ' upstream branches are listed under the pipe they join.
                If oPipeRun.IncludeAsDownStreamPipeRun Then
                    LastPipesInRun.Add(oPipeRun.GetLastPipe)
                    oPipeRun.SetPipeRunNameByRangeOfPipes()
                    Dim strList As ListViewItem = lstPipe.Items.Add(oPipeRun.PipeRunName)
                    HideCheckBox(lstPipe, strList)
                    ' The sub-item text records whether a row's checkbox is hidden or shown;
                    ' header rows are always "HideCheckbox".
                    strList.SubItems.Add("HideCheckbox")

                    AddPipeRunPipesToListView(oPipeRun)

                    NumberOfStraightRuns += 1
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ShouldHideCheckBox = True

    End Sub

    ''' <summary>
    ''' Recurses into upstream branches, so a branch's pipes are listed directly below the pipe they
    ''' join. For example, run A with P1 and P2, where P2 has an upstream run with Q1, shows P1, P2,
    ''' Q1 in the list view. SelectedPipesList gets P1, Q1, P2, because each pipe is added only
    ''' after its branch.
    ''' </summary>
    Private Sub AddPipeRunPipesToListView(ByRef currentPipeRun As PipeRun)

        'Add Pipes from PipeListView.
        For Each oPipeRunPipe In currentPipeRun.PipeRunPipeList

            PipeNames.Add(oPipeRunPipe.PipeName)
            ' Five leading spaces indent pipe rows under their run header.
            Dim strList As ListViewItem = lstPipe.Items.Add("     " + oPipeRunPipe.PipeName)

            'Set the Checkbox accordingly.

            If oPipeRunPipe.HasSecondUpstreamBranch = False Then
                HideCheckBox(lstPipe, strList)
                strList.SubItems.Add("HideCheckbox")
            Else
                ' A pipe with a second upstream branch can still have its checkbox hidden when
                ' ShouldHideUpstreamCheckBox is set.
                If oPipeRunPipe.ShouldHideUpstreamCheckBox Then
                    HideCheckBox(lstPipe, strList)
                    strList.SubItems.Add("HideCheckbox")
                Else
                    strList.SubItems.Add("ShownCheckbox")
                End If

                ' A branch that has an upstream run is shown checked and its pipes are inserted
                ' right after it.
                If oPipeRunPipe.UpstreamPipeRun IsNot Nothing Then
                    strList.Checked = True
                    AddPipeRunPipesToListView(oPipeRunPipe.UpstreamPipeRun)
                End If
            End If

            SelectedPipesList.Add(oPipeRunPipe)

            qGL_SelectedPipes.Add(oPipeRunPipe)
        Next

    End Sub

End Class
