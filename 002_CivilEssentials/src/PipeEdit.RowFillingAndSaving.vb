' Loads Civil 3D pipes into rows of the pipe-edit table, derives projected inverts and structure
' drops from those rows, and writes edited rows back to the drawing. Add_Row_To_Datawindow builds
' one row per pipe, with its flow-upstream and flow-downstream structures and the names of
' neighbouring pipes. Add_Final_Structure_To_Segment adds a structure-only row, marked by a pipe
' length of -1. SetStructureDrops reads the projected inverts that SetProjectedValues writes, so
' projected values must exist before drops are computed. Both add functions share the
' TempSortOrder counter and read CurrentPipeNetwork, which must be set before they run. SaveData
' walks the modified rows, resizes pipes, moves pipe end elevations and saves structures, then
' accepts changes and regenerates the drawing.
Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)


        'fills row witn data from pipe object
        Private Function Add_Row_To_Datawindow(ByVal Currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeEditTableRow
            'Create New Row in Datawindow
            Dim currentRow1 As PipeEditTableRow
            ' The row stays detached from the table until Rows.Add at the end of the method, so
            ' every field below is set before the row joins Rows.
            currentRow1 = CType(Me.NewRow(), PipeEditTableRow)
            ' Runs before any field is set, so values from the helper survive only in columns this
            ' method leaves alone, such as unused neighbour-pipe slots; the pipe data below
            ' overwrites the rest.
            FillPipeEditTableRowForNoNulls(currentRow1)

            'get Alignment Name
            If Not Currentpipe.Alignment Is Nothing Then currentRow1.pipeEditAlignmentName = Currentpipe.Alignment.Name

            ' The pipe points are treated as the centreline, so the invert is centre Z minus half
            ' the inner depth and the obvert is centre Z plus half. Example: centre Z 100.0 and
            ' depth 0.6 give invert 99.7 and obvert 100.3.
            Dim InnerDepth As Double = Currentpipe.GetPipeInnerDepth

            ' Row start and end follow flow, not drawing order. When flow runs end to start, the
            ' pipe's EndPoint feeds the row's start values and its StartPoint feeds the end
            ' values. AdjustPipeFlow uses the same mapping when it writes back.
            If Currentpipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart Then
                currentRow1.pipeEditStartInvert = Currentpipe.EndPoint.Z - InnerDepth / 2
                currentRow1.pipeEditStartObvert = Currentpipe.EndPoint.Z + InnerDepth / 2
                currentRow1.pipeEditEndInvert = Currentpipe.StartPoint.Z - InnerDepth / 2
                currentRow1.pipeEditEndObvert = Currentpipe.StartPoint.Z + InnerDepth / 2
            Else
                currentRow1.pipeEditEndInvert = Currentpipe.EndPoint.Z - InnerDepth / 2
                currentRow1.pipeEditEndObvert = Currentpipe.EndPoint.Z + InnerDepth / 2
                currentRow1.pipeEditStartInvert = Currentpipe.StartPoint.Z - InnerDepth / 2
                currentRow1.pipeEditStartObvert = Currentpipe.StartPoint.Z + InnerDepth / 2
            End If

            'get material from pipe
            currentRow1.pipeEditMaterial = Currentpipe.Material

            ' CurrentPipeNetwork must be set before this call, since its Name is read here.
            currentRow1.pipeEditNetworkName = Me.CurrentPipeNetwork.Name
            ' The swept-shape enumeration value is stored as a string. SaveData reads this column
            ' back and compares it with 3 to choose height over diameter.
            currentRow1.pipeEditPipeShapeType = CType(Currentpipe.SweptShape, String)
            ' Both branches store InnerDiameterOrWidth as diameter and width and InnerHeight as
            ' height. They differ only in the drop-down text, a width x height pair for boxes and
            ' the diameter alone otherwise, and the next line replaces that text.
            If Currentpipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                currentRow1.pipeEditPipeDiameterValue = Currentpipe.InnerDiameterOrWidth
                currentRow1.pipeEditPipeWidthValue = Currentpipe.InnerDiameterOrWidth
                currentRow1.pipeEditPipeHeightValue = Currentpipe.InnerHeight
                currentRow1.pipeEditPipeDiameterDropDown = String.Concat(Currentpipe.InnerDiameterOrWidth.ToString, "x", Currentpipe.InnerHeight.ToString)
            Else
                currentRow1.pipeEditPipeDiameterValue = Currentpipe.InnerDiameterOrWidth
                currentRow1.pipeEditPipeWidthValue = Currentpipe.InnerDiameterOrWidth
                currentRow1.pipeEditPipeHeightValue = Currentpipe.InnerHeight
                currentRow1.pipeEditPipeDiameterDropDown = Currentpipe.InnerDiameterOrWidth.ToString()
            End If
            ' The drop-down value kept is the one from GetPipeDiamterValueForPipeEdit, and
            ' AdjustPipeSize refreshes it from the same call after a resize.
            currentRow1.pipeEditPipeDiameterDropDown = Currentpipe.GetPipeDiamterValueForPipeEdit
            currentRow1.pipeEditPipePartFamilyDropDown = Currentpipe.PartFamily.Name
            currentRow1.pipeEditPipeLength = Currentpipe.Length2D
            currentRow1.pipeEditPipeName = Currentpipe.Name
            currentRow1.pipeEditPipeDescription = Currentpipe.Description
            currentRow1.pipeEditPipeThickness = Currentpipe.WallThickness
            ' Slope is kept as a percentage: a pipe slope of 0.015 is stored as 1.5.
            currentRow1.pipeEditSlope = Currentpipe.Slope * 100

            ' The start structure is the upstream one by flow, from PipeStartStructure. A pipe
            ' without one gets zero diameter, rim, sump elevation, sump and angle, while its name
            ' and radius stay as the fill helper left them.
            Dim mystruct As Autodesk.AECC.Interop.Pipe.AeccStructure = PipeStartStructure(Currentpipe)
            If Not mystruct Is Nothing Then
                currentRow1.pipeEditStartStructDiameter = mystruct.StructureInnerDiameterOrWidth
                currentRow1.pipeEditStartStructRadius = mystruct.StructureInnerDiameterOrWidth / 2
                currentRow1.pipeEditStartStructname = mystruct.Name
                currentRow1.pipeEditStartStructRim = mystruct.RimElevation
                currentRow1.pipeEditStartStructSumpelev = mystruct.SumpElevation
                ' Sump depth is read directly when the structure controls its sump by depth and is
                ' computed by ceStructure.Calculate_SumpDepth otherwise, so the row holds a depth
                ' in either control mode.
                If mystruct.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
                    currentRow1.pipeEditStartStructSump = mystruct.SumpDepth
                Else
                    currentRow1.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(mystruct)
                End If
                ' GetExitAngle gives radians, converted here to degrees (1.5708 gives 90). A
                ' negative result is not written, so the angle column keeps the fill helper's
                ' value.
                Dim newAngle As Double = ceStructure.GetExitAngle(mystruct) * 180 / Math.PI
                If newAngle >= 0 Then currentRow1.pipeEditStartStructAngle = newAngle
            Else
                currentRow1.pipeEditStartStructDiameter = 0
                currentRow1.pipeEditStartStructRim = 0
                currentRow1.pipeEditStartStructSumpelev = 0
                currentRow1.pipeEditStartStructSump = 0
                currentRow1.pipeEditStartStructAngle = 0
            End If


            ' Same fields for the downstream structure by flow, with the same zero defaults when
            ' the pipe has none.
            mystruct = PipeEndStructure(Currentpipe)
            If Not mystruct Is Nothing Then
                currentRow1.pipeEditEndStructDiameter = mystruct.StructureInnerDiameterOrWidth
                currentRow1.pipeEditEndStructRadius = mystruct.StructureInnerDiameterOrWidth / 2
                currentRow1.pipeEditEndStructName = mystruct.Name
                currentRow1.pipeEditEndStructRim = mystruct.RimElevation
                currentRow1.pipeEditEndStructSumpElev = mystruct.SumpElevation
                If mystruct.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
                    currentRow1.pipeEditEndStructSump = mystruct.SumpDepth
                Else
                    currentRow1.pipeEditEndStructSump = ceStructure.Calculate_SumpDepth(mystruct)
                End If
                Dim newAngle As Double = ceStructure.GetExitAngle(mystruct) * 180 / Math.PI
                If newAngle >= 0 Then currentRow1.pipeEditEndStructAngle = newAngle
            Else
                currentRow1.pipeEditEndStructDiameter = 0
                currentRow1.pipeEditEndStructRim = 0
                currentRow1.pipeEditEndStructSumpElev = 0
                currentRow1.pipeEditEndStructSump = 0
                currentRow1.pipeEditEndStructAngle = 0
            End If

            currentRow1.pipeEditPipeRunName = ""

            ' TempSortOrder is shared with Add_Final_Structure_To_Segment and grows by one per
            ' added row, so sort order records the order in which rows were built.
            currentRow1.pipeEditSortOrder = TempSortOrder
            TempSortOrder = TempSortOrder + 1

            'add previous pipes to datarow
            mystruct = PipeStartStructure(Currentpipe)
            ' Lists upstream neighbours. Each pipe at the start structure whose downstream
            ' structure is that same structure, other than this pipe, goes into pipeEditPrevPipe1,
            ' pipeEditPrevPipe2 and so on, in connection order.
            If Not mystruct Is Nothing Then
                Dim counter As Integer = 1
                Dim NewColName As String
                Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim i As Integer

                Dim pipeCount As Integer = ceStructure.ConnectedPipesCount(mystruct)
                ' The count is capped at 11 after a message, so at most 11 connections are
                ' examined and the counter cannot pass 11. Connections past the eleventh are not
                ' listed.
                If pipeCount > 11 Then
                    MsgBox("Structure " + mystruct.Name + " has " + pipeCount.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                    pipeCount = 11
                End If
                For i = 0 To pipeCount - 1
                    TempPipe = ceStructure.ConnectedPipe(mystruct, i, CurrentPipeNetwork)

                    If Not PipeEndStructure(TempPipe) Is Nothing Then
                        ' Structures and pipes are matched by ObjectID, so the test compares
                        ' drawing objects rather than names.
                        If PipeEndStructure(TempPipe).ObjectID = mystruct.ObjectID And TempPipe.ObjectID <> Currentpipe.ObjectID Then
                            NewColName = "pipeEditPrevPipe" + CType(counter, String)
                            currentRow1.Item(NewColName) = TempPipe.Name
                            counter = counter + 1
                        End If
                    End If
                Next
            End If

            ' Lists downstream neighbours the same way. Pipes at the end structure whose upstream
            ' structure is that structure go into the pipeEditNextPipe columns, numbered from 1.
            mystruct = PipeEndStructure(Currentpipe)
            If Not mystruct Is Nothing Then
                Dim counter As Integer = 1
                Dim NewColName As String
                Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim i As Integer

                Dim pipeCount As Integer = ceStructure.ConnectedPipesCount(mystruct)
                If pipeCount > 11 Then
                    MsgBox("Structure " + mystruct.Name + " has " + pipeCount.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                    pipeCount = 11
                End If
                For i = 0 To pipeCount - 1
                    TempPipe = ceStructure.ConnectedPipe(mystruct, i, CurrentPipeNetwork)
                    If Not PipeStartStructure(TempPipe) Is Nothing Then
                        If PipeStartStructure(TempPipe).ObjectID = mystruct.ObjectID And TempPipe.ObjectID <> Currentpipe.ObjectID Then
                            NewColName = "pipeEditNextPipe" + CType(counter, String)
                            currentRow1.Item(NewColName) = TempPipe.Name
                            counter = counter + 1
                        End If
                    End If
                Next
            End If

            ' The finished row is added to the table and also returned to the caller.
            Me.Rows.Add(currentRow1)
            Add_Row_To_Datawindow = currentRow1
        End Function

        'This row only is used to show the last Manhole in a pipe network that does not end at a pipe
        Private Function Add_Final_Structure_To_Segment(ByVal Currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeEditTableRow
            ' Builds a row for the downstream structure of Currentpipe, stored in the row's
            ' start-structure fields. A pipe length of -1 marks it as structure-only: SaveData
            ' skips pipe updates for it, and RaiseOrLowerNetwork skips it through its length test.
            Dim TempStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
            TempStructure = PipeEndStructure(Currentpipe)

            ' With no downstream structure, nothing is added, Nothing is returned and
            ' TempSortOrder is not advanced.
            If Not TempStructure Is Nothing Then
                Dim currentRow1 As PipeEditTableRow
                currentRow1 = CType(Me.NewRow(), PipeEditTableRow)
                FillPipeEditTableRowForNoNulls(currentRow1)
                currentRow1.pipeEditNetworkName = Me.CurrentPipeNetwork.Name
                currentRow1.pipeEditStartStructDiameter = TempStructure.StructureInnerDiameterOrWidth
                currentRow1.pipeEditStartStructRadius = TempStructure.StructureInnerDiameterOrWidth / 2
                currentRow1.pipeEditStartStructname = TempStructure.Name
                currentRow1.pipeEditStartStructRim = TempStructure.RimElevation
                currentRow1.pipeEditStartStructSumpelev = TempStructure.SumpElevation

                currentRow1.pipeEditPipeRunName = ""
                ' The row carries the name of the pipe flowing into the structure.
                ' SetProjectedValues matches its skip row by pipe name, so it treats this row and
                ' that pipe's row alike.
                currentRow1.pipeEditPipeName = Currentpipe.Name
                currentRow1.pipeEditPipeLength = -1
                If TempStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
                    currentRow1.pipeEditStartStructSump = TempStructure.SumpDepth
                Else
                    currentRow1.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(TempStructure)
                End If
                Dim newAngle As Double = ceStructure.GetExitAngle(TempStructure) * 180 / Math.PI
                If newAngle >= 0 Then currentRow1.pipeEditStartStructAngle = newAngle
                currentRow1.pipeEditSortOrder = TempSortOrder
                TempSortOrder = TempSortOrder + 1

                'add previous pipes to datarow
                TempStructure = PipeEndStructure(Currentpipe)
                ' Both neighbour lists come from this one structure. Prev slots get pipes ending
                ' here other than Currentpipe, and next slots get pipes starting here, each capped
                ' at 11 connections as in Add_Row_To_Datawindow.
                If Not TempStructure Is Nothing Then
                    Dim counter As Integer = 1
                    Dim NewColName As String
                    Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                    Dim i As Integer
                    Dim pipeCount As Integer = ceStructure.ConnectedPipesCount(TempStructure)
                    If pipeCount > 11 Then
                        MsgBox("Structure " + TempStructure.Name + " has " + pipeCount.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                        pipeCount = 11
                    End If
                    For i = 0 To pipeCount - 1
                        TempPipe = ceStructure.ConnectedPipe(TempStructure, i, CurrentPipeNetwork)
                        If Not PipeEndStructure(TempPipe) Is Nothing Then
                            If PipeEndStructure(TempPipe).ObjectID = TempStructure.ObjectID And TempPipe.ObjectID <> Currentpipe.ObjectID Then
                                NewColName = "pipeEditPrevPipe" + CType(counter, String)
                                currentRow1.Item(NewColName) = TempPipe.Name
                                counter = counter + 1
                            End If
                        End If
                    Next
                End If
                TempStructure = PipeEndStructure(Currentpipe)
                If Not TempStructure Is Nothing Then
                    Dim counter As Integer = 1
                    Dim NewColName As String
                    Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                    Dim i As Integer
                    Dim pipeCount As Integer = ceStructure.ConnectedPipesCount(TempStructure)
                    If pipeCount > 11 Then
                        MsgBox("Structure " + TempStructure.Name + " has " + pipeCount.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                        pipeCount = 11
                    End If
                    For i = 0 To pipeCount - 1
                        TempPipe = ceStructure.ConnectedPipe(TempStructure, i, CurrentPipeNetwork)
                        If Not PipeStartStructure(TempPipe) Is Nothing Then
                            If PipeStartStructure(TempPipe).ObjectID = TempStructure.ObjectID And TempPipe.ObjectID <> Currentpipe.ObjectID Then
                                NewColName = "pipeEditNextPipe" + CType(counter, String)
                                currentRow1.Item(NewColName) = TempPipe.Name
                                counter = counter + 1
                            End If
                        End If
                    Next
                End If

                Me.Rows.Add(currentRow1)
                Return currentRow1
            End If
            ' Reached only when Currentpipe has no downstream structure.
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns the upstream structure by flow: StartStructure for start-to-end flow and
        ''' EndStructure for any other flow direction. It returns Nothing when the pipe or that
        ''' structure is absent.
        ''' </summary>
        Private Function PipeStartStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
            If myPipe Is Nothing Then
                Return Nothing
            End If

            If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                If Not myPipe.StartStructure Is Nothing Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            Else
                If Not myPipe.EndStructure Is Nothing Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Mirror of PipeStartStructure, giving the downstream structure: EndStructure for
        ''' start-to-end flow and StartStructure otherwise.
        ''' </summary>
        Private Function PipeEndStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
            If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                If Not myPipe.EndStructure Is Nothing Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            Else
                If Not myPipe.StartStructure Is Nothing Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            End If
        End Function



        ''' <summary>
        ''' Recomputes projected inverts for every row except those whose pipe name equals
        ''' SkipRow's; passing Nothing recomputes all rows. Rows missing either invert are left
        ''' unchanged.
        ''' </summary>
        Private Sub SetProjectedValues(ByVal SkipRow As PipeEditTableRow)
            Dim CurrentRow As PipeEditTableRow
            Dim i As Integer
            Dim DoCalc As Boolean
            For i = 0 To Me.Rows.Count - 1
                CurrentRow = CType(Me.Rows(i), PipeEditTableRow)
                If SkipRow Is Nothing Then
                    DoCalc = True
                Else
                    ' Comparison is by pipe name, so every row sharing that name is skipped, not
                    ' only SkipRow itself.
                    If CurrentRow.pipeEditPipeName <> SkipRow.pipeEditPipeName Then DoCalc = True Else DoCalc = False
                End If

                If DoCalc Then
                    If Not (CurrentRow.IspipeEditEndInvertNull Or CurrentRow.IspipeEditStartInvertNull) Then
                        CalculateInvertsProjected(CurrentRow)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shifts each invert by half its structure diameter along the pipe grade, where grade is
        ''' elevation change over length. Example: start invert 100, end invert 99 and length 50
        ''' give a grade of -0.02. A 1.2 start diameter then gives 0.6 x -0.02 = -0.012 and a
        ''' projected start of 99.988. A length of 0 makes the Double division infinite or NaN
        ''' rather than throwing.
        ''' </summary>
        Private Function CalculateInvertsProjected(ByRef TempRow As PipeEditTableRow) As Double
            Dim slope As Double = TempRow.pipeEditEndInvert - TempRow.pipeEditStartInvert
            Dim length As Double = TempRow.pipeEditPipeLength
            Dim slopeToLinePercent As Double = slope / length

            Dim InsideOffset As Double
            Dim NewInvert As Double

            ' Without a structure diameter, the projected value equals the invert itself.
            If Not TempRow.IspipeEditStartStructDiameterNull Then
                InsideOffset = TempRow.pipeEditStartStructDiameter / 2 * slopeToLinePercent
                NewInvert = TempRow.pipeEditStartInvert + InsideOffset
                TempRow.pipeEditStartInvertProjected = NewInvert
            Else
                TempRow.pipeEditStartInvertProjected = TempRow.pipeEditStartInvert
            End If

            ' The end moves the opposite way: with a 1.2 end diameter, 99 - (-0.012) gives 99.012.
            If Not TempRow.IspipeEditEndStructDiameterNull Then
                InsideOffset = TempRow.pipeEditEndStructDiameter / 2 * slopeToLinePercent
                NewInvert = TempRow.pipeEditEndInvert - InsideOffset
                TempRow.pipeEditEndInvertProjected = NewInvert
            Else
                TempRow.pipeEditEndInvertProjected = TempRow.pipeEditEndInvert
            End If
        End Function

        ''' <summary>
        ''' Compares each row with the next in table order. The drop at the shared structure is the
        ''' first row's end value minus the next row's start value, computed on projected inverts
        ''' and on centre inverts and stored on both rows. Example: end projected 99.012 and next
        ''' start projected 98.95 give 0.062.
        ''' </summary>
        Private Sub SetStructureDrops()
            Dim i As Integer
            Dim Drop As Double
            Dim CurrentRow As PipeEditTableRow
            Dim TempRow As PipeEditTableRow
            Dim StartValue As Double
            Dim EndValue As Double

            ' The loop stops one short of the last row because each step reads row i + 1, so a
            ' table with fewer than two rows is left untouched.
            For i = 0 To Me.Rows.Count - 2
                CurrentRow = CType(Me.Rows(i), PipeEditTableRow)
                TempRow = CType(Me.Rows(i + 1), PipeEditTableRow)
                If Not CurrentRow.IspipeEditEndInvertProjectedNull Then
                    If Not TempRow.IspipeEditStartInvertProjectedNull Then
                        ' For the final pair of rows, all four drop fields are set to 0 instead of
                        ' being computed.
                        If i = Me.Rows.Count - 2 Then
                            TempRow.pipeEditStartStructDrop = 0
                            CurrentRow.pipeEditEndStructDrop = 0
                            TempRow.pipeEditStartStructDropCenter = 0
                            CurrentRow.pipeEditEndStructDropCenter = 0
                        Else
                            StartValue = CurrentRow.pipeEditEndInvertProjected
                            EndValue = TempRow.pipeEditStartInvertProjected
                            Drop = StartValue - EndValue
                            TempRow.pipeEditStartStructDrop = Drop
                            CurrentRow.pipeEditEndStructDrop = Drop

                            StartValue = CurrentRow.pipeEditEndInvert
                            EndValue = TempRow.pipeEditStartInvert
                            Drop = StartValue - EndValue
                            TempRow.pipeEditStartStructDropCenter = Drop
                            CurrentRow.pipeEditEndStructDropCenter = Drop
                        End If
                    End If
                End If
            Next
        End Sub

        'raises the Invert and Obert by specifed amount
        'does not adjust sump depth
        Public Sub RaiseOrLowerNetwork(ByVal AdjustAmount As Double, ByVal DoStructures As Boolean)
            ' Shifts inverts, projected inverts and obverts by AdjustAmount on every row that has
            ' both inverts and a positive length, so structure-only rows with length -1 do not
            ' move. A negative amount lowers the network.
            Dim i As Integer
            Dim TempRow As PipeEditTableRow
            For i = 0 To Me.Rows.Count - 1
                TempRow = CType(Me.Rows(i), PipeEditTableRow)
                If Not (TempRow.IspipeEditEndInvertNull Or TempRow.IspipeEditStartInvertNull Or TempRow.pipeEditPipeLength <= 0) Then

                    ' The flag is held False through the six shifts and the sump updates and set
                    ' back True afterwards. Any code that checks it during row changes therefore
                    ' sees it off for the whole edit.
                    AllowProcessRowChangedEvent = False
                    TempRow.pipeEditEndInvert = TempRow.pipeEditEndInvert + AdjustAmount
                    TempRow.pipeEditEndInvertProjected = TempRow.pipeEditEndInvertProjected + AdjustAmount
                    TempRow.pipeEditEndObvert = TempRow.pipeEditEndObvert + AdjustAmount
                    TempRow.pipeEditStartInvert = TempRow.pipeEditStartInvert + AdjustAmount
                    TempRow.pipeEditStartInvertProjected = TempRow.pipeEditStartInvertProjected + AdjustAmount
                    TempRow.pipeEditStartObvert = TempRow.pipeEditStartObvert + AdjustAmount
                    ' Sump elevation moves only when structures are adjusted and the row has a
                    ' structure name, and sump depth keeps its value.
                    If DoStructures And TempRow.pipeEditStartStructname <> "" Then TempRow.pipeEditStartStructSumpelev = TempRow.pipeEditStartStructSumpelev + AdjustAmount
                    If DoStructures And TempRow.pipeEditEndStructName <> "" Then TempRow.pipeEditEndStructSumpElev = TempRow.pipeEditEndStructSumpElev + AdjustAmount
                    AllowProcessRowChangedEvent = True


                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes back only rows whose RowState is Modified, looking each pipe up by its row name
        ''' in CurrentPipeNetwork, so names in the table must still match the drawing.
        ''' </summary>
        Public Sub SaveData()
            Dim TempRow As PipeEditTableRow
            Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim PipeName As String
            Dim pipeFamilyOld As String
            Dim pipeFamilyNew As String
            Dim pipeInCurrent As Double
            Dim pipeWidthCurrent As Double
            Dim pipeHeightCurrent As Double

            Dim pipeInV As Double
            Dim pipeWidthV As Double
            Dim pipeHeightV As Double
            Dim ShapeType As Integer, i As Integer

            For i = 0 To Me.Rows.Count - 1
                TempRow = CType(Me.Rows(i), PipeEditTableRow)
                If TempRow.RowState = DataRowState.Modified Then
                    ' Structure-only rows (length -1) skip every pipe update but still reach the
                    ' structure saves below.
                    If TempRow.pipeEditPipeLength <> -1 Then
                        PipeName = TempRow.pipeEditPipeName
                        TempPipe = CurrentPipeNetwork.Pipes.Item(PipeName)
                        pipeFamilyOld = TempPipe.PartFamily.Name
                        pipeFamilyNew = TempRow.pipeEditPipePartFamilyDropDown
                        pipeInV = TempRow.pipeEditPipeDiameterValue
                        pipeWidthV = TempRow.pipeEditPipeWidthValue
                        pipeHeightV = TempRow.pipeEditPipeHeightValue
                        ShapeType = TempRow.pipeEditPipeShapeType
                        ' Part_PipeSizeUnits is set from this pipe's part family only while it is
                        ' still empty, so later rows reuse the same units.
                        If Part_PipeSizeUnits = "" Then
                            SetPart_PipeSizeUnits(TempPipe.PartFamily)
                        End If

                        ' Sizes are compared in part size units, with both the row and the live
                        ' pipe scaled: x1000 for mm and x12 for inch. Example: 0.3 becomes 300 in
                        ' mm, and 1.5 becomes 18 in inches.
                        If Part_PipeSizeUnits = "mm" Then
                            pipeInV = pipeInV * 1000
                            pipeWidthV = pipeWidthV * 1000
                            pipeHeightV = pipeHeightV * 1000
                            pipeInCurrent = TempPipe.InnerDiameterOrWidth * 1000
                            pipeWidthCurrent = TempPipe.InnerDiameterOrWidth * 1000
                            pipeHeightCurrent = TempPipe.InnerHeight * 1000
                        End If

                        If Part_PipeSizeUnits = "inch" Then
                            pipeInV = pipeInV * 12
                            pipeWidthV = pipeWidthV * 12
                            pipeHeightV = pipeHeightV * 12
                            pipeInCurrent = TempPipe.InnerDiameterOrWidth * 12
                            pipeWidthCurrent = TempPipe.InnerDiameterOrWidth * 12
                            pipeHeightCurrent = TempPipe.InnerHeight * 12
                        End If

                        'Kludge: if one changes from metric drwing to englist drawing this will
                        ' not not changing even though it did change. Factor removes this bug
                        If pipeInV <> pipeInCurrent Or pipeWidthV <> pipeWidthCurrent Or pipeHeightV <> pipeHeightCurrent Or pipeFamilyNew <> pipeFamilyOld Then
                            ' A resize is requested when any size or the part family differs. For
                            ' shape type 3 the height goes as the second size and for other shapes
                            ' the diameter; the width is always passed.
                            AdjustPipeSize(TempPipe, TempRow, pipeFamilyNew, pipeFamilyOld, pipeWidthV, If(ShapeType = 3, pipeHeightV, pipeInV))
                        End If
                        ' Description and material are assigned only when they differ from the
                        ' pipe's current values.
                        If TempPipe.Description <> TempRow.pipeEditPipeDescription Then
                            TempPipe.Description = TempRow.pipeEditPipeDescription
                        End If
                        If TempPipe.Material <> TempRow.pipeEditMaterial Then
                            TempPipe.Material = TempRow.pipeEditMaterial
                        End If
                        Dim NewSize As Double = 0
                        If TempRow.pipeEditPipeShapeType = 3 Then
                            NewSize = TempRow.pipeEditPipeHeightValue
                        Else
                            NewSize = TempRow.pipeEditPipeDiameterValue
                        End If
                        ' Elevations are written after the resize, so AdjustPipeFlow uses the row
                        ' sizes that AdjustPipeSize refreshed from the pipe.
                        AdjustPipeFlow(TempPipe, TempRow)
                    End If
                    ' Structure saves run for every modified row, pipe rows and structure-only
                    ' rows alike.
                    SaveChangesToStartStructure(TempRow)
                    SaveChangesToEndStructure(TempRow)
                End If
            Next

            ' Clears ceStructure.PipeNetworkPartVals once all rows are written.
            ceStructure.PipeNetworkPartVals = Nothing
            'Removes the flag so that you don't save more than once
            Me.AcceptChanges()

            'This must be done because plan view structures does not change when a pipe end point is changed.
            Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument).REGEN(1)

        End Sub

        ''' <summary>
        ''' Resizes one pipe to the edited size, then reads the pipe back into the row. With an
        ''' unchanged family it calls ResizeByInnerDiaOrWidthViaSwapPart. With a new family it looks
        ''' up that family's Guid in CurrentPipeNetwork and calls ResizeByInnerDiaOrWidth with it.
        ''' </summary>
        Private Sub AdjustPipeSize(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow, ByVal NewPipePartFamily As String, ByVal OldPipePartFamily As String, ByVal NewPipeWidthSize As Double, ByVal NewPipeDiaSize As Double)
            Dim Guid As Object
            Dim TempBoolean As Boolean
            If NewPipePartFamily = OldPipePartFamily Then
                Guid = Pipe.PartFamily.Guid
                TempBoolean = False
            Else
                Guid = GetPartFamilyGuid(CurrentPipeNetwork, NewPipePartFamily)
                TempBoolean = True
            End If
            Dim TempPipeID As Double
            Try
                If TempBoolean Then
                    ' For a new family, shape type 3 resizes by the width argument and other
                    ' shapes by NewPipeDiaSize. SaveData fills NewPipeDiaSize with the height for
                    ' shape type 3 and with the diameter otherwise.
                    If EditedRow.pipeEditPipeShapeType = 3 Then
                        Pipe.ResizeByInnerDiaOrWidth(Guid, NewPipeWidthSize, True)
                    Else
                        Pipe.ResizeByInnerDiaOrWidth(Guid, NewPipeDiaSize, True)
                    End If
                Else
                    ' With the same family, box pipes pass the width and send NewPipeDiaSize as
                    ' the third argument, while other pipes pass 0 there.
                    If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                        Pipe.ResizeByInnerDiaOrWidthViaSwapPart(NewPipeWidthSize, True, NewPipeDiaSize)
                    Else
                        Pipe.ResizeByInnerDiaOrWidthViaSwapPart(NewPipeDiaSize, True, 0)
                    End If
                End If

                ' The resulting pipe size is scaled to the part units (x1000 for mm, x12 for inch)
                ' so it can be compared with the request, which SaveData scaled the same way.
                Dim TempPipeWidth As Double, TempPipeHeight As Double
                If Part_PipeSizeUnits = "mm" Then
                    TempPipeID = Pipe.InnerDiameterOrWidth * 1000
                    TempPipeWidth = Pipe.InnerDiameterOrWidth * 1000
                    TempPipeHeight = Pipe.InnerHeight * 1000
                End If

                If Part_PipeSizeUnits = "inch" Then
                    TempPipeID = Pipe.InnerDiameterOrWidth * 12
                    TempPipeWidth = Pipe.InnerDiameterOrWidth * 12
                    TempPipeHeight = Pipe.InnerHeight * 12
                End If


                ' A warning is appended when the size did not take. For boxes that means the
                ' scaled width differs from the request; for other shapes both the scaled diameter
                ' and the pipe's InnerHeight differ from it.
                If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                    If TempPipeID <> NewPipeWidthSize Then
                        NumberOfErrors += 1
                        ' NumberOfErrors is incremented before ReDim Preserve, so the array grows
                        ' by one, the new message lands at index NumberOfErrors and earlier
                        ' messages are kept.
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" + Pipe.Name + " not changed. Check for existance of Part Family."
                    End If
                Else
                    If TempPipeID <> NewPipeDiaSize And Pipe.InnerHeight <> NewPipeDiaSize Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" + Pipe.Name + " not changed. Check for existance of Part Family."
                    End If
                End If

            Catch ex As Exception
                ' A failed resize shows a message and is not rethrown, so SaveData carries on with
                ' the remaining steps for this row.
                MsgBox("Autocad Civil3d is unable to update size on Pipe: " + Pipe.Name)
            End Try

            ' Runs after the Try even when the resize fails, so the row reflects the size the pipe
            ' actually has. Both branches write the same four values.
            If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                EditedRow.pipeEditPipeHeightValue = Pipe.InnerHeight
                EditedRow.pipeEditPipeWidthValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeDiameterValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeDiameterDropDown = Pipe.GetPipeDiamterValueForPipeEdit
            Else
                EditedRow.pipeEditPipeDiameterValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeWidthValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeHeightValue = Pipe.InnerHeight
                EditedRow.pipeEditPipeDiameterDropDown = Pipe.GetPipeDiamterValueForPipeEdit
            End If
        End Sub

        'adjust the slope based on the sum of the previous line with a projected invert
        Private Sub AdjustPipeFlow(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow)
            ' Writes back center Z as row invert plus half the row diameter, or half the row
            ' height for shape 3. It uses the same
            ' flow-direction mapping as loading, so the row start goes to EndPoint when flow runs
            ' end to start. Changes of 0.001 or less are not written, so round-trip differences
            ' leave the drawing alone.
            Dim HalfSize As Double = EditedRow.pipeEditPipeDiameterValue / 2
            ' Example: an invert of 99.7 with a 0.6 diameter writes a centre Z of 100.0.
            If EditedRow.pipeEditPipeShapeType = 3 Then HalfSize = EditedRow.pipeEditPipeHeightValue / 2
            If Pipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
            Else
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
            End If

        End Sub

    End Class
End Class
