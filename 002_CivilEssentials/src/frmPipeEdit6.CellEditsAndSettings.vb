' Drives the pipe-edit form's grid and settings tab. On load it formats the grid columns, loads
' the selected pipes and part families, restores the saved settings and pushes them into
' PipeEdit.PipeEditTable. Edits in DataGridViewPipes go through one CellValueChanged handler,
' which dispatches by column and copies the new value to the other rows listed in
' SelectedCellRows; ShouldProcessDGV1CellValueChange stops the handler's own writes from
' re-entering it. Every settings control funnels into DoPipeEditSettings, which does nothing until
' IsInitializeCompleted is set at the end of loading. Settings are written through XRecords on OK
' and Cancel and read back on the next load, in a fixed order that both sides share.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.PlottingServices.PlotProgressStatusCode
Imports Autodesk.AutoCAD.Interop
Imports CivilEssentials.CADAPI
Imports System.Security
Imports Autodesk.AutoCAD.Windows
Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here: columns are styled and pipes loaded before the settings are restored,
    ''' and the flag that enables DoPipeEditSettings is set only after restoring, so the final call
    ''' applies the complete restored state in one pass. ReturnCode reads "CLOSE" unless something
    ''' later changes it.
    ''' </summary>
    Private Sub frmPipeEdit6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.DoEvents()
        ReturnCode = "CLOSE"
        TabControl1.SelectedIndex = 0
        ShouldProcessDGV1CellValueChange = True

        ' Every elevation-type column shares ElevationPrecision, so changing that one table value
        ' reformats all of them together; pipe length and diameter use a fixed 3 and the angle
        ' column uses 1.
        StructureEditFromInvertAtCenter.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditToInvertAtCenter.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditFromInvert.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditToInvert.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        StructureEditPipeLength.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(3)
        StructureEditDiameter.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(3)

        structureEditStartStructRimDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructSumpDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructSumpElevDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructDiameterDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructDropDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructDropCenterDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        structureEditStartStructAngleDGVTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(1)


        pipeEditStartStructNameDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditStartInvertDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditEndInvertDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditStartInvertProjectedDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        EndinvertprojectedDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        ' Slope is shown with one digit less than elevations; for example, an ElevationPrecision
        ' of 3 builds the slope style from 2.
        pipeEditSlopeDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision - 1)
        pipeEditEndStructDropDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditEndstructdropcenterDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeLengthDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeDiameterDropDown.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(3)


        ' Pipes are loaded and errors checked only when a select form exists and has at least one
        ' selected pipe. With zero selected pipes the "no pipes" label shows, but part families
        ' are still loaded from the select form's network. With no select form, neither step runs.
        If Selectform IsNot Nothing Then
            If Selectform.SelectedPipesCount > 0 Then
                PipeEdit.PipeEditTable.SelectForm = Selectform
                PipeEdit.PipeEditTable.LoadPipesFromSelectForm()
                lblNoPipes.Visible = False
                CheckForErrors()
            Else
                lblNoPipes.Visible = True
            End If
            If Selectform Is Nothing Then
                LoadPartFamilies(PipeEdit.PipeEditTable.CurrentPipeNetwork)
            Else
                LoadPartFamilies(Selectform.SelectedPipesNetwork)
            End If
        End If
        Load_All_PipeParts()
        qF_ReadDictonaryToTabSettings()

        ' While this flag is unset, DoPipeEditSettings returns at once, so the change events
        ' raised as qF_ReadDictonaryToTabSettings restores each control are ignored. The explicit
        ' call below then applies them all together.
        IsInitializeCompleted = True
        DoPipeEditSettings()

    End Sub

    ''' <summary>
    ''' The error label and the button that opens the error list are shown or hidden together,
    ''' driven only by the table's error count; this runs after loading and after each save.
    ''' </summary>
    Private Sub CheckForErrors()
        If PipeEdit.PipeEditTable.NumberOfErrors > 0 Then
            lblError.Visible = True
            cmdHere.Visible = True
        Else
            lblError.Visible = False
            cmdHere.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Settings are saved before the prompt, so they persist even when the user then picks Cancel
    ''' and stays in the form. Yes saves the network and No discards the changes. Both hide the form
    ''' rather than closing it, so the instance and its grid remain for whoever shows it again.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        qF_SaveTabSettingsToDictonary()
        If PipeEdit.HasChanges Then
            Dim SaveChanges As MsgBoxResult
            SaveChanges = MsgBox("Save changes to your current network?", MsgBoxStyle.YesNoCancel)
            If SaveChanges = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf SaveChanges = MsgBoxResult.Yes Then
                PipeEdit.PipeEditTable.SaveData()
            End If
        End If
        ReturnCode = "CLOSE"
        Hide()

    End Sub

    ''' <summary>
    ''' The buttons are disabled while SaveData runs, so a second click can't start another save or
    ''' a cancel mid-save. After saving, the part lists are reloaded and the error display
    ''' refreshed, and the form stays open for further edits.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        lblSaving.Visible = True

        cmdOk.Enabled = False
        cmdCancel.Enabled = False
        cmdLoad.Enabled = False

        qF_SaveTabSettingsToDictonary()
        PipeEdit.PipeEditTable.SaveData()
        Load_All_PipeParts()
        CheckForErrors()
        lblSaving.Visible = False
        cmdOk.Enabled = True
        cmdCancel.Enabled = True
        cmdLoad.Enabled = True
    End Sub

    ''' <summary>
    ''' Repaints the grid after an edit, so values that the change handlers wrote into other rows'
    ''' bound objects are shown at once.
    ''' </summary>
    Private Sub DataGridViewPipes_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPipes.CellEndEdit
        DataGridViewPipes.Refresh()
        Debug.WriteLine("Refresh datagrid")
    End Sub

    ''' <summary>
    ''' Re-entrancy guard: the handlers below write into bound rows, and those writes raise
    ''' CellValueChanged again. Clearing the flag around the writes makes the nested events return
    ''' at the guard instead of fanning out a second time.
    ''' </summary>
    Private Property ShouldProcessDGV1CellValueChange As Boolean

    Private Sub DataGridViewPipes_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPipes.CellValueChanged

        ' A negative row index is the header row, which holds no pipe data.
        If e.RowIndex < 0 Then Exit Sub

        If Not ShouldProcessDGV1CellValueChange Then Exit Sub
        Dim ChangedColumnIndex As Integer = e.ColumnIndex

        ' Part family branch: the edited row's diameter list is rebuilt first. The same family is
        ' then copied to every other selected cell that sits in the family column; selected cells
        ' in other columns are ignored.
        If ChangedColumnIndex = pipeEditPipePartFamilyDropDown.Index Then
            PipeDiameterCombo(e.RowIndex)
            'Set all selected cells to the same part type
            If DataGridViewPipes.SelectedCells.Count > 0 Then
                ShouldProcessDGV1CellValueChange = False
                Dim thiscell As DataGridViewComboBoxCell
                thiscell = DataGridViewPipes.Rows(e.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index)
                Dim TestValue As Object = thiscell.Value
                For Each selectedcell As DataGridViewCell In DataGridViewPipes.SelectedCells
                    ' Not binds tighter than And, so this reads as "a different row, and the
                    ' family column".
                    If Not selectedcell.RowIndex = e.RowIndex And selectedcell.ColumnIndex = pipeEditPipePartFamilyDropDown.Index Then
                        Dim New_cell As DataGridViewComboBoxCell
                        New_cell = DataGridViewPipes.Rows(selectedcell.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index)

                        Dim prow As PipeEdit.PipeEditTableRow = CType(DataGridViewPipes.Rows(selectedcell.RowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)

                        ' Each copied row gets its own diameter list rebuilt from the new family
                        ' before its shape type is read from that list.
                        selectedcell.Value = TestValue
                        PipeDiameterCombo(New_cell.RowIndex)
                        ' The shape type is the new family's, from the sizes PipeDiameterCombo listed for it.
                        Dim newSizes = CType(DropDownBindings(CStr(TestValue)), DropDownBindingsStructure).DDDAta.DropDownString
                        ' If the new family lists no sizes, the row keeps its previous shape type.
                        If newSizes.Count > 0 Then prow.pipeEditPipeShapeType = newSizes(0).PipeShapeCodeType

                    End If
                Next
                ShouldProcessDGV1CellValueChange = True
            End If

        ElseIf ChangedColumnIndex = pipeEditPipeDiameterValue.Index Then
            'Hey I changed directly
            ShouldProcessDGV1CellValueChange = False
            ' The diameter, dropdown and slope branches all clear the guard before writing, so the
            ' copies made to other rows don't trigger this handler again.
            ProcesspipeEditPipeDiameterValue(e.RowIndex)
            ShouldProcessDGV1CellValueChange = True
            ' Changed from drop down
        ElseIf ChangedColumnIndex = pipeEditPipeDiameterDropDown.Index Then
            ShouldProcessDGV1CellValueChange = False
            ProcessPipeDiameterDropDownChange(e.RowIndex)
            ShouldProcessDGV1CellValueChange = True
        ElseIf ChangedColumnIndex = pipeEditSlopeDataGridViewTextBoxColumn.Index Then
            ShouldProcessDGV1CellValueChange = False
            ProcessPipeEditSlopeDataGridViewTextBoxColumn(e.RowIndex)
            ShouldProcessDGV1CellValueChange = True
        ElseIf ChangedColumnIndex = pipeEditEndStructDropDataGridViewTextBoxColumn.Index Then
            ShouldProcessDGV1CellValueChange = False
            ShouldProcessDGV1CellValueChange = True
        End If

        ' The list is cleared only when a change gets past both guards. The nested events raised
        ' during fan-out return early, so the list stays intact until the copying above has
        ' finished.
        SelectedCellRows.Clear()

        Debug.WriteLine("Finished Setting Pipe Parts")


    End Sub

    ''' <summary>
    ''' Copies the edited row's end drop to each row in SelectedCellRows. For the edited row and for
    ''' each copy, it moves the start invert of the row below to match.
    ''' </summary>
    Private Sub ProcessPipeEditEndStructDrop(rowIndex As Integer)
        Dim ThisRowData As PipeEdit.PipeEditTableRow
        ThisRowData = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)

        AdjustNextPipeElevationsFromDrop(rowIndex, ThisRowData)
        If SelectedCellRows.Count > 0 Then
            For Each ri As Integer In SelectedCellRows
                Dim DestRowData As PipeEdit.PipeEditTableRow
                DestRowData = CType(DataGridViewPipes.Rows(ri).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                DestRowData.pipeEditEndStructDrop = ThisRowData.pipeEditEndStructDrop
                AdjustNextPipeElevationsFromDrop(ri, DestRowData)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The next grid row's start invert becomes this row's end invert minus its drop; for example,
    ''' an end invert of 100.50 with a drop of 0.10 gives 100.40. The last row has no row below it
    ''' and returns unchanged.
    ''' </summary>
    Private Sub AdjustNextPipeElevationsFromDrop(rowIndex As Integer, ByRef rowData As PipeEdit.PipeEditTableRow)
        If rowIndex + 1 >= DataGridViewPipes.Rows.Count Then Exit Sub
        'Adjust next pipe up or down based on drop.
        Dim NextRowData As PipeEdit.PipeEditTableRow
        NextRowData = CType(DataGridViewPipes.Rows(rowIndex + 1).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        NextRowData.pipeEditStartInvert = rowData.pipeEditEndInvert - rowData.pipeEditEndStructDrop
    End Sub

    ''' <summary>
    ''' The edited row already holds the typed value; this only copies it to the rows in
    ''' SelectedCellRows, and does nothing when that list is empty.
    ''' </summary>
    Private Sub ProcesspipeEditPipeDiameterValue(rowIndex As Integer)
        Dim thisRowData As PipeEdit.PipeEditTableRow
        thisRowData = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)

        If SelectedCellRows.Count > 0 Then
            For Each ri As Integer In SelectedCellRows
                Dim DestRowData As PipeEdit.PipeEditTableRow
                DestRowData = CType(DataGridViewPipes.Rows(ri).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                DestRowData.pipeEditPipeDiameterValue = thisRowData.pipeEditPipeDiameterValue
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only the slope value is copied to the rows in SelectedCellRows; this method recalculates no
    ''' inverts itself.
    ''' </summary>
    Private Sub ProcessPipeEditSlopeDataGridViewTextBoxColumn(rowIndex As Integer)
        Dim thisRowData As PipeEdit.PipeEditTableRow
        thisRowData = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        If SelectedCellRows.Count > 0 Then
            For Each ri As Integer In SelectedCellRows
                Dim DestRowData As PipeEdit.PipeEditTableRow
                DestRowData = CType(DataGridViewPipes.Rows(ri).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                DestRowData.pipeEditSlope = thisRowData.pipeEditSlope
            Next
        End If
    End Sub

    ''' <summary>
    ''' Parses the chosen size text. "WxH" text such as "36x24" gives width 36, height 24, diameter
    ''' value 24 and shape type "3". Plain text such as "18" gives 18 for width, height and
    ''' diameter, and shape type "0". A part that isn't numeric fails the implicit conversion to
    ''' Double.
    ''' </summary>
    Private Sub ProcessPipeDiameterDropDownChange(rowIndex As Integer)
        Dim thisRowData As PipeEdit.PipeEditTableRow
        thisRowData = CType(DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
        If thisRowData.pipeEditPipeDiameterDropDown Is Nothing Then Exit Sub

        Dim size1, size2, StartSize, EndSize As Double

        ' Nothing assigned to an Integer is 0, so the round case's value is also the default.
        Dim PartType As Integer = Nothing
        If thisRowData.pipeEditPipeDiameterDropDown.Contains("x") Then
            'Rectangle
            size1 = thisRowData.pipeEditPipeDiameterDropDown.ToString.Split("x"c)(0)
            size2 = thisRowData.pipeEditPipeDiameterDropDown.ToString.Split("x"c)(1)
            StartSize = size2
            PartType = 3
        Else
            'Round
            size1 = thisRowData.pipeEditPipeDiameterDropDown.ToString
            size2 = size1
            StartSize = size1
            PartType = 0
        End If

        ' The derived width, height, diameter and shape values are written only to rows in
        ' SelectedCellRows; the edited row itself keeps just its dropdown text here.
        If SelectedCellRows.Count > 0 Then
            For Each ri As Integer In SelectedCellRows
                Dim DestRowData As PipeEdit.PipeEditTableRow
                DestRowData = CType(DataGridViewPipes.Rows(ri).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                DestRowData.pipeEditPipeDiameterDropDown = thisRowData.pipeEditPipeDiameterDropDown
                DestRowData.pipeEditPipeDiameterValue = CStr(StartSize)
                DestRowData.pipeEditPipeHeightValue = CStr(size2)
                DestRowData.pipeEditPipeWidthValue = CStr(size1)
                DestRowData.pipeEditPipeShapeType = CStr(PartType)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The error list is shown modally and disposed when it closes.
    ''' </summary>
    Private Sub cmdHere_Click(sender As Object, e As EventArgs) Handles cmdHere.Click
        Using ErrorListForm As New frmPipeEdit2ErrorList
            ErrorListForm.SetList(PipeEdit.PipeEditTable.ListOfErrors)
            ErrorListForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Writes 14 values in a fixed order: check states as text under group code 3, combo indexes as
    ''' integers under code 90, and the hold-difference text exactly as typed.
    ''' qF_ReadDictonaryToTabSettings depends on this order, so any new value must be appended on
    ''' both sides.
    ''' </summary>
    Public Sub qF_SaveTabSettingsToDictonary()
        Dim MetadataName As String = "qD_SETTINGS"
        Dim TopLevelKey As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Dim LowerLevelKey As String = "*}"

        Dim MetadataArray As Array = XRecords.qF_GetDict(MetadataName)
        Dim NewXRecordData(13) As TypedValue
        NewXRecordData(0) = New TypedValue(3, rbHoldGradeUpstream.Checked.ToString) 'A-Hold Grade Upstream
        NewXRecordData(1) = New TypedValue(3, rbHoldGradeDownstream.Checked.ToString) 'B-Hold Grade Downstream
        NewXRecordData(2) = New TypedValue(3, rbNoHoldGrade.Checked.ToString)  'C-No hold grade
        NewXRecordData(3) = New TypedValue(3, rbHoldDifferences.Checked.ToString) 'D-Hold differences
        NewXRecordData(4) = New TypedValue(3, rbEnforceMinimum.Checked.ToString) 'E-Enforce Minimum
        NewXRecordData(5) = New TypedValue(3, TextBox1.Text) 'Value if A=True
        NewXRecordData(6) = New TypedValue(90, cboSizeChangeCausesInvertOrObvert.SelectedIndex) 'F - SizeChangeCausesInvertOrObvert
        NewXRecordData(7) = New TypedValue(90, cboResizePropogation.SelectedIndex) 'G - Resize Propogation
        NewXRecordData(8) = New TypedValue(3, rbSlopeAdjustStart.Checked.ToString) 'H - Slope Start
        NewXRecordData(9) = New TypedValue(3, rbSlopeAjustEnd.Checked.ToString) 'I - Slope End
        NewXRecordData(10) = New TypedValue(90, cboSumpSettings.SelectedIndex) 'J - Sump Settings
        NewXRecordData(11) = New TypedValue(3, rbShowProjected.Checked.ToString) 'K - Show Projected
        NewXRecordData(12) = New TypedValue(3, rbShowCenter.Checked.ToString) 'N - Show Centers
        NewXRecordData(13) = New TypedValue(3, chkShowDrop.Checked.ToString) 'V - Show Drop

        Dim DictObjID As ObjectId = XRecords.qF_OverwriteCreateDictVar(MetadataName, NewXRecordData, TopLevelKey, LowerLevelKey)

    End Sub

    ''' <summary>
    ''' The value written at position i is read back from position i+1, so the returned array has
    ''' one leading entry before the saved values. A non-empty array needs at least 15 entries, or
    ''' the indexing below fails. Any text other than "False" checks the control. Combo indexes are
    ''' assigned directly, so a stored index outside a combo's item range raises an error.
    ''' </summary>
    Public Sub qF_ReadDictonaryToTabSettings()
        Dim MetaDataName As String = "qD_SETTINGS"
        Dim LowerLevelKey As String = "*}"
        Dim TopLevelKey As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Dim MetadataData() As TypedValue = XRecords.qF_GetDict(MetaDataName)
        If MetadataData IsNot Nothing Then
            Dim TabSettingsArray() As TypedValue = XRecords.GetDictVar(MetadataData, TopLevelKey, LowerLevelKey)
            If TabSettingsArray.Length > 0 Then
                If TabSettingsArray(1).Value = "False" Then rbHoldGradeUpstream.Checked = False Else rbHoldGradeUpstream.Checked = True
                If TabSettingsArray(2).Value = "False" Then rbHoldGradeDownstream.Checked = False Else rbHoldGradeDownstream.Checked = True
                If TabSettingsArray(3).Value = "False" Then rbNoHoldGrade.Checked = False Else rbNoHoldGrade.Checked = True
                If TabSettingsArray(4).Value = "False" Then rbHoldDifferences.Checked = False Else rbHoldDifferences.Checked = True
                If TabSettingsArray(5).Value = "False" Then rbEnforceMinimum.Checked = False Else rbEnforceMinimum.Checked = True
                TextBox1.Text = TabSettingsArray(6).Value
                cboSizeChangeCausesInvertOrObvert.SelectedIndex = TabSettingsArray(7).Value
                cboResizePropogation.SelectedIndex = TabSettingsArray(8).Value
                If TabSettingsArray(9).Value = "False" Then rbSlopeAdjustStart.Checked = False Else rbSlopeAdjustStart.Checked = True
                If TabSettingsArray(10).Value = "False" Then rbSlopeAjustEnd.Checked = False Else rbSlopeAjustEnd.Checked = True
                cboSumpSettings.SelectedIndex = TabSettingsArray(11).Value
                If TabSettingsArray(12).Value = "False" Then rbShowProjected.Checked = False Else rbShowProjected.Checked = True
                If TabSettingsArray(13).Value = "False" Then rbShowCenter.Checked = False Else rbShowCenter.Checked = True
                If TabSettingsArray(14).Value = "False" Then chkShowDrop.Checked = False Else chkShowDrop.Checked = True

            End If
        End If
    End Sub
    ''' <summary>
    ''' Each settings control re-applies the whole settings set, not only its own value. Switching a
    ''' radio button raises CheckedChanged on both the old and the new button, so this runs twice.
    ''' </summary>
    Private Sub rbHoldGradeUpstream_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGradeUpstream.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbHoldGradeDownstream_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGradeDownstream.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbNoHoldGrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbNoHoldGrade.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbHoldDifferences_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDifferences.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbEnforceMinimum_CheckedChanged(sender As Object, e As EventArgs) Handles rbEnforceMinimum.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        DoPipeEditSettings()
    End Sub

    Private Sub cboSizeChangeCausesInvertOrObvert_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSizeChangeCausesInvertOrObvert.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub cboResizePropogation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboResizePropogation.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbSlopeAdjustStart_CheckedChanged(sender As Object, e As EventArgs) Handles rbSlopeAdjustStart.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbSlopeAjustEnd_CheckedChanged(sender As Object, e As EventArgs) Handles rbSlopeAjustEnd.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub cboSumpSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSumpSettings.SelectedIndexChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbShowProjected_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowProjected.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub rbShowCenter_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowCenter.CheckedChanged
        DoPipeEditSettings()
    End Sub

    Private Sub chkShowDrop_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowDrop.CheckedChanged
        DoPipeEditSettings()
    End Sub

    ''' <summary>
    ''' Maps control state to PipeEditTable setting strings. Only checked controls write, so a group
    ''' with nothing checked leaves the previous value in place; if several buttons in a group were
    ''' checked, the later line wins.
    ''' </summary>
    Public Sub DoPipeEditSettings()
        If Not IsInitializeCompleted Then Exit Sub
        If rbHoldGradeUpstream.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "UPSTREAM"
        If rbHoldGradeDownstream.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "DOWNSTREAM"
        If rbNoHoldGrade.Checked Then PipeEdit.PipeEditTable.Settings_HoldGrade = "NOHOLD"
        If rbHoldDifferences.Checked Then PipeEdit.PipeEditTable.Settings_HoldDifferences = "Hold Difference"
        If rbEnforceMinimum.Checked Then PipeEdit.PipeEditTable.Settings_HoldDifferences = "Enforce Minimums"
        ' Non-numeric text leaves the previous amount unchanged; "0.5" sets 0.5.
        If IsNumeric(TextBox1.Text) Then PipeEdit.PipeEditTable.Settings_HoldDifferenceAmount = CType(TextBox1.Text, Double)

        ' VB compares a string with Nothing as an empty string, so an empty combo leaves its
        ' setting unchanged. The combos pass their displayed text here, while the saved record
        ' stores their index.
        If cboSumpSettings.Text <> Nothing Then PipeEdit.PipeEditTable.Settings_Sump = cboSumpSettings.Text
        If cboSizeChangeCausesInvertOrObvert.Text <> Nothing Then PipeEdit.PipeEditTable.Settings_ResizePipe = cboSizeChangeCausesInvertOrObvert.Text
        If cboResizePropogation.Text <> Nothing Then PipeEdit.PipeEditTable.Settings_ResizeOther = cboResizePropogation.Text
        If rbSlopeAdjustStart.Checked Then PipeEdit.PipeEditTable.Settings_Slope = "Adjust Start"
        If rbSlopeAjustEnd.Checked Then PipeEdit.PipeEditTable.Settings_Slope = "Adjust End"
        ' Projected and center views are alternatives: each sets ShowCenter and passes the same
        ' flag to DoPipeEditSettingsVisible.
        If rbShowProjected.Checked Then PipeEdit.PipeEditTable.Settings_ShowCenter = False : DoPipeEditSettingsVisible(False)
        If rbShowCenter.Checked Then PipeEdit.PipeEditTable.Settings_ShowCenter = True : DoPipeEditSettingsVisible(True)
    End Sub

End Class
