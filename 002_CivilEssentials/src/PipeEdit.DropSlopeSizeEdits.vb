' Recalculates a pipe's elevations after one cell of the pipe-edit table is changed, by comparing
' a snapshot of the old values (PrevInfo) with a snapshot of the new values (NewInfo). Each
' column-specific method does nothing unless columnName names the column it handles, so only the
' matching adjustment runs for an edit. A method that acts first puts the pre-edit value back into
' PrevInfo from PreviousValue, then derives a change and writes shifted inverts, obverts, drops or
' sizes into NewInfo and, for structure drops, into the adjoining upstream or downstream row. Text
' settings choose the behaviour: hold-grade direction, slope mode, resize mode and whether centre
' values are shown. AdjustUpOrDownStream passes elevation, drop and slope edits on to the
' adjoining row and refreshes projected values and structure drops.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Data
Imports System.Data.OleDb

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        ''' <summary>
        ''' Slope edit mode, compared upper-cased: "ADJUST START" keeps the end and recomputes the
        ''' start, and any other text keeps the start. It must be set before a slope edit because
        ''' ToUpper is called on it.
        ''' </summary>
        Public Settings_Slope As String

        ''' <summary>
        ''' Applies an edit of the start structure's drop-to-centre value. The change is carried
        ''' into the start drop, the upstream pipe's end values and, when grade is held downstream,
        ''' every elevation of this pipe.
        ''' </summary>
        Private Sub AdjustStartStructureDropCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)

            If columnName = "pipeEditStartStructDropCenter" Then
                ' PrevInfo holds the edited value here, so the old value is restored before the
                ' difference is taken.
                PrevInfo.pipeEditStartStructDropCenter = PreviousValue
                ' The difference is old minus new. For example, a centre value of 2.0 changed to
                ' 1.5 gives 0.5, and a previous drop of 1.0 becomes 0.5 on the next line.
                Dim NewDropvValue = PrevInfo.pipeEditStartStructDropCenter - NewInfo.pipeEditStartStructDropCenter
                NewInfo.pipeEditStartStructDrop = PrevInfo.pipeEditStartStructDrop - NewDropvValue
                ' The previous row's pipe ends at this pipe's start structure, so its end drop
                ' values are made equal to this pipe's new start values. The first pipe has no
                ' previous row.
                If Not PrevRow Is Nothing Then
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If
                ' Under a downstream hold the whole pipe moves by the same amount, so the grade
                ' stays the same. In the example above, inverts and obverts rise by 0.5, so 100.00
                ' becomes 100.50.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + NewDropvValue
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + NewDropvValue
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + NewDropvValue
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + NewDropvValue
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + NewDropvValue
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + NewDropvValue
                End If
            End If

        End Sub
        ''' <summary>
        ''' Applies an edit of the start structure drop itself. The upstream pipe's end values are
        ''' synced, and under a downstream hold the pipe is shifted as a whole.
        ''' </summary>
        Private Sub AdjustPipeEditStartStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow)
            If columnName = "pipeEditStartStructDrop" Then
                PrevInfo.pipeEditStartStructDrop = PreviousValue
                ' Old minus new, so lowering the drop from 1.0 to 0.6 gives 0.4, and the pipe
                ' elevations below rise by 0.4.
                Dim NewDrop = PrevInfo.pipeEditStartStructDrop - NewInfo.pipeEditStartStructDrop
                ' Copies NewInfo's start drop-to-centre unchanged, because only the drop was
                ' edited.
                If Not PrevRow Is Nothing Then
                    PrevRow.pipeEditEndStructDropCenter = NewInfo.pipeEditStartStructDropCenter
                    PrevRow.pipeEditEndStructDrop = NewInfo.pipeEditStartStructDrop
                End If
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then

                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + NewDrop
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + NewDrop
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + NewDrop
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + NewDrop
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + NewDrop
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + NewDrop

                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies an edit of the end structure drop. The downstream pipe's start drop is synced,
        ''' and this pipe is shifted only when grade is not held downstream.
        ''' </summary>
        Private Sub AdjustPipeEditEndStructDrop(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef NextRow As PipeEditTableRow, ByRef prevRow As PipeEditTableRow, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditEndStructDrop" Then
                ' Old value restored first. Unlike the start-drop methods, the difference here is
                ' new minus old, so raising the drop from 0.5 to 0.8 lifts the pipe by 0.3.
                PrevInfo.pipeEditEndStructDrop = PreviousValue
                Dim NewDrop = NewInfo.pipeEditEndStructDrop - PrevInfo.pipeEditEndStructDrop

                If Not NextRow Is Nothing Then

                    ' The next row's pipe starts at this pipe's end structure, so both sides of
                    ' that structure show the same drop.
                    NextRow.pipeEditStartStructDrop = NewInfo.pipeEditEndStructDrop

                End If

                ' A downstream hold leaves this pipe's elevations as they are.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then

                Else
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + NewDrop
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + NewDrop
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected + NewDrop
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + NewDrop
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + NewDrop
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected + NewDrop

                    ' Only this branch writes the shifted snapshot back into TempRow.
                    NewInfo.CopyToPipeEditTableRow(TempRow)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies a percentage slope edit when centre values are hidden. It keeps the projected
        ''' elevation at one end and rebuilds the rest of the pipe from the new slope, the pipe
        ''' length and the structure radii.
        ''' </summary>
        Private Sub AdjustPipeEditSlopeNoCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditSlope" And Me.Settings_ShowCenter = False Then
                PrevInfo.pipeEditSlope = PreviousValue
                ' Slope is entered as a percent, so 2 becomes 0.02.
                Dim newSlop = NewInfo.pipeEditSlope / 100
                If Settings_Slope.ToUpper = "ADJUST START" Then

                    Dim tempEndObvert, changeInEndObvert, changeInEndProjectedObvert As Double
                    ' Finds where the end projection would land if the old end invert were kept at
                    ' the new slope.
                    tempEndObvert = PrevInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * newSlop)
                    ' The offset that brings the projected end back to its old value. For example,
                    ' end invert 100.00, radius 2 and old projected 100.02 with a new slope of 2%
                    ' give temp 100.04 and a change of -0.02.
                    changeInEndProjectedObvert = PrevInfo.pipeEditEndInvertProjected - tempEndObvert

                    ' Continuing the example, the end invert becomes 99.98, and the projection on
                    ' the next line is 99.98 + 0.04 = 100.02, so the projected end elevation is
                    ' held.
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert + changeInEndProjectedObvert
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * newSlop)

                    ' Climbs the full pipe length upstream from the new end invert. For example, a
                    ' length of 50 at 2% puts the start invert 1.00 higher.
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * newSlop)
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * newSlop)
                Else
                    ' Keeps the start instead: the start projection sits upstream of the start
                    ' invert, so the radius term is subtracted.
                    Dim tempStartObvert, changeInStartObvert, changeInStartProjectedObvert As Double
                    tempStartObvert = PrevInfo.pipeEditPipeStartStructRadius * newSlop * -1 + PrevInfo.pipeEditStartInvert
                    ' The offset that keeps the start projected elevation at its old value under
                    ' the new slope.
                    changeInStartProjectedObvert = PrevInfo.pipeEditStartInvertProjected - tempStartObvert

                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert + changeInStartProjectedObvert
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * newSlop)

                    ' The end invert drops by length × slope below the new start invert.
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeLength * newSlop)
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * newSlop)

                End If
                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected 'store Pipe Edit Value
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert 'store Pipe Edit Value
                ' Shape type 3 is the rectangular size, whose obvert is invert plus height. Other
                ' shapes use the diameter.
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeHeightValue 'store Pipe Edit Value
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected 'store Pipe Edit Value
                Else
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeDiameterValue 'store Pipe Edit Value
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                    NewInfo.pipeEditStartObvert = NewInfo.pipeEditStartInvert + NewInfo.pipeEditPipeDiameterValue
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvertProjected 'store Pipe Edit Value
                End If

            End If
        End Sub

        ''' <summary>
        ''' Applies a slope edit when centre values are shown. It keeps NewInfo's invert at one end
        ''' as it stands and recomputes the other end and both projections from it.
        ''' </summary>
        Private Sub AdjustPipeEditSlopeCenter(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditSlope" And Me.Settings_ShowCenter = True Then
                PrevInfo.pipeEditSlope = PreviousValue
                Dim newSlop = NewInfo.pipeEditSlope / 100
                If Settings_Slope.ToUpper = "ADJUST START" Then
                    ' Keeps the end invert. For example, end invert 99.00, length 50 and slope 2%
                    ' give a start invert of 100.00 on the next line.
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * newSlop)
                    NewInfo.pipeEditStartInvert = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditPipeLength * newSlop)
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * newSlop)
                Else
                    ' Keeps the start invert: the start projection is radius × slope below it, and
                    ' the end invert is length × slope below it.
                    NewInfo.pipeEditStartInvertProjected = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeStartStructRadius * newSlop)
                    NewInfo.pipeEditEndInvert = NewInfo.pipeEditStartInvert - (PrevInfo.pipeEditPipeLength * newSlop)
                    NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvert + (PrevInfo.pipeEditEndStructRadius * newSlop)
                End If
                NewInfo.pipeEditEndInvertProjected = NewInfo.pipeEditEndInvertProjected 'store Pipe Edit Value
                NewInfo.pipeEditEndInvert = NewInfo.pipeEditEndInvert 'store Pipe Edit Value
                ' Obverts are rebuilt from the new inverts, using height for shape 3 and diameter
                ' otherwise.
                If NewInfo.pipeEditPipeShapeType = 3 Then 'for square pipes
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeHeightValue 'store Pipe Edit Value
                Else
                    NewInfo.pipeEditEndObvert = NewInfo.pipeEditEndInvert + NewInfo.pipeEditPipeDiameterValue
                End If

                NewInfo.pipeEditStartInvert = NewInfo.pipeEditStartInvert
                If NewInfo.pipeEditPipeShapeType = 3 Then 'for square pipes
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
        ''' For any elevation, drop or slope edit, passes the change on to the adjoining pipe
        ''' according to the hold-grade setting. A downstream hold works on the next row, and an
        ''' upstream hold works on the previous row. In both cases projected values on TempRow and
        ''' the structure drops are refreshed.
        ''' </summary>
        Private Sub AdjustUpOrDownStream(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow, ByRef PrevRow As PipeEditTableRow, ByRef NextRow As PipeEditTableRow)
            If columnName = "pipeEditStartInvert" Or columnName = "pipeEditEndInvert" Or columnName = "pipeEditStartInvertProjected" Or columnName = "pipeEditEndInvertProjected" Or columnName = "pipeEditStartObvert" Or columnName = "pipeEditEndObvert" Or columnName = "pipeEditEndStructDropCenter" Or columnName = "pipeEditStartStructDropCenter" Or columnName = "pipeEditEndStructDrop" Or columnName = "pipeEditStartStructDrop" Or columnName = "pipeEditSlope" Then
                ' Compared upper-cased, so case does not matter. A value other than DOWNSTREAM,
                ' UPSTREAM or NOHOLD makes no changes.
                If Settings_HoldGrade.ToUpper = "DOWNSTREAM" Then
                    'Do the code for hold grade downstream
                    If Not NextRow Is Nothing Then
                        ' With centre values shown, the centre-based variant is used; otherwise
                        ' the projected variant is used. Both take the adjoining row, both
                        ' snapshots and the direction text.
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
                    'Do the code for hold grade upstream
                    If Not PrevRow Is Nothing Then
                        If Settings_ShowCenter = True Then
                            HoldDifferencesCenter(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        Else
                            HoldDifferencesProjected(PrevRow, PrevInfo, NewInfo, "UPSTREAM")
                        End If
                    End If
                    SetProjectedValues(TempRow)
                    SetStructureDrops()

                End If
                ' NOHOLD leaves adjoining pipes as they are and only recomputes structure drops.
                If Settings_HoldGrade.ToUpper = "NOHOLD" Then
                    SetStructureDrops()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Applies a pick from the size drop-down. It parses the old and new size text, looks up a
        ''' matching description, and moves inverts, obverts or both by the change in vertical rise.
        ''' </summary>
        Private Sub AdjustPipeEditPipeDiameterDropDown(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef TempRow As PipeEditTableRow)
            If columnName = "pipeEditPipeDiameterDropDown" Then
                'assign temp values to Previous Info
                If PreviousValue.ToString.Contains("x") Then 'PREVIOUS IS SQUARE PIPE
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue.ToString.Split("x"c)(1)
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString.Split("x"c)(0)
                    PrevInfo.pipeEditPipeDiameterValue = PrevInfo.pipeEditPipeHeightValue
                    PrevInfo.pipeEditPipeShapeType = 3
                Else 'PREVIOUS IS ROUND PIPE
                    PrevInfo.pipeEditPipeDiameterValue = PreviousValue
                    PrevInfo.pipeEditPipeHeightValue = PreviousValue
                    PrevInfo.pipeEditPipeWidthValue = PreviousValue
                    PrevInfo.pipeEditPipeShapeType = 0
                End If
                'assign temp row values to New Info
                If TempRow.pipeEditPipeDiameterDropDown.Contains("x") Then 'NEW IS SQUARE
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown.Split("x"c)(1)
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown.Split("x"c)(0)
                    NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                    NewInfo.pipeEditPipeShapeType = 3
                Else 'NEW IS ROUND
                    NewInfo.pipeEditPipeDiameterValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeHeightValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeWidthValue = TempRow.pipeEditPipeDiameterDropDown
                    NewInfo.pipeEditPipeShapeType = 0
                End If
                ' Cleared before the lookup so that no previous description is left behind.
                NewInfo.pipeEditPipeDescription = ""
                'SET PIPE DESCRIPTION BASED ON NEW PIPE SHAPE
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                End If

                Dim difference As Double

                'cALCULATE DIFFERENCE
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then 'NEW IS SQUARE PREVIOUS IS SQUARE
                    ' For shape 3 the rise is the height, and for round pipes it is the diameter.
                    ' Because a rectangular size also stores its height as diameter, each branch
                    ' measures the change in rise, for example 300 to 450 gives 150.
                    difference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then 'NEW IS SQUARE PREVIOUS IS ROUND
                    difference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then 'NEW IS ROUND PREVIOUS IS SQUARE
                    difference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else 'NEW IS ROUND PREVIOUS IS ROUND
                    difference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
                End If

                ' The resize mode must match the text exactly, since it is not upper-cased. Any
                ' other value leaves elevations unchanged. With a difference of 150, holding the
                ' invert raises both obverts by 150.
                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (difference)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (difference)

                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (difference)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (difference)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (difference)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (difference)
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (difference / 2)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (difference / 2)
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (difference / 2)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (difference / 2)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (difference / 2)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (difference / 2)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Applies a width edit. The description and the drop-down text are rebuilt from the new
        ''' size, and the rise-based resize rules are then reapplied.
        ''' </summary>
        Private Sub AdjustPipeEditWidthValue(ByRef columnName As String, ByRef PrevInfo As PipeEditTableStructureRowInfo, ByRef NewInfo As PipeEditTableStructureRowInfo)
            If columnName = "pipeEditPipeWidthValue" Then
                ' Only the old width is restored into PrevInfo. When both snapshots have the same
                ' height, the difference below is zero, and the resize rules copy PrevInfo's
                ' elevations into NewInfo unchanged.
                PrevInfo.pipeEditPipeWidthValue = PreviousValue.ToString
                'just width lookup pipe description
                NewInfo.pipeEditPipeDescription = ""
                If NewInfo.pipeEditPipeShapeType = 3 Then
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString)
                    ' Keeps the drop-down text in the same width x height form that the diameter
                    ' drop-down method parses.
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeWidthValue.ToString + "x" + NewInfo.pipeEditPipeHeightValue.ToString
                Else
                    NewInfo.pipeEditPipeDescription = GetPipeDescriptionToMatchPipeSize(NewInfo.pipeEditPipeDiameterValue.ToString)
                    NewInfo.pipeEditPipeDiameterDropDown = NewInfo.pipeEditPipeDiameterValue
                End If

                ' Diameter mirrors height so that later rise comparisons treat every shape the
                ' same way.
                NewInfo.pipeEditPipeDiameterValue = NewInfo.pipeEditPipeHeightValue
                Dim difference As Double
                If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then 'NEW IS SQUARE PREVIOUS IS SQUARE
                    difference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
                ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then 'NEW IS SQUARE PREVIOUS IS ROUND
                    difference = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
                ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then 'NEW IS ROUND PREVIOUS IS SQUARE
                    difference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
                Else 'NEW IS ROUND PREVIOUS IS ROUND
                    difference = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
                End If
                ' Same three resize modes and exact text matches as the drop-down method, applied
                ' to the rise difference found above.
                If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (difference)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (difference)

                ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (difference)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (difference)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (difference)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (difference)
                ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                    NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (difference / 2)
                    NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (difference / 2)
                    NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (difference / 2)
                    NewInfo.pipeEditStartInvertProjected = PrevInfo.pipeEditStartInvertProjected - (difference / 2)
                    NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (difference / 2)
                    NewInfo.pipeEditEndInvertProjected = PrevInfo.pipeEditEndInvertProjected - (difference / 2)
                End If
            End If
        End Sub
    End Class
End Class
