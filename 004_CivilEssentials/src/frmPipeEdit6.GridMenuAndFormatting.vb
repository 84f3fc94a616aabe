' Handles the right-click menu, click-driven multi-row editing, number display and conditional
' hiding of size values for the pipe edit form's grids. The menu handlers and
' DataGridViewPipes_CellClick share SelectedCellRows, RightClickColumnNumber, CurrentColumn and
' MultiSelectActivated. A multi-cell selection in one column is collected into SelectedCellRows,
' and a later click or the Edit Value menu item starts editing at a cell in that column. The three
' CellFormatting handlers round numeric cells to the digits implied by each column's format
' string. The two CellPainting handlers blank the diameter, or the height and width, depending on
' the row's shape type.
Option Compare Text
Option Explicit On

Imports System.Windows.Forms
Imports System.Linq

Imports System.ComponentModel
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Runtime.InteropServices.ComTypes
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Data.DataTable
Imports System.Data.DataRow


Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects every row that has a selected cell in the right-clicked column, then opens the
    ''' topmost of them for editing. Int32.MaxValue marks that no such cell was found, and in that
    ''' case nothing is edited. For example, selected cells at rows 7, 3 and 5 of that column store
    ''' those rows in the order SelectedCells yields them and start the edit at row 3.
    ''' </summary>
    Private Sub ToolStripMenuItemEditValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemEditValue.Click

        Dim earliestRow As Integer = Int32.MaxValue
        Me.SelectedCellRows.Clear()

        For Each oCell In Me.DataGridViewPipes.SelectedCells
            If oCell.ColumnIndex = Me.RightClickColumnNumber Then
                Me.SelectedCellRows.Add(oCell.RowIndex)
                If oCell.RowIndex < earliestRow Then earliestRow = oCell.RowIndex
            End If
        Next

        If earliestRow < Int32.MaxValue Then
            Dim startCell As DataGridViewCell = Me.DataGridViewPipes.Rows(earliestRow).Cells(Me.RightClickColumnNumber)
            Me.DataGridViewPipes.CurrentCell = startCell
            ' Passing True selects the whole cell text, so typing replaces the old value.
            Me.DataGridViewPipes.BeginEdit(True)
        End If

    End Sub

    ''' <summary>
    ''' The menu is suppressed only when the last recorded button was the right button and the
    ''' clicked column is not in AllowRightClickColumns; when e_Button holds any other value, the
    ''' menu opens regardless of column.
    ''' </summary>
    Private Sub ContextMenuStripDGVPipes_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripDGV1.Opening

        If Me.e_Button = Windows.Forms.MouseButtons.Right Then
            If Me.AllowRightClickColumns.Contains(Me.RightClickColumnNumber) Then
            Else
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        HelpHelper.ShowHelp(Me.cmdHelp, HelpTopic)

    End Sub

    ''' <summary>
    ''' Implements two-step group editing. A click that leaves more than one cell selected records
    ''' the rows of the selected cells in the clicked column and arms MultiSelectActivated. The next
    ''' click on one of those rows, in the same column, reselects them all and starts editing the
    ''' clicked cell. Any other click clears the recorded rows.
    ''' </summary>
    Private Sub DataGridViewPipes_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPipes.CellClick

        'Check if Multi-selection already active
        If Me.MultiSelectActivated = True And Me.CurrentColumn <> e.ColumnIndex Then
            Me.MultiSelectActivated = False
            Me.SelectedCellRows.Clear()
        End If

        ' MultiSelectActivated can still be True here only when the click stayed in CurrentColumn,
        ' because a click in another column was reset just above.
        If Me.SelectedCellRows.Contains(e.RowIndex) And Me.MultiSelectActivated = True Then
            ' The click has normally narrowed the grid selection to the clicked cell, so the
            ' stored rows are selected again before editing starts.
            For Each oRow In Me.SelectedCellRows
                Me.DataGridViewPipes.Rows(oRow).Cells(e.ColumnIndex).Selected = True
            Next
            ' Disarmed before editing so the following click starts from a fresh selection.
            Me.MultiSelectActivated = False
            Me.DataGridViewPipes.CurrentCell = Me.DataGridViewPipes.Rows(e.RowIndex).Cells(e.ColumnIndex)
            Me.DataGridViewPipes.BeginEdit(True)
        Else
            ' More than one selected cell at click time means an extended selection; only cells in
            ' the clicked column are kept, and the Contains check stops a row from being stored
            ' twice.
            If Me.DataGridViewPipes.SelectedCells.Count > 1 Then
                Me.CurrentColumn = e.ColumnIndex
                For Each oCell In Me.DataGridViewPipes.SelectedCells
                    If oCell.ColumnIndex = e.ColumnIndex Then
                        If Me.SelectedCellRows.Contains(CInt(oCell.RowIndex)) = False Then
                            Me.SelectedCellRows.Add(CInt(oCell.RowIndex))
                        End If
                    End If
                Next
                Me.MultiSelectActivated = True
            Else
                ' A single-cell click drops any recorded group.
                Me.MultiSelectActivated = False
                Me.SelectedCellRows.Clear()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Leaves null values, non-numeric values and the first three columns to default formatting.
    ''' Otherwise it maps the column's format string to a digit count and shows the value rounded to
    ''' that many places with N formatting, which also adds the current culture's group separators.
    ''' For example, format 0.00 and value 1234.567 give 1234.57 and then 1,234.57 in a culture
    ''' using comma grouping.
    ''' </summary>
    Private Sub DataGridViewPipes_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewPipes.CellFormatting
        'https://msdn.microsoft.com/en-us/library/1adb9z87(v=vs.100).aspx
        'https://msdn.microsoft.com/en-us/library/14k8c0yz(v=vs.100).aspx - Only used for refrence
        'https://msdn.microsoft.com/en-us/library/sb1sfst1(v=vs.100).aspx - Only used for refernce
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then
                Exit Sub
            End If

            Dim sValueFormatted As String
            Dim iDigits As Integer = 3
            ' Any format not listed exits and keeps the grid's own formatting; Option Compare Text
            ' makes these string matches case-insensitive.
            Select Case e.CellStyle.Format
                Case "0"
                    iDigits = 0
                Case "0.0"
                    iDigits = 1
                Case "0.00"
                    iDigits = 2
                Case "0.000"
                    iDigits = 3
                Case "0.0000"
                    iDigits = 4
                Case "0.00000"
                    iDigits = 5
                Case "0.000000"
                    iDigits = 6
                Case "0.000"
                    iDigits = 3
                Case Else
                    Exit Sub
            End Select

            ' Math.Round rounds half to even by default, so value 2.5 with format 0 shows 2, not
            ' 3.
            sValueFormatted = Math.Round(CDbl(e.Value), iDigits).ToString("N" & CStr(iDigits))
            e.Value = sValueFormatted
            ' Setting FormattingApplied stops the grid from formatting the string again; any
            ' exception in these steps is caught and the cell keeps its default display.
            e.FormattingApplied = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same rounding as the pipe grid, but only column 0 is left unformatted.
    ''' </summary>
    Private Sub DataGridViewStructures_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewStructures.CellFormatting
        'https://msdn.microsoft.com/en-us/library/1adb9z87(v=vs.100).aspx
        'https://msdn.microsoft.com/en-us/library/14k8c0yz(v=vs.100).aspx - Only used for refrence
        'https://msdn.microsoft.com/en-us/library/sb1sfst1(v=vs.100).aspx - Only used for refernce
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then
                Exit Sub
            End If

            Dim sValueFormatted As String
            Dim iDigits As Integer = 3
            Select Case e.CellStyle.Format
                Case "0"
                    iDigits = 0
                Case "0.0"
                    iDigits = 1
                Case "0.00"
                    iDigits = 2
                Case "0.000"
                    iDigits = 3
                Case "0.0000"
                    iDigits = 4
                Case "0.00000"
                    iDigits = 5
                Case "0.000000"
                    iDigits = 6
                Case "0.000"
                    iDigits = 3
                Case Else
                    Exit Sub
            End Select

            sValueFormatted = Math.Round(CDbl(e.Value), iDigits).ToString("N" & CStr(iDigits))
            e.Value = sValueFormatted
            e.FormattingApplied = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same rounding as the pipe grid, with columns 0 to 2 left unformatted.
    ''' </summary>
    Private Sub dgAttachedPipes_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgAttachedPipes.CellFormatting
        'https://msdn.microsoft.com/en-us/library/1adb9z87(v=vs.100).aspx
        'https://msdn.microsoft.com/en-us/library/14k8c0yz(v=vs.100).aspx - Only used for refrence
        'https://msdn.microsoft.com/en-us/library/sb1sfst1(v=vs.100).aspx - Only used for refernce
        Try
            If e.Value Is Nothing Then
                Exit Sub
            End If
            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
                Exit Sub
            End If
            If IsNumeric(e.Value) = False Then
                Exit Sub
            End If

            Dim sValueFormatted As String
            Dim iDigits As Integer = 3
            Select Case e.CellStyle.Format
                Case "0"
                    iDigits = 0
                Case "0.0"
                    iDigits = 1
                Case "0.00"
                    iDigits = 2
                Case "0.000"
                    iDigits = 3
                Case "0.0000"
                    iDigits = 4
                Case "0.00000"
                    iDigits = 5
                Case "0.000000"
                    iDigits = 6
                Case "0.000"
                    iDigits = 3
                Case Else
                    Exit Sub
            End Select

            sValueFormatted = Math.Round(CDbl(e.Value), iDigits).ToString("N" & CStr(iDigits))
            e.Value = sValueFormatted
            e.FormattingApplied = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides size values that do not apply to a row's shape by painting their text in the
    ''' background color, in both normal and selected states. Shape type 3 hides the diameter, any
    ''' other set shape type hides height and width, and a null shape type shows all three.
    ''' </summary>
    Private Sub DataGridViewPipes_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridViewPipes.CellPainting


        If e.RowIndex >= 0 Then
            Select Case e.ColumnIndex
                Case Me.pipeEditPipeDiameterValue.Index, Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                    ' The late-bound DataBoundItem.Row must yield a PipeEditTableRow, so the grid
                    ' has to stay bound to that typed table.
                    Dim oRow As PipeEdit.PipeEditTableRow = Me.DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row
                    If oRow.IspipeEditPipeShapeTypeNull = False Then
                        If oRow.pipeEditPipeShapeType = 3 Then
                            Select Case e.ColumnIndex
                                Case Me.pipeEditPipeDiameterValue.Index
                                    ' Only the colors change; the value stays in the cell.
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                                    Exit Sub
                            End Select
                        Else
                            Select Case e.ColumnIndex
                                Case Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                                    Exit Sub
                            End Select
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Applies the same hiding rule, reading the shape type and the column indexes from
    ''' DataGridViewPipes at the painted row index.
    ''' </summary>
    Private Sub dgAttachedPipes_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgAttachedPipes.CellPainting


        If e.RowIndex >= 0 Then
            Select Case e.ColumnIndex
                Case Me.pipeEditPipeDiameterValue.Index, Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                    Dim oRow As PipeEdit.PipeEditTableRow = Me.DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row
                    If oRow.IspipeEditPipeShapeTypeNull = False Then
                        If oRow.pipeEditPipeShapeType = 3 Then
                            Select Case e.ColumnIndex
                                Case Me.pipeEditPipeDiameterValue.Index
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                                    Exit Sub
                            End Select
                        Else
                            Select Case e.ColumnIndex
                                Case Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index
                                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                                    Exit Sub
                            End Select
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Bundles a part name with a BindingSource and a DropDownData value.
    ''' </summary>
    Public Structure DropDownBindingsStructure
        Public PartName As String
        Public BS As BindingSource
        Public DDDAta As DropDownData
    End Structure

End Class
