' Hides the size values that do not apply to a pipe's shape in the attached-pipes grid. It does
' this by painting their text in the cell's background colour, for both normal and selected
' states. It also declares a structure that groups a part name, a binding source and drop-down
' data.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    Private Sub dgAttachedPipes_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgAttachedPipes.CellPainting

        ' Header cells have a row index of -1 and are skipped.
        If e.RowIndex < 0 Then Exit Sub


        Select Case e.ColumnIndex
            Case pipeEditPipeDiameterValue.Index, pipeEditPipeHeightValue.Index, pipeEditPipeWidthValue.Index
                Dim Row = DataGridViewPipes.Rows(e.RowIndex).DataBoundItem.Row
                Dim pipeSource = DirectCast(Row, PipeEdit.PipeEditTableRow)
                ' With no shape type set, all three size cells keep their normal colours.
                If pipeSource.IspipeEditPipeShapeTypeNull = True Then Exit Sub
                ' Shape type 3 hides only the diameter. Any other type, for example 1, hides
                ' height and width and leaves the diameter visible.
                If pipeSource.pipeEditPipeShapeType = 3 Then
                    If e.ColumnIndex = pipeEditPipeDiameterValue.Index Then
                        e.CellStyle.ForeColor = e.CellStyle.BackColor
                        e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                    End If
                Else
                    Select Case e.ColumnIndex
                        Case pipeEditPipeHeightValue.Index, pipeEditPipeWidthValue.Index
                            e.CellStyle.ForeColor = e.CellStyle.BackColor
                            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                    End Select
                End If
        End Select
    End Sub

    Structure DropDownBindingsStructure
        Public PartName As String
        Public BS As BindingSource
        Public DDDAta As DropDownData
    End Structure

End Class
