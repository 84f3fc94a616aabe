' Drives the pipe editing form: it loads pipes into the grid, spreads grid edits across the
' selected rows, saves or discards network changes, and stores the settings tab in a drawing
' dictionary. Pipes arrive either through the SelectResultBuffer setter or, on Load, from
' Selectform. Both paths then load pipe parts, restore the saved settings, mark initialization
' complete and apply the settings once through DoPipeEditSettings. Grid edits go through
' DataGridViewPipes_CellValueChanged, which turns off ShouldProcessDGV1CellValueChange while it
' writes bound rows and clears SelectedCellRows afterwards. The save and read methods for the
' settings must keep the same field order, and every change to a settings control reruns
' DoPipeEditSettings.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning a buffer loads its pipes into the edit table, then runs the same closing steps as
    ''' the Load handler. Assigning Nothing only shows the no-pipes label, but it still reloads
    ''' parts and settings.
    ''' </summary>
    Public Property SelectResultBuffer As ResultBuffer
        Get
            Return _SelectResultBuffer
        End Get
        Set(value As ResultBuffer)
            _SelectResultBuffer = value
            If _SelectResultBuffer IsNot Nothing Then
                PipeEdit.PipeEditTable.LoadPipesFromSelectResultBuffer(_SelectResultBuffer)
                lblNoPipes.Visible = False
                ' The error label and the cmdHere button are shown together whenever the load
                ' reported errors, so the user can open the list; this matches CheckForErrors.
                If PipeEdit.PipeEditTable.NumberOfErrors > 0 Then
                    lblError.Visible = True
                    cmdHere.Visible = True
                Else
                    lblError.Visible = False
                    cmdHere.Visible = False
                End If
                ' Part families are taken from the network the edit table now holds, so this call
                ' must come after the load above.
                LoadPartFamilies(PipeEdit.PipeEditTable.CurrentPipeNetwork)
            Else
                lblNoPipes.Visible = True
                lblError.Visible = False
                cmdHere.Visible = False
            End If
            Load_All_PipeParts()

            ' Restoring the saved settings fires the controls' change handlers, each of which
            ' calls DoPipeEditSettings before IsInitializeCompleted is set. The explicit call
            ' after the flag is set applies the restored state once more, with initialization
            ' marked complete.
            qF_ReadDictonaryToTabSettings()
            IsInitializeCompleted = True
            DoPipeEditSettings()
        End Set
    End Property


    Private Sub frmPipeEdit6_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.DoEvents()

        ' ReturnCode defaults to CLOSE; each cancel path that hides the form sets it again.
        ReturnCode = "CLOSE"
        TabControl1.SelectedIndex = 0

        ' Cell changes are processed from the start; the handlers turn this off only while they
        ' write bound rows themselves.
        ShouldProcessDGV1CellValueChange = True


        ' Elevation columns use the table's elevation precision. Length, diameter and pipe-size
        ' columns use a fixed precision of 3, and the angle column uses a precision of 1.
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
        ' Slope is formatted with one less than the elevation precision; with ElevationPrecision
        ' 3, for example, GetPrecisionStyle receives 2.
        pipeEditSlopeDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision - 1)
        pipeEditEndStructDropDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditEndstructdropcenterDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeLengthDataGridViewTextBoxColumn.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(PipeEdit.PipeEditTable.ElevationPrecision)
        pipeEditPipeDiameterDropDown.DefaultCellStyle = PipeEdit.PipeEditTable.GetPrecisionStyle(3)

        ' When Selectform is Nothing this block is skipped, so the Load handler itself loads no
        ' pipes or part families.
        If Selectform IsNot Nothing Then
            If Selectform.SelectedPipesCount > 0 Then
                ' The select form is handed to the table first because LoadPipesFromSelectForm is
                ' called without arguments.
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
                ' Part families come from the select form's network even when it has no selected
                ' pipes.
                LoadPartFamilies(Selectform.SelectedPipesNetwork)
            End If

        End If
        ' These are the same closing steps as in the SelectResultBuffer setter: parts, then saved
        ' settings, then the initialization flag and one settings pass.
        Load_All_PipeParts()
        qF_ReadDictonaryToTabSettings()
        IsInitializeCompleted = True
        DoPipeEditSettings()
    End Sub
    ''' <summary>
    ''' Shows the error label and the cmdHere button together only when the edit table reports at
    ''' least one error, and hides both otherwise.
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
    ''' Tab settings are saved before the user is asked anything, so they persist even when the
    ''' prompt is answered with Cancel and the form stays open.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click
        qF_SaveTabSettingsToDictonary()
        If PipeEdit.HasChanges() = True Then

            ' Yes saves the network and hides the form, No hides it without saving, and Cancel
            ' leaves it open with its edits intact. Hide keeps the form instance alive rather than
            ' disposing it.
            Dim userChoice As MsgBoxResult = MsgBox("Save changes to your current network?", MsgBoxStyle.YesNoCancel)
            If userChoice = MsgBoxResult.Cancel Then
                'do nothing
            ElseIf userChoice = MsgBoxResult.Yes Then
                PipeEdit.PipeEditTable.SaveData()
                ReturnCode = "CLOSE"
                Me.Hide()
            Else
                ReturnCode = "CLOSE"
                Me.Hide()
            End If
        Else
            ReturnCode = "CLOSE"
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Saves without closing. The buttons are disabled during the save, then parts are reloaded and
    ''' errors rechecked so the grid and the error label reflect the saved network.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As System.EventArgs) Handles cmdOk.Click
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
    ''' Repaints the whole grid once an edit ends, so every row, not just the edited cell, is
    ''' redrawn from its bound data.
    ''' </summary>
    Private Sub DataGridViewPipes_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPipes.CellEndEdit

        DataGridViewPipes.Refresh()

    End Sub
    ''' <summary>
    ''' Reentrancy guard for DataGridViewPipes_CellValueChanged. While it is False, changes raised
    ''' by the handler's own writes to cells and bound rows are ignored instead of being propagated
    ''' again.
    ''' </summary>
    Private Property ShouldProcessDGV1CellValueChange As Boolean
        Get
            Return _ShouldProcessDGV1CellValueChange
        End Get
        Set(value As Boolean)
            _ShouldProcessDGV1CellValueChange = value
        End Set
    End Property

    Private Sub DataGridViewPipes_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPipes.CellValueChanged
        ' Negative row indexes belong to the header row and are ignored.
        If e.RowIndex >= 0 Then
            If ShouldProcessDGV1CellValueChange = True Then
                Select Case e.ColumnIndex
                    ' A new part family refreshes the size list for the edited row, then the same
                    ' family is copied to every other selected cell in this column.
                    Case pipeEditPipePartFamilyDropDown.Index

                        PipeDiameterCombo(e.RowIndex)
                        If DataGridViewPipes.SelectedCells.Count > 0 Then
                            ShouldProcessDGV1CellValueChange = False
                            ' tmpOldValue is read after the change, so it holds the family now in
                            ' the edited row; that value is copied to the other selected cells.
                            Dim tmpOldValue As Object = CType(DataGridViewPipes.Rows(e.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index), DataGridViewComboBoxCell).Value
                            For Each dgvc As DataGridViewCell In DataGridViewPipes.SelectedCells
                                ' Only cells in the family column on other rows are touched; cells
                                ' selected in other columns, and the edited row itself, are
                                ' skipped.
                                If dgvc.RowIndex <> e.RowIndex And dgvc.ColumnIndex = pipeEditPipePartFamilyDropDown.Index Then
                                    Dim dgvcb As DataGridViewComboBoxCell = DataGridViewPipes.Rows(dgvc.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index)


                                    dgvc.Value = tmpOldValue
                                    PipeDiameterCombo(dgvcb.RowIndex)
                                    ' The shape type is the new family's, from the sizes PipeDiameterCombo listed for it.
                                    Dim newSizes = CType(DropDownBindings.Item(CStr(tmpOldValue)), DropDownBindingsStructure).DDDAta.DropDownString
                                    ' When the family lists no sizes, the row's shape type is left
                                    ' unchanged.
                                    If newSizes.Count > 0 Then DirectCast(DataGridViewPipes.Rows(dgvc.RowIndex).DataBoundItem.Row, PipeEdit.PipeEditTableRow).pipeEditPipeShapeType = newSizes(0).PipeShapeCodeType
                                End If

                            Next
                            ' Processing resumes only after every selected cell has been updated,
                            ' so the writes above do not re-enter this case.
                            ShouldProcessDGV1CellValueChange = True

                        End If

                    ' Diameter value, size dropdown and slope edits each run with processing
                    ' turned off, so the copies written to the selected rows do not fire this
                    ' handler again.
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

                ' SelectedCellRows is emptied after every processed change, whether or not a
                ' column case matched, so a later edit never reuses the rows gathered for this
                ' one.
                Me.SelectedCellRows.Clear()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Applies the edited row's end structure drop. The start invert of the row below it is
    ''' adjusted, then each row in SelectedCellRows receives the same drop and has the row below it
    ''' adjusted.
    ''' </summary>
    Private Sub ProcessPipeEditEndStructDrop(rowIndex As Integer)
        Dim dataSource As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row

        AdjustNextPipeElevationsFromDrop(rowIndex, dataSource)
        If Me.SelectedCellRows.Count > 0 Then

            For Each i As Integer In Me.SelectedCellRows


                Dim rowData As PipeEdit.PipeEditTableRow = DirectCast(DataGridViewPipes.Rows(i).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                rowData.pipeEditEndStructDrop = dataSource.pipeEditEndStructDrop
                AdjustNextPipeElevationsFromDrop(i, rowData)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Sets the start invert of the grid row below to this row's end invert minus its end structure
    ''' drop; for example, end invert 100.50 and drop 0.10 give 100.40. The last row has no row
    ''' below, so nothing changes for it.
    ''' </summary>
    Private Sub AdjustNextPipeElevationsFromDrop(rowIndex As Integer, ByRef rowData As PipeEdit.PipeEditTableRow)
        If rowIndex + 1 < DataGridViewPipes.Rows.Count Then
            DirectCast(DataGridViewPipes.Rows(rowIndex + 1).DataBoundItem.Row, PipeEdit.PipeEditTableRow).pipeEditStartInvert =
                rowData.pipeEditEndInvert - rowData.pipeEditEndStructDrop

        End If
    End Sub

    ''' <summary>
    ''' Copies the edited row's diameter value to every row in SelectedCellRows; with an empty list
    ''' nothing is copied.
    ''' </summary>
    Private Sub ProcesspipeEditPipeDiameterValue(rowIndex As Integer)
        Dim dataSource As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row

        If Me.SelectedCellRows.Count > 0 Then

            For Each i As Integer In Me.SelectedCellRows
                DirectCast(DataGridViewPipes.Rows(i).DataBoundItem.Row, PipeEdit.PipeEditTableRow).pipeEditPipeDiameterValue = dataSource.pipeEditPipeDiameterValue
            Next

        End If

    End Sub

    ''' <summary>
    ''' Uses the same copy pattern as the diameter value, for slope: each row in SelectedCellRows
    ''' takes the edited row's slope.
    ''' </summary>
    Private Sub ProcessPipeEditSlopeDataGridViewTextBoxColumn(rowIndex As Integer)
        Dim dataSource As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row

        If Me.SelectedCellRows.Count > 0 Then

            For Each i As Integer In Me.SelectedCellRows
                DirectCast(DataGridViewPipes.Rows(i).DataBoundItem.Row, PipeEdit.PipeEditTableRow).pipeEditSlope = dataSource.pipeEditSlope
            Next

        End If

    End Sub
    ''' <summary>
    ''' Parses the chosen size text into width, height, diameter and shape type. It then writes all
    ''' of these, together with the text itself, to each row in SelectedCellRows.
    ''' </summary>
    Private Sub ProcessPipeDiameterDropDownChange(rowIndex As Integer)
        Dim dataSource As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(rowIndex).DataBoundItem.Row
        Dim newWidth As Double = 0
        Dim newHeight As Double = 0
        Dim newDiameter As Double = 0
        Dim newShapeType As Integer = 0

        If dataSource.pipeEditPipeDiameterDropDown IsNot Nothing Then
            ' A lowercase x marks a width-by-height size: for 36x24 the width is 36, the height
            ' and diameter are 24, and the shape type is 3. A value such as 18 gives width, height
            ' and diameter of 18 with shape type 0. An uppercase X is not recognized.
            If dataSource.pipeEditPipeDiameterDropDown.Contains("x") Then
                ' CDbl parses with the current culture and throws InvalidCastException if either
                ' part is not a number.
                newWidth = CDbl(dataSource.pipeEditPipeDiameterDropDown.ToString.Split("x")(0))
                newHeight = CDbl(dataSource.pipeEditPipeDiameterDropDown.ToString.Split("x")(1))
                newDiameter = newHeight
                newShapeType = 3
            Else
                newWidth = CDbl(dataSource.pipeEditPipeDiameterDropDown.ToString)
                newHeight = newWidth
                newDiameter = newWidth
                newShapeType = 0

            End If

            ' The parsed values reach only the rows in SelectedCellRows; with an empty list,
            ' nothing changes beyond the dropdown text already held by the edited row.
            If Me.SelectedCellRows.Count > 0 Then


                For Each i As Integer In Me.SelectedCellRows
                    Dim rowRef As PipeEdit.PipeEditTableRow = DirectCast(DataGridViewPipes.Rows(i).DataBoundItem.Row, PipeEdit.PipeEditTableRow)
                    rowRef.pipeEditPipeDiameterDropDown = dataSource.pipeEditPipeDiameterDropDown
                    rowRef.pipeEditPipeDiameterValue = newDiameter
                    rowRef.pipeEditPipeHeightValue = newHeight
                    rowRef.pipeEditPipeWidthValue = newWidth
                    rowRef.pipeEditPipeShapeType = newShapeType

                Next

            End If
        End If


    End Sub

    ''' <summary>
    ''' Opens the error list modally with the table's current errors; Using disposes the dialog once
    ''' it closes.
    ''' </summary>
    Private Sub cmdHere_Click(sender As Object, e As System.EventArgs) Handles cmdHere.Click
        Using f As New frmPipeEdit2ErrorList()
            f.SetList(PipeEdit.PipeEditTable.ListOfErrors)
            f.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Collects the settings tab into fourteen typed values and passes them to
    ''' qF_OverwriteCreateDictVar under qD_PIPE_EDIT_INTF_SETTINGS in the qD_SETTINGS dictionary.
    ''' </summary>
    Sub qF_SaveTabSettingsToDictonary()

        Dim sKey1 As String = "qD_SETTINGS"
        Dim sKey2 As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Dim sSearch3 As String = "*}"

        XRecords.qF_GetDict(sKey1)

        ' Group code 3 stores a string, used for checked states as True or False and for the text
        ' box. Code 90 stores a 32-bit integer, used for combo box indexes. The order is fixed
        ' because the reader takes X(n) back from DictVar(n + 1), so any entry added or moved here
        ' must be matched there.
        Dim X(13) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        X(0) = New TypedValue(3, rbHoldGradeUpstream.Checked.ToString)
        X(1) = New TypedValue(3, rbHoldGradeDownstream.Checked.ToString)
        X(2) = New TypedValue(3, rbNoHoldGrade.Checked.ToString)
        X(3) = New TypedValue(3, rbHoldDifferences.Checked.ToString)
        X(4) = New TypedValue(3, rbEnforceMinimum.Checked.ToString)
        X(5) = New TypedValue(3, TextBox1.Text)
        X(6) = New TypedValue(90, cboSizeChangeCausesInvertOrObvert.SelectedIndex)
        X(7) = New TypedValue(90, cboResizePropogation.SelectedIndex)
        X(8) = New TypedValue(3, rbSlopeAdjustStart.Checked.ToString)
        X(9) = New TypedValue(3, rbSlopeAjustEnd.Checked.ToString)
        X(10) = New TypedValue(90, cboSumpSettings.SelectedIndex)
        X(11) = New TypedValue(3, rbShowProjected.Checked.ToString)
        X(12) = New TypedValue(3, rbShowCenter.Checked.ToString)
        X(13) = New TypedValue(3, chkShowDrop.Checked.ToString)

        XRecords.qF_OverwriteCreateDictVar(sKey1, X, sKey2, sSearch3)

    End Sub
    ''' <summary>
    ''' Restores the settings tab from the entry written by qF_SaveTabSettingsToDictonary. When
    ''' qF_GetDict returns Nothing, or GetDictVar returns an empty array, no control changes.
    ''' </summary>
    Sub qF_ReadDictonaryToTabSettings()
        Dim sKey1 As String = "qD_SETTINGS"
        Dim sSearch3 As String = "*}"
        Dim sSearch2 As String = "qD_PIPE_EDIT_INTF_SETTINGS"
        Dim DictVar() As TypedValue
        Dim DictArr1() As TypedValue
        DictArr1 = XRecords.qF_GetDict(sKey1)
        If DictArr1 Is Nothing Then
        Else
            DictVar = XRecords.GetDictVar(DictArr1, sSearch2, sSearch3)
            ' A non-empty result is read at indexes 1 through 14, where element n + 1 carries the
            ' value saved from X(n).
            If DictVar.Length > 0 Then
                ' Any stored value other than the exact text False checks the control.
                If DictVar(1).Value = "False" Then
                    rbHoldGradeUpstream.Checked = False
                Else
                    rbHoldGradeUpstream.Checked = True
                End If
                If DictVar(2).Value = "False" Then
                    rbHoldGradeDownstream.Checked = False
                Else
                    rbHoldGradeDownstream.Checked = True
                End If
                If DictVar(3).Value = "False" Then
                    rbNoHoldGrade.Checked = False
                Else
                    rbNoHoldGrade.Checked = True
                End If

                If DictVar(4).Value = "False" Then
                    rbHoldDifferences.Checked = False
                Else
                    rbHoldDifferences.Checked = True
                End If
                If DictVar(5).Value = "False" Then
                    rbEnforceMinimum.Checked = False
                Else
                    rbEnforceMinimum.Checked = True
                End If


                ' Each assignment here fires that control's change handler and so reruns
                ' DoPipeEditSettings.
                TextBox1.Text = DictVar(6).Value
                ' The stored indexes must still exist in each combo box's item list, because
                ' SelectedIndex rejects values out of range.
                cboSizeChangeCausesInvertOrObvert.SelectedIndex = DictVar(7).Value
                cboResizePropogation.SelectedIndex = DictVar(8).Value


                If DictVar(9).Value = "False" Then
                    rbSlopeAdjustStart.Checked = False
                Else
                    rbSlopeAdjustStart.Checked = True
                End If


                If DictVar(10).Value = "False" Then
                    rbSlopeAjustEnd.Checked = False
                Else
                    rbSlopeAjustEnd.Checked = True
                End If

                cboSumpSettings.SelectedIndex = DictVar(11).Value


                If DictVar(12).Value = "False" Then
                    rbShowProjected.Checked = False
                Else
                    rbShowProjected.Checked = True
                End If

                If DictVar(13).Value = "False" Then
                    rbShowCenter.Checked = False
                Else
                    rbShowCenter.Checked = True
                End If


                If DictVar(14).Value = "False" Then
                    chkShowDrop.Checked = False
                Else
                    chkShowDrop.Checked = True
                End If



            End If
        End If

    End Sub


    ''' <summary>
    ''' Every settings control from here on reruns DoPipeEditSettings when it changes, including the
    ''' changes made while restoring saved settings.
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

    ''' <summary>
    ''' This fires on every keystroke, so the settings are reapplied as the text is typed.
    ''' </summary>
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

    ''' <summary>
    ''' Like the other check controls, this checkbox is saved and restored as the text True or
    ''' False, in the last slot of the settings entry.
    ''' </summary>
    Private Sub chkShowDrop_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkShowDrop.CheckedChanged
        DoPipeEditSettings()
    End Sub

End Class
