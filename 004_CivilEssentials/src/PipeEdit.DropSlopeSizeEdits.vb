Option Compare Text

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class PipeEdit
    Inherits DataSet


    Partial Public Class PipeEditTableDataTable
        Inherits TypedTableBase(Of PipeEditTableRow)

        ''' <summary>
        ''' "ADJUST START" holds the end and recomputes the start. Any other value, including empty,
        ''' holds the start. It must not be Nothing.
        ''' </summary>
        Public Settings_Slope As String

        ''' <summary>
        ''' Runs only for an edit of the start structure drop center. The start drop moves by the
        ''' same amount, the previous row's end drop values follow, and with DOWNSTREAM hold the
        ''' whole pipe shifts.
        ''' </summary>
        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)

            If columnName = "pipeEditStartStructDropCenter" Then
                ' diff is old minus new. Example: a center drop raised from 2.0 to 2.5 gives diff
                ' -0.5, so a start drop of 1.8 becomes 2.3.
                PrevInfo.pipeEditStartStructDropCenter = PreviousValue
                'Record and find the difference that user set
                Dim diff As Double = PrevInfo.pipeEditStartStructDropCenter - NewInfo.pipeEditStartStructDropCenter
                'Adjust the start struct drop by the difference. New and Prev Projected values are the same in this Column so use Projected because it is the pipe inverty at the center at an angle
                NewInfo.pipeEditStartStructDrop = PrevInfo.pipeEditStartStructDrop - diff

                ' The previous row's end takes this row's start values, so both rows agree on the
                ' structure between them. The first row has no previous row, and the step is
                ' skipped.
                If PrevRow IsNot Nothing Then
                    'Adjust the Previous End Struct Drop Center & End Struct Drop
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If

                ' Every invert and obvert moves by diff, so the slope is unchanged. Example: diff
                ' -0.5 takes a start invert of 100.00 to 99.50. With any other hold setting,
                ' elevations are not changed here.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff
                End If
            End If

        End Sub

        ''' <summary>
        ''' Handles a direct start drop edit. The start drop center is not recalculated here;
        ''' whatever NewInfo holds is copied to the previous row.
        ''' </summary>
        Private Sub AdjustPipeEditStartStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)

            If columnName = "pipeEditStartStructDrop" Then
                ' diff below is old minus new, the same order as in the center handler.
                PrevInfo.pipeEditStartStructDrop = PreviousValue
                'Record and find the difference that user set
                Dim diff As Double = PrevInfo.pipeEditStartStructDrop - NewInfo.pipeEditStartStructDrop
                If PrevRow IsNot Nothing Then
                    'Adjust the Previous End Struct Drop Center & End Struct Drop
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If

                ' With DOWNSTREAM hold, the whole pipe shifts by diff and keeps its slope.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff
                End If
            End If

        End Sub
        ''' <summary>
        ''' Handles an end drop edit. diff is new minus old, the opposite order from the two start
        ''' handlers.
        ''' </summary>
        Private Sub AdjustPipeEditEndStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef prevRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)

            If columnName = "pipeEditEndStructDrop" Then
                'Get the value before the User edited
                PrevInfo.pipeEditEndStructDrop = PreviousValue
                'Record and find the difference that user set, New minus Old to get the positive difference
                Dim diff As Double = NewInfo.pipeEditEndStructDrop - PrevInfo.pipeEditEndStructDrop

                'Adjust the Next Start Struct Drop only.
                If NextRow IsNot Nothing Then
                    ' Only the next row's start drop follows; its start drop center is left as it
                    ' is.
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop
                End If

                ' DOWNSTREAM leaves elevations alone here. Every other setting, including UPSTREAM
                ' and NOHOLD, shifts the whole pipe by diff. Example: 3.0 changed to 3.4 gives
                ' diff 0.4, and every invert and obvert goes up by 0.4.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                Else
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + diff
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + diff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + diff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + diff

                    ' Only this handler writes NewInfo into TempRow; the other handlers here
                    ' change NewInfo alone.
                    NewInfo.CopyToPipeEditTableRow(TempRow)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Slope edit with center values hidden. The slope is a percent, and a positive slope falls
        ''' from start to end. One projected invert is kept and the rest is rebuilt from the new
        ''' slope.
        ''' </summary>
        Private Sub AdjustPipeEditSlopeNoCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)

            If columnName = "pipeEditSlope" And Settings_ShowCenter = False Then
                'Get the value before the User edited and set it to the main variable
                PrevInfo.pipeEditSlope = PreviousValue
                Select Case Settings_Slope.ToUpper
                    Case "ADJUST START"
                        'Adjust Slope on the Opposite End than User is editing. Old & New values will be negative because they are below project grade but the slope increases going downstream
                        'Horizontal variables
                        Dim slopeDec As Double = NewInfo.pipeEditSlope / 100
                        Dim pipeEndStructureRadiusMultipliedSlope As Double = PrevInfo.pipeEditEndStructRadius * slopeDec
                        Dim projectedStartOldPlus As Double = PrevInfo.pipeEditEndInvert + pipeEndStructureRadiusMultipliedSlope

                        ' Net effect: new end invert = old end projected invert minus end radius
                        ' times slope, so the end projected invert is held. Example: projected
                        ' 100.00, radius 2, slope 1.5% (0.015) gives end invert 99.97. A length of
                        ' 100 then gives start invert 101.47, and a start radius of 2 gives start
                        ' projected 101.44.
                        Dim oldInvertDifference As Double = PrevInfo.pipeEditEndInvertProjected - projectedStartOldPlus
                        NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + oldInvertDifference

                        NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * slopeDec)
                        NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * slopeDec)
                        NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * slopeDec)
                    Case Else
                        'Adjust Slope on the Starting Invert. Old & New values will be positive because they are above project grade but the slope decreases going downstream
                        'Horizontal variables
                        Dim slopeDec As Double = NewInfo.pipeEditSlope / 100
                        Dim PipeStartStructureRadiusMultipliedSlope As Double = (PrevInfo.pipeEditPipeStartStructRadius * slopeDec) * -1

                        Dim projectedStartOldPlus As Double = PrevInfo.pipeEditStartInvert + PipeStartStructureRadiusMultipliedSlope
                        ' Net effect: new start invert = old start projected invert plus start
                        ' radius times slope, so the start projected invert is held. Example:
                        ' 105.00, radius 2, slope 2% gives start invert 105.04. A length of 100
                        ' then gives end invert 103.04.
                        Dim oldInvertDifference As Double = PrevInfo.pipeEditStartInvertProjected - projectedStartOldPlus
                        NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + oldInvertDifference

                        NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * slopeDec)
                        NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeLength * slopeDec)
                        NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * slopeDec)
                End Select

                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert
                ' Both inverts may have moved, so both obverts are rebuilt: invert plus height for
                ' a box, invert plus diameter otherwise.
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box Then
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
        ''' <summary>
        ''' Center version. It uses the inverts already in NewInfo and takes no projected value from
        ''' PrevInfo. "ADJUST START" keeps the end invert; any other setting keeps the start invert.
        ''' </summary>
        Private Sub AdjustPipeEditSlopeCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)

            If columnName = "pipeEditSlope" And Settings_ShowCenter = True Then
                'Get the value before the User edited and set it to the main variable
                PrevInfo.pipeEditSlope = PreviousValue
                Select Case Settings_Slope.ToUpper
                    Case "ADJUST START"
                        'Adjust Slope on the Opposite End than User is editing. Old & New values will be negative because they are below project grade but the slope increases going downstream
                        'Horizontal variables
                        Dim slopeDec As Double = NewInfo.pipeEditSlope / 100

                        NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * slopeDec)
                        NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * slopeDec)
                        NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * slopeDec)
                    Case Else
                        'Adjust Slope on the Starting Invert. Old & New values will be positive because they are above project grade but the slope decreases going downstream
                        'Horizontal variables
                        Dim slopeDec As Double = NewInfo.pipeEditSlope / 100

                        NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * slopeDec)
                        NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeLength * slopeDec)
                        NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * slopeDec)
                End Select
                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeHeightValue
                Else
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeDiameterValue
                End If
                NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeHeightValue
                Else
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeDiameterValue
                End If
                NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected
            End If

        End Sub

        Private Sub HandleSump()

        End Sub
        ''' <summary>
        ''' Only elevation, drop and slope columns reach neighbouring rows; size and width edits are
        ''' not listed here. DOWNSTREAM passes the change to the next row and UPSTREAM to the
        ''' previous one. NOHOLD only resets structure drops, and any other setting does nothing.
        ''' </summary>
        Private Sub AdjustUpOrDownStream(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow)
            If columnName = "pipeEditStartInvert" _
                Or columnName = "pipeEditEndInvert" _
                Or columnName = "pipeEditStartInvertProjected" _
                Or columnName = "pipeEditEndInvertProjected" _
                Or columnName = "pipeEditStartObvert" _
                Or columnName = "pipeEditEndObvert" _
                Or columnName = "pipeEditEndStructDropCenter" _
                Or columnName = "pipeEditStartStructDropCenter" _
                Or columnName = "pipeEditEndStructDrop" _
                Or columnName = "pipeEditStartStructDrop" _
                Or columnName = "pipeEditSlope" Then

                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    'Next Row To Handle
                    If NextRow IsNot Nothing Then
                        ' Settings_ShowCenter decides whether the next row is held on center or on
                        ' projected values.
                        If Settings_ShowCenter Then
                            HoldDifferencesCenter(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                        Else
                            HoldDifferencesProjected(NextRow, PrevInfo, NewInfo, "DOWNSTREAM")
                        End If
                    End If

                    'Do This regardless of Center or Projected
                    'Adjust the Previous Projected Values but Hold Grade means the Inverts are Equal if they shouldn't be then
                    SetProjectedValues(TempRow)
                    SetStructureDrops()

                End If

                If Settings_HoldGrade.ToUpper = "UPSTREAM" Then
                    'Previous Row To Handle
                    If PrevRow IsNot Nothing Then
                        If Settings_ShowCenter Then
                            'Handle as if downstream for the previous row
                            HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        Else
                            HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        End If
                    End If

                    'Do This regardless of Center or Projected
                    'Adjust the Previous Projected Values but Hold Grade means the Inverts are Equal if they shouldn't be then
                    SetProjectedValues(TempRow)
                    SetStructureDrops()

                End If
                If Settings_HoldGrade.ToUpper = "NOHOLD" Then
                    'Handle Structure Drops
                    SetStructureDrops()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Box sizes arrive as width, lowercase x, height. String.Contains and Split are
        ''' case-sensitive even under Option Compare Text, so only a lowercase x marks a box.
        ''' </summary>
        Private Sub AdjustPipeEditPipeDiameterDropDown(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditPipeDiameterDropDown" Then

                'Handle the 'Old' Pipe Values from the Edit Cell
                If PreviousValue.ToString.Contains("x") Then
                    'Parse String and remove the extra characters
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString.Split("x")(1)
                    ' Example: "48x24" gives width 48 and height 24. Diameter is set to 24 so that
                    ' obvert = invert + diameter uses the height.
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString.Split("x")(0)
                    PrevInfo.pipeEditPipeDiameterValue = PrevInfo.pipeEditPipeHeightValue
                    PrevInfo.pipeEditPipeShapeType = ShapeType.Box
                Else
                    PrevInfo.pipeEditPipeDiameterValue = PreviousValue
                    ' For a round pipe, diameter, height and width all take the one dropdown
                    ' value.
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue 'The Height Value is the Diameter Dropdown Value
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue 'The Width Value is the Diameter Dropdown Value
                    PrevInfo.pipeEditPipeShapeType = ShapeType.Circle
                End If

                'Handle the 'New' Pipe Values from the Edit Cell
                If TempRow.pipeEditPipeDiameterDropDown.Contains("x") Then
                    'Parse String and remove the extra characters
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown.Split("x")(1)
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown.Split("x")(0)
                    NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditPipeShapeType = ShapeType.Box
                Else
                    NewInfo.pipeEditPipeDiameterValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown 'Height is the Diameter for pipes.
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown 'Width is the Diameter for pipes.
                    NewInfo.pipeEditPipeShapeType = ShapeType.Circle
                End If

                'Try to Get the Pipe Description based on Pipe Size 12 inch will be RCP-III
                'If Pipe Width Value is used, then Replace the Pipe Size X with Pipe Height Value
                NewInfo.pipeEditPipeDescription = ""
                ' A box is looked up by the same width-x-height text, a round pipe by its
                ' diameter.
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                End If

                'Adjust Invert / Obvert here
                Dim diameterDiff As Double
                ' Both parse branches above keep diameter equal to height, so here every branch
                ' yields new height minus old height.
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box And PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = ShapeType.Box And Not PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf Not NewInfo.pipeEditPipeShapeType = ShapeType.Box And PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else
                    diameterDiff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
                End If

                ' Example with Hold Center, 18 changed to 24: diff 6, so obverts rise 3 and
                ' inverts drop 3. Hold Invert moves only the obverts. Any unmatched setting moves
                ' nothing.
                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diameterDiff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diameterDiff
                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - diameterDiff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - diameterDiff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - diameterDiff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - diameterDiff
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (diameterDiff / 2)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (diameterDiff / 2)
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (diameterDiff / 2)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (diameterDiff / 2)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (diameterDiff / 2)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (diameterDiff / 2)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Width edit. Only PrevInfo's width comes from PreviousValue; the diff below compares the
        ''' heights and diameters the caller put into PrevInfo and NewInfo. If the height is
        ''' unchanged, the diff is 0 and no elevation moves.
        ''' </summary>
        Private Sub AdjustPipeEditWidthValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditPipeWidthValue" Then

                'Handle the 'Old' Pipe Values from the Edit Cell
                '    we already know this one is a Box.
                PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString

                'Get the Pipe Description based on Pipe Size 12 inch will be RCP-III if size exists
                'We already know this is a box so Make sure the Diameter = Height
                NewInfo.pipeEditPipeDescription = ""
                ' The dropdown is rebuilt as width-x-height, so the diameter handler parses it
                ' back as a box.
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                    'Since we know this is box Set the DropDowns to the hidden Values
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterValue
                End If
                ' This must follow the lookup. The round-pipe lookup and dropdown above use the
                ' diameter before it is overwritten with the height.
                NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue

                'Adjust Invert / Obvert here
                Dim diameterDiff As Double
                If NewInfo.pipeEditPipeShapeType = ShapeType.Box And PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = ShapeType.Box And Not PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf Not NewInfo.pipeEditPipeShapeType = ShapeType.Box And PrevInfo.pipeEditPipeShapeType = ShapeType.Box Then
                    diameterDiff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else
                    diameterDiff = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
                End If

                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + diameterDiff
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + diameterDiff
                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - diameterDiff
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - diameterDiff
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - diameterDiff
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - diameterDiff
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (diameterDiff / 2)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (diameterDiff / 2)
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (diameterDiff / 2)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (diameterDiff / 2)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (diameterDiff / 2)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (diameterDiff / 2)
                End If
            End If
        End Sub


    End Class

End Class
