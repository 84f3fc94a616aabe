Imports Autodesk.AutoCAD.ApplicationServices ' Gets you the active drawing
Imports Autodesk.AutoCAD.DatabaseServices ' Gets you access to the database and all the objects
Imports Autodesk.AutoCAD.EditorInput ' Gets you access to editing the document (selection sets)
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

#Region "Variables"
    Private PipeIsLoaded As PipeImportExportProcessItems



#End Region

#Region "Methods to Organize the Pipes"


#Region "Pipes Methods"


    Private Sub Setup_Array_of_Not_Loaded_Pipes()

        For nPipeNetWorks As Integer = 0 To PipeDoc.PipeNetworks.Count - 1
            ' Leaves the shared PipeNetwork field set to the last network.
            PipeNetwork = PipeDoc.PipeNetworks.Item(nPipeNetWorks)

            For nPipes As Integer = 0 To PipeNetwork.Pipes.Count - 1

                Dim pipeLoaded = New PipeImportExportProcessItem

                pipeLoaded.PipeName = PipeNetwork.Pipes.Item(nPipes).Name
                pipeLoaded.NetworkName = PipeNetwork.Name
                pipeLoaded.IsLoaded = False
                ' Index is the position in the whole list, so it does not repeat across networks.
                pipeLoaded.Index = PipeIsLoaded.Items().Count
                ' Items are appended; entries from an earlier call are kept.
                PipeIsLoaded.Items().Add(pipeLoaded)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Walks upstream from the pipe at StartingIndex and returns the index of the first pipe of the
    ''' run. It stops at a pipe with no start structure, at a start structure with only one
    ''' connected pipe, or when no unexported upstream pipe remains.
    ''' </summary>
    Private Function Find_Upstream_Start_Of_PipeSegment(ByVal StartingIndex As Integer) As Integer  'Returns the Starting Index for the Pipe for the run we are going to export

        Dim DoesPipeHaveUpStreamLink As Boolean = False
        Dim MostUpstreamPipeIndexe As Integer
        Dim AEIEConnectingPipe As PipeImportExportItem
        Dim AEIECurrentPipe As PipeImportExportItem

        Dim UpStreamPipe As PipeImportExportProcessItem
        Dim ConnectedPipeCounter As Integer = 0

        If chkDebug.Checked Then DebugProc.ddebug(1, "Starting to look for the start of a pipe. (Index =" & StartingIndex.ToString & ")")

        'Check to see if we've got a good index

        If Not PipeIsLoaded.HasIndex(StartingIndex) Then
            ' An index that is not in the list gives 0, which is also the index of the first pipe
            ' in the list.
            Return 0
        End If
        AEIECurrentPipe = Me.GetPipeFromIndex(StartingIndex)
        If chkDebug.Checked Then DebugProc.ddebug(1, "    Found info on the pipe. (Name =" & AEIECurrentPipe.Name & ")")

        ' If we get to this point then the current pipe has a start index - now lets go back to the start structure of the current pipe

        Dim CurrentPipeStartStructure As AeccStructure = AEIECurrentPipe.StartStructure
        If CurrentPipeStartStructure Is Nothing Then

            If chkDebug.Checked Then DebugProc.ddebug(1, "This pipe does not have a start structure.")

            Return StartingIndex
        End If
        If chkDebug.Checked Then DebugProc.ddebug(1, "    Found start structure of the pipe. (Name =" & CurrentPipeStartStructure.Name & ")")


        ConnectedPipeCounter = 0


        If CurrentPipeStartStructure.ConnectedPipesCount = 1 Then
            If chkDebug.Checked Then DebugProc.ddebug(1, "This is the only pipe connected to the structure. Finished looking for start")

            Return StartingIndex
        End If

        If chkDebug.Checked Then DebugProc.ddebug(1, "    Autocad reports that this structure has " & CurrentPipeStartStructure.ConnectedPipesCount.ToString & " pipes connected to it")
        While ConnectedPipeCounter < CurrentPipeStartStructure.ConnectedPipesCount


            Try
                If chkDebug.Checked Then DebugProc.ddebug(1, "        Looking at the " & ConnectedPipeCounter.ToString & " pipe")

                AEIEConnectingPipe = CurrentPipeStartStructure.ConnectedPipe(ConnectedPipeCounter).ToPipeImportExportItem

                If chkDebug.Checked Then DebugProc.ddebug(1, "        Attached pipe name is " & AEIEConnectingPipe.Name.ToString)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If chkDebug.Checked Then DebugProc.ddebug(1, "        Autocad will not return any info on this pipe")

                AEIEConnectingPipe = Nothing
            End Try

            ' will Return Nothing if the connected pipe is not in scope

            If AEIEConnectingPipe IsNot Nothing Then

                UpStreamPipe = FindPipeProcessItem(AEIEConnectingPipe.Name, PipeNetwork.Name)

                ' A pipe is upstream when its end structure is this pipe's start structure. The
                ' ObjectId test keeps the current pipe from being taken as its own upstream pipe.
                If AEIEConnectingPipe.EndStructure IsNot Nothing AndAlso AEIEConnectingPipe.EndStructure.ObjectID = CurrentPipeStartStructure.ObjectID AndAlso Not AEIEConnectingPipe.ObjectId = AEIECurrentPipe.ObjectId Then

                    If chkDebug.Checked Then DebugProc.ddebug(1, "        This is an upstream pipe of " & AEIECurrentPipe.Name)

                    ' Exported pipes are passed over, so the walk never climbs into a run that has
                    ' already been exported.
                    If UpStreamPipe.IsLoaded = False Then

                        ' set the indexe values

                        MostUpstreamPipeIndexe = UpStreamPipe.Index

                        ' used to processing flow
                        DoesPipeHaveUpStreamLink = True
                        If chkDebug.Checked Then DebugProc.ddebug(1, "        This pipe has not been exported already. We will now move to this pipe")
                    Else
                        If chkDebug.Checked Then DebugProc.ddebug(1, "        This pipe has already been exported. We do not need to look at this")
                    End If

                End If

            End If

            ConnectedPipeCounter = ConnectedPipeCounter + 1

        End While

        If DoesPipeHaveUpStreamLink = False Then

            If chkDebug.Checked Then DebugProc.ddebug(1, "This pipe is the Most Upstream Pipe - we start with this")


            Return StartingIndex

        End If

        If DoesPipeHaveUpStreamLink = True Then ' Then we now store the current index for this pipe and move to next upstream pipe from here

            If chkDebug.Checked Then DebugProc.ddebug(1, "Moving onto the next upstream pipe - we will begin to look at it")

            ' Recursion depth equals the number of pipes climbed in the run.
            Return Find_Upstream_Start_Of_PipeSegment(MostUpstreamPipeIndexe)
        End If


        Return 0

    End Function

    Private Function FindPipeProcessItem(ByVal pipeName As String, Optional ByVal networkName As String = Nothing) As PipeImportExportProcessItem

        ' Matches on pipe name, and on network when one is given; gives Nothing when no item matches.
        Return (From p In PipeIsLoaded.Items
                Where p.PipeName = pipeName AndAlso (networkName Is Nothing OrElse p.NetworkName = networkName)
                Select p).FirstOrDefault
    End Function

    Private Function GetPipeFromIndex(ByVal TheIndex As Integer) As PipeImportExportItem

        'Returns the PipeImportExportItem for the item with the index alreay known to be in scope, so searching the array  is a bit redundant
        'However this is just to show how to create a PipeImportExportItem from the current pipenetwork

        Dim pipeLoaded = (From p In PipeIsLoaded.Items
                          Where p.Index = TheIndex
                          Select p).FirstOrDefault

        ' Reassigns the shared PipeNetwork field as a side effect.
        PipeNetwork = PipeDoc.PipeNetworks.Item(pipeLoaded.NetworkName)

        Dim sourcePipes As New List(Of PipeRunPipe)()
        sourcePipes.Add(New PipeRunPipe(PipeNetwork.Pipes.Item(pipeLoaded.PipeName)))

        Return New PipeImportExportItem(sourcePipes)

    End Function

    Private Function GetNetworkNamefromPipeName(ByVal ThePipeName As String) As String

        If String.IsNullOrEmpty(ThePipeName) Then Return ""

        If ThePipeName.Contains("~~") Then
            ' Splitting on the characters of "~~" splits at every single '~', so "P1~~X" gives
            ' "P1".
            ThePipeName = ThePipeName.Split("~~".ToCharArray)(0)
        End If

        ' Gives Nothing when no loaded pipe has this name.
        Return (From p In PipeIsLoaded.Items
                Where p.PipeName = ThePipeName
                Select p.NetworkName).FirstOrDefault

    End Function

#End Region

#End Region
    Private Function GetFlowsToCurrentPipeHighStructure(ByVal currentPipe As PipeImportExportItem, ByVal listOfPipesSelected As List(Of PipeRunPipe), ByRef highStructure As AeccStructure) As UDPTotals
        Dim toReturn As New UDPTotals

        Dim listAlreadyAdded = New List(Of PipeRunPipe)

        GetFlowsFromHigherFlows(highStructure, listOfPipesSelected, toReturn, listAlreadyAdded)

        Return toReturn

    End Function

    ''' <summary>
    ''' Adds the UDP values of every selected pipe upstream of endStruct, and of each such pipe's
    ''' high end structure, into currentUdpTotal.
    ''' </summary>
    Private Sub GetFlowsFromHigherFlows(ByVal endStruct As AeccStructure, ByVal listOfPipesSelected As List(Of PipeRunPipe), ByRef currentUdpTotal As UDPTotals, ByRef listOfAlreadyAddedPipes As List(Of PipeRunPipe))

        If endStruct Is Nothing Then Exit Sub

        For intIndex As Integer = 0 To endStruct.ConnectedPipesCount - 1

            Dim connectedPipe As New PipeRunPipe(endStruct.ConnectedPipe(intIndex))

            ' A pipe whose high end is this structure is not upstream of it.
            Dim connectedHighEnd As AeccStructure = connectedPipe.pipeAeccObj.GetHighEndStructure
            If connectedHighEnd IsNot Nothing AndAlso connectedHighEnd.ObjectID = endStruct.ObjectID Then Continue For

            ' Check conditions
            If connectedPipe.HasPipeRunPipe(listOfPipesSelected, connectedPipe.PipeName) And connectedPipe.HasPipeRunPipe(listOfAlreadyAddedPipes, connectedPipe.PipeName) = False Then

                ' this is a pipe we are suppose to add to the udp totals

                listOfAlreadyAddedPipes.Add(connectedPipe)

                With currentUdpTotal

                    ' The pipe UDP names are taken from the txtPipeUDP fields and the structure
                    ' UDP names from the txtMUDP fields.
                    .UDPTotalPipeUDPValue1 += connectedPipe.pipeAeccObj.GetUDP(txtPipeUDP1Name).ToDouble
                    .UDPTotalPipeUDPValue2 += connectedPipe.pipeAeccObj.GetUDP(txtPipeUDP2Name).ToDouble
                    .UDPTotalPipeUDPValue3 += connectedPipe.pipeAeccObj.GetUDP(txtPipeUDP3Name).ToDouble
                    .UDPTotalPipeUDPValue4 += connectedPipe.pipeAeccObj.GetUDP(txtPipeUDP4Name).ToDouble

                    Dim highEndStruct As AeccStructure = connectedPipe.pipeAeccObj.GetHighEndStructure

                    If highEndStruct IsNot Nothing Then

                        .UDPTotalStructureUDPValue1 += highEndStruct.GetUdpProperty(txtMUDP1name).ToDouble
                        .UDPTotalStructureUDPValue2 += highEndStruct.GetUdpProperty(txtMUDP2name).ToDouble
                        .UDPTotalStructureUDPValue3 += highEndStruct.GetUdpProperty(txtMUDP3name).ToDouble
                        .UDPTotalStructureUDPValue4 += highEndStruct.GetUdpProperty(txtMUDP4name).ToDouble

                        ' Recurively check these pipes

                        Me.GetFlowsFromHigherFlows(highEndStruct, listOfPipesSelected, currentUdpTotal, listOfAlreadyAddedPipes)


                    End If

                End With


            End If

        Next

    End Sub
    Private Sub cmdSelectFile_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectFile.Click
        With Me.OpenExcelFileDialog

            ' Starts the dialog on the current file. On Cancel the text box is left unchanged.
            .FileName = Me.txtExcelFile.Text

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtExcelFile.Text = .FileName
            End If

        End With
    End Sub


    ''' <summary>
    ''' True only for one or more characters "0" to "9"; a sign, space or decimal point fails. "12"
    ''' is True, "1a" is False, and "" or Nothing is False.
    ''' </summary>
    Function Check_Numeric(ByVal C_S As String) As Boolean
        Dim I As Integer
        Dim L As Integer

        If C_S = "" Then
            Check_Numeric = False
            Exit Function
        End If

        L = Len(C_S)

        ' Has no effect on digits.
        C_S = LCase(C_S)

        For I = 1 To L
            If Mid(C_S, I, 1) < "0" Or Mid(C_S, I, 1) > "9" Then
                Check_Numeric = False
                Exit Function
            End If
        Next

        Check_Numeric = True


    End Function

    ''' <summary>
    ''' True only for one or more letters A to Z in either case, with no length limit. "AB" is True
    ''' and "A1" is False.
    ''' </summary>
    Function Check_Column(ByVal C_S As String) As Boolean
        'Custom Check_Column Function

        Dim I As Integer
        Dim L As Integer

        If C_S = "" Then
            Check_Column = False
            Exit Function
        End If

        L = Len(C_S)

        C_S = LCase(C_S)

        For I = 1 To L
            ' After LCase only the lowercase range can match, so the uppercase test never decides
            ' the result.
            If (Mid(C_S, I, 1) < "A" Or Mid(C_S, I, 1) > "Z") And (Mid(C_S, I, 1) < "a" Or Mid(C_S, I, 1) > "z") Then
                Check_Column = False

                Exit Function
            End If
        Next

        Check_Column = True


    End Function



End Class
