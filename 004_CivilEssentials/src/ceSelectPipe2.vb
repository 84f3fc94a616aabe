' Hosts a ceSelectPipe selector in place of a hidden placeholder label and groups the selected
' pipes into flow runs in lstPipe. Each time the selection changes, the form walks upstream from
' an unlisted pipe to the start of its run, then downstream through the selected pipes. It marks
' each pipe in the parallel arrays PipeNames and qd_PipeIsLoaded and writes a header row above
' each run's indented rows. Renaming, saving and loading act on that listing or hand off to the
' selector. Option Compare Text makes every string `=` here case-insensitive, including pipe-name
' matching.
Option Compare Text
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Base
Imports Autodesk.AutoCAD.ApplicationServices
Imports System

Public Class ceSelectPipe2
    Dim WithEvents SelectPipe As New ceSelectPipe

    Private Sub ceSelectPipe2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'setup code
        qM_PickAndConvert.PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        Me.lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        ' The selector takes the left half of the form; ceSelectPipe2_Resize keeps the same width
        ' and puts lstPipe on the right half.
        SelectPipe.Width = Me.Width / 2 - 20
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = (lblProxy.Anchor)
        Me.Controls.Add(SelectPipe)
        If Me.SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Returns the network used by the most recent listing, or Nothing before any listing.
    ''' </summary>
    Public ReadOnly Property SelectedPipesNetwork() As AeccPipeNetwork
        Get
            Return Me.CurrentPipeNetwork
        End Get
    End Property

    Public ReadOnly Property SelectedPipesCount() As Integer
        Get
            If Me.SelectedPipesList Is Nothing Then
                Return 0
            Else
                Return Me.SelectedPipesList.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list itself, which each relisting clears and refills, so a held reference
    ''' changes with the selection.
    ''' </summary>
    Public ReadOnly Property SelectedPipes() As ArrayList
        Get
            Return Me.SelectedPipesList
        End Get
    End Property


#Region "Selection Stuff"
#Region "Force select from Plan"
    ''' <summary>
    ''' Unlike SelectFromPlan, this neither hides the form nor relists the pipes afterwards. Below
    ''' major version 16 it only shows the message.
    ''' </summary>
    Public Sub ForceSelectFromPlan()
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            SelectPipe.ssGetFilter()
        End If
    End Sub
#End Region
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        'set pipe doc
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            ' The form is hidden so the user can pick in the drawing; DoEvents lets the hide and
            ' show take effect around the pick before the pipes are relisted.
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            SelectPipe.ssGetFilter()
            System.Windows.Forms.Application.DoEvents()
            Me.Show()
            ListSelectedPipes()
        End If

    End Sub

    ''' <summary>
    ''' Parallel arrays indexed by the pipe's position in the selector: PipeNames holds the name,
    ''' and qd_PipeIsLoaded records whether the pipe is already placed in a listed run.
    ''' </summary>
    Dim qd_PipeIsLoaded() As Boolean
    Dim PipeNames() As String

    Dim SelectedPipesList As ArrayList
    Dim CurrentPipeNetwork As AeccPipeNetwork

    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        Dim qd_PipeNetworkName As String
        Dim qPipe As AeccPipe
        Dim i As Integer
        Dim PipeCount As Integer
        Dim TrackPipeCount As Integer
        Dim PipeRunCount As Integer
        Me.qGL_SelectedPipes.Clear()  'This gets populated with pipes that have been selected.
        qd_PipeNetworkName = SelectPipe.SelectedNetwork
        ' The network is looked up again only when none is held yet, or when the selector names a
        ' different, non-empty network.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = qM_PickAndConvert.PipeDoc.PipeNetworks.Item(qd_PipeNetworkName)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = qM_PickAndConvert.PipeDoc.PipeNetworks.Item(qd_PipeNetworkName)
        End If

        SelectPipe.GetListOfPipes()
        Me.lstPipe.Items.Clear()
        If Me.SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        Else
            Me.SelectedPipesList.Clear()
        End If

        PipeCount = 0
        TrackPipeCount = 0

        ' Every selected pipe starts unloaded. Runs are then built from pipe 0 and from each later
        ' unloaded pipe. For example, with B flowing to C, A flowing to B, and D separate,
        ' starting from B gives run A, B, C with header "A to C", and D becomes its own run.
        If (SelectPipe.Count > 0) Then
            PipeCount = SelectPipe.Count - 1
            ReDim qd_PipeIsLoaded(PipeCount)
            ReDim PipeNames(PipeCount)
            For i = 0 To PipeCount
                qd_PipeIsLoaded(i) = False
                qPipe = SelectPipe(i)
                PipeNames(i) = qPipe.Name
            Next i
            qPipe = SelectPipe(0)
            Do Until qPipe Is Nothing
                Load_One_Pipe_Run(qPipe)
                PipeRunCount += 1
                qPipe = qD_Find_A_Pipe_That_Has_Not_Been_Loaded()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Returns the first unloaded pipe in selection order, fetched from the current network by
    ''' name, or Nothing once every pipe is loaded.
    ''' </summary>
    Private Function qD_Find_A_Pipe_That_Has_Not_Been_Loaded() As AeccPipe
        Dim i As Integer
        Dim pName As String
        For i = LBound(qd_PipeIsLoaded) To UBound(qd_PipeIsLoaded)
            If qd_PipeIsLoaded(i) = False Then
                pName = PipeNames(i)
                Return CurrentPipeNetwork.Pipes.Item(pName)
            End If
        Next i
        Return Nothing
    End Function
    Private Sub Load_One_Pipe_Run(ByVal CurrentPipe As AeccPipe)
        Dim RunStartPipe As AeccPipe
        Dim index As Integer
        Dim FirstItemIndex As Integer
        Dim RunName As String
        ' Every pipe reached here is in PipeNames, either as the starting pipe or because the walk
        ' filtered it on Find_Index_From_Pipe_Name. That keeps the index at 153 from being -1.
        RunStartPipe = Get_Upstream_Pipe_Start(CurrentPipe)
        If RunStartPipe Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " & CurrentPipe.Name)
        Else
            ' The count is taken before the run's rows are added, so the header inserted
            ' afterwards lands directly above them.
            FirstItemIndex = Me.lstPipe.Items.Count
            RunName = RunStartPipe.Name
            CurrentPipe = RunStartPipe
            ' The start pipe is added here; each pipe after it is added as the loop steps to it.
            Me.qGL_SelectedPipes.Add(RunStartPipe)
            Do Until CurrentPipe Is Nothing
                ' The five-space indent marks pipe rows; cmdRename treats rows starting with four
                ' spaces as pipes and skips headers.
                Me.lstPipe.Items.Add("     " & CurrentPipe.Name)
                SelectedPipesList.Add(CurrentPipe)

                index = Find_Index_From_Pipe_Name(CurrentPipe.Name)
                qd_PipeIsLoaded(index) = True
                Dim NextPipe As AeccPipe = Get_Next_Downstream_Pipe(CurrentPipe)
                If NextPipe Is Nothing Then
                    ' The header is just the start pipe's name for a one-pipe run, otherwise
                    ' "start to last".
                    If CurrentPipe.Name <> RunName Then
                        RunName = RunName & " to " & CurrentPipe.Name
                    End If
                End If
                CurrentPipe = NextPipe
                If Not CurrentPipe Is Nothing Then
                    Me.qGL_SelectedPipes.Add(CurrentPipe)
                End If

            Loop
            Me.lstPipe.Items.Insert(FirstItemIndex, RunName)
        End If
    End Sub
    ''' <summary>
    ''' Climbs against the flow through selected, unloaded pipes and returns the most upstream one
    ''' reached. PipesUsedWhileGoingUpstream collects the names visited on this climb so a loop
    ''' cannot be re-entered. It is replaced with a new list on each return, so the next climb
    ''' starts empty.
    ''' </summary>
    Private Function Get_Upstream_Pipe_Start(ByVal CurrentPipe As AeccPipe) As AeccPipe
        Dim validUpstreamPipeExists As Boolean
        Dim UpStreamPipe As AeccPipe
        Dim UpStreamPipeSuspect As AeccPipe
        Dim StructSuspect As AeccStructure
        Dim PipeCnt As Integer
        Dim ConnectedPipeCount As Integer
        PipeCnt = 0
        UpStreamPipe = Nothing
        Dim CurrentStructure As AeccStructure
        CurrentStructure = PipeStartStructure(CurrentPipe)
        ' ConnectedPipesCount with SelectedOnly returns one past the last position holding a
        ' selected pipe, not a count. So "<= 1" means no selected pipe sits past position 0. A
        ' pipe with no upstream structure gets 0 here and is its own start.
        If ConnectedPipesCount(CurrentStructure, True) <= 1 Then '- if the Start structure has a count of one, then we are at the end of the line.
            Me.PipesUsedWhileGoingUpstream = New ArrayList
            Return CurrentPipe
            'look for a pipe
        ElseIf ConnectedPipesCount(CurrentStructure, True) >= 2 Then
            ConnectedPipeCount = ConnectedPipesCount(CurrentStructure, False)
            ' The scan covers every connected position. A candidate must flow into this structure,
            ' be selected, unloaded, not already climbed through, and differ from the current
            ' pipe. The last candidate found wins.
            Do While PipeCnt < ConnectedPipeCount
                UpStreamPipeSuspect = ceStructure.ConnectedPipe(CurrentStructure, PipeCnt, CurrentPipeNetwork)
                StructSuspect = PipeEndStructure(UpStreamPipeSuspect)
                If Not StructSuspect Is Nothing Then
                    ' make sure the pipe suspect has the same end structure
                    If StructSuspect.ObjectID = CurrentStructure.ObjectID And _
                     UpStreamPipeSuspect.ObjectID <> CurrentPipe.ObjectID Then
                        If Not Check_Pipe_Is_Loaded(UpStreamPipeSuspect) And _
                         Find_Index_From_Pipe_Name(UpStreamPipeSuspect.Name) <> -1 And _
                         Not PipesUsedWhileGoingUpstream.Contains(UpStreamPipeSuspect.Name) Then
                            validUpstreamPipeExists = True
                            UpStreamPipe = UpStreamPipeSuspect
                        End If
                    End If
                End If
                PipeCnt = PipeCnt + 1
            Loop
            If validUpstreamPipeExists = False Then
                Me.PipesUsedWhileGoingUpstream = New ArrayList
                Return CurrentPipe
            ElseIf validUpstreamPipeExists = True Then
                Me.PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name)
                Dim UpstreamStart As AeccPipe = Get_Upstream_Pipe_Start(UpStreamPipe)
                Me.PipesUsedWhileGoingUpstream = New ArrayList
                Return UpstreamStart
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The result is set to i + 1 at each qualifying position, so it ends as the last qualifying
    ''' position plus one. For example, three connected pipes with only position 2 selected give 3.
    ''' A Nothing structure gives 0.
    ''' </summary>
    Private Function ConnectedPipesCount(ByVal myStructure As AeccStructure, ByVal SelectedOnly As Boolean) As Integer
        Dim i As Integer
        Dim obj As Object
        Dim myPipe As AeccPipe
        ConnectedPipesCount = 0
        If myStructure Is Nothing Then
            ConnectedPipesCount = 0
        Else
            For i = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    obj = (ceStructure.ConnectedPipe(myStructure, i, CurrentPipeNetwork))
                    If Not obj Is Nothing Then
                        If SelectedOnly Then
                            myPipe = CType(obj, AeccPipe)
                            If Me.Find_Index_From_Pipe_Name(myPipe.Name) <> -1 Then
                                ConnectedPipesCount = i + 1
                            End If
                        Else
                            ConnectedPipesCount = i + 1
                        End If
                    Else
                        obj = 1
                    End If
                Catch ex As InvalidCastException 'used when the LandPipe is a simple pipe
                    ' Setting i to the connected count ends the For loop, so positions after a
                    ' failed lookup are never examined.
                    i = myStructure.ConnectedPipesCount
                Catch ex As System.ArgumentException 'used when the LandPipe is a simple pipe
                    i = myStructure.ConnectedPipesCount
                End Try
            Next
        End If
    End Function
    ''' <summary>
    ''' Gives the upstream structure by flow direction; any direction other than start-to-end is
    ''' treated as end-to-start.
    ''' </summary>
    Private Function PipeStartStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If Not myPipe.StartStructure Is Nothing Then
                Return myPipe.StartStructure
            Else
                Return Nothing
            End If
        Else 'flow direction is end to start
            If Not myPipe.EndStructure Is Nothing Then
                Return myPipe.EndStructure
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirror of PipeStartStructure, giving the downstream structure by flow direction.
    ''' </summary>
    Private Function PipeEndStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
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
    ''' A pipe that is not in the selection counts as not loaded.
    ''' </summary>
    Private Function Check_Pipe_Is_Loaded(ByVal PipeToCheck As AeccPipe) As Boolean
        Dim innerReturnValue As Boolean
        Dim pName As String
        Dim index As Integer
        pName = PipeToCheck.Name
        index = Find_Index_From_Pipe_Name(pName)
        If index >= 0 Then
            If qd_PipeIsLoaded(index) = False Then
                innerReturnValue = False
            Else
                innerReturnValue = True
            End If
        Else
            innerReturnValue = False
        End If
        Return innerReturnValue
    End Function
    ''' <summary>
    ''' Linear search returning the selection position of a name, or -1. The match ignores case
    ''' because of Option Compare Text.
    ''' </summary>
    Private Function Find_Index_From_Pipe_Name(ByVal PipeName As String) As Integer
        Dim i As Integer
        For i = LBound(PipeNames) To UBound(PipeNames)
            If PipeNames(i) = PipeName Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Returns the first connected pipe that starts at this pipe's downstream structure and is
    ''' selected, unloaded and not this pipe. If the value at 310 is 1, only position 0 holds a
    ''' selected pipe, so no further selected pipe can follow.
    ''' </summary>
    Private Function Get_Next_Downstream_Pipe(ByVal Pipe As AeccPipe) As AeccPipe
        Dim i As Integer
        Dim PipeStruct As AeccStructure
        Dim PipeSuspect As AeccPipe
        PipeStruct = PipeEndStructure(Pipe)
        If PipeStruct Is Nothing Then
            Return Nothing
        Else
            If ConnectedPipesCount(PipeStruct, True) = 1 Then
                Return Nothing
            Else
                For i = 0 To ConnectedPipesCount(PipeStruct, False) - 1
                    PipeSuspect = ceStructure.ConnectedPipe(PipeStruct, i, CurrentPipeNetwork)
                    If Not PipeStartStructure(PipeSuspect) Is Nothing Then
                        If PipeSuspect.ObjectID <> Pipe.ObjectID And PipeStartStructure(PipeSuspect).ObjectID = PipeStruct.ObjectID Then
                            If Check_Pipe_Is_Loaded(PipeSuspect) = False And Find_Index_From_Pipe_Name(PipeSuspect.Name) <> -1 Then
                                Return PipeSuspect
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return Nothing
    End Function
#End Region

    Private Sub cmdRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        Dim PipeText As String
        Dim qPipe As AeccPipe
        Dim qTestPipe As AeccPipe
        Dim newName As String
        If SelectPipe.Count < 1 Then
            Exit Sub
        Else
            Dim RenameDialoge As New frmPipeEdit4RenamePipes
            'get the default name
            Dim aryStrings() As String
            ' The default run name is the part of the first selected pipe's name before the first
            ' "-", e.g. "Storm - (3)" gives "Storm". A name without a dash leaves the box
            ' untouched.
            aryStrings = SelectPipe.Item(0).Name.Split("-")
            If UBound(aryStrings) > 0 Then
                RenameDialoge.txtRunName.Text = aryStrings(0).Trim
            End If
            If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(RenameDialoge) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Dim StartIndex As Integer
            StartIndex = CInt(RenameDialoge.txtIndex.Text)
            Dim AltIndex As Integer
            AltIndex = 0
            ' AltIndex carries over from pipe to pipe and run to run, so numbering continues down
            ' the whole list. A pipe already holding the proposed name keeps it. A name owned by
            ' another pipe is skipped, and the next number is tried.
            For i As Integer = 0 To lstPipe.Items.Count - 1
                PipeText = lstPipe.Items.Item(i).ToString
                If Mid(PipeText, 1, 4) = "    " Then
                    Dim keepSearching As Boolean = True
                    While keepSearching
                        PipeText = PipeText.Trim
                        qPipe = CurrentPipeNetwork.Pipes.Item(PipeText)
                        newName = RenameDialoge.txtRunName.Text.Trim & " - (" & (StartIndex + AltIndex).ToString & ")"
                        If newName = qPipe.Name Then
                            keepSearching = False
                        Else
                            Try
                                ' A successful lookup means the name is taken. The
                                ' ArgumentException from a missing name is what signals that the
                                ' name is free and triggers the rename.
                                qTestPipe = CurrentPipeNetwork.Pipes.Item(newName)
                            Catch ex As System.ArgumentException
                                qPipe.Name = newName
                                keepSearching = False
                            End Try
                        End If
                        ' After AltIndex passes 10000, the pipe is left unrenamed and the loop
                        ' moves to the next row.
                        If keepSearching And AltIndex > 10000 Then
                            keepSearching = False
                        End If
                        AltIndex = AltIndex + 1
                    End While
                End If
            Next
            ' The selector and the listing are refreshed so both show the new names.
            Me.SelectPipe.ProcessNetworkChange()
            Me.ListSelectedPipes()
        End If
    End Sub

    Private Sub cmdSaveSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim NewSelectionSet As New frmPipeEdit4SaveSelection()
        If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewSelectionSet) = Windows.Forms.DialogResult.OK Then
            ' A blank or all-space name saves nothing.
            If Trim(NewSelectionSet.txtSavedSelectionName.Text) <> "" Then
                SelectPipe.SaveSelectionSet(Trim(NewSelectionSet.txtSavedSelectionName.Text))
            End If
        End If
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim LoadSelectionSet As New frmPipeEdit4LoadSelection
        Dim result As Windows.Forms.DialogResult
        ' The dialog is refilled from the selector's saved list on each pass. Ignore deletes the
        ' highlighted set from both the store and that list, then reopens the dialog; any other
        ' result ends the loop.
        Do
            LoadSelectionSet.lstSavedSelections.Items.Clear()
            For i As Integer = 0 To Me.SelectPipe.lstSavedSelection.Items.Count - 1
                LoadSelectionSet.lstSavedSelections.Items.Add(Me.SelectPipe.lstSavedSelection.Items.Item(i).ToString)
            Next
            result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LoadSelectionSet)
            If result = Windows.Forms.DialogResult.Ignore Then
                SelectPipe.DeleteSelectionSet(LoadSelectionSet.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(LoadSelectionSet.lstSavedSelections.SelectedItem.ToString)
            End If

        Loop While result = Windows.Forms.DialogResult.Ignore
        If result = Windows.Forms.DialogResult.OK Then
            ' Both lists hold the same items in the same order, so the dialog's index selects the
            ' same set in the selector.
            Me.SelectPipe.lstSavedSelection.SelectedIndex = LoadSelectionSet.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(LoadSelectionSet.lstSavedSelections.SelectedItem.ToString)
        End If
    End Sub

    Private Sub ceSelectPipe2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        SelectPipe.Width = Me.Width / 2 - 20
        lstPipe.Width = Me.Width / 2 - 20
        lstPipe.Left = Me.Width / 2 + 10
        lstPipe.Height = Me.Height - 145
        lstPipe.Top = 33
    End Sub

    ''' <summary>
    ''' The listed pipes in run order, upstream first, cleared at the start of every relisting.
    ''' </summary>
    Public qGL_SelectedPipes As New List(Of AeccPipe)
    Private PipesUsedWhileGoingUpstream As New ArrayList
End Class
