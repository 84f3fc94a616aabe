' Keeps the rows of a pipe edit table consistent when a user edits one cell. ColumnChanging saves
' the cell's old value in PreviousValue, and ColumnChanged then runs a fixed sequence of
' adjustments over the edited row and its previous and next rows. A copy of the row is built,
' adjusted field by field, and written back before the calls that work on the neighbouring rows.
' AllowProcessRowChangedEvent is shared by both handlers and is switched off while the cascade
' runs. With Option Compare Text, every column-name and setting comparison here ignores case.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports System.Data
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilDataRow = Autodesk.Aec.DynamicData.DataRow
Imports Autodesk.Aec.DynamicData
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Aec.PropertyData

Partial Class PipeEdit
    Partial Class PipeEditTableDataTable
        ''' <summary>
        ''' There are default values to several settings that cause the sliding scale values to change.
        ''' </summary>
        Private Sub PipeEditTableDataTable_Initialized(sender As Object, e As EventArgs)
            Settings_HoldGrade = "Downstream"
            Settings_HoldDifferences = "Hold Difference"
            Settings_HoldDifferenceAmount = 0.1
            Settings_ResizePipe = "Adjust Obvert (Hold Invert)"
            Settings_ResizeOther = "Resize Upstream and Downstream"
            Settings_Slope = "Adjust End"
            Settings_Sump = "Raise And Lower"
            Settings_ShowCenter = True
            ' Both column handlers do nothing until this flag is True, so edits made before
            ' initialization finishes are not processed.
            AllowProcessRowChangedEvent = True
        End Sub

        Private Sub PipeEditTableDataTable_ColumnChanging(sender As Object, e As DataColumnChangeEventArgs)
            If AllowProcessRowChangedEvent = True Then
                ' Stores the cell's value from before the edit, because by the time ColumnChanged
                ' runs the row already holds the new value.
                PreviousValue = e.Row(e.Column.ColumnName)
            End If
        End Sub
        Private Sub PipeEditTableDataTable_ColumnChanged(sender As Object, e As DataColumnChangeEventArgs)
            If AllowProcessRowChangedEvent Then
                Dim TempColName As String = e.Column.ColumnName
                ' Edits to the part family column skip every adjustment below.
                If TempColName <> "pipeEditPipePartFamilyDropDown" Then
                    Dim TempRow As PipeEditTableRow = e.Row
                    Dim PrevRow As PipeEditTableRow = GetPrevRow(e.Row)
                    Dim NextRow As PipeEditTableRow = GetNextRow(e.Row)
                    Dim PrevInfo As New PipeEditTableStructureRowInfo
                    Dim NewInfo As New PipeEditTableStructureRowInfo

                    ' The adjustment calls write to this row and to its neighbours, which would
                    ' raise ColumnChanging and ColumnChanged again. Clearing the flag makes those
                    ' nested events do nothing, and the Finally block turns it back on even if an
                    ' adjustment throws.
                    AllowProcessRowChangedEvent = False
                    Try

                    AdjustStructureChanges(TempColName, TempRow, NextRow, PrevRow)

                    GetExistingData(PrevInfo, NewInfo, TempRow)
                    AdjustPipeEditEndStructDropCenter(TempColName, PrevInfo, NewInfo, NextRow, TempRow)

                    AdjustStartStructureDropCenter(TempColName, PrevInfo, NewInfo, NextRow, PrevRow)

                    AdjustPipeEditStartStructDrop(TempColName, PrevInfo, NewInfo, NextRow, PrevRow)

                    AdjustPipeEditPipeDiameterDropDown(TempColName, PrevInfo, NewInfo, TempRow)

                    AdjustPipeEditWidthValue(TempColName, PrevInfo, NewInfo)

                    AdjustPipeEditHeightValue(TempColName, PrevInfo, NewInfo)

                    AdjustPipeEditStartInvert(TempColName, PrevInfo, NewInfo)

                    AdjustPipeEditStartInvertProjected(TempColName, PrevInfo, NewInfo)

                    AdjustEndInvert(TempColName, PrevInfo, NewInfo)

                    AdjustEndInvertProjected(TempColName, PrevInfo, NewInfo)

                    AdjustPipeEditSlopeNoCenter(TempColName, PrevInfo, NewInfo)

                    AdjustPipeEditSlopeCenter(TempColName, PrevInfo, NewInfo)

                    HandleSump()
                    ' Writes the adjusted copy back to the edited row after HandleSump and before
                    ' the calls that take the neighbouring rows.
                    NewInfo.CopyToPipeEditTableRow(TempRow)

                    AdjustDownstreamPipeDiameter(TempColName, PrevInfo, NewInfo, NextRow, PrevRow)

                    AdjustUpOrDownStream(TempColName, PrevInfo, NewInfo, TempRow, PrevRow, NextRow)

                    AdjustPipeEditEndStructDrop(TempColName, PrevInfo, NewInfo, NextRow, PrevRow, TempRow)

                    AdjustPipeEditEndStructDropCenter(TempColName, PrevInfo, NewInfo, NextRow, TempRow)

                    AdjustStartStructureDrop(TempColName, NextRow, PrevRow, PrevInfo, NewInfo)

                    AdjustStartStructureDropCenter(TempColName, NextRow, PrevRow, PrevInfo, NewInfo)

                    AdjustEndStructureDrop(TempColName, PrevInfo, NewInfo, NextRow, PrevRow)

                    Finally
                    AllowProcessRowChangedEvent = True
                    End Try
                End If
            End If

        End Sub
        ''' <summary>
        ''' A pipe's start structure is the same structure as the previous row's end structure, and
        ''' its end structure is the next row's start. A rim, sump or diameter edit is therefore
        ''' copied across to the matching neighbour. For example, a start diameter of 4.0 sets the
        ''' previous row's end diameter to 4.0 and its end radius to 2.0. For the first or last
        ''' pipe, the missing neighbour is Nothing and nothing is copied.
        ''' </summary>
        Private Sub AdjustStructureChanges(ByRef columnName As String, ByRef TempRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            'start structure changes
            If (columnName = "pipeEditStartStructRim" Or
                columnName = "pipeEditStartStructSump" Or
                    columnName = "pipeEditStartStructDiameter") And
                    PrevRow IsNot Nothing Then
                If columnName = "pipeEditStartStructRim" Then
                    PrevRow.pipeEditEndStructRim = TempRow.pipeEditStartStructRim
                End If
                If columnName = "pipeEditStartStructSump" Then
                    PrevRow.pipeEditEndStructSump = TempRow.pipeEditStartStructSump
                End If
                If columnName = "pipeEditStartStructDiameter" Then
                    PrevRow.pipeEditEndStructDiameter = TempRow.pipeEditStartStructDiameter
                    PrevRow.pipeEditEndStructRadius = TempRow.pipeEditStartStructDiameter / 2.0
                End If
            End If
            'end structure changes
            If (columnName = "pipeEditEndStructRim" Or
                columnName = "pipeEditEndStructSump" Or
                    columnName = "pipeEditEndStructDiameter") And
                    NextRow IsNot Nothing Then
                If columnName = "pipeEditEndStructRim" Then
                    NextRow.pipeEditStartStructRim = TempRow.pipeEditEndStructRim
                End If
                If columnName = "pipeEditEndStructSump" Then
                    NextRow.pipeEditStartStructSump = TempRow.pipeEditEndStructSump
                End If
                If columnName = "pipeEditEndStructDiameter" Then
                    NextRow.pipeEditStartStructDiameter = TempRow.pipeEditEndStructDiameter
                    NextRow.pipeEditStartStructRadius = TempRow.pipeEditEndStructDiameter / 2.0
                End If
            End If
        End Sub
        ''' <summary>
        ''' The parameters are ByRef, so the caller's PrevInfo and NewInfo are replaced by these two
        ''' copies, and the instances created before the call are discarded.
        ''' </summary>
        Private Sub GetExistingData(ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            PrevInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(TempRow)
            ' NewInfo is copied from PrevInfo, so both start out holding the row as it is after
            ' the edit. Any field an adjustment leaves alone therefore keeps its current value.
            NewInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(PrevInfo)
        End Sub
        Private Sub AdjustPipeEditEndStructDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDropCenter" Then
                'needed the prev value
                PrevInfo.pipeEditEndStructDropCenter = CDbl(PreviousValue)
                ' The drop moves by the same amount as the drop center. For example, an old center
                ' of 0.5, a new center of 0.8 and an old drop of 1.2 give a change of 0.3 and a
                ' new drop of 1.5.
                Dim ChangeInDrop As Double = NewInfo.pipeEditEndStructDropCenter - PrevInfo.pipeEditEndStructDropCenter
                NewInfo.pipeEditEndStructDrop = PrevInfo.pipeEditEndStructDrop + ChangeInDrop
                'If we are adjusting the center drop of the end structure, we MUST be adjusting the start of the next row.
                'the drop center should be the same.
                If Not NextRow Is Nothing Then
                    ' The edited end structure is the next pipe's start structure, so that row
                    ' gets the same drop center and drop.
                    NextRow.pipeEditStartStructDropCenter = NewInfo.pipeEditEndStructDropCenter
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop
                End If
                'if the grade isn't held, everything moves with the center drop.
                If Settings_HoldGrade.ToUpper <> "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + ChangeInDrop
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + ChangeInDrop
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + ChangeInDrop
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + ChangeInDrop
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + ChangeInDrop
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + ChangeInDrop
                    'now that all of the drops have been adjusted, copy back to the row.
                    NewInfo.CopyToPipeEditTableRow(TempRow)
                End If
            End If
        End Sub
    End Class
End Class
