Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        Public CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Private AllowProcessRowChangedEvent As Boolean

        Public SelectForm As frmPipeEdit4SelectRun
        Public ListOfErrors() As String
        Public NumberOfErrors As Integer


        Private doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

        Private TempSortOrder As Integer

        Public Settings_HoldDifferences As String
        Public Settings_HoldDifferenceAmount As Double
        Public Settings_ResizePipe As String
        Public Settings_ShowCenter As Boolean

        '//If changes are made the invert and obvert based on the size change, based on the user preferences inside the edit. 
        'This sub does not project anything, just adjusts the invert and obvert.
        Public Sub AdjustInvertObvertAfterResize(ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef PrevInfo As PipeEditTableStructureRowInfo)
            Dim changeInHeight As Double
            If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                changeInHeight = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
            ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then
                changeInHeight = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
            ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                changeInHeight = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
            Else
                changeInHeight = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
            End If

            If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then

                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + changeInHeight
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + changeInHeight

            ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - changeInHeight
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - changeInHeight


            ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + changeInHeight / 2
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + changeInHeight / 2
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - changeInHeight / 2
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - changeInHeight / 2

            End If

        End Sub

        Private Sub PipeDropDownStream(ByVal RowToChange As PipeEditTableRow)
            '//This sub will adjust the start invert and obvert based on the start struct drop of the RowToChange, Then send that
            'row with the start points adjusted into hold differences to push the change to the rest of the pipes downstream
            If RowToChange.pipeEditPipeLength < 0 Then
                Exit Sub
            End If
            '//Create pipe info to hold the "old" copy of data
            Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)

            Dim PrevPipeRow As PipeEditTableRow = GetPrevRow(RowToChange)
            If PrevPipeRow Is Nothing Then
                Exit Sub
            End If
            Dim StructDrop, DiffOldStartEndInvert, OldEndInvert As Double
            Dim ExtraChange As Double = 0

            StructDrop = RowToChange.pipeEditStartStructDrop


            OldEndInvert = PrevPipeRow.pipeEditEndInvertProjected
            DiffOldStartEndInvert = OldEndInvert - OldPipeInfo.pipeEditStartInvertProjected
            ExtraChange = DiffOldStartEndInvert - StructDrop


            If StructDrop <> 0 Then
                NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert + ExtraChange
                NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected + ExtraChange
                NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert + ExtraChange

                NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert + ExtraChange
                NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected + ExtraChange
                NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert + ExtraChange
            End If


            NewPipeInfo.CopyToPipeEditTableRow(RowToChange)
            '//Once the current pipe is updated with the new structure drop information. Get the next row. 
            'And send into hold differences to push this change downstream.. 

            Dim NextPipeRow As PipeEditTableRow = GetNextRow(RowToChange)
            If NextPipeRow IsNot Nothing Then

                If Settings_ShowCenter = True Then
                    Me.HoldDifferencesCenter(NextPipeRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM")
                Else
                    HoldDifferencesProjected(NextPipeRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM")
                End If
            End If
            Exit Sub


        End Sub
        Private Sub PipeDropUpStream(ByVal RowToChange As PipeEditTableRow)
            '//This sub will adjust the invert and obvert based on the end struct drop of the RowToChange,Then send that
            'row with the points adjusted into hold differences to push the change to the rest of the pipes upstream
            If RowToChange.pipeEditPipeLength < 0 Then
                Exit Sub
            End If
            '//Create pipe info to hold the "old" copy of data
            Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)

            Dim NextPipeRow As PipeEditTableRow = GetNextRow(RowToChange)
            If NextPipeRow Is Nothing Then
                Exit Sub
            End If
            Dim StructDrop, OldStartInvert, NewEndInvert As Double
            Dim ExtraChange As Double = 0

            StructDrop = RowToChange.pipeEditEndStructDrop
            OldStartInvert = NextPipeRow.pipeEditStartInvertProjected
            NewEndInvert = OldPipeInfo.pipeEditEndInvertProjected - OldStartInvert
            ExtraChange = StructDrop - NewEndInvert

            If StructDrop <> 0 Then
                NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert + ExtraChange
                NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected + ExtraChange
                NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert + ExtraChange

                NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert + ExtraChange
                NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected + ExtraChange
                NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert + ExtraChange
            End If

            NewPipeInfo.CopyToPipeEditTableRow(RowToChange)

            '//Once the current pipe is updated with the new structure drop information. Get the previous row. 
            'And send into hold differences to push this change upstream.. 

            Dim PrevPipeRow As PipeEditTableRow = GetPrevRow(RowToChange)
            If PrevPipeRow IsNot Nothing Then
                If Settings_ShowCenter = True Then
                    Me.HoldDifferencesCenter(PrevPipeRow, OldPipeInfo, NewPipeInfo, "UPSTREAM")
                Else
                    HoldDifferencesProjected(PrevPipeRow, OldPipeInfo, NewPipeInfo, "UPSTREAM")
                End If

            End If
            Exit Sub


        End Sub
        Private Sub HoldDifferencesProjected(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo, ByVal PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)
            If RowToChange Is Nothing Then
                Exit Sub
            End If
            If RowToChange.IspipeEditPipeLengthNull = True Then
                Exit Sub
            End If
            If RowToChange.pipeEditPipeLength < 0 Then
                Exit Sub
            End If
            '//Create pipe info to hold the "old" copy of data
            Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)
            Dim DifferenceInInvert, NewDiffInInvert, NewChange As Double
            If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                '//Then make the difference between the passed PrevPipe and the current pipe remain the same after the invert/project of the current pipe has changed
                DifferenceInInvert = PrevPipeOld.pipeEditEndInvertProjected - OldPipeInfo.pipeEditStartInvertProjected
                NewDiffInInvert = PrevPipeNew.pipeEditEndInvertProjected - OldPipeInfo.pipeEditStartInvertProjected
                NewChange = DifferenceInInvert - NewDiffInInvert
            ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                '//Then do not allow the prev pipes invert to go below the Settings_HoldDifferencesAmount. 

                Dim CurrentPrevPipeInvertDifferentce As Double
                Dim SettingValue As Double
                CurrentPrevPipeInvertDifferentce = PrevPipeNew.pipeEditEndInvertProjected - OldPipeInfo.pipeEditStartInvertProjected
                SettingValue = Settings_HoldDifferenceAmount
                If CurrentPrevPipeInvertDifferentce < SettingValue Then
                    NewChange = SettingValue - CurrentPrevPipeInvertDifferentce
                Else
                    NewChange = 0
                End If

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                '//Then make the difference between the passed PrevPipe and the current pipe remain the same after the invert/project of the current pipe has changed
                DifferenceInInvert = OldPipeInfo.pipeEditEndInvertProjected - PrevPipeOld.pipeEditStartInvertProjected
                NewDiffInInvert = OldPipeInfo.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                NewChange = (DifferenceInInvert - NewDiffInInvert) * -1

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                '//Then do not allow the prev pipes invert to go below the Settings_HoldDifferencesAmount. 

                Dim CurrentPrevPipeInvertDifferentce As Double
                Dim SettingValue As Double
                CurrentPrevPipeInvertDifferentce = OldPipeInfo.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                SettingValue = Settings_HoldDifferenceAmount
                If CurrentPrevPipeInvertDifferentce < SettingValue Then
                    NewChange = (SettingValue - CurrentPrevPipeInvertDifferentce) * -1
                Else
                    NewChange = 0
                End If


            End If

            If NewChange <> 0 Then
                NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert - NewChange
                NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected - NewChange
                NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert - NewChange

                NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert - NewChange
                NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected - NewChange
                NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert - NewChange
            End If


            NewPipeInfo.CopyToPipeEditTableRow(RowToChange)
            If Direction = "DOWNSTREAM" Then
                '//Then check for a new row downstream, the send into this routine again. 
                Dim NextPipeRow As PipeEditTableRow = GetNextRow(RowToChange)
                If NextPipeRow IsNot Nothing Then
                    Me.HoldDifferencesProjected(NextPipeRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM")
                End If
            ElseIf Direction = "UPSTREAM" Then
                Dim PrevPipeRow As PipeEditTableRow = GetPrevRow(RowToChange)
                If PrevPipeRow IsNot Nothing Then
                    Me.HoldDifferencesProjected(PrevPipeRow, OldPipeInfo, NewPipeInfo, "UPSTREAM")
                End If
            End If
            Exit Sub

        End Sub
        Private Sub HoldDifferencesCenter(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo, ByRef PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)
            If RowToChange Is Nothing Then
                Exit Sub
            End If
            If RowToChange.IspipeEditPipeLengthNull = True Then
                Exit Sub
            End If
            If RowToChange.pipeEditPipeLength < 0 Then
                Exit Sub
            End If
            '//Create pipe info to hold the "old" copy of data
            Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
            Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)
            Dim DifferenceInInvert, NewDiffInInvert, NewChange As Double
            If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                '//Then make the difference between the passed PrevPipe and the current pipe remain the same after the invert/project of the current pipe has changed
                DifferenceInInvert = PrevPipeOld.pipeEditEndInvert - OldPipeInfo.pipeEditStartInvert
                NewDiffInInvert = PrevPipeNew.pipeEditEndInvert - OldPipeInfo.pipeEditStartInvert
                NewChange = DifferenceInInvert - NewDiffInInvert
            ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                '//Then do not allow the prev pipes invert to go below the Settings_HoldDifferencesAmount. 

                Dim CurrentPrevPipeInvertDifferentce As Double
                Dim SettingValue As Double
                CurrentPrevPipeInvertDifferentce = PrevPipeNew.pipeEditEndInvert - OldPipeInfo.pipeEditStartInvert
                SettingValue = Settings_HoldDifferenceAmount
                If CurrentPrevPipeInvertDifferentce < SettingValue Then
                    NewChange = SettingValue - CurrentPrevPipeInvertDifferentce
                Else
                    NewChange = 0
                End If

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                '//Then make the difference between the passed PrevPipe and the current pipe remain the same after the invert/project of the current pipe has changed
                DifferenceInInvert = OldPipeInfo.pipeEditEndInvert - PrevPipeOld.pipeEditStartInvert
                NewDiffInInvert = OldPipeInfo.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                NewChange = (DifferenceInInvert - NewDiffInInvert) * -1

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                '//Then do not allow the prev pipes invert to go below the Settings_HoldDifferencesAmount. 

                Dim CurrentPrevPipeInvertDifferentce As Double
                Dim SettingValue As Double
                CurrentPrevPipeInvertDifferentce = OldPipeInfo.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                SettingValue = Settings_HoldDifferenceAmount
                If CurrentPrevPipeInvertDifferentce < SettingValue Then
                    NewChange = (SettingValue - CurrentPrevPipeInvertDifferentce) * -1
                Else
                    NewChange = 0
                End If


            End If

            If NewChange <> 0 Then
                NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert - NewChange
                NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected - NewChange
                NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert - NewChange

                NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert - NewChange
                NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected - NewChange
                NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert - NewChange
            End If


            NewPipeInfo.CopyToPipeEditTableRow(RowToChange)
            If Direction = "DOWNSTREAM" Then
                '//Then check for a new row downstream, the send into this routine again. 
                Dim NextPipeRow As PipeEditTableRow = GetNextRow(RowToChange)
                If NextPipeRow IsNot Nothing Then
                    Me.HoldDifferencesCenter(NextPipeRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM")
                End If
            ElseIf Direction = "UPSTREAM" Then
                Dim PrevPipeRow As PipeEditTableRow = GetPrevRow(RowToChange)
                If PrevPipeRow IsNot Nothing Then
                    Me.HoldDifferencesCenter(PrevPipeRow, OldPipeInfo, NewPipeInfo, "UPSTREAM")
                End If
            End If
            Exit Sub

        End Sub

        Public Sub LoadPipesFromSelectResultBuffer(ByVal PipeBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            AllowProcessRowChangedEvent = False

            ReDim ListOfErrors(0)
            NumberOfErrors = 0

            Me.Rows.Clear()
            If doc Is Nothing Then
                doc = ceApp.PipeCOMApp.ActiveDocument
            End If

            Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim UpperLimit, x As Integer
            Dim ent As Autodesk.AutoCAD.Interop.Common.AcadEntity
            If Not (UBound(PipeBuffer.AsArray) < 0) Then
                Dim OldPipeID As Long
                If PipeBuffer.AsArray(0).TypeCode = Global.Autodesk.AutoCAD.Runtime.LispDataType.ObjectId And UBound(PipeBuffer.AsArray) >= 0 Then
                    Dim FirstPipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = DirectCast(PipeBuffer.AsArray(0).Value, Autodesk.AutoCAD.DatabaseServices.ObjectId)
                    OldPipeID = FirstPipeID.OldIdPtr.ToInt64
                    ent = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(OldPipeID)
                End If
                If TypeOf (ent) Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
                    CurrentPipe = DirectCast(ent, Autodesk.AECC.Interop.Pipe.AeccPipe)
                End If
                CurrentPipeNetwork = doc.PipeNetworks.Item(cePipe.GetNetworkName(CurrentPipe))

                UpperLimit = UBound(PipeBuffer.AsArray)
                TempSortOrder = 0
                For x = 0 To UpperLimit
                    Try
                        If PipeBuffer.AsArray(x).TypeCode = Global.Autodesk.AutoCAD.Runtime.LispDataType.ObjectId Then
                            Dim PipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = DirectCast(PipeBuffer.AsArray(x).Value, Autodesk.AutoCAD.DatabaseServices.ObjectId)
                            OldPipeID = PipeID.OldIdPtr.ToInt64
                            ent = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(OldPipeID)
                        Else
                            Continue For
                        End If
                        If TypeOf (ent) Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
                            CurrentPipe = DirectCast(ent, Autodesk.AECC.Interop.Pipe.AeccPipe)
                        Else
                            Continue For
                        End If

                        '//Pipe checks!
                        '// If the flow direction programmatically does not match the start point/end point z values- add a warning error. 

                        If CurrentPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And CurrentPipe.StartPoint.Z > CurrentPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has the flow direction on it set improperly."
                        End If
                        If CurrentPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And CurrentPipe.StartPoint.Z < CurrentPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has the flow direction on it set improperly."
                        End If
                        If CurrentPipe.Length2D <= 0 Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " is zero length (Start point and End point are the same)."
                        End If
                        If CurrentPipe.StartStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has no start structure."
                        End If
                        If CurrentPipe.EndStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has no end structure."
                        End If

                        Add_Row_To_Datawindow(CurrentPipe)


                    Catch ex As Exception
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Error - a pipe could not be added to the table: " & ex.Message

                    End Try
                Next
                Me.Add_Final_Structure_To_Segment(CurrentPipe)
            End If

            Me.SetProjectedValues(Nothing)
            Me.SetStructureDrops()
            Me.AcceptChanges()
            AllowProcessRowChangedEvent = True
        End Sub

        Public Sub LoadPipesFromSelectForm()
            AllowProcessRowChangedEvent = False

            ReDim ListOfErrors(0)
            NumberOfErrors = 0

            Me.Rows.Clear()
            If SelectForm Is Nothing Then
                MsgBox("Error - the select form has not been set inside the PipeEditor. Please contact support")
                AllowProcessRowChangedEvent = True
                Exit Sub
            End If
            If doc Is Nothing Then
                doc = ceApp.PipeCOMApp.ActiveDocument
            End If

            Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            CurrentPipeNetwork = SelectForm.SelectedPipesNetwork
            If SelectForm.SelectedPipesCount > 0 Then
                Dim UpperLimit As Integer = SelectForm.SelectedPipesCount - 1
                Dim x As Integer
                TempSortOrder = 0
                For x = 0 To UpperLimit

                    CurrentPipe = SelectForm.SelectedPipes.Item(x)

                    '//Pipe checks!
                    '// If the flow direction programmatically does not match the start point/end point z values- add a warning error. 

                    If CurrentPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And CurrentPipe.StartPoint.Z > CurrentPipe.EndPoint.Z Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has the flow direction on it set improperly."
                    End If
                    If CurrentPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And CurrentPipe.StartPoint.Z < CurrentPipe.EndPoint.Z Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has the flow direction on it set improperly."
                    End If
                    If CurrentPipe.Length2D <= 0 Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " is zero length (Start point and End point are the same)."
                    End If
                    If CurrentPipe.StartStructure Is Nothing Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has no start structure."
                    End If
                    If CurrentPipe.EndStructure Is Nothing Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & CurrentPipe.Name & " has no end structure."
                    End If

                    Add_Row_To_Datawindow(CurrentPipe)

                Next
                Me.Add_Final_Structure_To_Segment(CurrentPipe)

                CurrentPipe = SelectForm.SelectedPipes.Item(0)

            End If
            Me.SetProjectedValues(Nothing)
            Me.SetStructureDrops()
            Me.AcceptChanges()
            AllowProcessRowChangedEvent = True
        End Sub

    End Class


End Class
