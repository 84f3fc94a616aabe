' Prepares Civil 3D pipe network data for export. It builds a flat list of pipes marked as not yet
' loaded, follows a pipe upstream to the first unexported pipe at the head of its run, and sums
' user-defined pipe and structure values for selected pipes upstream of a structure. The index and
' name lookups all search PipeIsLoaded.Items, so Setup_Array_of_Not_Loaded_Pipes has to fill that
' list first. GetPipeFromIndex also sets the shared PipeNetwork field, and the upstream search
' then uses that field to pick the network for its name lookups. The remaining members let the
' user choose the spreadsheet file and check that text is all digits or all letters.
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json


Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pipe is listed with IsLoaded False, and Index is its position in the whole list, so it
    ''' does not repeat across networks.
    ''' </summary>
    Private Sub Setup_Array_of_Not_Loaded_Pipes()
        Dim iNetworkCounter As Integer
        Dim iPipeCounter As Integer
        Dim Index As Integer = 0
        For iNetworkCounter = 0 To PipeDoc.PipeNetworks.Count - 1
            ' PipeNetwork is a shared field, so this loop leaves it pointing at the last network
            ' until GetPipeFromIndex sets it again.
            PipeNetwork = PipeDoc.PipeNetworks.Item(iNetworkCounter)
            For iPipeCounter = 0 To PipeNetwork.Pipes.Count - 1
                Dim NewItem As New PipeImportExportProcessItem()
                NewItem.PipeName = PipeNetwork.Pipes.Item(iPipeCounter).Name
                NewItem.NetworkName = PipeNetwork.Name
                NewItem.IsLoaded = False
                ' Reading the count before Add numbers the pipes 0, 1, 2 in insertion order across
                ' all networks; three pipes in the first network and two in the second get indexes
                ' 0 to 4.
                NewItem.Index = PipeIsLoaded.Items.Count
                PipeIsLoaded.Items.Add(NewItem)
            Next
        Next
    End Sub
    Private Function Find_Upstream_Start_Of_PipeSegment(ByVal StartingIndex As Integer) As Integer

        If chkDebug.Checked Then ddebug(1, "Starting to look for the start of a pipe. (Index =" & StartingIndex.ToString & ")")
        Dim MoreUpstreampipeFound As Boolean = False
        Dim NewIndexToChange As Integer
        ' An index that is not in the list returns 0, which is also the index of the first listed
        ' pipe.
        If PipeIsLoaded.HasIndex(StartingIndex) = False Then
            Return 0
        End If
        ' Besides building the pipe, this call points PipeNetwork at the pipe's own network, and
        ' the name lookup inside the loop below depends on that.
        Dim CurrentPipe As PipeImportExportItem = GetPipeFromIndex(StartingIndex)
        If chkDebug.Checked Then ddebug(1, "    Found info on the pipe. (Name =" & CurrentPipe.Name & ")")
        Dim curstartstructure As AeccStructure = CurrentPipe.StartStructure

        If curstartstructure Is Nothing Then
            If chkDebug.Checked Then ddebug(1, "This pipe does not have a start structure.")
            Return StartingIndex
        End If
        If chkDebug.Checked Then ddebug(1, "    Found start structure of the pipe. (Name =" & curstartstructure.Name & ")")
        ' A structure with only one connection cannot feed this pipe from anywhere else, so this
        ' pipe heads its run.
        If curstartstructure.ConnectedPipesCount = 1 Then
            If chkDebug.Checked Then ddebug(1, "This is the only pipe connected to the structure. Finished looking for start")
            Return StartingIndex
        End If
        If chkDebug.Checked Then ddebug(1, "    Autocad reports that this structure has " & curstartstructure.ConnectedPipesCount.ToString & " pipes connected to it")
        Dim pipecount As Integer = 0
        ' A connected pipe counts as upstream when its end structure is this pipe's start
        ' structure and it is not the current pipe itself.
        Do While pipecount < curstartstructure.ConnectedPipesCount
            Dim currentpipeinstruct As PipeImportExportItem

            Try
                If chkDebug.Checked Then ddebug(1, "        Looking at the " & pipecount.ToString & " pipe")
                currentpipeinstruct = curstartstructure(pipecount).ToPipeImportExportItem()
                If chkDebug.Checked Then ddebug(1, "        Attached pipe name is " & currentpipeinstruct.Name.ToString)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If chkDebug.Checked Then ddebug(1, "        Autocad will not return any info on this pipe")
                currentpipeinstruct = Nothing
            End Try

            If currentpipeinstruct IsNot Nothing Then
                Dim GrabStructurenamefromPipe As PipeImportExportProcessItem = FindPipeProcessItem(currentpipeinstruct.Name, PipeNetwork.Name)
                If currentpipeinstruct.EndStructure IsNot Nothing AndAlso currentpipeinstruct.EndStructure.ObjectID = curstartstructure.ObjectID AndAlso currentpipeinstruct.ObjectId <> CurrentPipe.ObjectId Then
                    If chkDebug.Checked Then ddebug(1, "        This is an upstream pipe of " & CurrentPipe.Name)
                    ' Pipes that are already exported are ignored; when several unexported
                    ' upstream pipes exist, the last one scanned is the one followed.
                    If GrabStructurenamefromPipe.IsLoaded = False Then
                        NewIndexToChange = GrabStructurenamefromPipe.Index
                        MoreUpstreampipeFound = True
                        If chkDebug.Checked Then ddebug(1, "        This pipe has not been exported already. We will now move to this pipe")
                    Else
                        If chkDebug.Checked Then ddebug(1, "        This pipe has already been exported. We do not need to look at this")
                    End If

                End If
            End If
            pipecount += 1
        Loop
        If MoreUpstreampipeFound = False Then
            If chkDebug.Checked Then ddebug(1, "This pipe is the Most Upstream Pipe - we start with this")
            Return StartingIndex
        End If
        If MoreUpstreampipeFound = True Then
            If chkDebug.Checked Then ddebug(1, "Moving onto the next upstream pipe - we will begin to look at it")
            ' Recursion moves one pipe at a time until no unexported pipe feeds the current one;
            ' with A feeding B and B feeding C, starting at C returns A's index.
            Return Find_Upstream_Start_Of_PipeSegment(NewIndexToChange)
        End If


    End Function


    ''' <summary>
    ''' Returns the first item with this name (in this network when one is given), or Nothing when none matches.
    ''' </summary>
    Private Function FindPipeProcessItem(pipeName As String, Optional networkName As String = Nothing) As PipeImportExportProcessItem
        Return (From p In PipeIsLoaded.Items
                Where p.PipeName = pipeName AndAlso (networkName Is Nothing OrElse p.NetworkName = networkName)
                Select p).FirstOrDefault()
    End Function


    Private Function GetPipeFromIndex(ByVal TheIndex As Integer) As PipeImportExportItem

        ' This matches the Index assigned during setup, then resolves the live pipe through its
        ' network name and pipe name.
        Dim GrabStructurenamefromPipe As PipeImportExportProcessItem = (From p In PipeIsLoaded.Items
                Where p.Index = TheIndex
                Select p).FirstOrDefault()
        PipeNetwork = PipeDoc.PipeNetworks.Item(GrabStructurenamefromPipe.NetworkName)
        ' The pipe is wrapped as a one-pipe run because PipeImportExportItem is built from a list
        ' of run pipes.
        Dim pipes = New List(Of PipeRunPipe)() From {New PipeRunPipe(PipeNetwork.Pipes.Item(GrabStructurenamefromPipe.PipeName))}
        Dim PipeToCalc As New PipeImportExportItem(pipes)
        Return PipeToCalc
    End Function

    Private Function GetNetworkNamefromPipeName(ByVal ThePipeName As String) As String

        If String.IsNullOrEmpty(ThePipeName) Then Return ""
        ' Splitting on the characters of "~~" breaks the name at every single tilde, so only the
        ' text before the first tilde is kept; "P1~~2" becomes "P1".
        If ThePipeName.Contains("~~") Then
            ThePipeName = ThePipeName.Split("~~".ToCharArray())(0)
        End If
        ' The network is not checked here, so when two networks share a pipe name the first listed
        ' match wins; no match gives Nothing.
        Dim GrabStructurenamefromPipe As String = (From p In PipeIsLoaded.Items
                Where p.PipeName = ThePipeName
                Select p.NetworkName).FirstOrDefault()
        Return GrabStructurenamefromPipe
    End Function

    ''' <summary>
    ''' Each call starts with new totals and an empty visited list, so sums from earlier calls do
    ''' not carry over.
    ''' </summary>
    Private Function GetFlowsToCurrentPipeHighStructure(ByVal currentPipe As PipeImportExportItem, listOfPipesSelected As List(Of PipeRunPipe), ByRef highStructure As AeccStructure) As UDPTotals
        Dim result As New UDPTotals
        Dim alreadyAddedPipes As New List(Of PipeRunPipe)
        'SETUP FOR FINDING HIGHER FLOWS
        GetFlowsFromHigherFlows(highStructure, listOfPipesSelected, result, alreadyAddedPipes)
        Return result
    End Function

    ''' <summary>
    ''' This is a depth-first walk upstream. The totals and visited list are shared by every level
    ''' of recursion, and ByRef makes the additions reach the caller even if UDPTotals is a value
    ''' type.
    ''' </summary>
    Private Sub GetFlowsFromHigherFlows(ByVal endStruct As AeccStructure, ByVal listOfPipesSelected As List(Of PipeRunPipe), ByRef currentUdpTotal As UDPTotals, ByRef listOfAlreadyAddedPipes As List(Of PipeRunPipe))
        If endStruct Is Nothing Then Exit Sub
        For currPipeNo = 0 To endStruct.ConnectedPipesCount - 1
            Dim currentConnectedPipe As New PipeRunPipe(endStruct(currPipeNo))
            ' A pipe whose high end is this structure is not upstream of it.
            Dim connectedHighEnd As AeccStructure = currentConnectedPipe.pipeAeccObj.GetHighEndStructure()
            ' Skipping pipes whose high end is this structure also stops the recursion from
            ' walking back down the pipe it arrived by.
            If connectedHighEnd IsNot Nothing AndAlso connectedHighEnd.ObjectID = endStruct.ObjectID Then Continue For
            ' Only pipes in the selection are counted, and the visited list stops a pipe reached
            ' by two paths from being added twice.
            If currentConnectedPipe.HasPipeRunPipe(listOfPipesSelected, currentConnectedPipe.PipeName) And Not currentConnectedPipe.HasPipeRunPipe(listOfAlreadyAddedPipes, currentConnectedPipe.PipeName) Then
                listOfAlreadyAddedPipes.Add(currentConnectedPipe)
                currentUdpTotal.UDPTotalPipeUDPValue1 += currentConnectedPipe.pipeAeccObj.GetUDP(Me.txtPipeUDP1Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue2 += currentConnectedPipe.pipeAeccObj.GetUDP(Me.txtPipeUDP2Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue3 += currentConnectedPipe.pipeAeccObj.GetUDP(Me.txtPipeUDP3Name).ToDouble
                currentUdpTotal.UDPTotalPipeUDPValue4 += currentConnectedPipe.pipeAeccObj.GetUDP(Me.txtPipeUDP4Name).ToDouble

                Dim currentStructure As AeccStructure
                ' The counted pipe's high-end structure adds its structure values and becomes the
                ' next structure to search. For example, a pipe with value 2 fed from a structure
                ' with value 5 adds 2 to the pipe total and 5 to the structure total before the
                ' walk continues further up.
                currentStructure = currentConnectedPipe.pipeAeccObj.GetHighEndStructure()
                If currentStructure IsNot Nothing Then
                    currentUdpTotal.UDPTotalStructureUDPValue1 += currentStructure.GetUdpProperty(Me.txtMUDP1name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue2 += currentStructure.GetUdpProperty(Me.txtMUDP2name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue3 += currentStructure.GetUdpProperty(Me.txtMUDP3name).ToDouble
                    currentUdpTotal.UDPTotalStructureUDPValue4 += currentStructure.GetUdpProperty(Me.txtMUDP4name).ToDouble
                    Me.GetFlowsFromHigherFlows(currentStructure, listOfPipesSelected, currentUdpTotal, listOfAlreadyAddedPipes)

                End If
            End If
        Next
    End Sub

    Private Sub cmdSelectFile_Click(sender As Object, e As EventArgs) Handles cmdSelectFile.Click

        ' The dialog opens on the current path, and the text box changes only when the user
        ' confirms with OK.
        OpenExcelFileDialog.FileName = txtExcelFile.Text
        If OpenExcelFileDialog.ShowDialog() = DialogResult.OK Then
            txtExcelFile.Text = OpenExcelFileDialog.FileName
        End If

    End Sub

    Function Check_Numeric(ByVal C_S As String) As Boolean
        'Check if the values are numeric
        Dim Lep As Integer
        Dim i As Integer

        ' Empty input is rejected before the character loop.
        If C_S = "" Then
            Check_Numeric = False
            Return False
        End If
        Lep = Len(C_S)
        C_S = LCase(C_S)
        For i = 1 To Lep
            ' Every character must lie between "0" and "9", so signs, decimal points and spaces
            ' all fail; "123" passes and "12.5" does not.
            If Mid(C_S, i, 1) < "0" Or Mid(C_S, i, 1) > "9" Then
                'Has non-numeric character in string
                Check_Numeric = False
                Return False
            End If
        Next i

        Check_Numeric = True

    End Function

    Function Check_Column(ByVal C_S As String) As Boolean
        'Check if the values fall in range.
        Dim Lep As Integer
        Dim i As Integer

        If C_S = "" Then
            Check_Column = False
            Return False
        End If
        Lep = Len(C_S)
        C_S = LCase(C_S)
        For i = 1 To Lep
            ' Only ASCII letters pass, so a column name such as "AB" is accepted while "A1" is
            ' refused; the LCase call does not change the result because both cases are allowed.
            If (Mid(C_S, i, 1) < "A" Or Mid(C_S, i, 1) > "Z") And (Mid(C_S, i, 1) < "a" Or Mid(C_S, i, 1) > "z") Then
                'Has non-alpha character in string
                Check_Column = False
                Return False
            End If
        Next i

        Check_Column = True
    End Function


End Class
