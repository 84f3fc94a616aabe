Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        Private PreviousValue As Object
        Public Settings_HoldGrade As String
        Public Settings_ResizeOther As String
        
        Private SizeDescriptions As New Collection
        
        Private Sub AdjustPipeEditHeightValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName <> "pipeEditPipeHeightValue" Then Return
            PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString
            NewInfo.pipeEditPipeDescription = ""
            If CDbl(NewInfo.pipeEditPipeShapeType) = 3 Then
                NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
            Else
                NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeHeightValue.ToString)
            End If
            NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue.ToString
            Dim sizeDifference As Double
            If CDbl(NewInfo.pipeEditPipeShapeType) = 3 And CDbl(PrevInfo.pipeEditPipeShapeType) = 3 Then
                sizeDifference = CDbl(NewInfo.pipeEditPipeHeightValue) - CDbl(PrevInfo.pipeEditPipeHeightValue)
            ElseIf CDbl(NewInfo.pipeEditPipeShapeType) = 3 And CDbl(PrevInfo.pipeEditPipeShapeType) <> 3 Then
                sizeDifference = CDbl(NewInfo.pipeEditPipeHeightValue) - CDbl(PrevInfo.pipeEditPipeDiameterValue)
            ElseIf CDbl(NewInfo.pipeEditPipeShapeType) <> 3 And CDbl(PrevInfo.pipeEditPipeShapeType) = 3 Then
                sizeDifference = CDbl(NewInfo.pipeEditPipeDiameterValue) - CDbl(PrevInfo.pipeEditPipeHeightValue)
            Else
                sizeDifference = CDbl(NewInfo.pipeEditPipeDiameterValue) - CDbl(PrevInfo.pipeEditPipeDiameterValue)
            End If
            If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + sizeDifference
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + sizeDifference
            ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - sizeDifference
                NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - sizeDifference
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - sizeDifference
                NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - sizeDifference
            ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (sizeDifference / 2)
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (sizeDifference / 2)
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (sizeDifference / 2)
                NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (sizeDifference / 2)
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (sizeDifference / 2)
                NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (sizeDifference / 2)
            End If
        End Sub
        
        Private Sub AdjustPipeEditStartInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName <> "pipeEditStartInvert" Then Return
            PrevInfo.pipeEditStartInvert = CType(PreviousValue, Double)
            If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                Dim diffInvert As Double = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diffInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diffInvert
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diffInvert
                NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diffInvert
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diffInvert
            Else
                'hold upstream grade
                Dim PipeSlope As Double = 0
                Dim DistanceToAdjust As Double = 0
                PipeSlope = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                DistanceToAdjust = (PipeSlope * PrevInfo.pipeEditPipeStartStructRadius)
                NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - DistanceToAdjust
                DistanceToAdjust = PipeSlope * PrevInfo.pipeEditPipeLength
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - DistanceToAdjust
                DistanceToAdjust = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + DistanceToAdjust
                DistanceToAdjust = PipeSlope * PrevInfo.pipeEditEndStructRadius
                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + DistanceToAdjust
                NewInfo.pipeEditSlope = PipeSlope * 100
            End If
        End Sub
        
        Private Sub AdjustPipeEditStartInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, _
                    ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName <> "pipeEditStartInvertProjected" Then Return
            PrevInfo.pipeEditStartInvertProjected = CType(PreviousValue, Double)
            If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                Dim diffInvert As Double = NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditStartInvertProjected
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diffInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diffInvert
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diffInvert
                NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diffInvert
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diffInvert
            Else
                'hold Upstream Grade
                Dim PipeLengthBetweenStructureCenters As Double
                Dim PipeSlope As Double = 0
                Dim DistanceToAdjust As Double = 0
                PipeLengthBetweenStructureCenters = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                PipeSlope = (NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditEndInvertProjected) / PipeLengthBetweenStructureCenters
                DistanceToAdjust = PipeSlope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius)
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvertProjected - DistanceToAdjust
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                DistanceToAdjust = PipeSlope * PrevInfo.pipeEditPipeStartStructRadius
                NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvertProjected + DistanceToAdjust
                DistanceToAdjust = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + DistanceToAdjust
                NewInfo.pipeEditSlope = PipeSlope * 100
            End If
        End Sub
        
        Private Sub AdjustEndInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName <> "pipeEditEndInvert" Then Return
            PrevInfo.pipeEditEndInvert = CType(PreviousValue, Double)
            If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                Dim diffInvert As Double = NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert
                NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diffInvert
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diffInvert
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diffInvert
                NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diffInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diffInvert
            Else
                'hold downstream grade
                Dim PipeSlope As Double = 0
                Dim DistanceToAdjust As Double = 0
                PipeSlope = (PrevInfo.pipeEditStartInvert - NewInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                DistanceToAdjust = (PipeSlope * PrevInfo.pipeEditPipeStartStructRadius)
                NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - DistanceToAdjust
                DistanceToAdjust = NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + DistanceToAdjust
                DistanceToAdjust = PipeSlope * PrevInfo.pipeEditEndStructRadius
                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + DistanceToAdjust
                NewInfo.pipeEditSlope = PipeSlope * 100
            End If
        End Sub
        
        Private Sub AdjustEndInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName <> "pipeEditEndInvertProjected" Then Return
            PrevInfo.pipeEditEndInvertProjected = CType(PreviousValue, Double)
            If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                Dim diffInvert As Double = NewInfo.pipeEditEndInvertProjected - PrevInfo.pipeEditEndInvertProjected
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diffInvert
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diffInvert
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diffInvert
                NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diffInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diffInvert
            Else
                'hold downstream Grade
                Dim PipeLengthBetweenStructureCenters As Double
                Dim PipeSlope As Double = 0
                Dim DistanceToAdjust As Double = 0
                PipeLengthBetweenStructureCenters = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                PipeSlope = (PrevInfo.pipeEditStartInvertProjected - NewInfo.pipeEditEndInvertProjected) / PipeLengthBetweenStructureCenters
                DistanceToAdjust = PipeSlope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditEndStructRadius)
                NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvertProjected + DistanceToAdjust
                DistanceToAdjust = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + DistanceToAdjust
                DistanceToAdjust = PipeSlope * PrevInfo.pipeEditEndStructRadius
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvertProjected - DistanceToAdjust
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                NewInfo.pipeEditSlope = PipeSlope * 100
            End If
        End Sub
        
        Private Sub AdjustDownstreamPipeDiameter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, _
                    ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            Select Case columnName
                Case "pipeEditPipeDiameterDropDown", "pipeEditPipeWidthValue", "pipeEditPipeHeightValue"
                    If NextRow IsNot Nothing And (Settings_ResizeOther = "Resize Downstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then PropogateSizeChange(NextRow _
                    , PrevInfo, NewInfo, "DOWNSTREAM")
                    If PrevRow IsNot Nothing And (Settings_ResizeOther = "Resize Upstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then PropogateSizeChange(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                    SetProjectedValues(Nothing)
                    SetStructureDrops()
                Case Else
                    Exit Select
            End Select
        End Sub
        
        Private Sub AdjustEndStructureDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, _
                    ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDrop" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And NextRow IsNot Nothing Then PipeDropDownStream(NextRow)
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustEndStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, _
                    ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditEndStructDropCenter" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then PipeDropDownStream(nextRow)
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustStartStructureDrop(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, _
                    ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDrop" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then HoldDifferencesProjected(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then PipeDropUpStream(PrevRow)
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, _
                    ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDropCenter" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And nextRow IsNot Nothing Then HoldDifferencesCenter(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And PrevRow IsNot Nothing Then PipeDropUpStream(PrevRow)
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Function GetNextRow(ByVal therow As PipeEditTableRow) As PipeEditTableRow
            Dim r As Integer
            For r = 0 To Rows.Count - 2
                If Rows(r).Item("pipeEditPipeLength") > 0 Then
                    If Rows(r).Item("pipeEditPipeName") = therow.pipeEditPipeName Then
                        If Rows(r + 1).Item("pipeEditPipeLength") > 0 Then
                            Return Rows(r + 1)
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Function
        
        Private Function GetPrevRow(ByVal therow As PipeEditTableRow) As PipeEditTableRow
            Dim r As Integer
            For r = Rows.Count - 1 To 1 Step -1
                If Rows(r).Item("pipeEditPipelength") > 0 Then
                    If Rows(r).Item("pipeEditPipeName") = therow.pipeEditPipeName Then
                        If Rows(r - 1).Item("pipeEditPipeLength") > 0 Then
                            Return Rows(r - 1)
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Function
        
        Public Sub ClearSizeDescriptions()
            SizeDescriptions.Clear()
        End Sub
        
        Public Sub AddSizeDescription(ByVal descriptionKey As String, ByVal sizeVal As String)
            SizeDescriptions.Add(descriptionKey, sizeVal.ToString)
        End Sub
        
        Private Function GetPipeDescriptionToMatchPipeSize(ByVal CurrentPipeSize As String) As String
            Dim val As String
            If Not SizeDescriptions.Contains(CurrentPipeSize) Then Return ""
            val = SizeDescriptions(CurrentPipeSize.ToString)
            If String.IsNullOrEmpty(val) Then
                Return ""
            Else
                Return val
            End If
        End Function
        
        Private Sub PropogateSizeChange(ByVal RowToChange As PipeEditTableRow, ByVal PrevInfo As PipeEditTableStructureRowInfo, ByVal NewInfo As PipeEditTableStructureRowInfo _
                    , ByVal DirectionToUpdate As String)
            Dim SizeChange As Boolean = False
            Dim backupOrig As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim backupForUpdating As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(backupOrig)
            'this section determines if the pipe should grow just from the size of the pipe
            If DirectionToUpdate = "UPSTREAM" And (Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM" Or Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM AND DOWNSTREAM") Then
                'If this is a rectangular pipe
                If CDbl(NewInfo.pipeEditPipeShapeType) = 3 Then
                    If NewInfo.pipeEditPipeHeightValue < backupOrig.pipeEditPipeHeightValue _
                                Or NewInfo.pipeEditPipeWidthValue < backupOrig.pipeEditPipeWidthValue Then
                        backupForUpdating.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        backupForUpdating.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        backupForUpdating.pipeEditPipeDiameterValue = backupForUpdating.pipeEditPipeHeightValue
                        backupForUpdating.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                        backupForUpdating.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
                        AdjustInvertObvertAfterResize(backupForUpdating, backupOrig)
                        SizeChange = True
                    End If
                Else
                    If NewInfo.pipeEditPipeDiameterValue < backupOrig.pipeEditPipeDiameterValue Then
                        backupForUpdating.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeWidthValue = backupForUpdating.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeHeightValue = backupForUpdating.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        backupForUpdating.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                        AdjustInvertObvertAfterResize(backupForUpdating, backupOrig)
                        SizeChange = True
                    End If
                End If
            End If
            If DirectionToUpdate = "DOWNSTREAM" And (Settings_ResizeOther.ToUpper = "RESIZE DOWNSTREAM" Or Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM AND DOWNSTREAM") Then
                'If this is a rectangular pipe
                If CDbl(NewInfo.pipeEditPipeShapeType) = 3 Then
                    If NewInfo.pipeEditPipeHeightValue > backupOrig.pipeEditPipeHeightValue _
                                Or NewInfo.pipeEditPipeWidthValue > backupOrig.pipeEditPipeWidthValue Then
                        backupForUpdating.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        backupForUpdating.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        backupForUpdating.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                        backupForUpdating.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                        backupForUpdating.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
                        AdjustInvertObvertAfterResize(backupForUpdating, backupOrig)
                        SizeChange = True
                    End If
                Else
                    If NewInfo.pipeEditPipeDiameterValue > backupOrig.pipeEditPipeDiameterValue Then
                        backupForUpdating.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeWidthValue = backupForUpdating.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeHeightValue = backupForUpdating.pipeEditPipeDiameterValue
                        backupForUpdating.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        backupForUpdating.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                        AdjustInvertObvertAfterResize(backupForUpdating, backupOrig)
                        SizeChange = True
                    End If
                End If
            End If
            
            backupForUpdating.CopyToPipeEditTableRow(RowToChange)
            
            If DirectionToUpdate = "UPSTREAM" Then
                Dim prevRowToAdjust As PipeEditTableRow
                prevRowToAdjust = GetPrevRow(RowToChange)
                If prevRowToAdjust IsNot Nothing Then
                    PropogateSizeChange(prevRowToAdjust, backupOrig, backupForUpdating, "UPSTREAM")
                End If
            End If
            If DirectionToUpdate = "DOWNSTREAM" Then
                Dim nextRowToAdjust As PipeEditTableRow
                nextRowToAdjust = GetNextRow(RowToChange)
                If nextRowToAdjust IsNot Nothing Then
                    PropogateSizeChange(nextRowToAdjust, backupOrig, backupForUpdating, "DOWNSTREAM")
                End If
            End If
        End Sub
        
    End Class
    
End Class
