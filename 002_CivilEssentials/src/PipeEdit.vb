Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials.Civil_Essentials
Imports CivilEssentialsLicense

#Region "Create table data"

Partial Public Class PipeEdit

    Partial Class PipeEditTableDataTable

        Private Sub PipeEditTableDataTable_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
            ' HoldGrade is compared in uppercase against "DOWNSTREAM". Any other value takes
            ' the upstream branch.
            Settings_HoldGrade = "Downstream"
            Settings_HoldDifferences = "Hold Difference"
            Settings_HoldDifferenceAmount = 0.1
            Settings_ResizePipe = "Adjust Obvert (Hold Invert)"
            Settings_ResizeOther = "Resize Upstream and Downstream"
            Settings_Slope = "Adjust End"
            Settings_Sump = "Raise And Lower"
            Settings_ShowCenter = True
            ' Column change processing starts only after the defaults above are set.
            AllowProcessRowChangedEvent = True
        End Sub

        Private Sub PipeEditTableDataTable_ColumnChanging(sender As Object, e As DataColumnChangeEventArgs) Handles Me.ColumnChanging
            If AllowProcessRowChangedEvent = True Then
                ' ColumnChanging runs before the new value is stored, so this is the only
                ' point where the old value can be read. It is captured only while processing
                ' is enabled, so writes made by the adjust steps never overwrite it.
                PreviousValue = e.Row(e.Column.ColumnName)
            End If
        End Sub

        Private Sub PipeEditTableDataTable_ColumnChanged(sender As Object, e As DataColumnChangeEventArgs) Handles Me.ColumnChanged
            ' The adjust steps write to rows of this same table, which raises ColumnChanged
            ' again. This guard stops those writes from starting another round of adjustments.
            If Not AllowProcessRowChangedEvent Then Exit Sub

            Dim columnName = e.Column.ColumnName
            Select Case columnName
                ' Changing the part family does not move any elevations, so no adjustments are
                ' made for it.
                Case "pipeEditPipePartFamilyDropDown"
                    Exit Sub
            End Select

            ' The neighbouring rows are looked up before processing is disabled. PrevRow or
            ' NextRow is Nothing at the ends of a run.
            Dim TempRow As PipeEditTableRow = e.Row ' this the row that changed
            Dim PrevRow = GetPrevRow(e.Row) ' the row before the row that changed
            Dim NextRow = GetNextRow(e.Row) ' the row after the row that changed

            Dim PrevInfo As New PipeEditTableStructureRowInfo
            Dim NewInfo As New PipeEditTableStructureRowInfo

            ' Disable the processing of any events while processing a column change
            AllowProcessRowChangedEvent = False
            Try

            AdjustStructureChanges(columnName, TempRow, NextRow, PrevRow)

            ' The snapshot is taken after the edit, so for the edited column PrevInfo holds
            ' the new value. Any step that needs the old value must use PreviousValue.
            GetExistingData(PrevInfo, NewInfo, TempRow)
            AdjustPipeEditEndStructDropCenter(columnName, PrevInfo, NewInfo, NextRow, TempRow)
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
            ' NewInfo is written back to the edited row here. Steps after this point read
            ' NewInfo to update the neighbouring rows.
            NewInfo.CopyToPipeEditTableRow(TempRow)
            AdjustDownstreamPipeDiameter(columnName, PrevInfo, NewInfo, NextRow, PrevRow)
            AdjustUpOrDownStream(columnName, PrevInfo, NewInfo, TempRow, PrevRow, NextRow)
            AdjustPipeEditEndStructDrop(columnName, PrevInfo, NewInfo, NextRow, PrevRow, TempRow)
            AdjustPipeEditEndStructDropCenter(columnName, PrevInfo, NewInfo, NextRow, TempRow)
            AdjustStartStructureDrop(columnName, NextRow, PrevRow, PrevInfo, NewInfo)
            AdjustStartStructureDropCenter(columnName, NextRow, PrevRow, PrevInfo, NewInfo)
            AdjustEndStructureDrop(columnName, PrevInfo, NewInfo, NextRow, PrevRow)


            Finally
            ' You can not have any two row property changing events at the same time
            ' This is because it will cause the event to continously fire setting off the deadlock
            ' So, 1st disable the event, making the change should not set off another event
            ' 2nd after the event is done make sure you enable the event again so you konw the downstream changes will fire 
            AllowProcessRowChangedEvent = True
            End Try
        End Sub

        Private Sub AdjustStructureChanges(ByRef columnName As String, ByRef TempRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            ' This will handle all the structure changes. Most of the time you will have structures above and below the pipe. 
            ' You have to adjust the start struture and the end structure so that they are always syncronized
            If (columnName = "pipeEditStartStructRim" Or columnName = "pipeEditStartStructSump" Or columnName = "pipeEditStartStructDiameter") And PrevRow IsNot Nothing Then
                ' This row's start structure is the previous row's end structure, so the
                ' edited value is mirrored there. The first row has no previous row, so
                ' nothing is mirrored for it.
                If columnName = "pipeEditStartStructRim" Then PrevRow.pipeEditEndStructRim = TempRow.pipeEditStartStructRim
                If columnName = "pipeEditStartStructSump" Then PrevRow.pipeEditEndStructSump = TempRow.pipeEditStartStructSump
                If columnName = "pipeEditStartStructDiameter" Then
                    PrevRow.pipeEditEndStructDiameter = TempRow.pipeEditStartStructDiameter
                    ' The radius is always kept at half the diameter. For example, a diameter
                    ' of 1.2 gives a radius of 0.6.
                    PrevRow.pipeEditEndStructRadius = CDbl(TempRow.pipeEditStartStructDiameter / 2)
                End If
            End If
            ' This row's end structure is the next row's start structure. The last row has no
            ' next row, so nothing is mirrored for it.
            If (columnName = "pipeEditEndStructRim" Or columnName = "pipeEditEndStructSump" Or columnName = "pipeEditEndStructDiameter") And NextRow IsNot Nothing Then
                If columnName = "pipeEditEndStructRim" Then NextRow.pipeEditStartStructRim = TempRow.pipeEditEndStructRim
                If columnName = "pipeEditEndStructSump" Then NextRow.pipeEditStartStructSump = TempRow.pipeEditEndStructSump
                If columnName = "pipeEditEndStructDiameter" Then
                    NextRow.pipeEditStartStructDiameter = TempRow.pipeEditEndStructDiameter
                    NextRow.pipeEditStartStructRadius = CDbl(TempRow.pipeEditEndStructDiameter / 2)
                End If
            End If
        End Sub

        Private Sub GetExistingData(ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            ' This section will get the data from the pipeEditTable and put it in an object. This will make it so we
            ' don't have to keep going back to the table (slow) to get and set the values. 
            ' we copy the prevIinfo to the NewInfo object because the new object may change and we need the hold the 
            ' original value to make changes. 
            PrevInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(TempRow)
            NewInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(PrevInfo)
        End Sub

        Private Sub AdjustPipeEditEndStructDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)
            ' If you changed the end invert, Either upstream Inverts or the downstream Inverts will need to be adjusted. 
            ' In the case of Resize upstream, Adjust Upstream, Adjust Upstream and maybe upstream pipe dia, If the grade is held downstream, then you only need to adjust the end invert. 
            ' If the grade is held, then you have to adjust the downstream inverts also. 

            ' if the end invert changed
            If columnName = "pipeEditEndStructDropCenter" Then
                ' PrevInfo was copied from the row after the edit was stored, so it already
                ' holds the new value. Without restoring the value captured in ColumnChanging,
                ' dropIncrement would always be zero.
                PrevInfo.pipeEditEndStructDropCenter = PreviousValue ' This is here for when the new invert is the same as the old invert, we will need the previous value to make sure there is no change
                ' For example, if the old drop is 0.30 and the new drop is 0.45, the increment
                ' is 0.15, and the end drop rises by the same 0.15.
                Dim dropIncrement As Double = NewInfo.pipeEditEndStructDropCenter - PrevInfo.pipeEditEndStructDropCenter
                ' Set the end row drop to show the increment
                NewInfo.pipeEditEndStructDrop = PrevInfo.pipeEditEndStructDrop + dropIncrement
                ' Set the next Start Structure Invert = End Structure Invert
                If NextRow IsNot Nothing Then
                    ' The next row's start structure is the same structure as this row's end
                    ' structure, so its drop values must stay equal to these.
                    NextRow.pipeEditStartStructDropCenter = NewInfo.pipeEditEndStructDropCenter
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop
                End If
                ' -----------------------------------------------------
                ' The changes when the holdGrade is set to Downstream
                ' -----------------------------------------------------
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    ' This is the only data point that changes when the endInvert changes but the grade is held downstream
                    ' We by pass all the other changes because they are dependant on the end invert change. 
                    ' -----------------------------------------------------
                    ' The changes when the holdGrade is set to Upstream
                    ' -----------------------------------------------------
                    '  PipeEditEndStructDropCenter is changed 
                    '  PipeEditstartStructDropCenter is changed to the same
                    '  PipeEditEndInvert has to be changed
                    '  PipeEditEndObvert has to be changed
                    '  PipeEditEndInvertProjected has to be Changed 
                Else
                    ' Change all the rest of the end invert things nd the start invert of the next row. 
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + dropIncrement
                    ' When grade is not held downstream, both ends of the pipe shift by the
                    ' same increment, so the slope is unchanged. For example, inverts of
                    ' 100.00 and 99.50 with an increment of -0.20 become 99.80 and 99.30.
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + dropIncrement
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + dropIncrement
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + dropIncrement
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + dropIncrement
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + dropIncrement
                    ' Copy the data to the Grid value. 
                    NewInfo.CopyToPipeEditTableRow(TempRow)
                End If
            End If
        End Sub


    End Class

#End Region

End Class
