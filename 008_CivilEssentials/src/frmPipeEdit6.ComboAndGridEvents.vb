' Handles the pipe-editing form's grids: it binds each pipe row's size combo to the sizes of the
' row's part family, commits combo picks at once, supports right-click and multi-cell editing,
' rounds numeric cells and hides dimension cells that don't fit a pipe's shape. Size lists are
' built once per part family and cached in DropDownBindings, so Load_All_PipeParts and later
' per-row calls share one BindingSource per family. MouseDown records the right-clicked cell,
' which the context-menu Opening handler and the Edit Value item then read. CellClick and the Edit
' Value item share SelectedCellRows to put several cells of one column into edit together.
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to "CLOSE" by cmdLoad_Click just before the form hides and the run-selection dialog
    ''' opens.
    ''' </summary>
    Public ReturnCode As String
    ''' <summary>
    ''' Passed to the help button and on to the run-selection dialog opened by cmdLoad_Click.
    ''' </summary>
    Public HelpTopic As String
    ''' <summary>
    ''' Cache of DropDownBindingsStructure items keyed by part family name; a VB Collection compares
    ''' keys case-insensitively, so family names differing only in case share one entry.
    ''' </summary>
    Dim DropDownBindings As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Binds the size combo of row i to the size list of the part family named in the same row,
    ''' building and caching that list on first use.
    ''' </summary>
    Private Sub PipeDiameterCombo(ByVal i As Integer)
        Dim cbcTemp = CType(DataGridViewPipes.Rows(i).Cells(pipeEditPipeDiameterDropDown.Index), DataGridViewComboBoxCell)
        Dim PipeStruSelAccPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily = Nothing
        ' A null or empty family cell leaves the size combo's data source unchanged.
        If DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value IsNot DBNull.Value Then
            If DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value <> "" Then
                Dim PipeStruSelCatagory = CStr(DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value)
                Dim newdropdownbindingsstructure As DropDownBindingsStructure
                ' A family seen before reuses its cached BindingSource, so every row of that
                ' family shares one list and the part list is scanned only once per family.
                If DropDownBindings.Contains(PipeStruSelCatagory) = False Then
                    Dim newDropdowndata As New DropDownData
                    If PipeStruSelAccPartFamily Is Nothing Then
                        ' Looks up the family object by name in the network's reference part list;
                        ' the loop does not stop at a match, so if names repeat the last one wins.
                        For zz = 0 To Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                            If Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(zz).Name = PipeStruSelCatagory Then PipeStruSelAccPartFamily = Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(zz)
                        Next
                    ElseIf PipeStruSelAccPartFamily.Name <> PipeStruSelCatagory Then
                        For zz = 0 To Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                            If Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(zz).Name = PipeStruSelCatagory Then PipeStruSelAccPartFamily = Me.PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(zz)
                        Next
                    End If
                    ' If no family of that name exists, nothing is built or cached for it.
                    If PipeStruSelAccPartFamily Is Nothing = False Then
                        Dim NewSizeFilters = PipeStruSelAccPartFamily.SizeFilters
                        Dim NewSizeFiltersCount = NewSizeFilters.Count
                        Dim currentsizetype = 0
                        ' Each size filter of the family becomes one row of the combo's list and
                        ' one size description on the edit table.
                        For zz = 0 To NewSizeFiltersCount - 1
                            Dim NewSizeFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter = NewSizeFilters.Item(zz)
                            Dim NewSizeFilterName = NewSizeFilter.Name
                            Dim NewSizeFilterMinSizeValue As Double
                            Dim NewSizeFilterMaxSizeValue As Double
                            Dim NewSizeFilterMaxSizeUnits As String
                            Dim NewSizeFilterMaxSizeValueHeight As Double
                            Dim NewSizeFilterMaxSizeValueWidth As Double
                            ' Filters with both context 402 and 403 tags give a two-value size
                            ' (type 3). If either lookup or conversion throws, the filter is read
                            ' as a single value from context 401 (type 0). If that also throws,
                            ' the exception leaves the method.
                            Try
                                NewSizeFilterMinSizeValue = CDbl(NewSizeFilter.PartDataRecord.FindByContext(402).Tag)
                                NewSizeFilterMaxSizeValue = CDbl(NewSizeFilter.PartDataRecord.FindByContext(403).Tag)
                                ' For two-value filters the units are taken from the context 402
                                ' entry only.
                                NewSizeFilterMaxSizeUnits = NewSizeFilter.PartDataRecord.FindByContext(402).Units
                                currentsizetype = 3
                            Catch ex As Exception
                                NewSizeFilterMaxSizeValue = CDbl(NewSizeFilter.PartDataRecord.FindByContext(401).Tag)
                                NewSizeFilterMaxSizeUnits = NewSizeFilter.PartDataRecord.FindByContext(401).Units
                                currentsizetype = 0
                            End Try
                            ' Values in "mm" are divided by 1000 and values in "inch" by 12. Any
                            ' other unit string leaves the numbers unchanged. The comparison is
                            ' exact, so "MM" is not converted.
                            If NewSizeFilterMaxSizeUnits = "mm" Then
                                If currentsizetype = 3 Then
                                    NewSizeFilterMinSizeValue = NewSizeFilterMinSizeValue / 1000
                                    NewSizeFilterMaxSizeValue = NewSizeFilterMaxSizeValue / 1000
                                Else
                                    NewSizeFilterMaxSizeValue = NewSizeFilterMaxSizeValue / 1000
                                End If

                            End If

                            If NewSizeFilterMaxSizeUnits = "inch" Then
                                If currentsizetype = 3 Then
                                    NewSizeFilterMinSizeValue = NewSizeFilterMinSizeValue / 12
                                    NewSizeFilterMaxSizeValue = NewSizeFilterMaxSizeValue / 12
                                Else
                                    NewSizeFilterMaxSizeValue = NewSizeFilterMaxSizeValue / 12
                                End If
                            End If
                            ' Example: max 600 and min 300 in "mm" give DataCode "0.6x0.3" with
                            ' shape type 3; a single 24 in "inch" gives "2" with type 0. The
                            ' number text follows the current culture.
                            Dim ddrow As DropDownData.DropDownStringRow
                            ddrow = CType(newDropdowndata.DropDownString.NewRow(), DropDownData.DropDownStringRow)
                            If currentsizetype = 3 Then
                                ddrow.DataCode = NewSizeFilterMaxSizeValue.ToString & "x" & NewSizeFilterMinSizeValue.ToString
                            Else
                                ddrow.DataCode = NewSizeFilterMaxSizeValue.ToString
                            End If

                            ddrow.DisplayValue = NewSizeFilterName
                            ddrow.PipeShapeCodeType = currentsizetype
                            newDropdowndata.DropDownString.Rows.Add(ddrow)

                            ' Any exception from AddSizeDescription is ignored, so the remaining
                            ' filters are still added.
                            Try
                                If currentsizetype = 3 Then
                                    Me.PipeEdit.PipeEditTable.AddSizeDescription(NewSizeFilterName, NewSizeFilterMaxSizeValue.ToString & "x" & NewSizeFilterMinSizeValue.ToString)
                                Else
                                    Me.PipeEdit.PipeEditTable.AddSizeDescription(NewSizeFilterName, NewSizeFilterMaxSizeValue.ToString)
                                End If
                            Catch
                            End Try

                        Next
                        ' The BindingSource exposes the dataset's dropdownstring table; it and the
                        ' dataset are stored together under the family name.
                        Dim sourc As New BindingSource
                        sourc.DataSource = newDropdowndata
                        sourc.DataMember = "dropdownstring"
                        newdropdownbindingsstructure = New DropDownBindingsStructure
                        newdropdownbindingsstructure.PartName = PipeStruSelCatagory
                        newdropdownbindingsstructure.BS = sourc
                        newdropdownbindingsstructure.DDDAta = newDropdowndata
                        DropDownBindings.Add(newdropdownbindingsstructure, PipeStruSelCatagory)

                    End If

                Else
                    newdropdownbindingsstructure = CType(DropDownBindings.Item(PipeStruSelCatagory), DropDownBindingsStructure)

                End If

                ' Rebinding replaces the row's item list; the cell keeps its stored value, which
                ' is matched against DataCode.
                cbcTemp.DataSource = newdropdownbindingsstructure.BS
                cbcTemp.DisplayMember = "DisplayValue"
                cbcTemp.ValueMember = "DataCode"

            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebinds every pipe row's size combo in order. Rows sharing a family reuse the list built for
    ''' the first of them.
    ''' </summary>
    Private Sub Load_All_PipeParts()
        For i = 0 To DataGridViewPipes.RowCount - 1
            PipeDiameterCombo(i)
        Next
    End Sub
    ''' <summary>
    ''' Forces the pipe grid to repaint; it has no Handles clause, so it runs only if wired
    ''' elsewhere.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        DataGridViewPipes.Refresh()
    End Sub

    ''' <summary>
    ''' Commits a combo box pick as soon as it is made instead of when the cell is left. The
    ''' combo cell being edited is taken from the grid's current cell.
    ''' </summary>
    Private Sub DataGridViewPipes_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridViewPipes.CurrentCellDirtyStateChanged
        ' Exit if the current cell isn't in a DataGridViewComboBoxColumn.
        Dim currentColumn As DataGridViewColumn = CType(DataGridViewPipes.Columns(DataGridViewPipes.CurrentCell.ColumnIndex), DataGridViewColumn)

        ' CommitEdit runs first so that the combo cell's Value already holds the new pick when it
        ' is read below.
        If TypeOf currentColumn Is DataGridViewComboBoxColumn And DataGridViewPipes.IsCurrentCellDirty Then
            DataGridViewPipes.CommitEdit(DataGridViewDataErrorContexts.Commit)

            Dim cValue As DataGridViewComboBoxCell
            cValue = CType(DataGridViewPipes.CurrentCell, DataGridViewComboBoxCell)
            ' A null Value here would throw on ToString.
            Dim val = cValue.Value.ToString
            ' The picked value is written back as a string to the family or size cell of the
            ' current row; for other combo columns only the cell itself is reassigned below.
            If currentColumn.Index = pipeEditPipePartFamilyDropDown.Index Then
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index).Value = val

            ElseIf currentColumn.Index = pipeEditPipeDiameterDropDown.Index Then
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(pipeEditPipeDiameterDropDown.Index).Value = val

            End If
            cValue.Value = val
            ' Ending the edit straight away means the next pick raises this event again instead of
            ' waiting for the user to leave the cell.
            DataGridViewPipes.EndEdit()
        End If
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        ' The tab settings are stored first, even if the user then cancels.
        qF_SaveTabSettingsToDictonary()
        If Me.PipeEdit.HasChanges = True Then
            ' Cancel keeps the form open with ReturnCode unchanged; No goes on without saving; Yes
            ' saves the edit table first.
            Dim z = MsgBox("Save changes to your current network?", vbYesNoCancel)
            If z = vbCancel Then Exit Sub
            If z = vbYes Then
                Me.PipeEdit.PipeEditTable.SaveData()
            End If

        End If
        ReturnCode = "CLOSE"
        ' The form hides before the modal run-selection dialog opens; it is not closed here.
        Me.Hide()
        AcadApp.ShowModalDialog(New frmPipeEdit4SelectRun(HelpTopic))
    End Sub

    ''' <summary>
    ''' Records the cell under a right press so the context menu and the Edit Value item can act on
    ''' it.
    ''' </summary>
    Private Sub DataGridViewPipes_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewPipes.MouseDown
        ' Check to see if the user right-clicked. 
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Keep the row and column of the clicked cell.
            e_Button = CType(e.Button, MouseButtons)
            ' HitTest gives -1 for a row or column index when the point lies outside rows or
            ' columns, such as on a header.
            Dim hti As DataGridView.HitTestInfo = DataGridViewPipes.HitTest(e.X, e.Y)
            RightClickColumnNumber = hti.ColumnIndex
            RightClickRowNumber = hti.RowIndex
        End If
    End Sub
    ''' <summary>
    ''' Row of the last right-click, set in MouseDown.
    ''' </summary>
    Private Property RightClickRowNumber As Integer

    ''' <summary>
    ''' Column of the last right-click; the context menu opens only for columns listed in
    ''' AllowRightClickColumns.
    ''' </summary>
    Private Property RightClickColumnNumber As Integer

    ''' <summary>
    ''' Row indexes of selected cells in one column, shared by CellClick and
    ''' ToolStripMenuItemEditValue_Click; both clear it before refilling.
    ''' </summary>
    Private Property SelectedCellRows As List(Of Integer)

    Private Property AllowRightClickColumns As List(Of Integer)

    ''' <summary>
    ''' True after a click left several cells selected, so the next click on one of the recorded
    ''' rows in the same column reselects them and starts the edit.
    ''' </summary>
    Private Property MultiSelectActivated As Boolean

    ''' <summary>
    ''' Column whose rows were recorded when multi-select was armed in CellClick.
    ''' </summary>
    Private Property CurrentColumn As Integer

    ''' <summary>
    ''' Collects the selected cells in the right-clicked column and starts editing the topmost of
    ''' them.
    ''' </summary>
    Private Sub ToolStripMenuItemEditValue_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEditValue.Click

        ' Starts at Integer.MaxValue so any real row is lower. Example: selected rows 5, 2 and 7
        ' make row 2 the current cell. If no selected cell lies in that column, the value stays at
        ' the maximum and no edit starts.
        Dim minRows As Integer = Integer.MaxValue
        SelectedCellRows.Clear()
        For Each item In DataGridViewPipes.SelectedCells
            If item.ColumnIndex = RightClickColumnNumber Then
                SelectedCellRows.Add(item.RowIndex)
                If item.RowIndex < minRows Then
                    minRows = item.RowIndex
                End If
            End If
        Next
        If minRows < Integer.MaxValue Then
            Dim currCell As DataGridViewCell = DataGridViewPipes.Rows(minRows).Cells(RightClickColumnNumber)
            DataGridViewPipes.CurrentCell = currCell
            DataGridViewPipes.BeginEdit(True)

        End If

    End Sub

    ''' <summary>
    ''' Only ever set, on a right press, in DataGridViewPipes_MouseDown.
    ''' </summary>
    Private e_Button As System.Windows.Forms.MouseButtons
    Private Sub ContextMenuStripDGVPipes_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripDGV1.Opening
        ' Cancelling the Opening event keeps the menu from showing for a column not in
        ' AllowRightClickColumns.
        If e_Button = Windows.Forms.MouseButtons.Right Then
            If Not AllowRightClickColumns.Contains(RightClickColumnNumber) Then
                e.Cancel = True
            End If
        End If


    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(Me.cmdHelp, HelpTopic)
    End Sub

    Private Sub DataGridViewPipes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPipes.CellClick
        ' A click in another column drops any rows recorded for the old column.
        If MultiSelectActivated = True And CurrentColumn <> e.ColumnIndex Then
            MultiSelectActivated = False
            SelectedCellRows.Clear()
        End If
        ' Second click of the multi-edit: every recorded row is selected again in this column
        ' before the clicked cell enters edit, and the mode is turned off.
        If SelectedCellRows.Contains(e.RowIndex) And MultiSelectActivated = True Then
            For Each RowNumber In SelectedCellRows
                Me.DataGridViewPipes.Rows(RowNumber).Cells(e.ColumnIndex).Selected = True
            Next
            MultiSelectActivated = False
            Me.DataGridViewPipes.CurrentCell = Me.DataGridViewPipes.Rows(e.RowIndex).Cells(e.ColumnIndex)
            Me.DataGridViewPipes.BeginEdit(True)
        Else
            ' First click with several cells selected records the distinct rows of the selected
            ' cells in the clicked column and arms the mode; a single-cell selection clears it.
            If Me.DataGridViewPipes.SelectedCells.Count > 1 Then
                CurrentColumn = e.ColumnIndex
                For Each item In Me.DataGridViewPipes.SelectedCells
                    If item.ColumnIndex = e.ColumnIndex Then
                        If SelectedCellRows.Contains(item.RowIndex) = False Then
                            SelectedCellRows.Add(item.RowIndex)
                        End If
                    End If
                Next
                MultiSelectActivated = True
            Else
                MultiSelectActivated = False
                SelectedCellRows.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rounds numeric values in the pipe grid to the decimal places given by the cell style.
    ''' Columns 0 to 2, empty values and non-numeric text are left as they are.
    ''' </summary>
    Private Sub DataGridViewPipes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridViewPipes.CellFormatting
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then Exit Sub
            Dim num = 3
            ' Only formats "0" to "0.000000" are handled; any other format leaves the grid's
            ' default formatting.
            Select Case e.CellStyle.Format
                Case "0"
                    num = 0
                Case "0.0"
                    num = 1
                Case "0.00"
                    num = 2
                Case "0.000"
                    num = 3
                Case "0.0000"
                    num = 4
                Case "0.00000"
                    num = 5
                Case "0.000000"
                    num = 6
                Case Else
                    Exit Sub
            End Select
            Dim formattedvalue As String
            ' Example: 1234.5678 with format "0.00" becomes "1,234.57"; the N format adds group
            ' separators following the current culture.
            formattedvalue = Math.Round(CDbl(e.Value), num).ToString("N" & num)
            e.Value = formattedvalue

            ' Setting FormattingApplied stops the grid from formatting the string again; any
            ' exception leaves the value unformatted.
            e.FormattingApplied = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rounding as the pipe grid, but only column 0 is skipped.
    ''' </summary>
    Private Sub DataGridViewStructures_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridViewStructures.CellFormatting
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then Exit Sub
            Dim num = 3
            Select Case e.CellStyle.Format
                Case "0"
                    num = 0
                Case "0.0"
                    num = 1
                Case "0.00"
                    num = 2
                Case "0.000"
                    num = 3
                Case "0.0000"
                    num = 4
                Case "0.00000"
                    num = 5
                Case "0.000000"
                    num = 6
                Case Else
                    Exit Sub
            End Select
            Dim formattedvalue As String
            formattedvalue = Math.Round(CDbl(e.Value), num).ToString("N" & num)
            e.Value = formattedvalue

            e.FormattingApplied = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rounding as the pipe grid for the attached-pipes grid, skipping columns 0 to 2.
    ''' </summary>
    Private Sub dgAttachedPipes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgAttachedPipes.CellFormatting
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then Exit Sub
            Dim num = 3
            Select Case e.CellStyle.Format
                Case "0"
                    num = 0
                Case "0.0"
                    num = 1
                Case "0.00"
                    num = 2
                Case "0.000"
                    num = 3
                Case "0.0000"
                    num = 4
                Case "0.00000"
                    num = 5
                Case "0.000000"
                    num = 6
                Case Else
                    Exit Sub
            End Select
            Dim formattedvalue As String
            formattedvalue = Math.Round(CDbl(e.Value), num).ToString("N" & num)
            e.Value = formattedvalue

            e.FormattingApplied = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hides the dimensions that do not fit a row's shape by painting their text in the background
    ''' colour. Shape type 3 hides the diameter; any other type hides height and width. A null shape
    ''' type leaves all three visible. The values stay in the cells.
    ''' </summary>
    Private Sub DataGridViewPipes_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DataGridViewPipes.CellPainting
        If e.RowIndex >= 0 Then
            Select Case e.ColumnIndex
                Case pipeEditPipeDiameterValue.Index, pipeEditPipeHeightValue.Index, pipeEditPipeWidthValue.Index
                    Dim tRow As PipeEdit.PipeEditTableRow
                    ' The grid rows are bound to PipeEditTable rows, so DataBoundItem.Row gives
                    ' the typed table row.
                    tRow = DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row
                    If tRow.IspipeEditPipeShapeTypeNull = False Then
                        If tRow.pipeEditPipeShapeType = 3 Then
                            Select Case e.ColumnIndex
                                Case pipeEditPipeDiameterValue.Index
                                    ' The selection colours are matched too, so the text stays
                                    ' hidden while the cell is selected.
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                            End Select
                        Else
                            Select Case e.ColumnIndex
                                Case pipeEditPipeHeightValue.Index, pipeEditPipeWidthValue.Index
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                            End Select
                        End If
                    End If


            End Select
        End If
    End Sub

End Class
