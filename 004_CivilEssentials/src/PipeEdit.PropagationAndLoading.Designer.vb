Option Compare Text

Partial Public Class PipeEdit
    Inherits System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        Public CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork ' This variable keeps track of which network the pipes are in.
        Private AllowProcessRowChangedEvent As Boolean ' this controls weather the PipeEditTableDataTable_ColumnChanged is enabled or not (simular to turning on and off an event by "removehandler RowChanged, AddressOf PipeEditTableDataTable_ColumnChanged").
        Public SelectForm As frmPipeEdit4SelectRun
        Public ListOfErrors() As String
        Public NumberOfErrors As Integer
        ' the following are settings controlled by the Extented datatable side.
        Private doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument 'this simply holds the active document (used for autocad object to com object)
        Private TempSortOrder As Integer
        Public Settings_HoldDifferences As String 'Holds differences will lock the existing pipe runs and then resize the selected pogitons. Holding the differences will insure the slope of this other run doesn't change. There will be a check box to help add or remove the desired amount
        Public Settings_HoldDifferenceAmount As Double
        Public Settings_ShowCenter As Boolean

        ''' <summary>
        ''' This method is ment to take the old info and the new info on a row to change the invert and obvert when the pipe shape is resized.
        ''' </summary>
        ''' <param name="NewInfo"></param>
        ''' <param name="PrevInfo"></param>
        ''' <remarks></remarks>
        Public Sub AdjustInvertObvertAfterResize(ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef PrevInfo As PipeEditTableStructureRowInfo)
            'First lets see what the change in the height or diameter is
            Dim Change As Double
            If NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                Change = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeHeightValue
            ElseIf NewInfo.pipeEditPipeShapeType = 3 And PrevInfo.pipeEditPipeShapeType <> 3 Then
                Change = NewInfo.pipeEditPipeHeightValue - PrevInfo.pipeEditPipeDiameterValue
            ElseIf NewInfo.pipeEditPipeShapeType <> 3 And PrevInfo.pipeEditPipeShapeType = 3 Then
                Change = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeHeightValue
            Else
                Change = NewInfo.pipeEditPipeDiameterValue - PrevInfo.pipeEditPipeDiameterValue
            End If
            If Me.Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + Change
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + Change
            ElseIf Me.Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - Change
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - Change
            ElseIf Me.Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + (Change / 2)
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + (Change / 2)
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - (Change / 2)
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - (Change / 2)
            End If
        End Sub

        ''' <summary>
        ''' This sub should adjust the end of the upstream pipe if the structure rim is raised or lowered.
        ''' </summary>
        ''' <param name="RowToChange"></param>
        ''' <remarks></remarks>
        Private Sub PipeDropDownStream(RowToChange As PipeEditTableRow)
            If RowToChange.pipeEditPipeLength >= 0 Then 'then we have a normal pipe and not a structure row.
                Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
                Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)
                Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange) 'Gets the Previous pipe row which helps use to know when it is to start here, the row above must be a structure.
                If PrevRow IsNot Nothing Then
                    Dim Change As Double = 0
                    Dim StructureRise As Double
                    StructureRise = RowToChange.pipeEditStartStructDrop 'pipeEditStartStructDrop this value is dropped diameter at the start of the pipe found due to the connecting structure being raised or lowered.
                    Change = PrevRow.pipeEditEndInvertProjected - OldPipeInfo.pipeEditStartInvertProjected - StructureRise
                    If StructureRise <> 0 Then
                        'Only change the invert if there is a amount change in the end pipe, this dramatically speeds up the edit.
                        NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert + Change
                        NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected + Change
                        NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert + Change
                        NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert + Change
                        NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected + Change
                        NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert + Change
                    End If
                    NewPipeInfo.CopyToPipeEditTableRow(RowToChange)
                    Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
                    If NextRow IsNot Nothing Then
                        If Settings_ShowCenter = True Then
                            HoldDifferencesCenter(NextRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM") 'we sent the PipeNew (ref) variable directly since it convieniently represents the previous row.
                        Else
                            HoldDifferencesProjected(NextRow, OldPipeInfo, NewPipeInfo, "DOWNSTREAM") 'we sent the PipeNew (ref) variable directly since it convieniently represents the previous row.
                        End If
                    End If
                End If
            End If
        End Sub

        Private Sub PipeDropUpStream(RowToChange As PipeEditTableRow)
            If RowToChange.pipeEditPipeLength >= 0 Then 'then we have a normal pipe and not a structure row.
                Dim OldPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
                Dim NewPipeInfo As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(OldPipeInfo)
                Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange) 'Gets the next pipe row which helps use to know when it is to end here, the row below must be a structure.
                If NextRow IsNot Nothing Then
                    Dim Change As Double = 0
                    Dim Diff As Double
                    Dim PrevInv As Double
                    Dim StructureRise As Double
                    StructureRise = RowToChange.pipeEditEndStructDrop 'pipeEditEndStructDrop this value is dropped diameter at the end of the pipe found due to the connecting structure being raised or lowered.
                    PrevInv = NextRow.pipeEditStartInvertProjected
                    Diff = OldPipeInfo.pipeEditEndInvertProjected - PrevInv
                    Change = StructureRise - Diff
                    If StructureRise <> 0 Then
                        'Only change the invert if there is an amount change in the end pipe, this dramatically speeds up the edit.
                        NewPipeInfo.pipeEditStartInvert = NewPipeInfo.pipeEditStartInvert + Change
                        NewPipeInfo.pipeEditStartInvertProjected = NewPipeInfo.pipeEditStartInvertProjected + Change
                        NewPipeInfo.pipeEditStartObvert = NewPipeInfo.pipeEditStartObvert + Change
                        NewPipeInfo.pipeEditEndInvert = NewPipeInfo.pipeEditEndInvert + Change
                        NewPipeInfo.pipeEditEndInvertProjected = NewPipeInfo.pipeEditEndInvertProjected + Change
                        NewPipeInfo.pipeEditEndObvert = NewPipeInfo.pipeEditEndObvert + Change
                    End If
                    NewPipeInfo.CopyToPipeEditTableRow(RowToChange)
                    Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange) 'Gets the Previous pipe row which helps use to know when it is to start here, the row above must be a structure.
                    If PrevRow IsNot Nothing Then
                        If Settings_ShowCenter = True Then
                            HoldDifferencesCenter(PrevRow, OldPipeInfo, NewPipeInfo, "UPSTREAM") 'we send the PipeNew (ref) variable directly since it is the row below us that gets effected.
                        Else
                            HoldDifferencesProjected(PrevRow, OldPipeInfo, NewPipeInfo, "UPSTREAM") 'we send the PipeNew (ref) variable directly since it conviniently represents the next row.
                        End If
                    End If
                End If
            End If
        End Sub

        Private Sub HoldDifferencesProjected(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo, ByVal PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)
            'First Load PrevPipe = RowToChange.GetpipeEditStructureInfo() this is left out because I figured we already have it when it was selected by the user but when calling the routine I assumed the user would have to get this.

            If RowToChange IsNot Nothing Then
                If RowToChange.IspipeEditPipeLengthNull = False Then
                    If RowToChange.pipeEditPipeLength >= 0 Then
                        'Then do the actual operation
                        Dim ThisPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
                        Dim ThisPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(ThisPipeOld)
                        Dim Change As Double
                        Dim PrevInvOld As Double
                        Dim PrevInvNew As Double

                        If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                            'Then this is the route of recursion for this routine so we measure the difference then move that deference up the line.
                            PrevInvOld = PrevPipeOld.pipeEditEndInvertProjected - ThisPipeOld.pipeEditStartInvertProjected
                            PrevInvNew = PrevPipeNew.pipeEditEndInvertProjected - ThisPipeOld.pipeEditStartInvertProjected
                            Change = PrevInvOld - PrevInvNew
                        ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                            'Then this is the route of recursion for this routine so we measure the difference from previous pipe to the one below it.
                            PrevInvNew = PrevPipeNew.pipeEditEndInvertProjected - ThisPipeOld.pipeEditStartInvertProjected
                            Dim MinAmount As Double = Settings_HoldDifferenceAmount
                            If PrevInvNew < MinAmount Then
                                Change = MinAmount - PrevInvNew
                            Else
                                Change = 0
                            End If
                        ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                            'Then this is the route of recursion for this routine so we measure the difference then move that deference up the line.
                            PrevInvOld = ThisPipeOld.pipeEditEndInvertProjected - PrevPipeOld.pipeEditStartInvertProjected
                            PrevInvNew = ThisPipeOld.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                            Change = (PrevInvOld - PrevInvNew) * -1
                        ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                            PrevInvNew = ThisPipeOld.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                            Dim MinAmount As Double = Settings_HoldDifferenceAmount
                            If PrevInvNew < MinAmount Then
                                Change = (MinAmount - PrevInvNew) * -1
                            Else
                                Change = 0
                            End If
                        End If
                        If Change <> 0 Then
                            'Only change the invert if there is an amount change in the end pipe, this dramatically speeds up the edit.
                            ThisPipeNew.pipeEditStartInvert = ThisPipeNew.pipeEditStartInvert - Change
                            ThisPipeNew.pipeEditStartInvertProjected = ThisPipeNew.pipeEditStartInvertProjected - Change
                            ThisPipeNew.pipeEditStartObvert = ThisPipeNew.pipeEditStartObvert - Change
                            ThisPipeNew.pipeEditEndInvert = ThisPipeNew.pipeEditEndInvert - Change
                            ThisPipeNew.pipeEditEndInvertProjected = ThisPipeNew.pipeEditEndInvertProjected - Change
                            ThisPipeNew.pipeEditEndObvert = ThisPipeNew.pipeEditEndObvert - Change
                        End If
                        ThisPipeNew.CopyToPipeEditTableRow(RowToChange)
                        If Direction = "DOWNSTREAM" Then
                            Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
                            If NextRow IsNot Nothing Then HoldDifferencesProjected(NextRow, ThisPipeOld, ThisPipeNew, "DOWNSTREAM")
                        ElseIf Direction = "UPSTREAM" Then
                            Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)
                            If PrevRow IsNot Nothing Then HoldDifferencesProjected(PrevRow, ThisPipeOld, ThisPipeNew, "UPSTREAM")
                        End If
                    End If
                End If
            End If
        End Sub

        Private Sub HoldDifferencesCenter(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo, ByRef PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)
            'First Load PrevPipe = RowToChange.GetpipeEditStructureInfo() this is left out because I figured we already have it when it was selected by the user but when calling the routine I assumed the user would have to get this.

            If RowToChange IsNot Nothing Then
                If RowToChange.IspipeEditPipeLengthNull = False Then
                    If RowToChange.pipeEditPipeLength >= 0 Then
                        'Then do the actual operation
                        Dim ThisPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(RowToChange)
                        Dim ThisPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(Of PipeEditTableStructureRowInfo)(ThisPipeOld)
                        Dim Change As Double
                        Dim PrevInvOld As Double
                        Dim PrevInvNew As Double
                        If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                            'Then this is the route of recursion for this routine so we measure the difference then move that deference up the line.
                            PrevInvOld = PrevPipeOld.pipeEditEndInvert - ThisPipeOld.pipeEditStartInvert
                            PrevInvNew = PrevPipeNew.pipeEditEndInvert - ThisPipeOld.pipeEditStartInvert
                            Change = PrevInvOld - PrevInvNew
                        ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                            'Then this is the route of recursion for this routine so we measure the difference from previous pipe to the one below it.
                            PrevInvNew = PrevPipeNew.pipeEditEndInvert - ThisPipeOld.pipeEditStartInvert
                            Dim MinAmount As Double = Settings_HoldDifferenceAmount
                            If PrevInvNew < MinAmount Then
                                Change = MinAmount - PrevInvNew
                            Else
                                Change = 0
                            End If
                        ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                            'Then this is the route of recursion for this routine so we measure the difference then move that deference up the line.
                            PrevInvOld = ThisPipeOld.pipeEditEndInvert - PrevPipeOld.pipeEditStartInvert
                            PrevInvNew = ThisPipeOld.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                            Change = (PrevInvOld - PrevInvNew) * -1
                        ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                            PrevInvNew = ThisPipeOld.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                            Dim MinAmount As Double = Settings_HoldDifferenceAmount
                            If PrevInvNew < MinAmount Then
                                Change = (MinAmount - PrevInvNew) * -1
                            Else
                                Change = 0
                            End If
                        End If
                        If Change <> 0 Then
                            'Only change the invert if there is an amount change in the end pipe, this dramatically speeds up the edit.
                            ThisPipeNew.pipeEditStartInvert = ThisPipeNew.pipeEditStartInvert - Change
                            ThisPipeNew.pipeEditStartInvertProjected = ThisPipeNew.pipeEditStartInvertProjected - Change
                            ThisPipeNew.pipeEditStartObvert = ThisPipeNew.pipeEditStartObvert - Change
                            ThisPipeNew.pipeEditEndInvert = ThisPipeNew.pipeEditEndInvert - Change
                            ThisPipeNew.pipeEditEndInvertProjected = ThisPipeNew.pipeEditEndInvertProjected - Change
                            ThisPipeNew.pipeEditEndObvert = ThisPipeNew.pipeEditEndObvert - Change
                        End If
                        ThisPipeNew.CopyToPipeEditTableRow(RowToChange)
                        If Direction = "DOWNSTREAM" Then
                            Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
                            If NextRow IsNot Nothing Then HoldDifferencesCenter(NextRow, ThisPipeOld, ThisPipeNew, "DOWNSTREAM")
                        ElseIf Direction = "UPSTREAM" Then
                            Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)
                            If PrevRow IsNot Nothing Then HoldDifferencesCenter(PrevRow, ThisPipeOld, ThisPipeNew, "UPSTREAM")
                        End If
                    End If
                End If
            End If
        End Sub

        Public Sub LoadPipesFromSelectResultBuffer(ByVal PipeBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            AllowProcessRowChangedEvent = False 'Temporarily disable processing row changed events inside the sub taht loads the data
            ReDim ListOfErrors(0)
            NumberOfErrors = 0
            Me.Rows.Clear()
            If doc Is Nothing Then 'Set the document object if it has not already been.
                doc = ceApp.PipeCOMApp.ActiveDocument
            End If
            Dim FirstPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim ThisPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim acadobj As Autodesk.AutoCAD.Interop.Common.AcadEntity
            Dim myId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim myLngAddr As Long

            'first get the network from the first pipe in case there are multiple networks.

            If UBound(PipeBuffer.AsArray) >= 0 Then
                If PipeBuffer.AsArray()(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ObjectId And UBound(PipeBuffer.AsArray) >= 0 Then
                    myId = PipeBuffer.AsArray()(0).Value 'get the first pipe object ID for use in converting that to a pipe com object
                    myLngAddr = myId.OldIdPtr.ToInt64
                    acadobj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(myLngAddr)
                End If
                If TypeOf acadobj Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
                    FirstPipe = acadobj
                End If
                CurrentPipeNetwork = doc.PipeNetworks.Item(cePipe.GetNetworkName(FirstPipe))
                Dim Size As Integer = UBound(PipeBuffer.AsArray) 'get how many pipes we have
                TempSortOrder = 0 'Keeps track so that the pipes preserve the order in which they were selected.
                For Counter = 0 To Size
                    Try
                        If PipeBuffer.AsArray()(Counter).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ObjectId Then
                            myId = PipeBuffer.AsArray()(Counter).Value 'Get the pipe object so that I only look at the netwroks as I need to
                            myLngAddr = myId.OldIdPtr.ToInt64
                            acadobj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(myLngAddr)
                        Else
                            Continue For
                        End If
                        If TypeOf acadobj Is Autodesk.AECC.Interop.Pipe.AeccPipe Then ThisPipe = acadobj Else Continue For
                        If ThisPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And ThisPipe.StartPoint.Z > ThisPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & ThisPipe.Name & " has the flow direction on it set improperly."
                        End If

                        If ThisPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And ThisPipe.StartPoint.Z < ThisPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & ThisPipe.Name & " has the flow direction on it set improperly."
                        End If

                        If ThisPipe.Length2D <= 0 Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & ThisPipe.Name & " is zero length (Start point and End point are the same)."
                        End If

                        If ThisPipe.StartStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & ThisPipe.Name & " has no start structure."
                        End If

                        If ThisPipe.EndStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & ThisPipe.Name & " has no end structure."
                        End If
                        Add_Row_To_Datawindow(ThisPipe)
                    Catch ex As Exception
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Error - a pipe could not be added to the table: " & ex.Message
                    End Try
                Next 'Continue for the next selection
                Add_Final_Structure_To_Segment(ThisPipe)
            End If
            'Now adjust if we are worried with showing the center or showing the projected values (Which could come into play if the cross slope was high in a pipe.
            SetProjectedValues(Nothing)
            SetStructureDrops()
            Me.AcceptChanges()
            AllowProcessRowChangedEvent = True 'Enable processing row changed events again.
        End Sub

        'This loads the pipes in the order that is found in the form (which may not be in the order picked up during the selection)
        Public Sub LoadPipesFromSelectForm()
            AllowProcessRowChangedEvent = False ' Temporarily disable processing row changed events inside the sub that loads the data
            ReDim ListOfErrors(0)
            NumberOfErrors = 0
            Me.Rows.Clear()
            If SelectForm Is Nothing Then
                MsgBox("Error - the select form has not been set inside the PipeEditor. Please contact support")
            Else
                If doc Is Nothing Then 'Set the document object if it has not already been.
                    doc = ceApp.PipeCOMApp.ActiveDocument
                End If
                Dim NewPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

                'first get the network from the first pipe in case there are multiple networks.
                CurrentPipeNetwork = SelectForm.SelectedPipesNetwork
                If SelectForm.SelectedPipesCount > 0 Then
                    Dim Size As Integer = SelectForm.SelectedPipesCount - 1 'get how many pipes we have
                    TempSortOrder = 0 'Keeps track so that the pipes preserve the order in which they were selected.
                    For Counter = 0 To Size
                        NewPipe = SelectForm.SelectedPipes(Counter)
                        If NewPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart And NewPipe.StartPoint.Z > NewPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has the flow direction on it set improperly."
                        End If

                        If NewPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd And NewPipe.StartPoint.Z < NewPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has the flow direction on it set improperly."
                        End If

                        If NewPipe.Length2D <= 0 Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " is zero length (Start point and End point are the same)."
                        End If

                        If NewPipe.StartStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has no start structure."
                        End If

                        If NewPipe.EndStructure Is Nothing Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has no end structure."
                        End If

                        Add_Row_To_Datawindow(NewPipe)
                    Next
                    Add_Final_Structure_To_Segment(NewPipe)
                    NewPipe = SelectForm.SelectedPipes(0)
                End If
                SetProjectedValues(Nothing)
                SetStructureDrops()
                Me.AcceptChanges()
                AllowProcessRowChangedEvent = True 'Enable processing row changed events again.
            End If
        End Sub
    End Class
End Class
