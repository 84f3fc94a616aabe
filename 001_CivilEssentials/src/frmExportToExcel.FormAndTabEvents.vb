' Moves pipe data between the drawing's pipe networks and an Excel workbook through a tabbed
' wizard. The first page opens or reuses Excel and loads the workbook's sheet names. Later pages
' export the selected pipes or import sheet data, each inside a database transaction. Page changes
' are guarded in two ways: Selecting cancels any move whose target differs from
' currentSelectedTab, and SelectedIndexChanged sends back forward moves while qGL_NextTab is set.
' Code that advances a page therefore sets currentSelectedTab and clears qGL_NextTab around
' SelectTab. SelectPipe events feed ListSelectedPipes, which rebuilds SelectedPipesList and the
' pipe runs; that list decides whether export is enabled and how far the start row advances.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class frmExportToExcel
    Inherits Form


#Region "Data Grid Pipe Name Typeing"

    ''' <summary>
    ''' Column 0 of each header row (intEMUDP1row to 4) and each total row (intMUDPTotal1row to 4)
    ''' opens a rename dialog. A total row sits four rows below its header, so a click on either
    ''' resolves the same pair: a header at row 10 gives rows 10 and 14, and a total at row 14 gives
    ''' the same pair. On OK, the name goes to the header row and "Total " plus the name goes to the
    ''' total row, in both the start and end grids, so the two grids must keep the same row layout.
    ''' </summary>
    Private Sub dgEndManhole_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgEndManhole.CellClick
        Dim listOfPossibleLineNumbers As New List(Of Integer) From {intEMUDP1row, intEMUDP2row, intEMUDP3row, intEMUDP4row}
        Dim listOfPossibleTotalNumbers As New List(Of Integer)
        listOfPossibleTotalNumbers.Add(intMUDPTotal1row)
        listOfPossibleTotalNumbers.Add(intMUDPTotal2row)
        listOfPossibleTotalNumbers.Add(intMUDPTotal3row)
        listOfPossibleTotalNumbers.Add(intMUDPTotal4row)

        listOfPossibleLineNumbers.AddRange(listOfPossibleTotalNumbers)

        If listOfPossibleLineNumbers.Contains(e.RowIndex) And e.ColumnIndex = 0 Then
            Dim IndexAboveCell As Integer = 0
            Dim indexBelowCell As Integer = 0
            If listOfPossibleTotalNumbers.Contains(e.RowIndex) Then
                IndexAboveCell = e.RowIndex - 4
                indexBelowCell = e.RowIndex
            Else
                IndexAboveCell = e.RowIndex
                indexBelowCell = e.RowIndex + 4
            End If



            Dim dialog2edit As New frmExportToExcelEnterUDP
            ' An empty cell is passed to the dialog as an empty string rather than Nothing.
            dialog2edit.UDPName = CStr(If(dgEndManhole.Rows.Item(IndexAboveCell).Cells.Item(0).Value Is Nothing, "", dgEndManhole.Rows.Item(IndexAboveCell).Cells.Item(0).Value.ToString))
            dialog2edit.UDPType = "structure"
            If dialog2edit.ShowDialog = DialogResult.OK Then
                dgStartManhole.Rows.Item(IndexAboveCell).Cells.Item(0).Value = dialog2edit.UDPName
                dgEndManhole.Rows.Item(IndexAboveCell).Cells.Item(0).Value = dialog2edit.UDPName
                dgStartManhole.Rows.Item(indexBelowCell).Cells.Item(0).Value = "Total " & dialog2edit.UDPName
                dgEndManhole.Rows.Item(indexBelowCell).Cells.Item(0).Value = "Total " & dialog2edit.UDPName
            End If
            ' The dialog is closed and disposed whether or not the user pressed OK.
            dialog2edit.Close()
            dialog2edit.Dispose()
        End If
    End Sub

#End Region


#Region "Cancel from any tab"

    ''' <summary>
    ''' Each tab's cancel button closes the form, which raises both FormClosed handlers below.
    ''' </summary>
    Private Sub cmdCancel22_Click(sender As Object, e As EventArgs) Handles cmdCancel2.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel3_Click(sender As Object, e As EventArgs) Handles cmdCancel3.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel1_Click(sender As Object, e As EventArgs) Handles cmdCancel1.Click
        Me.Close()
    End Sub

#End Region

#Region "Tab Complete and Export CIKJ"

    ''' <summary>
    ''' On the first export from this form instance, the ignore-null-structures checkbox is stored
    ''' as the text "True" or "False" in value "ShouldIngoreNullStructures" under
    ''' HKCU\Software\Civil Essentials. CreateSubKey opens the key if it exists and creates it
    ''' otherwise. The export and the settings save then share one transaction, which is committed
    ''' only if both finish.
    ''' </summary>
    Private Sub cmdExport_Click(sender As Object, e As EventArgs) Handles cmdExport.Click
        If FirstTimeExport Then
            Dim registryKey As Microsoft.Win32.RegistryKey
            Dim registrySetting As String
            ' The Using block disposes only the Software key; the Civil Essentials key it returns
            ' is closed separately after writing.
            Using softwareKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software")
                registryKey = softwareKey.CreateSubKey("Civil Essentials")
            End Using
            registrySetting = CheckBoxIgnoreNullStructures.Checked.ToString
            registryKey.SetValue("ShouldIngoreNullStructures", registrySetting)
            registryKey.Close()
            FirstTimeExport = False
        End If
        SetLastTab()
        Try
            ' If ExportPipes or SaveSettings throws, the transaction is disposed without Commit,
            ' so its changes are rolled back.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                TabControl1.Enabled = False
                ExportPipes()
                SaveSettings()
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' Exception messages are matched by exact text, so these strings must stay identical
            ' to the ones thrown. Any other message gets the generic error.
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
            ' Runs on success and on failure, so the wizard never stays disabled.
            TabControl1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' A qGL_StartIndexRow of -1 means no start row is set yet. It then comes from txtStartRow if
    ''' that is numeric, and defaults to 2 otherwise. Once set, the stored row is used and the text
    ''' box only acts as a numeric gate. After the export the row moves past the rows written: a
    ''' start of 2 with 15 selected pipes leaves 17 for the next export.
    ''' </summary>
    Private Sub ExportPipes()
        If qGL_StartIndexRow = -1 Then
            If Check_Numeric(txtStartRow.Text) = True Then
                qGL_StartIndexRow = CInt(txtStartRow.Text)
            Else
                qGL_StartIndexRow = 2
            End If
        End If
        ' This check runs even after a default of 2 was chosen above, so non-numeric text still
        ' stops the export.
        If Not (IsNumeric(txtStartRow.Text)) Then
            MsgBox("Start row must be a number")
            Exit Sub
        End If
        CurrentExcelRow = qGL_StartIndexRow
        ' The part-family list is written before the networks, and both work from CurrentExcelRow
        ' set just above.
        ExportListOfPartFamilies()
        qF_ExportSelectedNetworks()
        qGL_StartIndexRow = qGL_StartIndexRow + SelectedPipesList.Count
    End Sub

#End Region

#Region "MyLoad"

    ''' <summary>
    ''' Shrinking the tab headers to 5 pixels high hides them, so the user moves between pages with
    ''' the buttons. The pipe list is loaded before LoadSettings, and SelectedPipesList is made
    ''' non-null so later Count checks cannot fail on Nothing.
    ''' </summary>
    Private Sub MyLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        If ShouldMakeLarge = True Then
            Me.Size = New Size(710, 649)
        End If
        TabControl1.ItemSize = New System.Drawing.Size(0, 5)
        LoadSelectPipeListForExport()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If
        LoadSettings()

    End Sub


    ''' <summary>
    ''' OpenExcelAndLoadSettings moves to page 1 itself on success, so this handler only stops on
    ''' failure. In import mode the next button on page 2 is relabelled "Finish". Both branches
    ''' refresh the export-mode hints.
    ''' </summary>
    Private Sub cmdTab1Next_Click(sender As Object, e As EventArgs) Handles cmdTab1Next.Click
        If txtExcelFile.Text <> "" Then
            If Not (OpenExcelAndLoadSettings()) Then
                Exit Sub
            End If
        Else
            MsgBox("You must select an exsisting Excel file before you continue")
            Exit Sub
        End If
        If rbtImportFromExcel.Checked = True Then
            cmdTab2Next.Text = "Finish"
            ExportProcessHelp()
        Else
            ExportProcessHelp()
        End If
    End Sub


    ''' <summary>
    ''' Returns False if the file does not exist, if Excel cannot be started, or if the workbook
    ''' comes back as Nothing. An Excel instance from an earlier call is reused. Both sheet lists
    ''' receive every sheet whose Visible is not 2 (xlSheetVeryHidden), so ordinarily hidden sheets
    ''' are still listed.
    ''' </summary>
    Public Function OpenExcelAndLoadSettings() As Boolean
        'Test to See if the selected file exsists 
        Dim fiExcelFileSelected As New IO.FileInfo(txtExcelFile.Text)
        If fiExcelFileSelected.Exists = False Then
            MsgBox("You must select an exsisting Excel file before you continue")
            Return False
        End If

        Try
            If ExcelApplication Is Nothing Then
                ExcelApplication = New Excel.ApplicationClass
            End If
        Catch ex As Exception
            MsgBox("Unable to start excel")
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

        ' Excel's Sheets collection is 1-based, hence 1 To .count.
        With ExcelWorkBook.Sheets
            For i As Integer = 1 To .count
                If CType(CType(.Item(i), Excel.Worksheet), Excel.Worksheet).Visible <> 2 Then
                    cboWorksheetName.Items.Add(.Item(i).name)
                    cboWorkSheetNameFamilies.Items.Add(.Item(i).name)
                End If
            Next
        End With
        cboWorksheetName.SelectedIndex = 0
        cboWorkSheetNameFamilies.SelectedIndex = 0
        ' Clearing qGL_NextTab stops SelectedIndexChanged from sending back this forward move.
        ' Setting currentSelectedTab to 1 first stops Selecting from cancelling it.
        qGL_NextTab = False
        currentSelectedTab = 1
        TabControl1.SelectTab(1)
        qGL_NextTab = True

        LoadSettings()
        Return True
    End Function

    ''' <summary>
    ''' While qGL_NextTab is set, a move to a higher page than qGL_TabI is reverted and explained to
    ''' the user; backward moves pass. For example, from page 1 a jump to page 2 returns to page 1.
    ''' The SelectTab call inside re-enters this handler with the guard off, so qGL_TabI ends up
    ''' holding the page that was kept.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If qGL_NextTab AndAlso TabControl1.SelectedIndex > qGL_TabI Then
            qGL_NextTab = False
            currentSelectedTab = qGL_TabI
            TabControl1.SelectTab(qGL_TabI)
            qGL_NextTab = True
            MsgBox("For changing tab pages from left to right, please use button NEXT")
        End If
        qGL_TabI = TabControl1.SelectedIndex
    End Sub

    Private Sub cboExportProcess_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboExportProcess.SelectedIndexChanged
        ExportProcessHelp()
    End Sub

    ''' <summary>
    ''' Each export-mode index from 0 to 4 shows exactly one hint label. Template row entry is
    ''' enabled only for indexes 1 and 4, and its text is cleared for 0, 2 and 3. Skip-formulas and
    ''' the empty-line option are enabled only for indexes 2, 3 and 4. Any other index, such as -1
    ''' when nothing is selected, leaves the controls unchanged.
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
    ''' All the family-export inputs and their labels follow the checkbox state.
    ''' </summary>
    Private Sub chkExportListOfFamilies_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportListOfFamilies.CheckedChanged
        cboWorkSheetNameFamilies.Enabled = chkExportListOfFamilies.Checked
        txtFamiliesStartRow.Enabled = chkExportListOfFamilies.Checked
        txtFamiliesColumn.Enabled = chkExportListOfFamilies.Checked
        lblFamly1.Enabled = chkExportListOfFamilies.Checked
        lblFamily2.Enabled = chkExportListOfFamilies.Checked
        lblFamily3.Enabled = chkExportListOfFamilies.Checked
        lblFamily4.Enabled = chkExportListOfFamilies.Checked
    End Sub

#End Region

#Region "formclose"

    ''' <summary>
    ''' Both FormClosed handlers run on close. This one also empties the shared qGL_SelectedPipes,
    ''' so a later opening starts with no selection.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        qGL_SelectedPipes.Clear()
        CurrentPipeNetwork = Nothing
    End Sub

    Private Sub frmExportToExcel_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        CurrentPipeNetwork = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Finds the help file through the host's file search, with the current drawing as context. Any
    ''' exception, such as the file not being found, is swallowed, so the button then does nothing.
    ''' </summary>
    Private Sub cmdHelp3_Click(sender As Object, e As EventArgs) Handles cmdHelp3.Click
        Dim OpenDatabase As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim strChmFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", OpenDatabase, Autodesk.AutoCAD.DatabaseServices.FindFileHint.[Default])
            Help.ShowHelp(cmdHelp3, strChmFile, "tut_pipe_2excel.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup and topic as cmdHelp3, with the help window anchored to this button.
    ''' </summary>
    Private Sub cmdHelp2_Click(sender As Object, e As EventArgs) Handles cmdHelp2.Click
        Dim OpenDatabase As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim strChmFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", OpenDatabase, Autodesk.AutoCAD.DatabaseServices.FindFileHint.[Default])
            Help.ShowHelp(cmdHelp2, strChmFile, "tut_pipe_2excel.htm")

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same again, anchored to cmdHelp1.
    ''' </summary>
    Private Sub cmdHelp1_Click(sender As Object, e As EventArgs) Handles cmdHelp1.Click
        Dim OpenDatabase As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim strChmFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", OpenDatabase, Autodesk.AutoCAD.DatabaseServices.FindFileHint.[Default])
            Help.ShowHelp(cmdHelp1, strChmFile, "tut_pipe_2excel.htm")

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Quick re-export from the last page: Excel is hidden during the run and shown again in
    ''' Finally. The mode is forced to index 3, which raises SelectedIndexChanged and refreshes the
    ''' hints when the index changes. Unlike cmdExport, this handler writes neither the registry
    ''' value nor the settings.
    ''' </summary>
    Private Sub ButtonExportToExcel_Click(sender As Object, e As EventArgs) Handles ButtonExportToExcel.Click
        Try

            ExcelApplication.Visible = False
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                lblStatus.Text = "Please wait ... exporting..... "
                ' The label colour alternates between black and magenta on each run, so repeating
                ' the same text still shows a visible change.
                If lblStatus.ForeColor <> Color.Black Then
                    lblStatus.ForeColor = Color.Black
                Else
                    lblStatus.ForeColor = Color.Magenta
                End If
                TabControl1.Enabled = False

                ' Resetting to -1 before the run makes ExportPipes read txtStartRow again.
                ' Resetting after it stops the next run from continuing at the advanced row.
                qGL_StartIndexRow = -1
                cboExportProcess.SelectedIndex = 3
                ExportPipes()

                qGL_StartIndexRow = -1

                tr.Commit()
            End Using
        Catch ex As System.Exception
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

    ''' <summary>
    ''' The active document is locked before the transaction so the import can write to the drawing.
    ''' PipeNtwrkPartValues is built only once and then reused. The start row is reset to -1 before
    ''' and after, as in the export handler.
    ''' </summary>
    Private Sub ButtonImportToCivil3D_Click(sender As Object, e As EventArgs) Handles ButtonImportToCivil3D.Click
        Try
            Dim DwgD As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ExampleDatabase As Database = HostApplicationServices.WorkingDatabase
            Using lockThe As Autodesk.AutoCAD.ApplicationServices.DocumentLock = DwgD.LockDocument
                Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = ExampleDatabase.TransactionManager.StartTransaction


                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."
                        ' DoEvents lets the status text repaint before the slow part-value setup
                        ' starts.
                        Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                    End If

                    TabControl1.Enabled = False
                    lblStatus.Text = "Please wait .... importing..."
                    If lblStatus.ForeColor <> Color.Black Then
                        lblStatus.ForeColor = Color.Black
                    Else
                        lblStatus.ForeColor = Color.Magenta
                    End If
                    qGL_StartIndexRow = -1

                    ExcelApplication.Visible = False

                    ImportAllNetworks()

                    qGL_StartIndexRow = -1
                    tr.Commit()
                End Using
            End Using
        Catch ex As System.Exception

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
            ' Finally also runs after an error box, so the label shows this text whatever the
            ' outcome.
            lblStatus.Text = "Import Completed"
            ExcelApplication.Visible = True
        End Try

    End Sub

    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting

        '--------------------------------------------------------------------------------
        ' Save the index value of the destination tab page
        '--------------------------------------------------------------------------------
        Dim tabindex As Integer = e.TabPageIndex

        '--------------------------------------------------------------------------------
        ' Cancel the TabControl1.Selecting event when intercepted
        '--------------------------------------------------------------------------------
        If qGL_StayOnLastTab = True Then
            ' While qGL_StayOnLastTab is True every tab change is refused, including one that
            ' matches currentSelectedTab.
            e.Cancel = True
        End If

        '--------------------------------------------------------------------------------
        ' Switch back to the CurrentTabIndex to see if it is the UserControl
        '--------------------------------------------------------------------------------
        If (currentSelectedTab <> tabindex) Then
            ' Any tab change made without first updating currentSelectedTab is cancelled here, so
            ' code that moves between pages must set currentSelectedTab before calling SelectTab.
            e.Cancel = True
        End If

    End Sub

#Region "Export Excel form Window resize"

    ''' <summary>
    ''' Double-clicking the label toggles between a fixed and a sizable border. If either dimension
    ''' is below 710 by 647, both are reset: a 600 by 700 form becomes 710 by 647, so its height
    ''' shrinks.
    ''' </summary>
    Private Sub Label5_DoubleClick(sender As Object, e As EventArgs) Handles Label5.DoubleClick
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If

        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog Or Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Hosts reporting a version below 16 get a message and no selection. Unlike SelectFromPlan,
    ''' the form stays visible during the pick.
    ''' </summary>
    Public Sub ForceSelectFromPlan()
        If CDbl(GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
            Exit Sub
        End If
        SelectPipe.ssGetFilter()
    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing. DoEvents before the pick lets the
    ''' hide take effect, and DoEvents after it lets the pick settle before the form reappears. The
    ''' list is then rebuilt.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If CDbl(GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
            Exit Sub
        End If
        Me.Hide()
        Application.DoEvents()
        SelectPipe.ssGetFilter()
        Application.DoEvents()
        Me.Show()
        ListSelectedPipes()
    End Sub

    ''' <summary>
    ''' If the name is not found, FindStringExact returns -1 and the network combo is left with no
    ''' selection. ProcessNetworkChange runs after the selection method is set.
    ''' </summary>
    Public Sub AssignPipeNetwork(ByVal selectedNetwork As String)
        SelectPipe.FillPipeNetworks(selectedNetwork)
        SelectPipe.cboNetworks.SelectedIndex = SelectPipe.cboNetworks.FindStringExact(selectedNetwork)
        SelectPipe.cboSelectionMethod.SelectedIndex = 6
        SelectPipe.ProcessNetworkChange()
    End Sub

    ''' <summary>
    ''' CurrentPipeNetwork is looked up again when it is Nothing, or when SelectPipe reports a
    ''' non-empty network with a different name. SelectPipe.GetListOfPipes must run before Count and
    ''' ArrayOfPipes are read.
    ''' </summary>
    Public Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        qGL_SelectedPipes.Clear()

        Dim selectedNetwork As String = SelectPipe.SelectedNetwork
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(selectedNetwork)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(selectedNetwork)
        End If

        SelectPipe.GetListOfPipes()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If

        Dim iErrors As Integer = 0


        If SelectPipe.Count > 0 Then
            ' Each selected pipe is wrapped in a PipeRunPipe. The list is then grouped into
            ' qGL_ListOfPipeRuns, with TempSortOrder reset first, and FillPipeListView reports its
            ' error count through iErrors.
            SelectedPipesList = SelectPipe.ArrayOfPipes.Select(Function(p) New PipeRunPipe(p)).ToList()
            TempSortOrder = 0
            qGL_ListOfPipeRuns = PipeRun.SortProvidedAeccPipesIntoRuns(SelectedPipesList)
            FillPipeListView(iErrors)
        End If


        If iErrors = 1 Then
            cmdExport.Enabled = True
        ElseIf iErrors = 0 Then
            cmdExport.Enabled = False
        Else
            cmdExport.Enabled = False
        End If

        ' Export is enabled exactly when at least one pipe ended up in SelectedPipesList.
        If SelectedPipesList.Count > 0 Then
            cmdExport.Enabled = True
        Else
            cmdExport.Enabled = False
        End If

    End Sub

End Class
