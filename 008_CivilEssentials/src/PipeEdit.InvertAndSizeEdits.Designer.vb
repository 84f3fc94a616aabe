Option Strict Off
Option Explicit On

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)


        Public Settings_ResizeOther As String

        Private SizeDescriptions As New Collection

        Private Sub AdjustPipeEditHeightValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditPipeHeightValue" Then

                PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString()
                NewInfo.pipeEditPipeDescription = ""
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString())
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString()
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString())
                End If
                NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue.ToString()

                Dim diff As Double
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue 'positive means pipe became larger
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue 'positive means pipe became larger
                ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue 'positive means pipe became larger
                Else
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue 'positive means pipe became larger
                End If


                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then

                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then

                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - diff
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then

                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff / 2
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff / 2
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - diff / 2
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - diff / 2
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - diff / 2
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - diff / 2

                End If
            End If
        End Sub
        Private Sub AdjustPipeEditStartInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)

            If columnName = "pipeEditStartInvert" Then
                PrevInfo.pipeEditStartInvert = PreviousValue
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    Dim diff As Double
                    diff = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert 'positive means pipe getsslightly higher
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                Else
                    Dim diff As Double = 0
                    Dim slope As Double = 0

                    slope = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                    diff = slope * PrevInfo.pipeEditPipeStartStructRadius
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - diff
                    diff = slope * PrevInfo.pipeEditPipeLength
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - diff
                    diff = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    diff = slope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditSlope = slope * 100
                End If
            End If
        End Sub
        Private Sub AdjustPipeEditStartInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)

            ' If grade does not need to be adjusted then just make the change, otherwise there is a lot more work
            If columnName = "pipeEditStartInvertProjected" Then

                PrevInfo.pipeEditStartInvertProjected = PreviousValue
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    Dim diff As Double

                    diff = NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditStartInvertProjected 'diff positive means pipe becomes higher
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                Else
                    Dim len As Double
                    Dim slope As Double = 0
                    Dim diff As Double = 0

                    len = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                    slope = (NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditEndInvertProjected) / len
                    diff = slope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius)
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvertProjected - diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    diff = slope * PrevInfo.pipeEditPipeStartStructRadius
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvertProjected + diff
                    diff = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditSlope = slope * 100
                End If
            End If
        End Sub
        Private Sub AdjustEndInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)


            ' If grade does not need to be adjusted then just make the change, otherwise there is a lot more work
            If columnName = "pipeEditEndInvert" Then
                PrevInfo.pipeEditEndInvert = PreviousValue
                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    Dim diff As Double

                    diff = NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert 'diff positive means pipe becomes higher
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                Else
                    Dim slope As Double = 0
                    Dim diff As Double = 0
                    slope = (PrevInfo.pipeEditStartInvert - NewInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                    diff = slope * PrevInfo.pipeEditPipeStartStructRadius
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - diff
                    diff = NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    diff = slope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditSlope = slope * 100
                End If
            End If
        End Sub
        Private Sub AdjustEndInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditEndInvertProjected" Then
                PrevInfo.pipeEditEndInvertProjected = PreviousValue

                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    Dim diff As Double
                    diff = NewInfo.pipeEditEndInvertProjected - PrevInfo.pipeEditEndInvertProjected 'diff positive means pipe becomes higher
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                Else
                    Dim len As Double
                    Dim slope As Double = 0
                    Dim diff As Double = 0
                    len = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                    slope = (PrevInfo.pipeEditStartInvertProjected - NewInfo.pipeEditEndInvertProjected) / len
                    diff = slope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditEndStructRadius)
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvertProjected + diff
                    diff = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    diff = slope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvertProjected - diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    NewInfo.pipeEditSlope = slope * 100

                End If

            End If
        End Sub

        Private Sub AdjustDownstreamPipeDiameter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEdit.PipeEditTableRow, ByRef PrevRow As PipeEdit.PipeEditTableRow)
            Select Case columnName
                Case "pipeEditPipeDiameterDropDown", "pipeEditPipeWidthValue", "pipeEditPipeHeightValue"


                    If NextRow IsNot Nothing And (Settings_ResizeOther = "Resize Downstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then
                        PropogateSizeChange(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                    End If
                    If PrevRow IsNot Nothing And (Settings_ResizeOther = "Resize Upstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then
                        PropogateSizeChange(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                    End If
                    SetProjectedValues(Nothing)
                    SetStructureDrops()
            End Select
        End Sub

        Private Sub AdjustEndStructureDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEdit.PipeEditTableRow, ByRef PrevRow As PipeEdit.PipeEditTableRow)
            ' adjust the grade and inverts of this pipe and adjst start og downstream pipe
            If columnName = "pipeEditEndStructDrop" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And NextRow IsNot Nothing Then
                    PipeDropDownStream(NextRow)
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then
                    HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        Private Sub AdjustEndStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEdit.PipeEditTableRow, ByRef PrevRow As PipeEdit.PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            ' adjust the grade and inverts of this pipe and adjst start og downstream pipe
            If columnName = "pipeEditEndStructDropCenter" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then
                    PipeDropDownStream(nextRow)
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then
                    HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        Private Sub AdjustStartStructureDrop(ByRef columnName As String, ByRef nextRow As PipeEdit.PipeEditTableRow, ByRef PrevRow As PipeEdit.PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDrop" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then
                    HoldDifferencesProjected(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then
                    PipeDropUpStream(PrevRow)
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEdit.PipeEditTableRow, ByRef PrevRow As PipeEdit.PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDropCenter" Then

                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then

                    HoldDifferencesCenter(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")

                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then
                    PipeDropUpStream(PrevRow)
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        Private Function GetNextRow(therow As PipeEdit.PipeEditTableRow) As PipeEdit.PipeEditTableRow
            Dim rowCounter As Integer
            For rowCounter = 0 To Me.Rows.Count - 2  ' Rows.Count-2 because we want to stop before the last row
                If Me.Rows(rowCounter).Item("pipeEditPipeLength") > 0 AndAlso Me.Rows(rowCounter).Item("pipeEditPipeName") = therow.pipeEditPipeName Then
                    If Me.Rows(rowCounter + 1).Item("pipeEditPipeLength") > 0 Then
                        Return CType(Me.Rows(rowCounter + 1), PipeEdit.PipeEditTableRow)
                    End If
                End If

            Next
            Return Nothing

        End Function
        Private Function GetPrevRow(therow As PipeEdit.PipeEditTableRow) As PipeEdit.PipeEditTableRow
            Dim rowCounter As Integer
            For rowCounter = Me.Rows.Count - 1 To 1 Step -1
                If Me.Rows(rowCounter).Item("pipeEditPipelength") > 0 AndAlso Me.Rows(rowCounter).Item("pipeEditPipeName") = therow.pipeEditPipeName Then
                    If Me.Rows(rowCounter - 1).Item("pipeEditPipeLength") > 0 Then
                        Return CType(Me.Rows(rowCounter - 1), PipeEdit.PipeEditTableRow)
                    End If
                End If

            Next
            Return Nothing

        End Function
        Public Sub ClearSizeDescriptions()
            SizeDescriptions.Clear()
        End Sub
        Public Sub AddSizeDescription(descriptionKey As String, sizeVal As String)
            SizeDescriptions.Add(descriptionKey, sizeVal.ToString)
        End Sub
        Private Function GetPipeDescriptionToMatchPipeSize(CurrentPipeSize As String) As String
            If Not SizeDescriptions.Contains(CurrentPipeSize) Then Return ""
            Dim PipeDescription As String = CType(SizeDescriptions.Item(CurrentPipeSize.ToString), String)
            If String.IsNullOrEmpty(PipeDescription) Then Return ""
            Return PipeDescription
        End Function
        Private Sub PropogateSizeChange(RowToChange As PipeEditTableRow, PrevInfo As PipeEditTableStructureRowInfo, NewInfo As PipeEditTableStructureRowInfo, DirectionToUpdate As String)

            Dim OriginalInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim UpdatedInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OriginalInfo)
            If DirectionToUpdate = "UPSTREAM" And (Settings_ResizeOther.ToUpper() = "RESIZE UPSTREAM" Or Settings_ResizeOther.ToUpper() = "RESIZE UPSTREAM AND DOWNSTREAM") Then
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    If Val(NewInfo.pipeEditPipeHeightValue) < Val(OriginalInfo.pipeEditPipeHeightValue) Or Val(NewInfo.pipeEditPipeWidthValue) < Val(OriginalInfo.pipeEditPipeWidthValue) Then
                        UpdatedInfo.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        UpdatedInfo.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        UpdatedInfo.pipeEditPipeDiameterValue = UpdatedInfo.pipeEditPipeHeightValue
                        UpdatedInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString())
                        UpdatedInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString()
                        AdjustInvertObvertAfterResize(UpdatedInfo, OriginalInfo)
                    End If
                Else
                    If Val(NewInfo.pipeEditPipeDiameterValue) < Val(OriginalInfo.pipeEditPipeDiameterValue) Then
                        UpdatedInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeWidthValue = UpdatedInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeHeightValue = UpdatedInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        UpdatedInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString())
                        AdjustInvertObvertAfterResize(UpdatedInfo, OriginalInfo)
                    End If
                End If
            End If

            If DirectionToUpdate = "DOWNSTREAM" And (Settings_ResizeOther.ToUpper() = "RESIZE DOWNSTREAM" Or Settings_ResizeOther.ToUpper() = "RESIZE UPSTREAM AND DOWNSTREAM") Then
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    If Val(NewInfo.pipeEditPipeHeightValue) > Val(OriginalInfo.pipeEditPipeHeightValue) Or Val(NewInfo.pipeEditPipeWidthValue) > Val(OriginalInfo.pipeEditPipeWidthValue) Then
                        UpdatedInfo.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        UpdatedInfo.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        UpdatedInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                        UpdatedInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString())
                        UpdatedInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString() + "x" + NewInfo.pipeEditPipeHeightValue.ToString()
                        AdjustInvertObvertAfterResize(UpdatedInfo, OriginalInfo)
                    End If
                Else
                    If Val(NewInfo.pipeEditPipeDiameterValue) > Val(OriginalInfo.pipeEditPipeDiameterValue) Then
                        UpdatedInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeWidthValue = UpdatedInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeHeightValue = UpdatedInfo.pipeEditPipeDiameterValue
                        UpdatedInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        UpdatedInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString())
                        AdjustInvertObvertAfterResize(UpdatedInfo, OriginalInfo)
                    End If
                End If
            End If
            ' changing the size of the pipe should not affect the projected or interior invert of the pipe being resized
            UpdatedInfo.CopyToPipeEditTableRow(RowToChange)
            If DirectionToUpdate = "UPSTREAM" Then
                Dim prevRow As PipeEditTableRow = GetPrevRow(RowToChange)
                If prevRow IsNot Nothing Then PropogateSizeChange(prevRow, OriginalInfo, UpdatedInfo, "UPSTREAM")
            End If
            If DirectionToUpdate = "DOWNSTREAM" Then
                Dim nextRow As PipeEditTableRow = GetNextRow(RowToChange)
                If nextRow IsNot Nothing Then PropogateSizeChange(nextRow, OriginalInfo, UpdatedInfo, "DOWNSTREAM")
            End If
        End Sub
    End Class


End Class
