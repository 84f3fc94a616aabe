' Transfers pipe network data between the drawing and an Excel workbook through a wizard of tab
' pages. Tab 1 picks a workbook, which OpenExcelAndLoadSettings opens in a shared ExcelApplication
' before it fills both worksheet combos and moves to tab index 1. The Selecting and
' SelectedIndexChanged handlers block header clicks, so tab moves must come from code that sets
' currentSelectedTab and clears qGL_NextTab first. Pipe choices arrive through SelectPipe events
' into ListSelectedPipes, which sorts the pipes into runs and fills the list view. That fill also
' rebuilds SelectedPipesList and qGL_SelectedPipes. The export and import buttons run ExportPipes
' or ImportAllNetworks inside a database transaction with the tabs disabled, and they turn known
' exception messages into user messages.
Imports CivilEssentialsLicense
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.Aec.DatabaseServices
Imports ACAD = Autodesk.AutoCAD.DatabaseServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

#Region "EVENTS"

    ''' <summary>
    ''' Column 0 of the four UDP name rows and their four total rows opens a rename dialog. Each
    ''' total row is taken to sit exactly four rows below its name row. The new name is written to
    ''' the same rows of both the start and end manhole grids, so the two grids keep matching names.
    ''' </summary>
    Private Sub dgEndManhole_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgEndManhole.CellClick

        'Get the list of full UDP name rows
        Dim NameRowsList As New List(Of Integer)
        NameRowsList.Add(intEMUDP1row)
        NameRowsList.Add(intEMUDP2row)
        NameRowsList.Add(intEMUDP3row)
        NameRowsList.Add(intEMUDP4row)

        Dim TotalNameRows As New List(Of Integer)
        TotalNameRows.Add(intMUDPTotal1row)
        TotalNameRows.Add(intMUDPTotal2row)
        TotalNameRows.Add(intMUDPTotal3row)
        TotalNameRows.Add(intMUDPTotal4row)

        ' Merging the lists lets one Contains test cover both kinds of row, while TotalNameRows
        ' stays separate to decide which way to offset.
        NameRowsList.AddRange(TotalNameRows)

        If (NameRowsList.Contains(e.RowIndex) = True) And e.ColumnIndex = 0 Then

            Dim ShortNameRow As Integer = 0
            Dim TotalRow As Integer = 0
            ' Example: a click on total row 10 gives name row 6 and total row 10, and a click on
            ' name row 6 gives the same pair.
            If TotalNameRows.Contains(e.RowIndex) = True Then
                ShortNameRow = e.RowIndex - 4 'this is a total row and thus -4 is short name row
                TotalRow = e.RowIndex
            Else
                ShortNameRow = e.RowIndex
                TotalRow = e.RowIndex + 4
            End If

            Dim frm As New frmExportToExcelEnterUDP
            frm.UDPName = If(dgEndManhole.Rows(ShortNameRow).Cells(0).Value Is Nothing,
                        "", dgEndManhole.Rows(ShortNameRow).Cells(0).Value.ToString)
            frm.UDPType = "structure"
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' dgStartManhole must have at least as many rows as dgEndManhole, or these writes
                ' fail.
                dgStartManhole.Rows(ShortNameRow).Cells(0).Value = frm.UDPName
                dgEndManhole.Rows(ShortNameRow).Cells(0).Value = frm.UDPName
                dgStartManhole.Rows(TotalRow).Cells(0).Value = "Total " & frm.UDPName
                dgEndManhole.Rows(TotalRow).Cells(0).Value = "Total " & frm.UDPName
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its values have been read.
            frm.Close()
            frm.Dispose()

        End If

    End Sub

    'CANCEL BUTTONS
    Private Sub cmdCancel22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel2.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel3.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel1.Click
        Me.Close()
    End Sub

    'OLD EXPORT BUTTON IN TAB 3?????/
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click

        ' Only the first export writes the ignore-null-structures checkbox state to the registry,
        ' as the string "True" or "False". CreateSubKey opens each key if it exists and creates it
        ' otherwise.
        If FirstTimeExport Then
            Dim RegKy As RegistryKey
            RegKy = Registry.CurrentUser
            Using softwareKey As RegistryKey = RegKy.CreateSubKey("Software")
                Using settingsKey As RegistryKey = softwareKey.CreateSubKey("Civil Essentials")
                    settingsKey.SetValue("ShouldIngoreNullStructures", CheckBoxIgnoreNullStructures.Checked.ToString)
                End Using
            End Using
            FirstTimeExport = False
        End If

        'Make sure we actually load the last tab
        SetLastTab()

        Try
            Dim CurrentDatabase As Database = HostApplicationServices.WorkingDatabase
            ' ExportPipes and SaveSettings run inside one transaction. It is committed only if
            ' both finish, and disposing it uncommitted on an exception aborts it.
            Using Tx As Transaction = CurrentDatabase.TransactionManager.StartTransaction
                TabControl1.Enabled = False
                ExportPipes()
                SaveSettings()
                Tx.Commit()
            End Using
        Catch ex As System.Exception
            ' These five exact message strings are the link to the code that throws them. If the
            ' text changes at the throw site, those errors fall through to the generic message.
            If ex.Message = "Alignment Name Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different alignments.")
            ElseIf ex.Message = "Diameter Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
            ElseIf ex.Message = "Height Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different heights.")
            ElseIf ex.Message = "Wall Thickness Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
            ElseIf ex.Message = "Has Duplicate Area XData" Then
                MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
            Else
                MessageBoxError("Error in command.")
            End If

        Finally
            ' Finally re-enables the tabs whether the export succeeds or fails.
            TabControl1.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' qGL_StartIndexRow set to -1 means the start row is taken again from txtStartRow, falling
    ''' back to 2 when Check_Numeric rejects the text. Any other value means a repeated export
    ''' carries on below the previous one.
    ''' </summary>
    Private Sub ExportPipes()

        If qGL_StartIndexRow = -1 Then
            If Check_Numeric(txtStartRow.Text) Then
                qGL_StartIndexRow = txtStartRow.Text
            Else
                qGL_StartIndexRow = 2
            End If
        End If
        ' A non-numeric start row stops the export here, after qGL_StartIndexRow has already been
        ' set.
        If Not IsNumeric(txtStartRow.Text) Then
            MsgBox("Start row must be a number")
            Exit Sub
        End If
        ' CurrentExcelRow is seeded from the start index before the families list and the network
        ' export are called.
        CurrentExcelRow = qGL_StartIndexRow
        ExportListOfPartFamilies()

        qF_ExportSelectedNetworks()

        ' Example: starting at row 2 with 5 selected pipes leaves 7 as the start for the next
        ' export.
        qGL_StartIndexRow = qGL_StartIndexRow + SelectedPipesList.Count

    End Sub


    ''' <summary>
    ''' The form is enlarged only when ShouldMakeLarge is set. Shrinking the tab headers to 5 pixels
    ''' high means pages are reached through the Next buttons rather than the headers.
    ''' </summary>
    Private Sub MyLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If ShouldMakeLarge Then
            'Resize for pipenetworks. Default is too small
            Me.Size = New Size(710, 649)
        End If
        TabControl1.ItemSize = New System.Drawing.Size(0, 5)

        'Select From Plan
        LoadSelectPipeListForExport()

        'Make sure we have a list of selected pipes
        If SelectedPipesList Is Nothing Then
            ' SelectedPipesList is never left Nothing after load, so later Count checks can run
            ' safely.
            SelectedPipesList = New List(Of PipeRunPipe)
        End If

        ' LoadSettings runs last, after the pipe list exists.
        LoadSettings()

    End Sub

    'TAB 1 NEXT BUTTON
    Private Sub cmdTab1Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTab1Next.Click

        ' Only an empty path is rejected here. OpenExcelAndLoadSettings checks that the file
        ' exists and moves to tab 1 on success.
        If txtExcelFile.Text <> "" Then
            If OpenExcelAndLoadSettings() = False Then
                Exit Sub
            End If
        Else
            MsgBox("You must select an exsisting Excel file before you continue")
            Exit Sub
        End If

        ' In import mode the tab 2 Next button is relabelled Finish. Both modes refresh the hint
        ' labels for the current export process.
        If rbtImportFromExcel.Checked Then
            cmdTab2Next.Text = "Finish"
            ExportProcessHelp()
        Else
            ExportProcessHelp()
        End If

    End Sub

    ''' <summary>
    ''' One Excel instance is reused across calls and is created only when ExcelApplication is
    ''' Nothing. The function returns False without changing tab when the file is missing, Excel
    ''' cannot start or the workbook does not open.
    ''' </summary>
    Public Function OpenExcelAndLoadSettings() As Boolean

        Dim i As Integer
        Dim sheetsX As Excel.Sheets

        Dim fiFile As New IO.FileInfo(txtExcelFile.Text)
        If fiFile.Exists = True Then

            Try
                If ExcelApplication Is Nothing Then
                    ExcelApplication = New Excel.ApplicationClass
                End If
            Catch ex As System.Exception
                MsgBox("Unable to start excel")
                Return False
            End Try


            If ExcelApplication Is Nothing Then 'This should never happen
                MsgBox("ERROR: EXCEL couldn't be started!")
                Return False
            End If

            ' Excel is made visible before the workbook opens, so the user sees the workbook that
            ' was picked.
            ExcelApplication.Visible = True
            ExcelWorkBook = ExcelApplication.Workbooks.Open(txtExcelFile.Text)


            If ExcelWorkBook Is Nothing Then
                MsgBox("ERROR: Could not open selected Excel Workbook")
                ' Excel is shut down when the workbook cannot be opened.
                ExcelApplication.Quit()
                Return False
            End If

            cboWorksheetName.Items.Clear()
            cboWorkSheetNameFamilies.Items.Clear()


            sheetsX = ExcelWorkBook.Sheets
            ' Excel's Sheets collection is 1-based. Very hidden sheets are skipped, but ordinary
            ' hidden sheets are still listed, and each name goes into both combos in the same
            ' order.
            For i = 1 To sheetsX.Count
                With sheetsX.Item(i)
                    If Not (sheetsX.Item(i).Visible = Excel.XlSheetVisibility.xlSheetVeryHidden) Then
                        Dim strSheetName As String = sheetsX.Item(i).name
                        cboWorksheetName.Items.Add(strSheetName)
                        cboWorkSheetNameFamilies.Items.Add(strSheetName)

                    End If
                End With
            Next


            ' Excel keeps at least one visible sheet in every workbook, so index 0 exists in both
            ' combos.
            cboWorksheetName.SelectedIndex = 0
            cboWorkSheetNameFamilies.SelectedIndex = 0

            ' qGL_NextTab is cleared so SelectedIndexChanged does not bounce this forward move
            ' back. currentSelectedTab is set to 1 first so the Selecting handler lets the change
            ' through.
            qGL_NextTab = False
            currentSelectedTab = 1
            TabControl1.SelectTab(1)
            qGL_NextTab = True


            ' LoadSettings runs again now that both worksheet lists are filled.
            LoadSettings()

            Return True

        Else

            MsgBox("You must select an exsisting Excel file before you continue")
            Return False


        End If


    End Function


    ''' <summary>
    ''' While qGL_NextTab is True, any move to an index above the last recorded tab is reverted with
    ''' a message, and moves to lower tabs are kept. Example: from tab 1, choosing tab 2 snaps back
    ''' to tab 1. qGL_TabI always ends as the final index.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        'Make this help out with stay on last tab.

        If qGL_NextTab Then
            If TabControl1.SelectedIndex > qGL_TabI Then
                ' The flag is cleared while reverting, so the nested SelectedIndexChanged raised
                ' by SelectTab does not run this check again.
                qGL_NextTab = False
                currentSelectedTab = qGL_TabI
                TabControl1.SelectTab(qGL_TabI)
                qGL_NextTab = True
                MsgBox("For changing tab pages from left to right, please use button NEXT")
            End If
        End If


        qGL_TabI = TabControl1.SelectedIndex

    End Sub


    Private Sub cboExportProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExportProcess.SelectedIndexChanged
        ExportProcessHelp()
    End Sub

    ''' <summary>
    ''' Each of the five process modes shows exactly one hint label. The template row is enabled
    ''' only for modes 1 and 4, and its text is cleared in modes 0, 2 and 3. The skip-formulas and
    ''' empty-line options are enabled only for modes 2, 3 and 4. Any other index, such as -1 with
    ''' nothing selected, leaves every control unchanged.
    ''' </summary>
    Private Sub ExportProcessHelp()

        If cboExportProcess.SelectedIndex = 0 Then 'append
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
        ElseIf cboExportProcess.SelectedIndex = 1 Then 'from template
            lblExportHintInsertBlank.Visible = False
            lblExportHintCopyTemplate.Visible = True
            lblExportHintOverwrite.Visible = False
            lblExportHintUpdateInsert.Visible = False
            lblExportHintUpdateNoInsert.Visible = False
            txtTemplateRow.Enabled = True
            lblTemplateRow.Enabled = True
            chkSkipFormulas.Enabled = False
            CheckBoxInsertEmptyLineBetweenRuns.Enabled = False
        ElseIf cboExportProcess.SelectedIndex = 2 Then 'overwrite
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
        ElseIf cboExportProcess.SelectedIndex = 3 Then 'Update from info in pipe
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
        ElseIf cboExportProcess.SelectedIndex = 4 Then 'Update from info in pipe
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
    ''' Every families-list control is enabled or disabled together with the checkbox.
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
    ''' Both FormClosed handlers run on close. This one also empties qGL_SelectedPipes, and
    ''' resetting CurrentPipeNetwork makes the next ListSelectedPipes look the network up again.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        qGL_SelectedPipes.Clear()
        CurrentPipeNetwork = Nothing
    End Sub

    Private Sub frmExportToExcel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CurrentPipeNetwork = Nothing
    End Sub

    ''' <summary>
    ''' FindFile searches the host's support paths for the help file in the context of the current
    ''' drawing. Any failure, including a missing file, is swallowed, so the click then does
    ''' nothing.
    ''' </summary>
    Private Sub cmdHelp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp3.Click

        Dim db3 As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim helpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db3, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp3, helpFile, "tut_pipe_2excel.htm")
        Catch ex As System.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Identical to cmdHelp3 apart from the control the help window is tied to.
    ''' </summary>
    Private Sub cmdHelp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp2.Click

        Dim db2 As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim helpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db2, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp2, helpFile, "tut_pipe_2excel.htm")
        Catch ex As System.Exception
        End Try

    End Sub
    Private Sub cmdHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp1.Click
        Dim db1 As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim helpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db1, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp1, helpFile, "tut_pipe_2excel.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' ExcelApplication must already exist, which depends on OpenExcelAndLoadSettings having
    ''' succeeded. This button forces process mode 3, which also refreshes the hints through
    ''' SelectedIndexChanged. It hides Excel during the write and shows it again in Finally.
    ''' </summary>
    Private Sub ButtonExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExportToExcel.Click

        Try
            ExcelApplication.Visible = False
            Dim CurrentDatabase As Database = HostApplicationServices.WorkingDatabase
            Using Tx As Transaction = CurrentDatabase.TransactionManager.StartTransaction

                lblStatus.Text = "Please wait ... exporting..... "
                ' The status colour flips between black and magenta on each click, so a repeated
                ' identical message still shows a visible change.
                If lblStatus.ForeColor <> System.Drawing.Color.Black Then
                    lblStatus.ForeColor = System.Drawing.Color.Black
                Else
                    lblStatus.ForeColor = System.Drawing.Color.Magenta
                End If

                TabControl1.Enabled = False
                ' Resetting to -1 before and after means every click takes its start row from the
                ' text box instead of continuing from the last export.
                qGL_StartIndexRow = -1
                cboExportProcess.SelectedIndex = 3
                ExportPipes()
                qGL_StartIndexRow = -1 'for next time
                Tx.Commit()
            End Using
        Catch ex As System.Exception

            If ex.Message = "Alignment Name Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different alignments.")
            ElseIf ex.Message = "Diameter Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
            ElseIf ex.Message = "Height Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different heights.")
            ElseIf ex.Message = "Wall Thickness Different" Then
                MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
            ElseIf ex.Message = "Has Duplicate Area XData" Then
                MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
            Else
                MessageBoxError("Error in command.")
            End If

        Finally
            TabControl1.Enabled = True
            ExcelApplication.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Locking the active document lets the transaction change the drawing from a form event that
    ''' runs outside a command. The lock is released only after the transaction has been disposed.
    ''' </summary>
    Private Sub ButtonImportToCivil3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImportToCivil3D.Click

        Try
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim CurrentDatabase As Database = HostApplicationServices.WorkingDatabase
            Using acDocLck As DocumentLock = acDoc.LockDocument
                Using Tx As Transaction = CurrentDatabase.TransactionManager.StartTransaction
                    ' PipeNtwrkPartValues is built once, on the first import. DoEvents repaints
                    ' the status text before that constructor runs.
                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."
                        System.Windows.Forms.Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                    End If
                    TabControl1.Enabled = False
                    lblStatus.Text = "Please wait .... importing..."
                    If lblStatus.ForeColor <> System.Drawing.Color.Black Then
                        lblStatus.ForeColor = System.Drawing.Color.Black
                    Else
                        lblStatus.ForeColor = System.Drawing.Color.Magenta
                    End If
                    qGL_StartIndexRow = -1
                    ExcelApplication.Visible = False
                    ImportAllNetworks()
                    qGL_StartIndexRow = -1 'for next time
                    Tx.Commit()
                End Using
            End Using
        Catch ex As System.Exception

            ' The error mapping matches the export buttons, apart from the generic message.
            Select Case ex.Message
                Case "Alignment Name Different"
                    MessageBoxError("Connected pipes joined by null structure possess different alignments.")
                Case "Diameter Different"
                    MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
                Case "Height Different"
                    MessageBoxError("Connected pipes joined by null structure possess different heights.")
                Case "Wall Thickness Different"
                    MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
                Case "Has Duplicate Area XData"
                    MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
                Case Else
                    MessageBoxError("Error importing information.")
            End Select

        Finally
            TabControl1.Enabled = True
            ' The status text is set in Finally, so it reads the same after a success or a
            ' reported error.
            lblStatus.Text = "Import Completed"
            ExcelApplication.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' When qGL_StayOnLastTab is set, every tab change is cancelled. Otherwise a change to any
    ''' tab other than currentSelectedTab is cancelled. Any code that switches tabs must set currentSelectedTab
    ''' first.
    ''' </summary>
    Private Sub TabControl1_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting

        Dim index As Integer = e.TabPageIndex
        If qGL_StayOnLastTab Then e.Cancel = True
        If currentSelectedTab <> index Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking this label first enforces a minimum size of 710 by 647. It then toggles the
    ''' border: a fixed border becomes sizable, and any other style becomes FixedDialog. Example: a
    ''' form 600 wide is resized to 710 by 647 before the toggle.
    ''' </summary>
    Private Sub Label5_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.DoubleClick

        'Fix Size
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If

        'Change border style
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog Or
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Else

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        End If

    End Sub


#End Region

#Region "Sub"

    ''' <summary>
    ''' The host version string is parsed to a number, and versions below 16 only show a message.
    ''' The String to Double conversion throws if the parsed text is not numeric. Unlike
    ''' SelectFromPlan, the form is not hidden here and the list is not refreshed.
    ''' </summary>
    Public Sub ForceSelectFromPlan()

        'Check Version
        Dim strVersion As String = ceApp.AeccCOMApp.Application.Version
        Dim strVersionNumber As String = GetVersionNumberFromString(strVersion)
        Dim dblVersionNumber As Double = strVersionNumber


        If dblVersionNumber < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            SelectPipe.ssGetFilter()
        End If

    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick pipes in the drawing. DoEvents lets the hide and the
    ''' later show take effect around the selection, and then the list is rebuilt from the new
    ''' selection.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan

        'Check Version
        Dim strVersion As String = ceApp.AeccCOMApp.Application.Version
        Dim strVersionNumber As String = GetVersionNumberFromString(strVersion)
        Dim dblVersionNumber As Double = strVersionNumber


        If dblVersionNumber < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            SelectPipe.ssGetFilter()
            System.Windows.Forms.Application.DoEvents()
            Me.Show()

            ListSelectedPipes()
        End If

    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 for an unknown name, which leaves the network combo with no
    ''' selection. Selection method 6 is then set before ProcessNetworkChange runs.
    ''' </summary>
    Public Sub AssignPipeNetwork(selectedNetwork As String)

        SelectPipe.FillPipeNetworks(selectedNetwork)
        SelectPipe.cboNetworks.SelectedIndex = SelectPipe.cboNetworks.FindStringExact(selectedNetwork)
        SelectPipe.cboSelectionMethod.SelectedIndex = 6
        SelectPipe.ProcessNetworkChange()

    End Sub

    ''' <summary>
    ''' CurrentPipeNetwork is looked up by name when it is Nothing, or when the selected name is
    ''' non-empty and differs from the cached one. An empty selected name keeps the cached network.
    ''' </summary>
    Public Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged

        qGL_SelectedPipes.Clear()

        Dim selectedNetwork As String = SelectPipe.SelectedNetwork

        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(selectedNetwork)
        ElseIf SelectPipe.SelectedNetwork <> "" And
            SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(selectedNetwork)
        End If


        SelectPipe.GetListOfPipes()

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If

        Dim NumberOfStraightRuns As Integer = 0
        If SelectPipe.Count > 0 Then

            ' Each picked pipe is wrapped in a new PipeRunPipe and sorted into runs.
            ' FillPipeListView then empties SelectedPipesList and refills it while walking the
            ' runs, so the final list holds only pipes reached from runs marked as downstream
            ' runs.
            SelectedPipesList = (From p As AeccPipe In SelectPipe.ArrayOfPipes Select New PipeRunPipe(p)).ToList

            TempSortOrder = 0
            qGL_ListOfPipeRuns = PipeRun.SortProvidedAeccPipesIntoRuns(SelectedPipesList)

            FillPipeListView(NumberOfStraightRuns)

        End If

        If NumberOfStraightRuns = 1 Then
            cmdExport.Enabled = True
        ElseIf NumberOfStraightRuns = 0 Then
            cmdExport.Enabled = False

        Else
            cmdExport.Enabled = False
        End If


        ' cmdExport ends up enabled exactly when the list view fill left at least one pipe in
        ' SelectedPipesList.
        If SelectedPipesList.Count > 0 Then
            cmdExport.Enabled = True
        Else
            cmdExport.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Only runs marked IncludeAsDownStreamPipeRun become top-level items. NumberOfStraightRuns
    ''' counts only those runs. Any error stops filling with a message, and ShouldHideCheckBox is
    ''' set back to True either way.
    ''' </summary>
    Private Sub FillPipeListView(ByRef NumberOfStraightRuns As Integer)
        Try

            lstPipe.Items.Clear()
            LastPipesInRun.Clear()
            PipeNames.Clear()
            SelectedPipesList.Clear()
            qGL_SelectedPipes.Clear()
            ShouldHideCheckBox = False
            For Each Run In qGL_ListOfPipeRuns
                If Run.IncludeAsDownStreamPipeRun = True Then
                    ' The last pipe of each top-level run is recorded before the run is named from
                    ' its range of pipes.
                    LastPipesInRun.Add(Run.GetLastPipe)
                    Run.SetPipeRunNameByRangeOfPipes()

                    'Add Run Name
                    Dim lviRun As ListViewItem = lstPipe.Items.Add(Run.PipeRunName)
                    HideCheckBox(lstPipe, lviRun)
                    ' The second column records, as text, whether the row's checkbox is hidden or
                    ' shown.
                    lviRun.SubItems.Add("HideCheckbox")

                    AddPipeRunPipesToListView(Run)
                    NumberOfStraightRuns = NumberOfStraightRuns + 1
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ShouldHideCheckBox = True
    End Sub
    ''' <summary>
    ''' Walks the run depth first. Pipe rows carry a five-space indent, and upstream runs use that
    ''' same indent. A pipe with a second upstream branch shows a checkbox unless
    ''' ShouldHideUpstreamCheckBox is set. When its upstream run exists, the row is checked and that
    ''' run's pipes are listed right after it. Because the recursion happens before the pipe itself
    ''' is added to the lists, upstream pipes come first there. Example: run P1, P2, where P2 has
    ''' upstream run Q1, lists P1, P2, Q1 in the view but P1, Q1, P2 in SelectedPipesList.
    ''' </summary>
    Private Sub AddPipeRunPipesToListView(ByRef currentPipeRun As PipeRun)

        'Fill pipes
        For Each pipeRnPipe In currentPipeRun.PipeRunPipeList

            PipeNames.Add(pipeRnPipe.PipeName)
            Dim lviPipe As ListViewItem = lstPipe.Items.Add("     " & pipeRnPipe.PipeName)
            If pipeRnPipe.HasSecondUpstreamBranch = False Then
                HideCheckBox(lstPipe, lviPipe)
                lviPipe.SubItems.Add("HideCheckbox")
            Else
                If pipeRnPipe.ShouldHideUpstreamCheckBox Then
                    HideCheckBox(lstPipe, lviPipe)
                    lviPipe.SubItems.Add("HideCheckbox")
                Else
                    lviPipe.SubItems.Add("ShownCheckbox")
                End If
                If pipeRnPipe.UpstreamPipeRun IsNot Nothing Then
                    lviPipe.Checked = True
                    AddPipeRunPipesToListView(pipeRnPipe.UpstreamPipeRun)
                End If
            End If
            SelectedPipesList.Add(pipeRnPipe)
            qGL_SelectedPipes.Add(pipeRnPipe)

        Next


    End Sub


#End Region

End Class
