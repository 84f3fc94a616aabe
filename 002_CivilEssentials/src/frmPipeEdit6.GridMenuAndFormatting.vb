' Handles the pipe grid's right-click edit menu, a multi-cell editing flow, and the display of
' numbers in three grids. RightClickColumnNumber and e_Button decide whether the context menu
' opens. The edit item then collects the selected rows in that column into SelectedCellRows and
' starts editing the topmost one. CellClick uses the same list together with MultiSelectActivated
' to remember a multi-cell selection in one column, so that a later click inside it selects those
' cells again and starts editing. The formatting handlers round numeric values to the places their
' format string implies, and the painting handlers hide size values that do not fit a row's shape.
Imports System.ComponentModel

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column under the last right click; it decides both whether the menu may open and which
    ''' column the edit item collects.
    ''' </summary>
    Private Property RightClickColumnNumber As Integer
    ''' <summary>
    ''' Row indexes of selected cells in one column, shared by the edit menu and CellClick, so
    ''' whichever ran last owns its contents; neither handler creates the list, so it must be
    ''' assigned before a click arrives.
    ''' </summary>
    Private Property SelectedCellRows As List(Of Integer)
    ''' <summary>
    ''' Column indexes over which a right click may open the context menu.
    ''' </summary>
    Private Property AllowRightClickColumns As List(Of Integer)
    ''' <summary>
    ''' True between a click that found several selected cells and the next click, which uses it to
    ''' restore that selection.
    ''' </summary>
    Private Property MultiSelectActivated As Boolean

    Private Sub ToolStripMenuItemEditValue_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEditValue.Click

        'populate MultiSelectedCell
        Dim RightClickSelectedRow As Integer = Integer.MaxValue

        ' Integer.MaxValue stands for no matching cell, and the list is rebuilt each time so rows
        ' from an earlier selection do not linger.
        SelectedCellRows.Clear()

        For Each c In DataGridViewPipes.SelectedCells
            ' Only cells in the right-clicked column count, and the smallest row index is kept so
            ' editing starts at the topmost cell; for example, selected rows 7, 3 and 5 give row
            ' 3.
            If c.ColumnIndex = RightClickColumnNumber Then

                SelectedCellRows.Add(CInt(c.RowIndex))

                If c.RowIndex < RightClickSelectedRow Then RightClickSelectedRow = c.RowIndex

            End If

        Next

        ' A value still at MaxValue means no selected cell was in that column, so nothing is
        ' edited.
        If RightClickSelectedRow < Integer.MaxValue Then

            Dim dgv1 = DataGridViewPipes.Rows(RightClickSelectedRow).Cells(RightClickColumnNumber)
            ' BeginEdit acts on the current cell, so the current cell must be set first; True
            ' selects all of its text.
            DataGridViewPipes.CurrentCell = dgv1
            DataGridViewPipes.BeginEdit(True)

        End If

    End Sub

    Private Sub ContextMenuStripDGVPipes_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStripDGV1.Opening

        ' Only a right click is gated, so a menu opened any other way is never cancelled here.
        If e_Button = MouseButtons.Right Then
            If Not AllowRightClickColumns.Contains(RightClickColumnNumber) Then e.Cancel = True
        End If

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, HelpTopic)
    End Sub
#Region "Datagridview cell click, current cell ,cell formatting and painting events"

    ' Holds the column index to be used in multiselect
    Private Property CurrentColumn As Integer

    ''' <summary>
    ''' Three cases: a click on a remembered row selects all remembered rows again and edits the
    ''' clicked cell; a click that leaves several cells selected records that column's rows; a plain
    ''' single-cell click clears them.
    ''' </summary>
    Private Sub DataGridViewPipes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPipes.CellClick

        ' Stored rows belong to CurrentColumn, so a click in another column discards them before
        ' the checks below.
        If MultiSelectActivated = True And Not Me.CurrentColumn = e.ColumnIndex Then

            'different column selected than actual column
            MultiSelectActivated = False
            SelectedCellRows.Clear()

        End If


        ' The click may have reduced the selection, so the stored rows are selected again before
        ' editing; resetting the flag stops the next click from repeating this.
        If SelectedCellRows.Contains(e.RowIndex) And MultiSelectActivated = True Then

            For Each R In SelectedCellRows
                DataGridViewPipes.Rows(R).Cells(e.ColumnIndex).Selected = True
            Next

            MultiSelectActivated = False
            DataGridViewPipes.CurrentCell = DataGridViewPipes.Rows(e.RowIndex).Cells(e.ColumnIndex)
            DataGridViewPipes.BeginEdit(True)

        ElseIf DataGridViewPipes.SelectedCells.Count > 1 Then

            'save selected cellrow indexes
            CurrentColumn = e.ColumnIndex
            ' Cells in other columns are not recorded and duplicates are skipped; for example,
            ' selecting rows 2 to 4 in column 5 and clicking in column 5 stores 2, 3 and 4.
            For Each c In DataGridViewPipes.SelectedCells

                If c.ColumnIndex = e.ColumnIndex Then

                    If Not SelectedCellRows.Contains(c.RowIndex) Then SelectedCellRows.Add(CInt(c.RowIndex))

                End If

            Next

            MultiSelectActivated = True

        Else

            'click event for regular cell
            MultiSelectActivated = False
            SelectedCellRows.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Columns 0 to 2 keep their default display; only numeric values whose format is one of the
    ''' fixed-decimal patterns from "0" to "0.000000" are replaced, and any other format keeps the
    ''' default formatting.
    ''' </summary>
    Private Sub DataGridViewPipes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridViewPipes.CellFormatting

        ' Any exception, such as a failed conversion, is swallowed; FormattingApplied then stays
        ' unset and the grid falls back to its normal formatting.
        Try

            If e.Value Is Nothing Then
                Exit Sub

            End If

            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then Exit Sub


            If Not IsNumeric(e.Value) Then Exit Sub

            ' Every matched case overwrites this default and the Else case exits, so the 3 never
            ' reaches the output.
            Dim Places As Integer = 3

            Select Case e.CellStyle.Format

                Case "0"

                    Places = 0

                Case "0.0"

                    Places = 1

                Case "0.00"

                    Places = 2

                Case "0.000"

                    Places = 3

                Case "0.0000"

                    Places = 4

                Case "0.00000"

                    Places = 5

                Case "0.000000"

                    Places = 6

                Case Else

                    Exit Sub

            End Select

            Dim V As Double = CDbl(e.Value)

            ' "N" adds group separators, unlike the column's own pattern; for example, 1234.5678
            ' with format "0.00" gives Places 2 and "1,234.57" in a culture that groups with
            ' commas.
            Dim S As String = Math.Round(V, Places).ToString("N" & Places)
            e.Value = S
            e.FormattingApplied = True

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Same logic as the pipe grid's formatter, except that only column 0 is skipped.
    ''' </summary>
    Private Sub DataGridViewStructures_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridViewStructures.CellFormatting

        Try

            If e.Value Is Nothing Then
                Exit Sub

            End If

            If e.ColumnIndex = 0 Then Exit Sub


            If Not IsNumeric(e.Value) Then Exit Sub

            Dim Places As Integer = 3

            Select Case e.CellStyle.Format

                Case "0"

                    Places = 0

                Case "0.0"

                    Places = 1

                Case "0.00"

                    Places = 2

                Case "0.000"

                    Places = 3

                Case "0.0000"

                    Places = 4

                Case "0.00000"

                    Places = 5

                Case "0.000000"

                    Places = 6

                Case Else

                    Exit Sub

            End Select

            Dim V As Double = CDbl(e.Value)

            Dim S As String = Math.Round(V, Places).ToString("N" & Places)
            e.Value = S
            e.FormattingApplied = True

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Same logic as the pipe grid's formatter, skipping columns 0 to 2.
    ''' </summary>
    Private Sub dgAttachedPipes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgAttachedPipes.CellFormatting

        Try

            If e.Value Is Nothing Then
                Exit Sub

            End If

            If e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then Exit Sub

            If Not IsNumeric(e.Value) Then Exit Sub

            Dim Places As Integer = 3

            Select Case e.CellStyle.Format

                Case "0"

                    Places = 0

                Case "0.0"

                    Places = 1

                Case "0.00"

                    Places = 2

                Case "0.000"

                    Places = 3

                Case "0.0000"

                    Places = 4

                Case "0.00000"

                    Places = 5

                Case "0.000000"

                    Places = 6

                Case Else

                    Exit Sub

            End Select

            Dim V As Double = CDbl(e.Value)

            Dim S As String = Math.Round(V, Places).ToString("N" & Places)
            e.Value = S
            e.FormattingApplied = True

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Hides size values that do not apply to a row's shape by painting the text in the background
    ''' colour, selected or not: shape type 3 hides the diameter, and any other type hides height
    ''' and width. Rows with no shape type are drawn normally, and the cell values themselves are
    ''' unchanged.
    ''' </summary>
    Private Sub DataGridViewPipes_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DataGridViewPipes.CellPainting

        'not column header
        If e.RowIndex < 0 Then Exit Sub

        Select Case e.ColumnIndex

            Case Me.pipeEditPipeDiameterValue.Index, Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                ' The bound item's Row is resolved at run time and cast to the typed pipe-edit
                ' row.
                Dim PER As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row

                If PER.IspipeEditPipeShapeTypeNull Then Exit Sub

                If PER.pipeEditPipeShapeType = 3 Then

                    Select Case e.ColumnIndex

                        Case Me.pipeEditPipeDiameterValue.Index

                            e.CellStyle.ForeColor = e.CellStyle.BackColor
                            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor

                    End Select

                Else

                    Select Case e.ColumnIndex


                        Case Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                            e.CellStyle.ForeColor = e.CellStyle.BackColor
                            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor

                    End Select


                End If

        End Select

    End Sub

    ''' <summary>
    ''' Same hiding rule as the pipe grid; the shape type is read from the DataGridViewPipes row
    ''' with the same index, and columns are matched against the pipe grid's column indexes.
    ''' </summary>
    Private Sub dgAttachedPipes_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgAttachedPipes.CellPainting

        'not column header
        If e.RowIndex < 0 Then Exit Sub

        Select Case e.ColumnIndex

            Case Me.pipeEditPipeDiameterValue.Index, Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                Dim PER As PipeEdit.PipeEditTableRow = DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row

                If PER.IspipeEditPipeShapeTypeNull Then Exit Sub

                If PER.pipeEditPipeShapeType = 3 Then

                    Select Case e.ColumnIndex

                        Case Me.pipeEditPipeDiameterValue.Index

                            e.CellStyle.ForeColor = e.CellStyle.BackColor
                            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor

                    End Select

                Else

                    Select Case e.ColumnIndex


                        Case Me.pipeEditPipeHeightValue.Index, Me.pipeEditPipeWidthValue.Index

                            e.CellStyle.ForeColor = e.CellStyle.BackColor
                            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor

                    End Select

                End If

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Holds a part name with its binding source and drop-down data so the three travel together.
    ''' </summary>
    Public Structure DropDownBindingsStructure
        Public PartName As String
        Public BS As BindingSource
        Public DDDAta As DropDownData

    End Structure


End Class
