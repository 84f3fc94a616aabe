Option Compare Text

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        Private PreviousValue As Object
        
        Public Settings_HoldGrade As String

        Public Settings_ResizePipe As String

        Public Settings_ResizeOther As String
        
        Private SizeDescriptions As New Collection
        
        Private Sub AdjustPipeEditHeightValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            'This sub handles resizing the pipe
            If columnName = "pipeEditPipeHeightValue" Then 'TEST PIPE HEIGHT VALUE
                '-Store the previous height value
                PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString
                '-Set pipe description assignment to blank
                NewInfo.pipeEditPipeDescription = ""
                '-If the pipe is Rectangular
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
                Else
                    'If the pipe is NOT a rectangular
                    '-Update the pipe description
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeHeightValue.ToString)
                End If

                '- Run checks here-
                NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue.ToString
                Dim DiameterDifference As Double
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    DiameterDifference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And Not PrevInfo.pipeEditPipeShapeType = 3 Then
                    DiameterDifference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf Not NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    DiameterDifference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else
                    DiameterDifference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
                End If
                '-Remove or Add any difference to to the Invert or Obvert depending on settings                
                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + DiameterDifference
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + DiameterDifference
                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - DiameterDifference
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - DiameterDifference
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - DiameterDifference
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - DiameterDifference
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (DiameterDifference / 2)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (DiameterDifference / 2)

                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (DiameterDifference / 2)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (DiameterDifference / 2)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (DiameterDifference / 2)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (DiameterDifference / 2)
                End If
            End If
        End Sub
        
        Private Sub AdjustPipeEditStartInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartInvert" Then 'TEST START INVERT VALUE
                PrevInfo.pipeEditStartInvert = PreviousValue
                '-Test if we are holding the downstream grade
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    'Hold the downstream grade
                    Dim InvertDifference As Double
                    InvertDifference = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert)
                    '-Adjust the projected values
                    NewInfo.pipeEditStartInvertProjected = (PrevInfo.pipeEditStartInvertProjected + InvertDifference)

                    '-Adjust the Start and End Obverts
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + InvertDifference
                    '-Adjust the End Values 
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + InvertDifference
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + InvertDifference
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + InvertDifference
                Else
                    'Hold the upstream grade
                    '-Make rise / run change to cal slope
                    Dim NewSlope As Double = 0
                    Dim Drop As Double = 0

                    NewSlope = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                    Drop = NewSlope * PrevInfo.pipeEditPipeStartStructRadius
                    '-Apply slope and change to projections
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - Drop
                    Drop = NewSlope * PrevInfo.pipeEditPipeLength
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - Drop

                    Drop = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert)
                    '-Shift start obvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Drop

                    Drop = NewSlope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + Drop
                    NewInfo.pipeEditSlope = (NewSlope * 100)
                End If
            End If
        End Sub
        
        Private Sub AdjustPipeEditStartInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartInvertProjected" Then 'TEST START INVERT PROJECTED
                PrevInfo.pipeEditStartInvertProjected = PreviousValue
                '-Test if we are holding the downstream grade
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    'Hold the downstream grade
                    Dim InvertDifference As Double
                    InvertDifference = (NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditStartInvertProjected)

                    '-Adjust the start and end inverts
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + InvertDifference
                    '-Adjust the Start and End Obverts
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + InvertDifference
                    '-Adjust the End Values 
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + InvertDifference
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + InvertDifference
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + InvertDifference
                Else
                    'Hold the upstream grade
                    Dim NewSlope As Double = 0
                    Dim Drop As Double = 0
                    Dim tempval As Double = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                    NewSlope = (NewInfo.pipeEditStartInvertProjected - PrevInfo.pipeEditEndInvertProjected) / tempval
                    Drop = NewSlope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius)

                    '-Apply slope and change to projections
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvertProjected - Drop
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    Drop = NewSlope * PrevInfo.pipeEditPipeStartStructRadius
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvertProjected + Drop
                    Drop = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert

                    '-Shift start obvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Drop
                    NewInfo.pipeEditSlope = (NewSlope * 100)
                End If
            End If
        End Sub
        
        Private Sub AdjustEndInvert(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditEndInvert" Then 'TEST END INVERT VALUE
                PrevInfo.pipeEditEndInvert = PreviousValue
                '-Test if we are holding the Upstream grade
                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    'Hold the upstream grade
                    Dim InvertDifference As Double
                    InvertDifference = (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    '-Adjust the projected values
                    NewInfo.pipeEditEndInvertProjected = (PrevInfo.pipeEditEndInvertProjected + InvertDifference)

                    '-Adjust the Start and End Obverts
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + InvertDifference
                    '-Adjust the Start Values 
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + InvertDifference
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + InvertDifference
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + InvertDifference
                Else
                    'Hold the Downstream grade
                    '-Make rise / run change to cal slope
                    Dim NewSlope As Double = 0
                    Dim Drop As Double = 0
                    NewSlope = (PrevInfo.pipeEditStartInvert - NewInfo.pipeEditEndInvert) / PrevInfo.pipeEditPipeLength
                    Drop = NewSlope * PrevInfo.pipeEditPipeStartStructRadius
                    '-Apply slope and change to projections
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - Drop

                    Drop = (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    '-Shift end obvert
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Drop

                    Drop = NewSlope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + Drop
                    NewInfo.pipeEditSlope = (NewSlope * 100)
                End If
            End If
        End Sub
        
        Private Sub AdjustEndInvertProjected(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditEndInvertProjected" Then 'TEST END INVERT PROJECTED
                PrevInfo.pipeEditEndInvertProjected = PreviousValue
                '-Test if we are holding the upstream grade
                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    'Hold the upstream grade
                    Dim InvertDifference As Double
                    InvertDifference = (NewInfo.pipeEditEndInvertProjected - PrevInfo.pipeEditEndInvertProjected)

                    '-Adjust the start and end inverts
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + InvertDifference
                    '-Adjust the Start and End Obverts
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + InvertDifference
                    '-Adjust the Start Values 
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + InvertDifference
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + InvertDifference
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + InvertDifference


                Else
                    'Hold the downstream grade
                    Dim NewSlope As Double = 0
                    Dim Drop As Double = 0
                    Dim tempval As Double = PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditPipeStartStructRadius - PrevInfo.pipeEditEndStructRadius
                    NewSlope = (PrevInfo.pipeEditStartInvertProjected - NewInfo.pipeEditEndInvertProjected) / tempval
                    Drop = NewSlope * (PrevInfo.pipeEditPipeLength - PrevInfo.pipeEditEndStructRadius)
                    '-Apply slope and change to projections
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvertProjected + Drop
                    Drop = NewInfo.pipeEditStartInvert - PrevInfo.pipeEditStartInvert
                    '-Shift start obvert
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Drop
                    Drop = NewSlope * PrevInfo.pipeEditEndStructRadius
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvertProjected - Drop
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (NewInfo.pipeEditEndInvert - PrevInfo.pipeEditEndInvert)
                    NewInfo.pipeEditSlope = (NewSlope * 100)
                End If
            End If
        End Sub
        
        Private Sub AdjustDownstreamPipeDiameter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            Select Case columnName
                Case "pipeEditPipeDiameterDropDown", "pipeEditPipeWidthValue", "pipeEditPipeHeightValue"
                    'TEST PIPE DIAMETER DROP DOWN VALUE
                    If Not NextRow Is Nothing And (Settings_ResizeOther = "Resize Downstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then
                        PropogateSizeChange(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                    End If
                    If Not PrevRow Is Nothing And (Settings_ResizeOther = "Resize Upstream" Or Settings_ResizeOther = "Resize Upstream and Downstream") Then
                        PropogateSizeChange(PrevRow, PrevInfo, NewInfo, "UPSTREAM")

                    End If
                    SetProjectedValues(Nothing)
                    SetStructureDrops()

            End Select
        End Sub
        
        Private Sub AdjustEndStructureDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDrop" Then
                'TEST END STRUCTURE DROP
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And Not NextRow Is Nothing Then
                    PipeDropDownStream(NextRow)
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And Not PrevRow Is Nothing Then
                    HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustEndStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditEndStructDropCenter" Then 'TEST END STRUCTURE DROP CENTER
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And Not nextRow Is Nothing Then

                    PipeDropDownStream(nextRow)
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And Not PrevRow Is Nothing Then
                    HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")

                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustStartStructureDrop(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDrop" Then 'TEST START STRUCTURE DROP
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And Not nextRow Is Nothing Then
                    HoldDifferencesProjected(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And Not PrevRow Is Nothing Then
                    PipeDropUpStream(PrevRow)
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef nextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditStartStructDropCenter" Then 'TEST START STRUCTURE DROP CENTER
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" And Not nextRow Is Nothing Then
                    HoldDifferencesCenter(nextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" And Not PrevRow Is Nothing Then
                    PipeDropUpStream(PrevRow)
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
            End If
        End Sub
        
        Private Function GetNextRow(ByVal therow As PipeEditTableRow) As PipeEditTableRow
            For i = 0 To Me.Rows.Count - 2
                If Me.Rows(i)("pipeEditPipeLength") > 0 Then
                    If Me.Rows(i)("pipeEditPipeName") = therow.pipeEditPipeName Then
                        If Me.Rows(i + 1)("pipeEditPipeLength") > 0 Then
                            Return Me.Rows(i + 1)
                        End If
                    End If
                End If

            Next
            Return Nothing
        End Function
        
        Private Function GetPrevRow(ByVal therow As PipeEditTableRow) As PipeEditTableRow

            For i = Me.Rows.Count - 1 To 1 Step -1
                If Me.Rows(i)("pipeEditPipelength") > 0 Then
                    If Me.Rows(i)("pipeEditPipeName") = therow.pipeEditPipeName Then
                        If Me.Rows(i - 1)("pipeEditPipeLength") > 0 Then
                            Return Me.Rows(i - 1)
                        End If
                    End If

                End If

            Next

            Return Nothing
        End Function
        
        Public Sub ClearSizeDescriptions()
            SizeDescriptions.Clear()
        End Sub
        
        ''' <summary>
        ''' Adds a key value pair to a collection used to search for pipe size description values
        ''' </summary>
        Public Sub AddSizeDescription(ByVal descriptionKey As String, ByVal sizeVal As String)
            ' Attempt to add key value pair to list of size descriptions
            SizeDescriptions.Add(descriptionKey, sizeVal.ToString)
        End Sub
        
        Private Function GetPipeDescriptionToMatchPipeSize(ByVal CurrentPipeSize As String) As String
            ' Check list of size descriptions for the current pipe size
            If Not SizeDescriptions.Contains(CurrentPipeSize) Then Return ""

            ' Assign pipeDescription to matching value
            Dim pipeDescription As String = SizeDescriptions.Item(CurrentPipeSize.ToString)
            If String.IsNullOrEmpty(pipeDescription) Then Return ""
            Return pipeDescription
        End Function
        
        Private Sub PropogateSizeChange(ByVal RowToChange As PipeEditTableRow, ByVal PrevInfo As PipeEditTableStructureRowInfo, ByVal NewInfo As PipeEditTableStructureRowInfo, ByVal DirectionToUpdate As String)
            Dim prevInfo_row As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim newInfo_row As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(prevInfo_row)
            If DirectionToUpdate = "UPSTREAM" And (Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM" Or Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM AND DOWNSTREAM") Then

                If NewInfo.pipeEditPipeShapeType = 3 Then
                    If Val(NewInfo.pipeEditPipeHeightValue) < Val(prevInfo_row.pipeEditPipeHeightValue) Or Val(NewInfo.pipeEditPipeWidthValue) < Val(prevInfo_row.pipeEditPipeWidthValue) Then
                        newInfo_row.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        newInfo_row.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        newInfo_row.pipeEditPipeDiameterValue = newInfo_row.pipeEditPipeHeightValue
                        newInfo_row.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                        newInfo_row.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
                        AdjustInvertObvertAfterResize(newInfo_row, prevInfo_row)
                    End If
                Else
                    If Val(NewInfo.pipeEditPipeDiameterValue) < Val(prevInfo_row.pipeEditPipeDiameterValue) Then
                        newInfo_row.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeWidthValue = newInfo_row.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeHeightValue = newInfo_row.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        newInfo_row.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                        AdjustInvertObvertAfterResize(newInfo_row, prevInfo_row)
                    End If
                End If
            End If
            If DirectionToUpdate = "DOWNSTREAM" And (Settings_ResizeOther.ToUpper = "RESIZE DOWNSTREAM" Or Settings_ResizeOther.ToUpper = "RESIZE UPSTREAM AND DOWNSTREAM") Then
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    If Val(NewInfo.pipeEditPipeHeightValue) > Val(prevInfo_row.pipeEditPipeHeightValue) Or Val(NewInfo.pipeEditPipeWidthValue) > Val(prevInfo_row.pipeEditPipeWidthValue) Then
                        newInfo_row.pipeEditPipeHeightValue = NewInfo.pipeEditPipeHeightValue
                        newInfo_row.pipeEditPipeWidthValue = NewInfo.pipeEditPipeWidthValue
                        newInfo_row.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                        newInfo_row.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString)
                        newInfo_row.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString & "x" & NewInfo.pipeEditPipeHeightValue.ToString
                        AdjustInvertObvertAfterResize(newInfo_row, prevInfo_row)
                    End If
                Else
                    If Val(NewInfo.pipeEditPipeDiameterValue) > Val(prevInfo_row.pipeEditPipeDiameterValue) Then
                        newInfo_row.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeWidthValue = newInfo_row.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeHeightValue = newInfo_row.pipeEditPipeDiameterValue
                        newInfo_row.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterDropDown
                        newInfo_row.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                        AdjustInvertObvertAfterResize(newInfo_row, prevInfo_row)
                    End If
                End If
            End If
            newInfo_row.CopyToPipeEditTableRow(RowToChange)
            If DirectionToUpdate = "UPSTREAM" Then
                Dim prevrow As PipeEditTableRow = GetPrevRow(RowToChange)
                If prevrow IsNot Nothing Then
                    PropogateSizeChange(prevrow, prevInfo_row, newInfo_row, "UPSTREAM")
                End If

            End If
            If DirectionToUpdate = "DOWNSTREAM" Then
                Dim nextRow As PipeEditTableRow = GetNextRow(RowToChange)
                If nextRow IsNot Nothing Then
                    PropogateSizeChange(nextRow, prevInfo_row, newInfo_row, "DOWNSTREAM")

                End If
            End If
        End Sub
    End Class
    
End Class
