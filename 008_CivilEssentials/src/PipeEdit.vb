' Keeps a table of pipe rows consistent when the user edits one cell. ColumnChanging stores the
' cell's old value in PreviousValue. ColumnChanged then snapshots the edited row into two info
' objects, runs a fixed sequence of adjustment routines that rewrite the new copy, writes that
' copy back to the row, and then updates the upstream and downstream rows. Adjacent rows share a
' structure, so the end structure of one row is the start structure of the next.
' AllowProcessRowChangedEvent gates both handlers and is off while the routines write to rows, so
' their own edits don't restart the cascade.
Imports CivilEssentials.PipeEdit

Partial Class PipeEdit
    Partial Public Class PipeEditTableDataTable

        Private Sub PipeEditTableDataTable_Initialized(sender As Object, e As EventArgs)
            ' Defaults for how edits spread. The hold-grade value is compared in upper case later,
            ' so with "Downstream" a drop-center edit leaves the pipe's elevations unchanged.
            Settings_HoldGrade = "Downstream"
            Settings_HoldDifferences = "Hold Difference"
            Settings_HoldDifferenceAmount = 0.1
            Settings_ResizePipe = "Adjust Obvert (Hold Invert)"
            Settings_ResizeOther = "Resize Upstream and Downstream"
            Settings_Slope = "Adjust End"
            Settings_Sump = "Raise And Lower"
            Settings_ShowCenter = True
            AllowProcessRowChangedEvent = True
        End Sub

        Private Sub PipeEditTableDataTable_ColumnChanging(sender As Object, e As DataColumnChangeEventArgs)
            If AllowProcessRowChangedEvent Then
                ' The value is captured before the edit is applied, because by the time
                ' ColumnChanged runs the row already holds the new value. The adjust routines read
                ' this as the old value.
                PreviousValue = e.Row(e.Column.ColumnName)
            End If
        End Sub

        Private Sub PipeEditTableDataTable_ColumnChanged(sender As Object, e As DataColumnChangeEventArgs)
            If AllowProcessRowChangedEvent Then
                Dim columnName As String = e.Column.ColumnName
                ' Edits to the part family column trigger no recalculation.
                If columnName = "pipeEditPipePartFamilyDropDown" Then Return
                Dim TempRow As PipeEditTableRow = e.Row
                Dim PrevRow As PipeEditTableRow = GetPrevRow(e.Row)
                Dim NextRow As PipeEditTableRow = GetNextRow(e.Row)
                Dim PrevInfo As New PipeEditTableStructureRowInfo
                Dim NewInfo As New PipeEditTableStructureRowInfo

                ' Every routine below writes to rows of this same table, which raises these events
                ' again. With the flag off, those nested events return at once, and the Finally
                ' restores it even if a routine throws.
                AllowProcessRowChangedEvent = False
                Try

                ' Shared structure values are mirrored to the neighbouring rows before the row is
                ' snapshotted.
                AdjustStructureChanges(columnName, TempRow, NextRow, PrevRow)
                'structure rows changed

                GetExistingData(PrevInfo, NewInfo, TempRow)
                'fill PrevInfo and NewInfo structure

                AdjustPipeEditEndStructDropCenter(columnName, PrevInfo, NewInfo, NextRow, TempRow)
                'changing End Structure Drop Center
                'adjusts Start Invert, Start Obvert and End Invert, End Obvert by change amount

                AdjustStartStructureDropCenter(columnName, PrevInfo, NewInfo, NextRow, PrevRow)

                AdjustPipeEditStartStructDrop(columnName, PrevInfo, NewInfo, NextRow, PrevRow)

                AdjustPipeEditPipeDiameterDropDown(columnName, PrevInfo, NewInfo, TempRow)
                AdjustPipeEditWidthValue(columnName, PrevInfo, NewInfo)
                AdjustPipeEditHeightValue(columnName, PrevInfo, NewInfo)

                AdjustPipeEditStartInvert(columnName, PrevInfo, NewInfo)
                AdjustPipeEditStartInvertProjected(columnName, PrevInfo, NewInfo)
                AdjustEndInvert(columnName, PrevInfo, NewInfo)
                AdjustEndInvertProjected(columnName, PrevInfo, NewInfo)
                AdjustPipeEditSlopeNoCenter(columnName, PrevInfo, NewInfo)
                AdjustPipeEditSlopeCenter(columnName, PrevInfo, NewInfo)

                HandleSump()
                ' Writes the recalculated values back into the edited row, so the row and NewInfo
                ' agree before the neighbour routines run.
                NewInfo.CopyToPipeEditTableRow(TempRow)

                AdjustDownstreamPipeDiameter(columnName, PrevInfo, NewInfo, NextRow, PrevRow)
                AdjustUpOrDownStream(columnName, PrevInfo, NewInfo, TempRow, PrevRow, NextRow)
                AdjustPipeEditEndStructDrop(columnName, PrevInfo, NewInfo, NextRow, PrevRow, TempRow)
                AdjustPipeEditEndStructDropCenter(columnName, PrevInfo, NewInfo, NextRow, TempRow)
                AdjustStartStructureDrop(columnName, NextRow, PrevRow, PrevInfo, NewInfo)
                AdjustStartStructureDropCenter(columnName, NextRow, PrevRow, PrevInfo, NewInfo)
                AdjustEndStructureDrop(columnName, PrevInfo, NewInfo, NextRow, PrevRow)
                Finally
                AllowProcessRowChangedEvent = True
                End Try
            End If
        End Sub

        Private Sub AdjustStructureChanges(ByRef columnName As String, ByRef TempRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            ' This row's start structure is the previous row's end structure, so rim, sump and
            ' diameter edits are mirrored there. The radius is half the diameter, e.g. 1.2 gives
            ' 0.6. On the first row there is no previous row, so nothing is mirrored.
            If (columnName = "pipeEditStartStructRim" Or columnName = "pipeEditStartStructSump" Or columnName = "pipeEditStartStructDiameter") And PrevRow IsNot Nothing Then
                If columnName = "pipeEditStartStructRim" Then PrevRow.pipeEditEndStructRim = TempRow.pipeEditStartStructRim
                If columnName = "pipeEditStartStructSump" Then PrevRow.pipeEditEndStructSump = TempRow.pipeEditStartStructSump
                If columnName = "pipeEditStartStructDiameter" Then
                    PrevRow.pipeEditEndStructDiameter = TempRow.pipeEditStartStructDiameter
                    PrevRow.pipeEditEndStructRadius = TempRow.pipeEditStartStructDiameter / 2
                End If
            End If
            ' The same mirroring goes downstream: end structure values become the next row's start
            ' structure. The last row has no next row.
            If (columnName = "pipeEditEndStructRim" Or columnName = "pipeEditEndStructSump" Or columnName = "pipeEditEndStructDiameter") And NextRow IsNot Nothing Then
                If columnName = "pipeEditEndStructRim" Then NextRow.pipeEditStartStructRim = TempRow.pipeEditEndStructRim
                If columnName = "pipeEditEndStructSump" Then NextRow.pipeEditStartStructSump = TempRow.pipeEditEndStructSump
                If columnName = "pipeEditEndStructDiameter" Then
                    NextRow.pipeEditStartStructDiameter = TempRow.pipeEditEndStructDiameter
                    NextRow.pipeEditStartStructRadius = TempRow.pipeEditEndStructDiameter / 2
                End If
            End If
        End Sub

        Private Sub GetExistingData(ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            ' TempRow already holds the edited value, so PrevInfo starts out as the post-edit
            ' state, and routines that need the old value patch it in from PreviousValue. NewInfo
            ' is a separate copy of it, and ByRef replaces the objects the caller passed in.
            PrevInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(TempRow)
            NewInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(PrevInfo)
        End Sub

        Private Sub AdjustPipeEditEndStructDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDropCenter" Then
                ' This restores the pre-edit value, because the snapshot was taken after the edit.
                PrevInfo.pipeEditEndStructDropCenter = PreviousValue
                ' Example: a drop center raised from 0.50 to 0.65 gives Change 0.15, and the drop
                ' rises by the same 0.15.
                Dim Change As Double = NewInfo.pipeEditEndStructDropCenter - PrevInfo.pipeEditEndStructDropCenter
                NewInfo.pipeEditEndStructDrop = PrevInfo.pipeEditEndStructDrop + Change
                ' The next row's start structure is the same physical structure, so it gets the
                ' same drop center and drop.
                If NextRow IsNot Nothing Then
                    NextRow.pipeEditStartStructDropCenter = NewInfo.pipeEditEndStructDropCenter
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop
                End If
                ' Unless grade is held downstream, every invert, obvert and projected invert at
                ' both ends moves by Change. The pipe shifts vertically with its slope unchanged,
                ' and the row is updated at once.
                If Settings_HoldGrade.ToUpper <> "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + Change
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Change
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + Change
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + Change
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Change
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + Change
                    NewInfo.CopyToPipeEditTableRow(TempRow)
                End If
            End If
        End Sub

    End Class

End Class
