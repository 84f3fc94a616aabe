' Drives the pipe edit form: it loads the selected pipes into the grid, copies a cell edit to the
' other selected rows, saves or discards changes, and stores the settings tab in a drawing
' dictionary through XRecords. On load the form sets cell precision styles, loads pipes, part
' families and parts, and restores the stored settings. Only after that does it set
' IsInitializeCompleted and push every setting to PipeEditTable through DoPipeEditSettings. Every
' settings control's change event also calls DoPipeEditSettings, and the gate keeps the restore
' step from applying settings one by one. Grid edits are guarded by
' ShouldProcessDGV1CellValueChange so that values written by the handler itself do not re-enter
' it, and the shared SelectedCellRows list is cleared after each change. With Option Compare Text,
' string comparisons in this file such as = "False" and <> "" ignore case.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Office.Interop
Imports Autodesk.Aec.DatabaseServices
Imports C3D = Autodesk.Civil.DatabaseServices
Imports System.Math

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The order of steps matters. Precision styles are set before any rows are loaded. Settings
    ''' are restored while IsInitializeCompleted is still false, so the change events they raise do
    ''' nothing. Then a single DoPipeEditSettings call applies the whole restored state.
    ''' </summary>
    Private Sub frmPipeEdit6_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load


        ' DoEvents processes the window messages already queued before the loading work below
        ' begins.
        System.Windows.Forms.Application.DoEvents()


        ' Default result for the caller. cmdCancel sets the same value again before hiding the
        ' form.
        ReturnCode = "CLOSE"

        TabControl1.SelectedIndex = 0
        ' Cell-change processing starts enabled. The CellValueChanged handler switches it off only
        ' while it writes cells itself.
        ShouldProcessDGV1CellValueChange = True


        ' Elevation-type columns follow the table's ElevationPrecision. Pipe length and pipe
        ' diameter are fixed at 3 decimals.
        StructureEditFromInvertAtCenter.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditToInvertAtCenter.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditFromInvert.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)


        StructureEditToInvert.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditPipeLength.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(3)
        StructureEditDiameter.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(3)

        structureEditStartStructRimDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructSumpDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructSumpElevDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        ' This structure diameter column uses ElevationPrecision, unlike the pipe diameter
        ' columns, which use a fixed precision of 3.
        structureEditStartStructDiameterDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructDropDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructDropCenterDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        ' Structure angles are shown with a precision of 1.
        structureEditStartStructAngleDGVTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(1)

        pipeEditStartStructNameDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditStartInvertDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditEndInvertDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditStartInvertProjectedDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        EndinvertprojectedDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        ' Slope uses one less than the elevation precision. For example, an ElevationPrecision of
        ' 3 gives the slope column a precision of 2.
        pipeEditSlopeDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision - 1)
        pipeEditEndStructDropDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditEndstructdropcenterDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeLengthDataGridViewTextBoxColumn.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(Me.PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeDiameterDropDown.DefaultCellStyle = Me.PipeEdit.PipeEditTable.GetPrecisionStyle(3)


        ' Pipes load only when a select form exists and has at least one selected pipe. With no
        ' select form, the whole block is skipped, including the part family load.
        If Not Selectform Is Nothing Then
            If Selectform.SelectedPipesCount > 0 Then

                ' The select form is handed to the table before LoadPipesFromSelectForm is called,
                ' so the load works from this form's selection.
                PipeEdit.PipeEditTable.SelectForm = Selectform
                PipeEdit.PipeEditTable.LoadPipesFromSelectForm()
                lblNoPipes.Visible = False
                ' The error check runs after loading, so the error count reflects the pipes just
                ' loaded.
                CheckForErrors()
            Else
                lblNoPipes.Visible = True
            End If


            If Selectform Is Nothing Then
                LoadPartFamilies(PipeEdit.PipeEditTable.CurrentPipeNetwork)
            Else
                ' Part families come from the network of the selected pipes.
                LoadPartFamilies(Selectform.SelectedPipesNetwork)

            End If

        End If

        ' Runs whether or not any pipes were loaded.
        Load_All_PipeParts()

        ' Setting the checkboxes, radio buttons and combos here raises their change events.
        ' DoPipeEditSettings ignores those events because IsInitializeCompleted is not yet set.
        qF_ReadDictonaryToTabSettings()


        IsInitializeCompleted = True

        ' Applies every restored setting to PipeEditTable in one pass.
        DoPipeEditSettings()

    End Sub

    ''' <summary>
    ''' The error label and its button are shown together when the table reports one or more errors,
    ''' and hidden together when it reports zero. This runs after load and after each save.
    ''' </summary>
    Private Sub CheckForErrors()
        If PipeEdit.PipeEditTable.NumberOfErrors > 0 Then
            Me.lblError.Visible = True
            Me.cmdHere.Visible = True
        Else
            Me.lblError.Visible = False
            Me.cmdHere.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The settings tab is saved before the prompt, so the settings persist even when the user then
    ''' chooses Cancel and the form stays open.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click
        Dim mePipeEditMsgBoxResult As MsgBoxResult


        qF_SaveTabSettingsToDictonary()


        If Me.PipeEdit.HasChanges() Then
            ' Yes saves the data and then hides the form. No hides it without saving. Cancel
            ' returns and leaves the form showing.
            mePipeEditMsgBoxResult = MsgBox("Save changes to your current network?", MsgBoxStyle.YesNoCancel)

            If mePipeEditMsgBoxResult = MsgBoxResult.Cancel Then Exit Sub

            If mePipeEditMsgBoxResult = MsgBoxResult.Yes Then
                Me.PipeEdit.PipeEditTable.SaveData()
            End If

        End If


        ReturnCode = "CLOSE"

        ' The form is hidden, not closed, so the form object and its ReturnCode stay available
        ' afterwards.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Ok saves but keeps the form open. The three buttons are disabled for the length of the save
    ''' and enabled again at the end.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As System.EventArgs) Handles cmdOk.Click

        lblSaving.Visible = True

        cmdOk.Enabled = False
        cmdCancel.Enabled = False
        cmdLoad.Enabled = False

        qF_SaveTabSettingsToDictonary()

        PipeEdit.PipeEditTable.SaveData()

        ' Parts are reloaded and errors rechecked after the save, so the lists and the error label
        ' match the saved data.
        Load_All_PipeParts()



        CheckForErrors()

        lblSaving.Visible = False


        cmdOk.Enabled = True
        cmdCancel.Enabled = True
        cmdLoad.Enabled = True

    End Sub

    ''' <summary>
    ''' Repaints the grid after an edit, which brings into view values that the value-changed
    ''' handler wrote into other rows.
    ''' </summary>
    Private Sub DataGridViewPipes_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPipes.CellEndEdit

        DataGridViewPipes.Refresh()

    End Sub



    ''' <summary>
    ''' Re-entrancy guard. While it is False, DataGridViewPipes_CellValueChanged returns at once,
    ''' including for the cell writes the handler makes itself.
    ''' </summary>
    Private Property ShouldProcessDGV1CellValueChange() As Boolean
        Get
            Return _ShouldProcessDGV1CellValueChange
        End Get
        Set(ByVal value As Boolean)
            _ShouldProcessDGV1CellValueChange = value
        End Set
    End Property


    ''' <summary>
    ''' Dispatches on the edited column. Events with a row index below zero are ignored. Around each
    ''' Process call the guard flag is turned off, so the bound-row writes made by that call do not
    ''' trigger this handler again. Columns not listed fall through to the clearing of
    ''' SelectedCellRows.
    ''' </summary>
    Private Sub DataGridViewPipes_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPipes.CellValueChanged
        Dim cell As DataGridViewCell
        Dim CurrentCellValue


        If e.RowIndex < 0 Then Exit Sub

        If Not ShouldProcessDGV1CellValueChange Then Exit Sub


        Select Case e.ColumnIndex
            ' A family change rebuilds the size list for the edited row first. The same family is
            ' then copied into every other selected cell of the family column, and each of those
            ' rows gets its own rebuilt size list.
            Case pipeEditPipePartFamilyDropDown.Index
                PipeDiameterCombo(e.RowIndex)
                'Check for cells
                If DataGridViewPipes.SelectedCells.Count > 0 Then
                    ShouldProcessDGV1CellValueChange = False
                    ' The edited row's family is read once, so every other selected cell receives
                    ' the same value.
                    CurrentCellValue = CType(Me.DataGridViewPipes.Rows(e.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index), DataGridViewComboBoxCell).Value


                    For Each cell In DataGridViewPipes.SelectedCells
                        ' Skips the edited row, which was already handled above, and selected
                        ' cells that belong to other columns.
                        If Not cell.RowIndex = e.RowIndex And (cell.ColumnIndex = pipeEditPipePartFamilyDropDown.Index) Then
                            Dim comboCell As DataGridViewComboBoxCell
                            comboCell = Me.DataGridViewPipes.Rows(cell.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index)
                            Dim tableRowPipe = CType(Me.DataGridViewPipes.Rows(cell.RowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)

                            cell.Value = CurrentCellValue
                            PipeDiameterCombo(comboCell.RowIndex)
                            ' The shape type is the new family's, from the sizes PipeDiameterCombo listed for it.
                            Dim newSizes = CType(DropDownBindings.Item(CStr(CurrentCellValue)), DropDownBindingsStructure).DDDAta.DropDownString
                            ' If the new family lists no sizes, the row keeps its previous shape
                            ' type.
                            If newSizes.Count > 0 Then tableRowPipe.pipeEditPipeShapeType = newSizes(0).PipeShapeCodeType
                        End If
                    Next
                    ' Processing is turned back on only after all the copied values have been
                    ' written.
                    ShouldProcessDGV1CellValueChange = True
                End If
            Case pipeEditPipeDiameterValue.Index
                ShouldProcessDGV1CellValueChange = False
                ProcesspipeEditPipeDiameterValue(e.RowIndex)
                ShouldProcessDGV1CellValueChange = True
            Case pipeEditPipeDiameterDropDown.Index
                ShouldProcessDGV1CellValueChange = False
                ProcessPipeDiameterDropDownChange(e.RowIndex)
                ShouldProcessDGV1CellValueChange = True
            Case pipeEditSlopeDataGridViewTextBoxColumn.Index
                ShouldProcessDGV1CellValueChange = False
                ProcessPipeEditSlopeDataGridViewTextBoxColumn(e.RowIndex)
                ShouldProcessDGV1CellValueChange = True
            Case pipeEditEndStructDropDataGridViewTextBoxColumn.Index
                ShouldProcessDGV1CellValueChange = False
                ShouldProcessDGV1CellValueChange = True
        End Select
        
        ' Cleared after every change, whether handled or not, so the next edit starts with an
        ' empty list of target rows.
        SelectedCellRows.Clear()
    End Sub

    ''' <summary>
    ''' Recomputes the next row's start invert for the edited row. It then copies the edited row's
    ''' end drop to each row in SelectedCellRows and recomputes the row after each of those.
    ''' </summary>
    Private Sub ProcessPipeEditEndStructDrop(ByVal rowIndex As Integer)
        Dim tableRow = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        AdjustNextPipeElevationsFromDrop(rowIndex, tableRow)

        If SelectedCellRows.Count > 0 Then
            For Each SelectedCellRowIndex In SelectedCellRows
                Dim tableRowLoop = CType(DataGridViewPipes.Rows(SelectedCellRowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)

                tableRowLoop.pipeEditEndStructDrop = tableRow.pipeEditEndStructDrop
                AdjustNextPipeElevationsFromDrop(SelectedCellRowIndex, tableRowLoop)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The next grid row's start invert is this row's end invert minus its end drop. For example,
    ''' an end invert of 100.50 with a drop of 0.10 gives a next start invert of 100.40. The last
    ''' row has no next row, so nothing changes. "Next" means the next grid row by index.
    ''' </summary>
    Private Sub AdjustNextPipeElevationsFromDrop(ByVal rowIndex As Integer, ByRef rowData As PipeEdit.PipeEditTableRow)
        Dim NextRow As PipeEdit.PipeEditTableRow
        If rowIndex + 1 < DataGridViewPipes.Rows.Count Then
            NextRow = CType(DataGridViewPipes.Rows(rowIndex + 1).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
            NextRow.pipeEditStartInvert = rowData.pipeEditEndInvert - rowData.pipeEditEndStructDrop
        End If
    End Sub

    ''' <summary>
    ''' Copies the edited row's diameter value to each row in SelectedCellRows. An empty list leaves
    ''' everything unchanged, and the edited row already holds the value.
    ''' </summary>
    Private Sub ProcesspipeEditPipeDiameterValue(ByVal rowIndex As Integer)
        Dim tableRow = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        Dim tableRowLoop As PipeEdit.PipeEditTableRow

        If SelectedCellRows.Count > 0 Then
            For Each SelectedCellRowIndex In SelectedCellRows
                tableRowLoop = CType(DataGridViewPipes.Rows(SelectedCellRowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                tableRowLoop.pipeEditPipeDiameterValue = tableRow.pipeEditPipeDiameterValue
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies only the slope value to the selected rows. No other column is recomputed here.
    ''' </summary>
    Private Sub ProcessPipeEditSlopeDataGridViewTextBoxColumn(ByVal rowIndex As Integer)
        Dim tableRow = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        Dim tableRowLoop As PipeEdit.PipeEditTableRow

        If SelectedCellRows.Count > 0 Then
            For Each SelectedCellRowIndex In SelectedCellRows
                tableRowLoop = CType(DataGridViewPipes.Rows(SelectedCellRowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                tableRowLoop.pipeEditSlope = tableRow.pipeEditSlope
            Next
        End If
    End Sub

    ''' <summary>
    ''' Parses the chosen size text. A lowercase x marks width by height: "36x24" gives width 36,
    ''' height 24, diameter 24 and shape type 3. A plain number such as "18" sets width, height and
    ''' diameter to 18 with shape type 0. The parsed values are then applied to the selected rows.
    ''' </summary>
    Private Sub ProcessPipeDiameterDropDownChange(ByVal rowIndex As Integer)
        Dim tableRow = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        Dim tableRowLoop As PipeEdit.PipeEditTableRow
        Dim pipeWidth As Double = 0
        Dim pipeHeight As Double = 0
        Dim pipeDiameter As Double = 0
        Dim pipeShapeType As Integer = 0

        ' When no size is chosen, nothing is parsed or copied.
        If tableRow.pipeEditPipeDiameterDropDown Is Nothing Then Exit Sub

        If tableRow.pipeEditPipeDiameterDropDown.Contains("x") Then
            pipeWidth = CDbl(tableRow.pipeEditPipeDiameterDropDown.ToString.Split("x")(0))
            pipeHeight = CDbl(tableRow.pipeEditPipeDiameterDropDown.ToString.Split("x")(1))

            pipeDiameter = pipeHeight
            pipeShapeType = 3
        Else
            pipeWidth = CDbl(tableRow.pipeEditPipeDiameterDropDown.ToString)
            pipeHeight = pipeWidth
            pipeDiameter = pipeWidth
            pipeShapeType = 0
        End If

        ' Only rows in SelectedCellRows receive the drop-down text and the parsed width, height,
        ' diameter and shape type.
        If SelectedCellRows.Count > 0 Then
            For Each SelectedCellRowIndex In SelectedCellRows
                tableRowLoop = CType(DataGridViewPipes.Rows(SelectedCellRowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                tableRowLoop.pipeEditPipeDiameterDropDown = tableRow.pipeEditPipeDiameterDropDown
                tableRowLoop.pipeEditPipeDiameterValue = pipeDiameter
                tableRowLoop.pipeEditPipeHeightValue = pipeHeight
                tableRowLoop.pipeEditPipeWidthValue = pipeWidth
                tableRowLoop.pipeEditPipeShapeType = pipeShapeType
            Next
        End If

    End Sub

    ''' <summary>
    ''' The Using block disposes the error list dialog once the modal window closes.
    ''' </summary>
    Private Sub cmdHere_Click(sender As Object, e As System.EventArgs) Handles cmdHere.Click
        Using formList As New frmPipeEdit2ErrorList


        formList.SetList(PipeEdit.PipeEditTable.ListOfErrors)
        formList.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Writes fourteen values in a fixed order. Checkbox and radio states are stored as "True" or
    ''' "False" text under group code 3. Combo selections are stored as integers under code 90,
    ''' which is -1 when nothing is selected. qF_ReadDictonaryToTabSettings reads the values back by
    ''' position, so any new setting must be added at the same place in both methods.
    ''' </summary>
    Public Sub qF_SaveTabSettingsToDictonary()


        Const DictRecKey As String = "qD_SETTINGS"
        Const DictEntry As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Const UseCurrentSetAsVarLen As String = "*}"


        Dim TabValues() As TypedValue


        XRecords.qF_GetDict(DictRecKey)


        TabValues = New TypedValue() {New TypedValue(3, rbHoldGradeUpstream.Checked.ToString),
                                      New TypedValue(3, rbHoldGradeDownstream.Checked.ToString),
                                      New TypedValue(3, rbNoHoldGrade.Checked.ToString),
                                      New TypedValue(3, rbHoldDifferences.Checked.ToString),
                                      New TypedValue(3, rbEnforceMinimum.Checked.ToString),
                                      New TypedValue(3, TextBox1.Text),
                                      New TypedValue(90, cboSizeChangeCausesInvertOrObvert.SelectedIndex),
                                      New TypedValue(90, cboResizePropogation.SelectedIndex),
                                      New TypedValue(3, rbSlopeAdjustStart.Checked.ToString),
                                      New TypedValue(3, rbSlopeAjustEnd.Checked.ToString),
                                      New TypedValue(90, cboSumpSettings.SelectedIndex),
                                      New TypedValue(3, rbShowProjected.Checked.ToString),
                                      New TypedValue(3, rbShowCenter.Checked.ToString),
                                      New TypedValue(3, chkShowDrop.Checked.ToString)
                                     }
        ' Replaces the DictEntry entry inside the DictRecKey dictionary with this list, creating
        ' it if needed.
        XRecords.qF_OverwriteCreateDictVar(DictRecKey, TabValues, DictEntry, UseCurrentSetAsVarLen)


    End Sub

    ''' <summary>
    ''' Returns without changes when the dictionary is missing. When the entry is empty, for example
    ''' on first run, the controls keep their designer defaults. A stored state counts as unchecked
    ''' only if it equals "False", compared without case; any other text checks the control.
    ''' </summary>
    Public Sub qF_ReadDictonaryToTabSettings()
        Const DictRecKey As String = "qD_SETTINGS"
        Const DictEntry As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Const UseCurrentSetAsVarLen As String = "*}"


        Dim DictReadVal() As TypedValue
        Dim DictReadValTv() As TypedValue


        DictReadVal = XRecords.qF_GetDict(DictRecKey)


        If DictReadVal Is Nothing Then Exit Sub


        DictReadValTv = XRecords.GetDictVar(DictReadVal, DictEntry, UseCurrentSetAsVarLen)


        ' Positions 1 through 14 correspond, in order, to the fourteen values written by
        ' qF_SaveTabSettingsToDictonary.
        If DictReadValTv.Length > 0 Then 'In case this is the first time running
            If DictReadValTv(1).Value = "False" Then
                rbHoldGradeUpstream.Checked = False
            Else
                rbHoldGradeUpstream.Checked = True
            End If

            If DictReadValTv(2).Value = "False" Then
                rbHoldGradeDownstream.Checked = False
            Else
                rbHoldGradeDownstream.Checked = True
            End If
            If DictReadValTv(3).Value = "False" Then
                rbNoHoldGrade.Checked = False
            Else
                rbNoHoldGrade.Checked = True
            End If
            If DictReadValTv(4).Value = "False" Then
                rbHoldDifferences.Checked = False
            Else
                rbHoldDifferences.Checked = True
            End If
            If DictReadValTv(5).Value = "False" Then
                rbEnforceMinimum.Checked = False
            Else
                rbEnforceMinimum.Checked = True
            End If
            ' The stored hold-difference text is restored as written. If it is not numeric,
            ' DoPipeEditSettings later ignores it.
            TextBox1.Text = DictReadValTv(6).Value
            ' Combo indices saved under code 90 are assigned straight back to SelectedIndex.
            cboSizeChangeCausesInvertOrObvert.SelectedIndex = DictReadValTv(7).Value
            cboResizePropogation.SelectedIndex = DictReadValTv(8).Value


            If DictReadValTv(9).Value = "False" Then
                rbSlopeAdjustStart.Checked = False
            Else
                rbSlopeAdjustStart.Checked = True
            End If
            If DictReadValTv(10).Value = "False" Then
                rbSlopeAjustEnd.Checked = False
            Else
                rbSlopeAjustEnd.Checked = True
            End If


            cboSumpSettings.SelectedIndex = DictReadValTv(11).Value

            If DictReadValTv(12).Value = "False" Then
                rbShowProjected.Checked = False
            Else
                rbShowProjected.Checked = True
            End If

            If DictReadValTv(13).Value = "False" Then
                rbShowCenter.Checked = False
            Else
                rbShowCenter.Checked = True
            End If

            If DictReadValTv(14).Value = "False" Then
                chkShowDrop.Checked = False
            Else
                chkShowDrop.Checked = True
            End If
        End If

    End Sub


    ''' <summary>
    ''' Every settings control handler below reapplies all settings, not only the one that changed.
    ''' Before load finishes they have no effect.
    ''' </summary>
    Private Sub rbHoldGradeUpstream_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbHoldGradeUpstream.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbHoldGradeDownstream_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbHoldGradeDownstream.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbNoHoldGrade_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbNoHoldGrade.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbHoldDifferences_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbHoldDifferences.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbEnforceMinimum_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbEnforceMinimum.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As System.EventArgs) Handles TextBox1.TextChanged
        DoPipeEditSettings()

    End Sub

    Private Sub cboSizeChangeCausesInvertOrObvert_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboSizeChangeCausesInvertOrObvert.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub cboResizePropogation_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboResizePropogation.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbSlopeAdjustStart_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbSlopeAdjustStart.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbSlopeAjustEnd_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbSlopeAjustEnd.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub cboSumpSettings_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboSumpSettings.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbShowProjected_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbShowProjected.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbShowCenter_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbShowCenter.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub chkShowDrop_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkShowDrop.CheckedChanged
        DoPipeEditSettings()
    End Sub

    ''' <summary>
    ''' Maps control states onto the table's settings, but only after IsInitializeCompleted is set.
    ''' Each setting is written only when its radio button is checked, its text is numeric or its
    ''' combo text is not empty. Otherwise the table keeps its previous value. For a pair of options
    ''' setting the same value, the later line wins if both are checked.
    ''' </summary>
    Public Sub DoPipeEditSettings()

        If IsInitializeCompleted Then
            If rbHoldGradeUpstream.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "UPSTREAM"
            If rbHoldGradeDownstream.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "DOWNSTREAM"
            If rbNoHoldGrade.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "NOHOLD"
            If rbHoldDifferences.Checked Then PipeEdit.PipeEditTable.Settings_HoldDifferences = "Hold Difference"
            If rbEnforceMinimum.Checked Then PipeEdit.PipeEditTable.Settings_HoldDifferences = "Enforce Minimums"

            ' For example, "0.1" sets the amount to 0.1, while empty or non-numeric text keeps the
            ' previous amount.
            If (IsNumeric(TextBox1.Text)) Then PipeEdit.PipeEditTable.Settings_HoldDifferenceAmount = CDbl(TextBox1.Text)

            ' The table receives each combo's display text, while the saved settings store the
            ' combo's index.
            If cboSumpSettings.Text <> "" Then PipeEdit.PipeEditTable.Settings_Sump = cboSumpSettings.Text
            If cboSizeChangeCausesInvertOrObvert.Text <> "" Then PipeEdit.PipeEditTable.Settings_ResizePipe = cboSizeChangeCausesInvertOrObvert.Text
            If cboResizePropogation.Text <> "" Then PipeEdit.PipeEditTable.Settings_ResizeOther = cboResizePropogation.Text
            If rbSlopeAdjustStart.Checked Then PipeEdit.PipeEditTable.Settings_Slope = "Adjust Start"
            If rbSlopeAjustEnd.Checked Then PipeEdit.PipeEditTable.Settings_Slope = "Adjust End"


            ' The projected and center options set Settings_ShowCenter and switch column
            ' visibility through DoPipeEditSettingsVisible. If neither is checked, both stay as
            ' they were.
            If rbShowProjected.Checked Then
                PipeEdit.PipeEditTable.Settings_ShowCenter = False
                DoPipeEditSettingsVisible(False)
            End If
            If rbShowCenter.Checked Then
                PipeEdit.PipeEditTable.Settings_ShowCenter = True
                DoPipeEditSettingsVisible(True)
            End If


        End If
    End Sub



End Class
