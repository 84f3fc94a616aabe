Option Strict Off
Option Explicit On
Imports CivilEssentials
Imports Autodesk.AECC.Interop.Pipe

Namespace Global.JaldeTia
Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        Public CurrentPipeNetwork As AeccPipeNetwork
        
        Private AllowProcessRowChangedEvent As Boolean
        
        Private TempSortOrder As Integer
        
        Private Function Add_Row_To_Datawindow(ByVal Currentpipe As AeccPipe) As PipeEditTableRow
 
            'this function sets up a new row for a pipe
            'always fill for no nulls
            Dim newrowpipeedit As PipeEditTableRow
            newrowpipeedit = DirectCast(Me.NewRow, PipeEditTableRow)
            Me.FillPipeEditTableRowForNoNulls(newrowpipeedit)
            'Alignment
            If Currentpipe.Alignment Is Nothing = False Then
                newrowpipeedit.pipeEditAlignmentName = Currentpipe.Alignment.Name.ToString
            End If
            Dim pipeDiameter As Double = Currentpipe.GetPipeInnerDepth() 'bug18145

            If Currentpipe.FlowDirection = AeccPipeFlowDirection.aeccFlowDirectionEndToStart Then

                newrowpipeedit.pipeEditStartInvert = Currentpipe.EndPoint.Z - pipeDiameter / 2
                newrowpipeedit.pipeEditStartObvert = Currentpipe.EndPoint.Z + pipeDiameter / 2
                newrowpipeedit.pipeEditEndInvert = Currentpipe.StartPoint.Z - pipeDiameter / 2
                newrowpipeedit.pipeEditEndObvert = Currentpipe.StartPoint.Z + pipeDiameter / 2

            Else
                newrowpipeedit.pipeEditEndInvert = Currentpipe.EndPoint.Z - pipeDiameter / 2
                newrowpipeedit.pipeEditEndObvert = Currentpipe.EndPoint.Z + pipeDiameter / 2
                newrowpipeedit.pipeEditStartInvert = Currentpipe.StartPoint.Z - pipeDiameter / 2
                newrowpipeedit.pipeEditStartObvert = Currentpipe.StartPoint.Z + pipeDiameter / 2

            End If

            'material
            newrowpipeedit.pipeEditMaterial = Currentpipe.Material
            'Network
            newrowpipeedit.pipeEditNetworkName = CurrentPipeNetwork.Name


            'assume its circular until we find it's not, and catch all possible values here...
            newrowpipeedit.pipeEditPipeShapeType = CStr(Currentpipe.SweptShape)

            If Currentpipe.SweptShape = 3 Then
                newrowpipeedit.pipeEditPipeDiameterValue = CStr(Currentpipe.InnerDiameterOrWidth)
                newrowpipeedit.pipeEditPipeWidthValue = CStr(Currentpipe.InnerDiameterOrWidth)
                newrowpipeedit.pipeEditPipeHeightValue = CStr(Currentpipe.InnerHeight)
                newrowpipeedit.pipeEditPipeDiameterDropDown = Currentpipe.InnerDiameterOrWidth.ToString & "x" & Currentpipe.InnerHeight.ToString
            Else
                newrowpipeedit.pipeEditPipeDiameterValue = CStr(Currentpipe.InnerDiameterOrWidth)
                newrowpipeedit.pipeEditPipeWidthValue = CStr(Currentpipe.InnerDiameterOrWidth)
                newrowpipeedit.pipeEditPipeHeightValue = CStr(Currentpipe.InnerHeight)


                newrowpipeedit.pipeEditPipeDiameterDropDown = Currentpipe.InnerDiameterOrWidth.ToString


            End If

            newrowpipeedit.pipeEditPipeDiameterDropDown = Currentpipe.GetPipeDiamterValueForPipeEdit 'bug18147
            newrowpipeedit.pipeEditPipePartFamilyDropDown = Currentpipe.PartFamily.Name
            newrowpipeedit.pipeEditPipeLength = Currentpipe.Length2D
            newrowpipeedit.pipeEditPipeName = Currentpipe.Name
            newrowpipeedit.pipeEditPipeDescription = Currentpipe.Description

            newrowpipeedit.pipeEditPipeThickness = Currentpipe.WallThickness
            newrowpipeedit.pipeEditSlope = Currentpipe.Slope * 100
            'Save complete data for start structure, null if not available
            Dim TempStartStruct As AeccStructure
            Dim InvertedStartAngle As Double
            Dim TempEndStruct As AeccStructure
            Dim InvertedEndAngle As Double

            TempStartStruct = PipeStartStructure(Currentpipe)
            If Not (TempStartStruct Is Nothing) Then

                newrowpipeedit.pipeEditStartStructDiameter = TempStartStruct.StructureInnerDiameterOrWidth
                newrowpipeedit.pipeEditStartStructRadius = TempStartStruct.StructureInnerDiameterOrWidth / 2

                newrowpipeedit.pipeEditStartStructname = TempStartStruct.Name
                newrowpipeedit.pipeEditStartStructRim = TempStartStruct.RimElevation
                newrowpipeedit.pipeEditStartStructSumpelev = TempStartStruct.SumpElevation

                If TempStartStruct.ControlSumpBy = AeccStructureControlSumpBy.aeccControlSumpByDepth Then
                    newrowpipeedit.pipeEditStartStructSump = TempStartStruct.SumpDepth
                Else
                    newrowpipeedit.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(TempStartStruct)
                End If

                InvertedStartAngle = ceStructure.GetExitAngle(TempStartStruct) * 180 / System.Math.PI
                If InvertedStartAngle >= 0 Then
                    newrowpipeedit.pipeEditStartStructAngle = InvertedStartAngle
                End If
            Else
                newrowpipeedit.pipeEditStartStructDiameter = 0
                newrowpipeedit.pipeEditStartStructRim = 0
                newrowpipeedit.pipeEditStartStructSumpelev = 0
                newrowpipeedit.pipeEditStartStructSump = 0
                newrowpipeedit.pipeEditStartStructAngle = 0
            End If

            TempEndStruct = PipeEndStructure(Currentpipe)
            If Not (TempEndStruct Is Nothing) Then

                newrowpipeedit.pipeEditEndStructDiameter = TempEndStruct.StructureInnerDiameterOrWidth
                newrowpipeedit.pipeEditEndStructRadius = TempEndStruct.StructureInnerDiameterOrWidth / 2

                newrowpipeedit.pipeEditEndStructName = TempEndStruct.Name
                newrowpipeedit.pipeEditEndStructRim = TempEndStruct.RimElevation
                newrowpipeedit.pipeEditEndStructSumpElev = TempEndStruct.SumpElevation

                If TempEndStruct.ControlSumpBy = AeccStructureControlSumpBy.aeccControlSumpByDepth Then
                    newrowpipeedit.pipeEditEndStructSump = TempEndStruct.SumpDepth
                Else
                    newrowpipeedit.pipeEditEndStructSump = ceStructure.Calculate_SumpDepth(TempEndStruct)
                End If

                InvertedEndAngle = ceStructure.GetExitAngle(TempEndStruct) * 180 / System.Math.PI
                If InvertedEndAngle >= 0 Then

                    newrowpipeedit.pipeEditEndStructAngle = InvertedEndAngle

                End If

            Else
                newrowpipeedit.pipeEditEndStructDiameter = 0
                newrowpipeedit.pipeEditEndStructRim = 0
                newrowpipeedit.pipeEditEndStructSumpElev = 0
                newrowpipeedit.pipeEditEndStructSump = 0
                newrowpipeedit.pipeEditEndStructAngle = 0
            End If


            'Pipe run name is never available from pipes. set it to null
            newrowpipeedit.pipeEditPipeRunName = ""
            newrowpipeedit.pipeEditSortOrder = TempSortOrder
            TempSortOrder = TempSortOrder + 1
            'Find structures before and after this pipe, add information for first pipe if available
            'Start structure first
            Dim ConnectedPipesCount As Integer     'debug17080
            Dim PreviousPipename As String     'debug17080
            Dim PipeObj As AeccPipe
            Dim Count As Integer
            Dim count2 As Integer = 1
            If Not (TempStartStruct Is Nothing) Then

                ConnectedPipesCount = ceStructure.ConnectedPipesCount(TempStartStruct)
                If ConnectedPipesCount > 11 Then
                    MsgBox("Structure " & TempStartStruct.Name & " has " & ConnectedPipesCount.ToString & " pipes connected. Only 11 can be handled by the pipe editor")
                    ConnectedPipesCount = 11
                End If

                For Count = 0 To ConnectedPipesCount - 1
                    PipeObj = ceStructure.ConnectedPipe(TempStartStruct, Count, CurrentPipeNetwork)
                    If PipeEndStructure(PipeObj) Is Nothing = False Then
                        If PipeEndStructure(PipeObj).ObjectID = TempStartStruct.ObjectID And PipeObj.ObjectID <> Currentpipe.ObjectID Then
                            PreviousPipename = "pipeEditPrevPipe" & CStr(count2)
                            newrowpipeedit(PreviousPipename) = PipeObj.Name
                            count2 = count2 + 1
                        End If
                    End If
                Next
            End If

            'End structure next
            If Not (TempEndStruct Is Nothing) Then

                count2 = 1
                ConnectedPipesCount = ceStructure.ConnectedPipesCount(TempEndStruct)
                If ConnectedPipesCount > 11 Then
                    MsgBox("Structure " & TempEndStruct.Name & " has " & ConnectedPipesCount.ToString & " pipes connected. Only 11 can be handled by the pipe editor")
                    ConnectedPipesCount = 11
                End If
                For Count = 0 To ConnectedPipesCount - 1
                    PipeObj = ceStructure.ConnectedPipe(TempEndStruct, Count, CurrentPipeNetwork)
                    If Not (PipeStartStructure(PipeObj) Is Nothing) Then
                        If PipeStartStructure(PipeObj).ObjectID = TempEndStruct.ObjectID And PipeObj.ObjectID <> Currentpipe.ObjectID Then
                            PreviousPipename = "pipeEditNextPipe" & CStr(count2)
                            newrowpipeedit(PreviousPipename) = PipeObj.Name
                            count2 = count2 + 1
                        End If
                    End If
                Next
            End If

            Me.Rows.Add(newrowpipeedit)
            Return newrowpipeedit

        End Function

        Private Function Add_Final_Structure_To_Segment(ByVal Currentpipe As AeccPipe) As PipeEditTableRow

            'this function sets up a the final row for a pipe segment
            'it contains data for the structure only.
            'End structure first
            Dim TempEndStruct As AeccStructure
            Dim newrowpipeedit As PipeEditTableRow
            TempEndStruct = PipeEndStructure(Currentpipe)
            If Not (TempEndStruct Is Nothing) Then
                'always fill for no nulls
                newrowpipeedit = DirectCast(Me.NewRow, PipeEditTableRow)
                Me.FillPipeEditTableRowForNoNulls(newrowpipeedit)


                newrowpipeedit.pipeEditNetworkName = CurrentPipeNetwork.Name

                newrowpipeedit.pipeEditStartStructDiameter = TempEndStruct.StructureInnerDiameterOrWidth
                newrowpipeedit.pipeEditStartStructRadius = TempEndStruct.StructureInnerDiameterOrWidth / 2

                newrowpipeedit.pipeEditStartStructname = TempEndStruct.Name
                newrowpipeedit.pipeEditStartStructRim = TempEndStruct.RimElevation
                newrowpipeedit.pipeEditStartStructSumpelev = TempEndStruct.SumpElevation

                newrowpipeedit.pipeEditPipeRunName = ""
                newrowpipeedit.pipeEditPipeName = Currentpipe.Name
                newrowpipeedit.pipeEditPipeLength = -1

                If TempEndStruct.ControlSumpBy = AeccStructureControlSumpBy.aeccControlSumpByDepth Then
                    newrowpipeedit.pipeEditStartStructSump = TempEndStruct.SumpDepth
                Else
                    newrowpipeedit.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(TempEndStruct)
                End If

                Dim InvertedStartAngle As Double = ceStructure.GetExitAngle(TempEndStruct) * 180 / System.Math.PI
                If InvertedStartAngle >= 0 Then
                    newrowpipeedit.pipeEditStartStructAngle = InvertedStartAngle
                End If
                newrowpipeedit.pipeEditSortOrder = TempSortOrder    're-write to ensure structure lines up directly under pipe
                TempSortOrder = TempSortOrder + 1

                'Start structure next
                Dim TempStartStruct As AeccStructure
                Dim ConnectedPipesCount As Integer     'debug17080
                Dim PreviousPipename As String     'debug17080
                Dim PipeObj As AeccPipe
                Dim Count As Integer
                Dim count2 As Integer = 1

                TempStartStruct = PipeEndStructure(Currentpipe)
                If Not (TempStartStruct Is Nothing) Then

                    ConnectedPipesCount = ceStructure.ConnectedPipesCount(TempStartStruct)
                    If ConnectedPipesCount > 11 Then
                        MsgBox("Structure " & TempStartStruct.Name & " has " & ConnectedPipesCount.ToString & " pipes connected. Only 11 can be handled by the pipe editor")
                        ConnectedPipesCount = 11
                    End If

                    For Count = 0 To ConnectedPipesCount - 1
                        PipeObj = ceStructure.ConnectedPipe(TempStartStruct, Count, CurrentPipeNetwork)
                        If PipeEndStructure(PipeObj) Is Nothing = False Then
                            If PipeEndStructure(PipeObj).ObjectID = TempStartStruct.ObjectID And PipeObj.ObjectID <> Currentpipe.ObjectID Then
                                PreviousPipename = "pipeEditPrevPipe" & CStr(count2)
                                newrowpipeedit(PreviousPipename) = PipeObj.Name
                                count2 = count2 + 1
                            End If
                        End If
                    Next
                End If

                'End structure next
                TempEndStruct = PipeEndStructure(Currentpipe)
                If Not (TempEndStruct Is Nothing) Then

                    count2 = 1
                    ConnectedPipesCount = ceStructure.ConnectedPipesCount(TempEndStruct)
                    If ConnectedPipesCount > 11 Then
                        MsgBox("Structure " & TempEndStruct.Name & " has " & ConnectedPipesCount.ToString & " pipes connected. Only 11 can be handled by the pipe editor")
                        ConnectedPipesCount = 11
                    End If
                    For Count = 0 To ConnectedPipesCount - 1
                        PipeObj = ceStructure.ConnectedPipe(TempEndStruct, Count, CurrentPipeNetwork)
                        If Not (PipeStartStructure(PipeObj) Is Nothing) Then
                            If PipeStartStructure(PipeObj).ObjectID = TempEndStruct.ObjectID And PipeObj.ObjectID <> Currentpipe.ObjectID Then
                                PreviousPipename = "pipeEditNextPipe" & CStr(count2)
                                newrowpipeedit(PreviousPipename) = PipeObj.Name
                                count2 = count2 + 1
                            End If
                        End If
                    Next
                End If


                Me.Rows.Add(newrowpipeedit)
            End If
            Return newrowpipeedit
        End Function

        Private Function PipeStartStructure(ByVal myPipe As AeccPipe) As AeccStructure

            If myPipe Is Nothing Then
                Return Nothing
            ElseIf myPipe.FlowDirection = AeccPipeFlowDirection.aeccFlowDirectionStartToEnd Then
                If Not (myPipe.StartStructure Is Nothing) Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            Else
                If Not (myPipe.EndStructure Is Nothing) Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            End If
        End Function

        Private Function PipeEndStructure(ByVal myPipe As AeccPipe) As AeccStructure

            If myPipe.FlowDirection = AeccPipeFlowDirection.aeccFlowDirectionStartToEnd Then
                If Not (myPipe.EndStructure Is Nothing) Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            Else
                If Not (myPipe.StartStructure Is Nothing) Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            End If
        End Function

        Private Sub SetProjectedValues(ByVal SkipRow As PipeEditTableRow)
            Dim TempRowdb As PipeEditTableRow
            Dim DoIt As Boolean
            For ctr = 0 To Rows.Count - 1
                TempRowdb = Rows.Item(ctr)
                If SkipRow Is Nothing Then
                    DoIt = True
                ElseIf TempRowdb.pipeEditPipeName <> SkipRow.pipeEditPipeName Then
                    DoIt = True
                Else
                    DoIt = False
                End If
                If DoIt = True Then
                    If TempRowdb.IspipeEditEndInvertNull() Or TempRowdb.IspipeEditStartInvertNull() Then
                    Else
                        CalculateInvertsProjected(TempRowdb)
                    End If
                End If
            Next
        End Sub

        Private Function CalculateInvertsProjected(ByRef TempRow As PipeEditTableRow) As Double
            Dim TempPipeDrop As Double = TempRow.pipeEditEndInvert - TempRow.pipeEditStartInvert
            Dim TempSlopeRatio As Double
            Dim TempPipeLength As Double = TempRow.pipeEditPipeLength
            TempSlopeRatio = TempPipeDrop / TempPipeLength

            Dim TempInvertOffset As Double
            Dim TempInvert As Double
            If TempRow.IspipeEditStartStructDiameterNull = False Then
                TempInvertOffset = TempRow.pipeEditStartStructDiameter / 2 * TempSlopeRatio
                TempInvert = TempRow.pipeEditStartInvert + TempInvertOffset
                TempRow.pipeEditStartInvertProjected = TempInvert
            Else
                TempRow.pipeEditStartInvertProjected = TempRow.pipeEditStartInvert
            End If

            If TempRow.IspipeEditEndStructDiameterNull = False Then
                TempInvertOffset = TempRow.pipeEditEndStructDiameter / 2 * TempSlopeRatio
                TempInvert = TempRow.pipeEditEndInvert - TempInvertOffset
                TempRow.pipeEditEndInvertProjected = TempInvert
            Else
                TempRow.pipeEditEndInvertProjected = TempRow.pipeEditEndInvert
            End If
        End Function

        Private Sub SetStructureDrops()
            Dim DropAmount As Double
            Dim TempEndStructInvert As Double
            Dim TempStartStructInvert As Double

            For crtr = 0 To Rows.Count - 2
                Dim TempRowTopdb As PipeEditTableRow = Rows.Item(crtr)
                Dim TempRowBottomdb As PipeEditTableRow = Rows.Item(crtr + 1)
                If TempRowTopdb.IspipeEditEndInvertProjectedNull = False And
                    TempRowBottomdb.IspipeEditStartInvertProjectedNull = False Then

                    If crtr = Rows.Count - 2 Then
                        TempRowBottomdb.pipeEditStartStructDrop = 0
                        TempRowTopdb.pipeEditEndStructDrop = 0
                        TempRowBottomdb.pipeEditStartStructDropCenter = 0
                        TempRowTopdb.pipeEditEndStructDropCenter = 0
                    Else
                        TempEndStructInvert = TempRowTopdb.pipeEditEndInvertProjected
                        TempStartStructInvert = TempRowBottomdb.pipeEditStartInvertProjected
                        DropAmount = TempEndStructInvert - TempStartStructInvert
                        TempRowBottomdb.pipeEditStartStructDrop = DropAmount
                        TempRowTopdb.pipeEditEndStructDrop = DropAmount

                        TempEndStructInvert = TempRowTopdb.pipeEditEndInvert
                        TempStartStructInvert = TempRowBottomdb.pipeEditStartInvert
                        DropAmount = TempEndStructInvert - TempStartStructInvert
                        TempRowBottomdb.pipeEditStartStructDropCenter = DropAmount
                        TempRowTopdb.pipeEditEndStructDropCenter = DropAmount
                    End If

                End If
            Next
        End Sub
        Public Sub RaiseOrLowerNetwork(AdjustAmount As Double, DoStructures As Boolean)
            Dim LoopTemp As PipeEditTableRow
            For LoopCounter = 0 To Rows.Count - 1
                LoopTemp = Rows.Item(LoopCounter)
                If LoopTemp.IspipeEditEndInvertNull() Or LoopTemp.IspipeEditStartInvertNull() Or LoopTemp.pipeEditPipeLength <= 0 Then
                Else
                    AllowProcessRowChangedEvent = False

                    LoopTemp.pipeEditEndInvert = LoopTemp.pipeEditEndInvert + AdjustAmount
                    LoopTemp.pipeEditEndInvertProjected = LoopTemp.pipeEditEndInvertProjected + AdjustAmount
                    LoopTemp.pipeEditEndObvert = LoopTemp.pipeEditEndObvert + AdjustAmount

                    LoopTemp.pipeEditStartInvert = LoopTemp.pipeEditStartInvert + AdjustAmount
                    LoopTemp.pipeEditStartInvertProjected = LoopTemp.pipeEditStartInvertProjected + AdjustAmount
                    LoopTemp.pipeEditStartObvert = LoopTemp.pipeEditStartObvert + AdjustAmount


                    If DoStructures And LoopTemp.pipeEditStartStructname <> "" Then
                        LoopTemp.pipeEditStartStructSumpelev = LoopTemp.pipeEditStartStructSumpelev + AdjustAmount
                    End If

                    If DoStructures And LoopTemp.pipeEditEndStructName <> "" Then
                        LoopTemp.pipeEditEndStructSumpElev = LoopTemp.pipeEditEndStructSumpElev + AdjustAmount
                    End If
                    AllowProcessRowChangedEvent = True
                End If
            Next
        End Sub
    End Class
End Class
End Namespace
