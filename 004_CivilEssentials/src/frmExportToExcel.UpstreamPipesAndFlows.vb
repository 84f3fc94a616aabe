Option Compare Text

Imports Autodesk.AutoCAD.Runtime

Imports System
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports System.Linq
Imports System.Runtime.InteropServices

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    Private Sub Setup_Array_of_Not_Loaded_Pipes()
        For CurrentNetwork = 0 To PipeDoc.PipeNetworks.Count - 1
            PipeNetwork = PipeDoc.PipeNetworks.Item(CurrentNetwork)

            For CurrentPipe = 0 To PipeNetwork.Pipes.Count - 1
                ' # Set up pipe item
                Dim thePipeProcessItem As New PipeImportExportProcessItem
                With thePipeProcessItem
                    .PipeName = PipeNetwork.Pipes.Item(CurrentPipe).Name
                    .NetworkName = PipeNetwork.Name
                    ' Every pipe starts as not exported; the upstream search reads this flag to
                    ' decide which pipes it may still move to.
                    .IsLoaded = False
                    ' Index is the position in the whole list, so it does not repeat across networks.
                    .Index = PipeIsLoaded.Items.Count
                End With

                ' # Save pipe item
                PipeIsLoaded.Items.Add(thePipeProcessItem)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Walks upstream one pipe at a time and returns the index of the highest pipe not yet
    ''' exported. Returns 0 when StartingIndex is not in the list.
    ''' </summary>
    Private Function Find_Upstream_Start_Of_PipeSegment(ByVal StartingIndex As Integer) As Integer
        Dim FoundUpstreamPipe As Boolean = False
        Dim UpstreamPipeIndex As Integer
        If chkDebug.Checked = True Then
            DebugProc.ddebug(1, "Starting to look for the start of a pipe. (Index =" & StartingIndex.ToString & ")")
        End If

        If PipeIsLoaded.HasIndex(StartingIndex) = False Then
            Return 0
        End If

        Dim ThePipe As PipeImportExportItem = GetPipeFromIndex(StartingIndex)
        If chkDebug.Checked = True Then
            DebugProc.ddebug(1, "    Found info on the pipe. (Name =" & ThePipe.Name & ")")
        End If

        Dim TheStructure As AeccStructure = ThePipe.StartStructure

        If TheStructure Is Nothing Then
            If chkDebug.Checked = True Then
                DebugProc.ddebug(1, "This pipe does not have a start structure.")
            End If
            Return StartingIndex ' # This is a start structure, so stop looking and start
        Else
            If chkDebug.Checked = True Then
                DebugProc.ddebug(1, "    Found start structure of the pipe. (Name =" & TheStructure.Name & ")")
            End If
        End If

        If TheStructure.ConnectedPipesCount = 1 Then
            If chkDebug.Checked = True Then
                DebugProc.ddebug(1, "This is the only pipe connected to the structure. Finished looking for start")
            End If
            Return StartingIndex
        End If

        If chkDebug.Checked = True Then
            DebugProc.ddebug(1, "    Autocad reports that this structure has " & TheStructure.ConnectedPipesCount.ToString & " pipes connected to it")
        End If

        Dim currentPipe As Integer = 0

        Do Until currentPipe >= TheStructure.ConnectedPipesCount
            Dim AttachedPipe As PipeImportExportItem

            Try
                If chkDebug.Checked = True Then
                    DebugProc.ddebug(1, "        Looking at the " & currentPipe.ToString & " pipe")
                End If

                ' # Find the current pipe that we are looking at
                AttachedPipe = TheStructure.Item(currentPipe).ToPipeImportExportItem

                If chkDebug.Checked = True Then
                    DebugProc.ddebug(1, "        Attached pipe name is " & AttachedPipe.Name.ToString)
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If chkDebug.Checked = True Then
                    DebugProc.ddebug(1, "        Autocad will not return any info on this pipe")
                End If

                AttachedPipe = Nothing
            End Try

            ' A pipe with no process item never matches, so its IsLoaded is never read.
            If AttachedPipe IsNot Nothing Then
                Dim AttachedPipeProcessItem As PipeImportExportProcessItem = FindPipeProcessItem(AttachedPipe.Name, PipeNetwork.Name)

                ' # The attached pipe flows into this structure, so it is upstream of the current pipe
                If AttachedPipe.EndStructure IsNot Nothing AndAlso AttachedPipe.EndStructure.ObjectID = TheStructure.ObjectID AndAlso Not (AttachedPipe.ObjectId = ThePipe.ObjectId) Then
                    If chkDebug.Checked = True Then
                        DebugProc.ddebug(1, "        This is an upstream pipe of " & ThePipe.Name)
                    End If

                    ' Exported pipes are skipped, which keeps the walk from revisiting finished
                    ' runs. When several pipes qualify, the last one found in connection order is
                    ' followed.
                    If AttachedPipeProcessItem.IsLoaded = False Then
                        UpstreamPipeIndex = AttachedPipeProcessItem.Index
                        FoundUpstreamPipe = True
                        If chkDebug.Checked = True Then
                            DebugProc.ddebug(1, "        This pipe has not been exported already. We will now move to this pipe")
                        End If
                    ElseIf chkDebug.Checked = True Then
                        DebugProc.ddebug(1, "        This pipe has already been exported. We do not need to look at this")
                    End If
                End If
            End If

            currentPipe += 1
        Loop

        If FoundUpstreamPipe = False Then
            If chkDebug.Checked = True Then
                DebugProc.ddebug(1, "This pipe is the Most Upstream Pipe - we start with this")
            End If
            Return StartingIndex ' # We have gone through all the pipes and did not find anything, so we need to return the base pipe as the most upstream
        Else
            If chkDebug.Checked = True Then
                DebugProc.ddebug(1, "Moving onto the next upstream pipe - we will begin to look at it")
            End If

            ' Recursion depth equals the number of pipes followed upstream.
            Return Find_Upstream_Start_Of_PipeSegment(UpstreamPipeIndex)
        End If
    End Function

    Private Function FindPipeProcessItem(pipeName As String, Optional networkName As String = Nothing) As PipeImportExportProcessItem
        ' Option Compare Text makes this name match case-insensitive.
        Return (From p In PipeIsLoaded.Items Where p.PipeName = pipeName AndAlso (networkName Is Nothing OrElse p.NetworkName = networkName) Select p).FirstOrDefault
    End Function

    Private Function GetPipeFromIndex(ByVal TheIndex As Integer) As PipeImportExportItem
        ' # Finds the pipe from the index

        Dim ThePipeProcessItem As PipeImportExportProcessItem = (From p In PipeIsLoaded.Items Where p.Index = TheIndex Select p).FirstOrDefault

        PipeNetwork = PipeDoc.PipeNetworks.Item(ThePipeProcessItem.NetworkName)

        Dim ListOfPipes As New List(Of PipeRunPipe)
        ListOfPipes.Add(New PipeRunPipe(PipeNetwork.Pipes.Item(ThePipeProcessItem.PipeName)))

        Dim ThePipeGroup As New PipeImportExportItem(ListOfPipes)

        Return ThePipeGroup
    End Function

    Private Function GetNetworkNamefromPipeName(ByVal ThePipeName As String) As String
        ' # E.g. pipe name is 'Sanitary Sewer - 11-35 Foot Drop Between MH-11 and MH-12~~~Gravity-1~~ 1'
        ' # E.g. pipe name is Stormwater North
        If String.IsNullOrEmpty(ThePipeName) = True Then Return ""

        ' Split on the char array splits at every single '~', so index 0 is the text before the
        ' first tilde, e.g. 'Stormwater North~~~~~~700mm' gives 'Stormwater North'.
        If ThePipeName.Contains("~~") = True Then ' # E.g. pipe name is 'Stormwater North~~~~~~700mm'. We want to strip out everything from the '~~~~~~700mm'
            ThePipeName = ThePipeName.Split("~~".ToCharArray)(0)
        End If

        ' Returns Nothing when no loaded item has this name; only empty or null input returns "".
        Return (From p In PipeIsLoaded.Items Where p.PipeName = ThePipeName Select p.NetworkName).FirstOrDefault
    End Function

    Private Function GetFlowsToCurrentPipeHighStructure(ByVal currentPipe As PipeImportExportItem, ByVal listOfPipesSelected As List(Of PipeRunPipe), ByRef highStructure As AeccStructure) As UDPTotals
        ' A new total and done list per call mean each row starts counting from zero.
        Dim currentRowUDPTotOverall As New UDPTotals

        Dim listOfPipesAlreadyDone As New List(Of PipeRunPipe)

        GetFlowsFromHigherFlows(highStructure, listOfPipesSelected, currentRowUDPTotOverall, listOfPipesAlreadyDone)

        Return currentRowUDPTotOverall
    End Function

    ''' <summary>
    ''' This function finds all the upstream pipes that flow to the current pipe, and adds on UDP totals.
    ''' </summary>
    ''' <param name="endStruct">The structure to look at</param>
    ''' <param name="listOfPipesSelected">The pipes flowing into the current pipe, and all pipes flowing to the current pipe</param>
    ''' <param name="currentUdpTotal">The UDP total in total, from the current pipe upwards</param>
    ''' <param name="listOfAlreadyAddedPipes">The pipes already totalled by the function</param>
    Private Sub GetFlowsFromHigherFlows(ByVal endStruct As AeccStructure, ByVal listOfPipesSelected As List(Of PipeRunPipe), ByRef currentUdpTotal As UDPTotals, ByRef listOfAlreadyAddedPipes As List(Of PipeRunPipe))
        ' A pipe end with no structure has nothing further upstream.
        If endStruct Is Nothing Then
            Exit Sub
        End If

        For currentPipeIdx As Integer = 0 To endStruct.ConnectedPipesCount - 1
            Dim currentPipe As New PipeRunPipe(endStruct(currentPipeIdx))

            ' A pipe whose high end is this structure is not upstream of it.
            Dim connectedHighEnd As AeccStructure = currentPipe.pipeAeccObj.GetHighEndStructure
            If connectedHighEnd IsNot Nothing AndAlso connectedHighEnd.ObjectID = endStruct.ObjectID Then Continue For

            ' Only pipes in the selected run are totalled. The pipe joins the done list before
            ' recursing, so a pipe reached again through another structure is not added twice, and
            ' a loop of pipes ends.
            If currentPipe.HasPipeRunPipe(listOfPipesSelected, currentPipe.PipeName) = True And currentPipe.HasPipeRunPipe(listOfAlreadyAddedPipes, currentPipe.PipeName) = False Then
                listOfAlreadyAddedPipes.Add(currentPipe)

                ' # Get the UDP flow on the pipe
                currentUdpTotal.UDPTotalPipeUDPValue1 += GetUDP(currentPipe.pipeAeccObj, txtPipeUDP1Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue2 += GetUDP(currentPipe.pipeAeccObj, txtPipeUDP2Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue3 += GetUDP(currentPipe.pipeAeccObj, txtPipeUDP3Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue4 += GetUDP(currentPipe.pipeAeccObj, txtPipeUDP4Name).ToDouble

                ' # Also get the structure at the upstream end of the pipe
                Dim upstreamStructure As AeccStructure = currentPipe.pipeAeccObj.GetHighEndStructure

                ' A structure's values are added once for each selected pipe whose high end is
                ' that structure.
                If upstreamStructure Is Nothing = False Then
                    currentUdpTotal.UDPTotalStructureUDPValue1 += upstreamStructure.GetUdpProperty(txtMUDP1name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue2 += upstreamStructure.GetUdpProperty(txtMUDP2name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue3 += upstreamStructure.GetUdpProperty(txtMUDP3name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue4 += upstreamStructure.GetUdpProperty(txtMUDP4name).ToDouble

                    ' # As this is an upstream pipe, then want to look upstream and add to the UDP total
                    GetFlowsFromHigherFlows(upstreamStructure, listOfPipesSelected, currentUdpTotal, listOfAlreadyAddedPipes)
                Else
                    ' # Do nothing if the upstream structure is nothing (as that is the only way to find more flow)
                End If
            End If
        Next
    End Sub

    Private Sub cmdSelectFile_Click(sender As Object, e As EventArgs) Handles cmdSelectFile.Click
        ' The dialog opens on the current path; the text box only changes on OK, so Cancel keeps
        ' the earlier path.
        OpenExcelFileDialog.FileName = txtExcelFile.Text
        Dim Result As DialogResult = OpenExcelFileDialog.ShowDialog

        If Result = DialogResult.OK Then
            txtExcelFile.Text = OpenExcelFileDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' True only for a non-empty string of digits 0-9, e.g. "12" is True but "1.5", "-3" and " 7"
    ''' are False.
    ''' </summary>
    Function Check_Numeric(ByVal C_S As String) As Boolean
        Dim i As Integer
        Dim ST As String
        ST = C_S
        i = 0
        If ST = "" Then
            Check_Numeric = False
            Exit Function
        End If
        i = Len(C_S)
        C_S = LCase(C_S)
        For x = 1 To i
            If Mid(C_S, x, 1) < "0" Or Mid(C_S, x, 1) > "9" Then
                Check_Numeric = False
                Exit Function
            End If
        Next x
        Check_Numeric = True
    End Function


    ''' <summary>
    ''' True only for a non-empty string of letters, e.g. "AB" is True but "A1" is False.
    ''' </summary>
    Function Check_Column(ByVal C_S As String) As Boolean
        Dim i As Integer
        Dim ST As String
        ST = C_S
        i = 0
        If ST = "" Then
            Check_Column = False
            Exit Function
        End If
        i = Len(C_S)
        C_S = LCase(C_S)
        For x = 1 To i
            If (Mid(C_S, x, 1) < "A" Or Mid(C_S, x, 1) > "Z") And (Mid(C_S, x, 1) < "a" Or Mid(C_S, x, 1) > "z") Then
                Check_Column = False
                Exit Function
            End If
        Next x
        Check_Column = True
    End Function
End Class
