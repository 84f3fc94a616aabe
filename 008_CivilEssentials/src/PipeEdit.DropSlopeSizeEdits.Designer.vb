Imports Autodesk
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        Private PreviousValue As Object

        Public Settings_HoldGrade As String
        Public Settings_ResizePipe As String
        Public Settings_Slope As String
        Public Settings_ShowCenter As Boolean

#Region "Helper Subs: Show Center or Not"

        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            If columnName = "pipeEditStartStructDropCenter" Then
                PrevInfo.pipeEditStartStructDropCenter = CType(PreviousValue, Double)
                Dim Diff As Double = PrevInfo.pipeEditStartStructDropCenter - NewInfo.pipeEditStartStructDropCenter
                NewInfo.pipeEditStartStructDrop = PrevInfo.pipeEditStartStructDrop - Diff
                If PrevRow IsNot Nothing Then
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + Diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + Diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + Diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + Diff
                End If
            End If
        End Sub

        Private Sub AdjustPipeEditStartStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            If columnName = "pipeEditStartStructDrop" Then
                PrevInfo.pipeEditStartStructDrop = CType(PreviousValue, Double)
                Dim Diff As Double = PrevInfo.pipeEditStartStructDrop - NewInfo.pipeEditStartStructDrop
                If PrevRow IsNot Nothing Then
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + Diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + Diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + Diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + Diff
                End If
            End If
        End Sub

        Private Sub AdjustPipeEditEndStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef prevRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDrop" Then
                PrevInfo.pipeEditEndStructDrop = CType(PreviousValue, Double)
                Dim Diff As Double = NewInfo.pipeEditEndStructDrop - PrevInfo.pipeEditEndStructDrop
                If NextRow IsNot Nothing Then
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop
                End If
                If Settings_HoldGrade.ToUpper <> "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + Diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + Diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + Diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + Diff

                    NewInfo.CopyToPipeEditTableRow(TempRow)
                End If
            End If
        End Sub

        Private Sub AdjustPipeEditSlopeNoCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditSlope" And Settings_ShowCenter = False Then
                PrevInfo.pipeEditSlope = CType(PreviousValue, Double)
                Dim CalculatedSlope As Double = NewInfo.pipeEditSlope / 100
                If Settings_Slope.ToUpper = "ADJUST START" Then
                    Dim CalculatedInvert As Double = (PrevInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * CalculatedSlope))
                    Dim Diffence As Double = PrevInfo.pipeEditEndInvertProjected - CalculatedInvert
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + Diffence
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * CalculatedSlope)
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * CalculatedSlope)
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * CalculatedSlope)
                Else
                    Dim CalculatedInvert As Double = (PrevInfo.pipeEditStartInvert + (PrevInfo.pipeEditPipeStartStructRadius * CalculatedSlope * -1))
                    Dim Diffence As Double = PrevInfo.pipeEditStartInvertProjected - CalculatedInvert
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + Diffence
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * CalculatedSlope)
                    NewInfo.pipeEditEndInvert = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditPipeLength * CalculatedSlope)
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * CalculatedSlope)
                End If

                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected
                Else
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeDiameterValue
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeDiameterValue
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected
                End If
            End If
        End Sub

        Private Sub AdjustPipeEditSlopeCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditSlope" And Settings_ShowCenter = True Then
                PrevInfo.pipeEditSlope = CType(PreviousValue, Double)
                Dim CalculatedSlope As Double = NewInfo.pipeEditSlope / 100
                If Settings_Slope.ToUpper = "ADJUST START" Then
                    NewInfo.pipeEditEndInvertProjected = (NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * CalculatedSlope))
                    NewInfo.pipeEditStartInvert = (NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * CalculatedSlope))
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * CalculatedSlope)
                Else
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * CalculatedSlope)
                    NewInfo.pipeEditEndInvert = (NewInfo.pipeEditStartInvert - PrevInfo.pipeEditPipeLength * CalculatedSlope)
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * CalculatedSlope)
                End If

                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeHeightValue
                Else
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeDiameterValue
                End If
                NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeHeightValue
                Else
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeDiameterValue
                End If
                NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected
            End If
        End Sub

        Private Sub HandleSump()

        End Sub

        Private Sub AdjustUpOrDownStream(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow)
            If columnName = "pipeEditStartInvert" Or columnName = "pipeEditEndInvert" Or
               columnName = "pipeEditStartInvertProjected" Or columnName = "pipeEditEndInvertProjected" Or
               columnName = "pipeEditStartObvert" Or columnName = "pipeEditEndObvert" Or
               columnName = "pipeEditEndStructDropCenter" Or columnName = "pipeEditStartStructDropCenter" Or
               columnName = "pipeEditEndStructDrop" Or columnName = "pipeEditStartStructDrop" Or
               columnName = "pipeEditSlope" Then
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    If NextRow IsNot Nothing Then
                        If Settings_ShowCenter = True Then
                            HoldDifferencesCenter(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                        Else
                            HoldDifferencesProjected(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                        End If
                    End If
                    SetProjectedValues(TempRow)
                    SetStructureDrops()
                End If
                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    If PrevRow IsNot Nothing Then
                        If Settings_ShowCenter = True Then
                            HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        Else
                            HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        End If
                    End If
                    SetProjectedValues(TempRow)
                    SetStructureDrops()
                End If
                If Settings_HoldGrade.ToUpper = "NOHOLD" Then
                    SetStructureDrops()
                End If
            End If
        End Sub

        Private Sub AdjustPipeEditPipeDiameterDropDown(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditPipeDiameterDropDown" Then
                'Set some data to Diameter/Width/Height and Shape type
                Dim diff As Double
                If PreviousValue.ToString.Contains("x") Then
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString.Split("x")(1)
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString.Split("x")(0)
                    PrevInfo.pipeEditPipeDiameterValue = PrevInfo.pipeEditPipeHeightValue
                    PrevInfo.pipeEditPipeShapeType = 3
                Else
                    PrevInfo.pipeEditPipeDiameterValue = PreviousValue
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue
                    PrevInfo.pipeEditPipeShapeType = 0
                End If
                If TempRow.pipeEditPipeDiameterDropDown.Contains("x") Then
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown.Split("x")(1)
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown.Split("x")(0)
                    NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditPipeShapeType = 3
                Else
                    NewInfo.pipeEditPipeDiameterValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeShapeType = 0
                End If

                NewInfo.pipeEditPipeDescription = ""
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                End If
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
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

        Private Sub AdjustPipeEditWidthValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditPipeWidthValue" Then
                PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString
                NewInfo.pipeEditPipeDescription = ""
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterValue
                End If
                NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                Dim diff As Double
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then
                    diff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else
                    diff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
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

#End Region

    End Class


End Class
