Option Strict Off
Option Explicit On

Imports System
Imports System.Data

Partial Public Class PipeEdit
    Inherits DataSet

    Partial Class PipeEditTableDataTable
        Inherits TypedTableBase(Of PipeEditTableRow)


#Region "Properties"
        ''' <summary>Useful to set to be the network we are currently working on</summary>
        Public CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork

        ''' <summary>Set to true or false depending on whether or not we want to process the change row events or not. Typically will be set to false when we are making bulk changes and true when we are making a change from the actual user's changes</summary>
        Private AllowProcessRowChangedEvent As Boolean

        Public SelectForm As frmPipeEdit4SelectRun
        Public ListOfErrors As String()
        Public NumberOfErrors As Integer
        Private doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

        Private TempSortOrder As Int32
#End Region

#Region "Settings From the Pipe Editor Settings"
        Public Settings_HoldDifferences As String
        Public Settings_HoldDifferenceAmount As Double
#End Region

#Region "Public Subs"

        ''' <summary>Given rectangular pipe, this code should apply depending on user settings to the inverts and obverts</summary>
        ''' <param name="NewInfo">The NEW info to check</param>
        ''' <param name="PrevInfo">The PREVIOUS info to check</param>
        Public Sub AdjustInvertObvertAfterResize(ByRef NewInfo As PipeEditTableStructureRowInfo, ByRef PrevInfo As PipeEditTableStructureRowInfo)

            Dim ChangeInSize As Double

            If CDbl(NewInfo.pipeEditPipeShapeType) = 3 And CDbl(PrevInfo.pipeEditPipeShapeType) = 3 Then
                'We have rectangular pipe BOTH on the new AND the old, so we can use the height property for the change
                'in the pipe's height
                ChangeInSize = CDbl(NewInfo.pipeEditPipeHeightValue) - CDbl(PrevInfo.pipeEditPipeHeightValue)
            ElseIf CDbl(NewInfo.pipeEditPipeShapeType) = 3 And CDbl(PrevInfo.pipeEditPipeShapeType) <> 3 Then
                'We have rectangular pipe ONLY on the new (round pipe being replaced by rectangular pipe), so we HAVE to use
                'the new value for the height for the change in size and the PREV/OLD value for diameter for the change
                ChangeInSize = CDbl(NewInfo.pipeEditPipeHeightValue) - CDbl(PrevInfo.pipeEditPipeDiameterValue)
            ElseIf CDbl(NewInfo.pipeEditPipeShapeType) <> 3 And CDbl(PrevInfo.pipeEditPipeShapeType) = 3 Then
                'We have rectangular pipe ONLY on the PREV/OLD (rectangular pipe being replaced by round pipe), so we HAVE to use
                'the new value for the diameter for the change in size and the PREV/OLD value for height for the change
                ChangeInSize = CDbl(NewInfo.pipeEditPipeDiameterValue) - CDbl(PrevInfo.pipeEditPipeHeightValue)
            Else
                'We have round pipe BOTH on the new AND the old, so we can use the diameter property for the change
                'in the pipe's diameter
                ChangeInSize = CDbl(NewInfo.pipeEditPipeDiameterValue) - CDbl(PrevInfo.pipeEditPipeDiameterValue)
            End If

            If Settings_ResizePipe = "Adjust Obvert (Hold Invert)" Then
                'Apply offset to changes to obvert only
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + ChangeInSize
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + ChangeInSize

            ElseIf Settings_ResizePipe = "Adjust Invert (Hold Obvert)" Then
                'Apply offset to changes to invert only
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - ChangeInSize
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - ChangeInSize

            ElseIf Settings_ResizePipe = "Adjust Invert and Obvert (Hold Center)" Then
                'Apply offset to changes to INV and OBV
                NewInfo.pipeEditStartObvert = PrevInfo.pipeEditStartObvert + ChangeInSize / 2
                NewInfo.pipeEditEndObvert = PrevInfo.pipeEditEndObvert + ChangeInSize / 2
                NewInfo.pipeEditStartInvert = PrevInfo.pipeEditStartInvert - ChangeInSize / 2
                NewInfo.pipeEditEndInvert = PrevInfo.pipeEditEndInvert - ChangeInSize / 2
            End If


        End Sub


        ''' <summary>Given two pipe rows, this will remove the structure drop row at the DOWNSTREAM end of the pipe</summary>
        ''' <param name="RowToChange">The row we are changing</param>
        ''' <remarks>will do nothing if row to change is null</remarks>
        Private Sub PipeDropDownStream(ByVal RowToChange As PipeEditTableRow)

            'Exit if we are zero length
            If RowToChange.pipeEditPipeLength < 0 Then Exit Sub

            'Get the current info about the station and downstream structure
            Dim PrevPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(RowToChange)

            Dim PrevPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(PrevPipeOld)

            Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)
            If PrevRow Is Nothing Then Exit Sub

            'Now, the change

            'Find out how much we are going to change the PIPE elevations by
            Dim DifferenceAmount As Double = 0

            Dim DropAmount As Double = RowToChange.pipeEditStartStructDrop 'Get distance between pipe and ground

            'Figure out the differences - So, just moving up by the amount you are digging down
            DifferenceAmount = PrevRow.pipeEditEndInvertProjected - PrevPipeOld.pipeEditStartInvertProjected - DropAmount

            If DropAmount <> 0 Then
                PrevPipeNew.pipeEditStartInvert += DifferenceAmount
                PrevPipeNew.pipeEditStartInvertProjected += DifferenceAmount
                PrevPipeNew.pipeEditStartObvert += DifferenceAmount

                PrevPipeNew.pipeEditEndInvert += DifferenceAmount
                PrevPipeNew.pipeEditEndInvertProjected += DifferenceAmount
                PrevPipeNew.pipeEditEndObvert += DifferenceAmount
            End If

            'Merge the info in now for saving

            'Set the modified values:
            PrevPipeNew.CopyToPipeEditTableRow(RowToChange)

            'Now, if the pipe hasn't completely aligned with the structure, may need to aligned it
            Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)

            If NextRow Is Nothing Then Exit Sub

            If Settings_ShowCenter Then
                HoldDifferencesCenter(NextRow, PrevPipeOld, PrevPipeNew, "DOWNSTREAM")
            Else
                HoldDifferencesProjected(NextRow, PrevPipeOld, PrevPipeNew, "DOWNSTREAM")
            End If

        End Sub


        ''' <summary>Given two pipe rows, this will remove the structure drop row at the DOWNSTREAM end of the pipe</summary>
        ''' <param name="RowToChange">The row we are changing</param>
        ''' <remarks>will do nothing if row to change is null</remarks>
        Private Sub PipeDropUpStream(ByVal RowToChange As PipeEditTableRow)

            'Exit if we are zero length
            If RowToChange.pipeEditPipeLength < 0 Then Exit Sub

            'Get the current info about the station and downstream structure
            Dim PrevPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(RowToChange)

            Dim PrevPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(PrevPipeOld)

            Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
            If NextRow Is Nothing Then Exit Sub

            'Now, the change

            'Figure out the current elevations that we are digging down to
            Dim DifferenceAmount As Double = 0
            Dim TempOldDifference As Double
            Dim TempNewDifference As Double


            'Find out how much we are going to change the PIPE elevations by
            Dim DropAmount As Double = 0
            DropAmount = RowToChange.pipeEditEndStructDrop 'Get distance between pipe and ground

            TempNewDifference = NextRow.pipeEditStartInvertProjected 'We want to move down the NEW PIPE by the amount that the old pipe is too high
            TempOldDifference = PrevPipeOld.pipeEditEndInvertProjected - TempNewDifference
            'Figure out the differences - So, just moving up by the amount you are digging down
            DifferenceAmount = DropAmount - TempOldDifference

            If DropAmount <> 0 Then
                PrevPipeNew.pipeEditStartInvert += DifferenceAmount
                PrevPipeNew.pipeEditStartInvertProjected += DifferenceAmount
                PrevPipeNew.pipeEditStartObvert += DifferenceAmount

                PrevPipeNew.pipeEditEndInvert += DifferenceAmount
                PrevPipeNew.pipeEditEndInvertProjected += DifferenceAmount
                PrevPipeNew.pipeEditEndObvert += DifferenceAmount
            End If


            'Set the modified values:
            PrevPipeNew.CopyToPipeEditTableRow(RowToChange)

            'Now, if the pipe hasn't completely aligned with the structure, may need to aligned it
            Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)

            If PrevRow Is Nothing Then Exit Sub

            If Settings_ShowCenter Then
                HoldDifferencesCenter(PrevRow, PrevPipeOld, PrevPipeNew, "UPSTREAM")
            Else
                HoldDifferencesProjected(PrevRow, PrevPipeOld, PrevPipeNew, "UPSTREAM")
            End If

        End Sub


        ''' <summary>Given two pipe rows, this will change the row to change to hold the difference between the start and end pipe rows at the structure</summary>
        ''' <param name="RowToChange">The row we are changing</param>
        ''' <param name="PrevPipeOld">The prev pipe info before the pipe edit (used to find the values we need to hold which is held static)</param>
        ''' <param name="PrevPipeNew">The prev pipe info after the pipe edit (we have to modify this one and change it to cause change hold elevation in the row we are changing)</param>
        ''' <remarks>will do nothing if row to change is null</remarks>
        Private Sub HoldDifferencesProjected(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo,
                                                 ByVal PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)

            If RowToChange Is Nothing Then Exit Sub
            If RowToChange.IspipeEditPipeLengthNull() Then Exit Sub

            'Exit if we are zero length
            If RowToChange.pipeEditPipeLength < 0 Then Exit Sub

            'Get the current info about the station and downstream structure
            Dim CurPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(RowToChange)

            Dim CurPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(CurPipeOld)

            Dim OldDifferenceAmount As Double
            Dim NewDifferenceAmount As Double
            Dim DifferenceAmount As Double


            If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                OldDifferenceAmount = PrevPipeOld.pipeEditEndInvertProjected - CurPipeOld.pipeEditStartInvertProjected
                NewDifferenceAmount = PrevPipeNew.pipeEditEndInvertProjected - CurPipeOld.pipeEditStartInvertProjected
                DifferenceAmount = OldDifferenceAmount - NewDifferenceAmount

            ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then 'SEE NOTE BELOW FOR EXPLANATION
                Dim TempDifferenceAmount As Double
                Dim TempSetting As Double
                TempDifferenceAmount = PrevPipeNew.pipeEditEndInvertProjected - CurPipeOld.pipeEditStartInvertProjected  'would be zero if aligned with the structure

                TempSetting = Settings_HoldDifferenceAmount 'Remember, we will check to see if the TempDifferenceAmount is less than this amount, will move up if less than this
                If TempDifferenceAmount < TempSetting Then  'If not aligned (difference amount is less than the setting), will move to meet the setting
                    DifferenceAmount = TempSetting - TempDifferenceAmount
                Else
                    DifferenceAmount = 0
                End If

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                OldDifferenceAmount = CurPipeOld.pipeEditEndInvertProjected - PrevPipeOld.pipeEditStartInvertProjected
                NewDifferenceAmount = CurPipeOld.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                DifferenceAmount = (OldDifferenceAmount - NewDifferenceAmount) * -1 'Multiply by -1 because we may want to move down instead of up (differences come out as negative numbers)

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then  'IF User is setting a minimum space between the ground and pipe (ex. 0.5 foot minimum cover)
                'NOTE - if the situation is this, then the amount to move will ALWAYS be negative (move down by whatever number)
                'This is because if we are enforcing the minimum and the pipe is too UP, the value in the box will be negative. 

                Dim TempDifferenceAmount As Double
                Dim TempSetting As Double

                'now = current pipe end - prev pipe start invert proj (but do not allow negative)
                '    => If the pipe is on the structure, should be zero
                '    => if the pipe is below the structure and we are using enforce, it should be more than zero
                '    => If the pipe is above the structure and we are NOT using enforce, then there will be a negative
                '       number depending on how much the pipe is above. 
                TempDifferenceAmount = CurPipeOld.pipeEditEndInvertProjected - PrevPipeNew.pipeEditStartInvertProjected
                TempSetting = Settings_HoldDifferenceAmount

                'Remember, we will check to see if the TempDifferenceAmount is less than this amount, will move DOWN if less than this
                If TempDifferenceAmount < TempSetting Then  'If current less than amount need to undercut
                    DifferenceAmount = (TempSetting - TempDifferenceAmount) * -1
                Else
                    DifferenceAmount = 0
                End If
            End If

            If DifferenceAmount <> 0 Then
                CurPipeNew.pipeEditStartInvert -= DifferenceAmount
                CurPipeNew.pipeEditStartInvertProjected -= DifferenceAmount
                CurPipeNew.pipeEditStartObvert -= DifferenceAmount

                CurPipeNew.pipeEditEndInvert -= DifferenceAmount
                CurPipeNew.pipeEditEndInvertProjected -= DifferenceAmount
                CurPipeNew.pipeEditEndObvert -= DifferenceAmount
            End If

            'Set the modified values:
            CurPipeNew.CopyToPipeEditTableRow(RowToChange)

            'Now, if the pipe hasn't completely aligned with the structure, may need to aligned it

            If Direction = "DOWNSTREAM" Then
                'Check to see if we need to work on the RowToChange's next row after making our change
                Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
                If NextRow Is Nothing Then Exit Sub
                HoldDifferencesProjected(NextRow, CurPipeOld, CurPipeNew, "DOWNSTREAM")

            ElseIf Direction = "UPSTREAM" Then
                'check to see if RowToChange prior row needs working on after we update our value
                Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)
                If PrevRow Is Nothing Then Exit Sub
                HoldDifferencesProjected(PrevRow, CurPipeOld, CurPipeNew, "UPSTREAM")

            End If

        End Sub


        ''' <summary>Given two pipe rows, this will change the row to change to hold the difference between the start and end pipe rows at the structure</summary>
        ''' <param name="RowToChange">The row we are changing</param>
        ''' <param name="PrevPipeOld">The prev pipe info before the pipe edit (used to find the values we need to hold which is held static)</param>
        ''' <param name="PrevPipeNew">The prev pipe info after the pipe edit (we have to modify this one and change it to cause change hold elevation in the row we are changing)</param>
        ''' <remarks>will do nothing if row to change is null</remarks>
        Private Sub HoldDifferencesCenter(ByVal RowToChange As PipeEditTableRow, ByVal PrevPipeOld As PipeEditTableStructureRowInfo,
                                          ByRef PrevPipeNew As PipeEditTableStructureRowInfo, ByVal Direction As String)

            If RowToChange Is Nothing Then Exit Sub
            If RowToChange.IspipeEditPipeLengthNull() Then Exit Sub

            'Exit if we are zero length
            If RowToChange.pipeEditPipeLength < 0 Then Exit Sub

            'Get the current info about the station and downstream structure
            Dim CurPipeOld As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(RowToChange)

            Dim CurPipeNew As PipeEditTableStructureRowInfo = PipeEditTableStructureRowInfo.GetCopy(CurPipeOld)

            Dim OldDifferenceAmount As Double
            Dim NewDifferenceAmount As Double
            Dim DifferenceAmount As Double


            If Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                OldDifferenceAmount = PrevPipeOld.pipeEditEndInvert - CurPipeOld.pipeEditStartInvert
                NewDifferenceAmount = PrevPipeNew.pipeEditEndInvert - CurPipeOld.pipeEditStartInvert
                DifferenceAmount = OldDifferenceAmount - NewDifferenceAmount

            ElseIf Direction = "DOWNSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                Dim TempDifferenceAmount As Double
                Dim TempSetting As Double
                TempDifferenceAmount = PrevPipeNew.pipeEditEndInvert - CurPipeOld.pipeEditStartInvert
                TempSetting = Settings_HoldDifferenceAmount

                'Remember, we will check to see if the TempDifferenceAmount is less than this amount
                If TempDifferenceAmount < TempSetting Then
                    DifferenceAmount = TempSetting - TempDifferenceAmount
                Else
                    DifferenceAmount = 0
                End If

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "HOLD DIFFERENCE" Then
                OldDifferenceAmount = CurPipeOld.pipeEditEndInvert - PrevPipeOld.pipeEditStartInvert
                NewDifferenceAmount = CurPipeOld.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                DifferenceAmount = (OldDifferenceAmount - NewDifferenceAmount) * -1

            ElseIf Direction = "UPSTREAM" And Settings_HoldDifferences.ToUpper = "ENFORCE MINIMUMS" Then
                Dim TempDifferenceAmount As Double
                Dim TempSetting As Double

                TempDifferenceAmount = CurPipeOld.pipeEditEndInvert - PrevPipeNew.pipeEditStartInvert
                TempSetting = Settings_HoldDifferenceAmount

                'Remember, we will check to see if the TempDifferenceAmount is less than this amount, will move DOWN if less than this
                If TempDifferenceAmount < TempSetting Then
                    DifferenceAmount = (TempSetting - TempDifferenceAmount) * -1
                Else
                    DifferenceAmount = 0
                End If
            End If

            If DifferenceAmount <> 0 Then
                CurPipeNew.pipeEditStartInvert -= DifferenceAmount
                CurPipeNew.pipeEditStartInvertProjected -= DifferenceAmount
                CurPipeNew.pipeEditStartObvert -= DifferenceAmount

                CurPipeNew.pipeEditEndInvert -= DifferenceAmount
                CurPipeNew.pipeEditEndInvertProjected -= DifferenceAmount
                CurPipeNew.pipeEditEndObvert -= DifferenceAmount
            End If

            'Set the modified values:
            CurPipeNew.CopyToPipeEditTableRow(RowToChange)

            'Now, if the pipe hasn't completely aligned with the structure, may need to aligned it

            If Direction = "DOWNSTREAM" Then
                'Check to see if we need to work on the RowToChange's next row after making our change
                Dim NextRow As PipeEditTableRow = GetNextRow(RowToChange)
                If NextRow Is Nothing Then Exit Sub
                HoldDifferencesCenter(NextRow, CurPipeOld, CurPipeNew, "DOWNSTREAM")

            ElseIf Direction = "UPSTREAM" Then
                'check to see if RowToChange prior row needs working on after we update our value
                Dim PrevRow As PipeEditTableRow = GetPrevRow(RowToChange)
                If PrevRow Is Nothing Then Exit Sub
                HoldDifferencesCenter(PrevRow, CurPipeOld, CurPipeNew, "UPSTREAM")

            End If

        End Sub


        ''' <summary>Given the pipe edit buffer of pipes selected to edit, this will load up all of the pipes in the buffer</summary>
        ''' <param name="PipeBuffer">The buffer holding the selected pipes</param>
        ''' <remarks>Created for testing the code outside of the PipeEdit.</remarks>
        Public Sub LoadPipesFromSelectResultBuffer(ByVal PipeBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)

            Dim i As Int32

            Dim NewPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim NewAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
            Dim NewIntPtr As Int64

            AllowProcessRowChangedEvent = False

            ReDim ListOfErrors(0)
            NumberOfErrors = 0

            Me.Rows.Clear()

            If doc Is Nothing Then doc = ceApp.PipeCOMApp.ActiveDocument

            If UBound(PipeBuffer.AsArray()) >= 0 Then

                If PipeBuffer.AsArray()(0).TypeCode = 5006 And UBound(PipeBuffer.AsArray()) >= 0 Then
                    Dim tempObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                    tempObjId = PipeBuffer.AsArray()(0).Value
                    NewIntPtr = tempObjId.OldIdPtr.ToInt64
                    NewAcadEntity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(NewIntPtr)
                End If

                If TypeOf NewAcadEntity Is Autodesk.AECC.Interop.Pipe.AeccPipe Then NewPipe = NewAcadEntity


                'Choose the current pipe network to work on
                CurrentPipeNetwork = doc.PipeNetworks.Item(cePipe.GetNetworkName(NewPipe))

                Dim TotalPipeNumber As Int32
                TotalPipeNumber = UBound(PipeBuffer.AsArray())  'We are reading the value at the current position

                TempSortOrder = 0

                For i = 0 To TotalPipeNumber
                    Try
                        If PipeBuffer.AsArray()(i).TypeCode = 5006 Then
                            Dim tempObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                            tempObjId = PipeBuffer.AsArray()(i).Value
                            NewIntPtr = tempObjId.OldIdPtr.ToInt64
                            NewAcadEntity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(NewIntPtr)
                        Else
                            Continue For
                        End If

                        If TypeOf NewAcadEntity Is Autodesk.AECC.Interop.Pipe.AeccPipe Then NewPipe = NewAcadEntity Else Continue For

                        'Error checking for the pipe row
                        If NewPipe.FlowDirection = 2 And NewPipe.StartPoint.Z > NewPipe.EndPoint.Z Then
                            NumberOfErrors += 1
                            ReDim Preserve ListOfErrors(NumberOfErrors)
                            ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has the flow direction on it set improperly."
                        End If

                        If NewPipe.FlowDirection = 1 And NewPipe.StartPoint.Z < NewPipe.EndPoint.Z Then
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
                    Catch ex As Exception
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Error - a pipe could not be added to the table: " & ex.Message
                    End Try
                Next

                Add_Final_Structure_To_Segment(NewPipe)
            End If

            SetProjectedValues(Nothing)
            SetStructureDrops()

            Me.AcceptChanges()

            AllowProcessRowChangedEvent = True

        End Sub

        ''' <summary>Runs the process of loading up the pipe network using the select form set as the SelectForm</summary>
        Public Sub LoadPipesFromSelectForm()

            Dim i As Int32

            Dim NewPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

            AllowProcessRowChangedEvent = False


            ReDim ListOfErrors(0)
            NumberOfErrors = 0

            Me.Rows.Clear()

            If SelectForm Is Nothing Then
                MsgBox("Error - the select form has not been set inside the PipeEditor. Please contact support")
                AllowProcessRowChangedEvent = True
                Exit Sub
            End If

            If doc Is Nothing Then doc = ceApp.PipeCOMApp.ActiveDocument

            'Choose the current pipe network to work on
            CurrentPipeNetwork = SelectForm.SelectedPipesNetwork

            If SelectForm.SelectedPipesCount > 0 Then
                Dim TotalPipeNumber As Int32
                TotalPipeNumber = SelectForm.SelectedPipesCount - 1  'We are reading the value at the current position

                TempSortOrder = 0

                For i = 0 To TotalPipeNumber
                    NewPipe = SelectForm.SelectedPipes(i)

                    'Error checking for the pipe row
                    If NewPipe.FlowDirection = 2 And NewPipe.StartPoint.Z > NewPipe.EndPoint.Z Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & NewPipe.Name & " has the flow direction on it set improperly."
                    End If

                    If NewPipe.FlowDirection = 1 And NewPipe.StartPoint.Z < NewPipe.EndPoint.Z Then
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

            AllowProcessRowChangedEvent = True

        End Sub

#End Region

    End Class

End Class
