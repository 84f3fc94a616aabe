' Hosts a pipe-selection control and turns the pipes it picks into downstream runs, shown in a
' list box and collected in two lists. When the selection changes, ListSelectedPipes records the
' picked names in PipeNames with a matching qd_PipeIsLoaded flag array. It then repeatedly takes
' an unloaded pipe, climbs upstream through selected pipes to the start of its run, and walks
' downstream, marking each pipe loaded. Each run appears as a header line such as "P1 to P3"
' followed by its indented pipes. The name and flag arrays are shared by every helper and must be
' sized by ListSelectedPipes before any lookup runs.
Imports Autodesk.AECC.Interop.Pipe
Imports MgdApplication = Autodesk.AutoCAD.ApplicationServices.Application
Public Class ceSelectPipe2

    ''' <summary>
    ''' Placed at run time where lblProxy sits; its SelectionChanged and SelectFromPlan events drive
    ''' the listing below.
    ''' </summary>
    Private WithEvents SelectPipe As ceSelectPipe = New ceSelectPipe()

    ''' <summary>
    ''' Parallel arrays indexed in the order the control returned the picked pipes; a flag turns
    ''' True once its pipe is placed in a run, which is how the run loop knows when to stop.
    ''' </summary>
    Private PipeNames() As String
    Private qd_PipeIsLoaded() As Boolean
    Private SelectedPipesList As ArrayList

    Private CurrentPipeNetwork As AeccPipeNetwork

    ''' <summary>
    ''' Receives the same pipes in the same order as SelectedPipesList, typed as AeccPipe, and is
    ''' cleared at the start of every relisting.
    ''' </summary>
    Public qGL_SelectedPipes As List(Of AeccPipe) = New List(Of AeccPipe)
    ''' <summary>
    ''' Names of pipes already passed on the current upstream climb, so that a loop of connected
    ''' pipes cannot make the climb recurse forever; it is reset whenever a climb returns.
    ''' </summary>
    Private PipesUsedWhileGoingUpstream As ArrayList = New ArrayList

    Private Sub ceSelectPipe2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        qM_PickAndConvert.PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        ' Width is set after the proxy's size is copied so the selector fills the left half of the
        ' form less a 20-pixel margin, matching the Resize handler.
        SelectPipe.Width = (Me.Width / 2) - 20
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)
        ' Keeps SelectedPipes from being Nothing even before any selection is made.
        If SelectedPipesList Is Nothing Then SelectedPipesList = New ArrayList
    End Sub

    Public ReadOnly Property SelectedPipesNetwork() As AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property

    Public ReadOnly Property SelectedPipesCount() As Integer
        Get
            If SelectedPipesList Is Nothing Then
                Return 0
            Else
                Return SelectedPipesList.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, which ListSelectedPipes clears and refills on each selection change.
    ''' </summary>
    Public ReadOnly Property SelectedPipes() As ArrayList
        Get
            Return SelectedPipesList
        End Get
    End Property

    Public Sub ForceSelectFromPlan()
        ' Picking from the plan is refused when the host version string parses below 16. Unlike
        ' SelectFromPlan, the form stays visible and the pipe list is not rebuilt here.
        If CDbl(modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.", vbApplicationModal)
            Exit Sub

        End If


        SelectPipe.ssGetFilter()
    End Sub

    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If CDbl(modGLOBAL.GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.", vbApplicationModal)
            Exit Sub

        End If
        ' Hiding the form and pumping messages lets the user pick in the drawing; the form then
        ' returns and the list is rebuilt from the new pick.
        Me.Hide()
        Application.DoEvents()
        SelectPipe.ssGetFilter()
        Application.DoEvents()
        Me.Show()
        ListSelectedPipes()
    End Sub


    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        ' Handles both the control's SelectionChanged event and the explicit call after a plan
        ' pick.
        qGL_SelectedPipes.Clear()

        Dim NetworkName As String = SelectPipe.SelectedNetwork
        ' The network is looked up on first use. After that it changes only when the control
        ' reports a non-empty name that differs from the current one, so an empty name keeps the
        ' previous network.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = qM_PickAndConvert.PipeDoc.PipeNetworks.Item(NetworkName)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = qM_PickAndConvert.PipeDoc.PipeNetworks.Item(NetworkName)
        End If
        ' Called before the control's Count and Item are read below.
        SelectPipe.GetListOfPipes()
        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        Else
            SelectedPipesList.Clear()
        End If

        Dim CurrentPipe As AeccPipe
        Dim j As Integer
        Dim Seg = 0

        If SelectPipe.Count > 0 Then
            ' Both arrays are resized to the selection count, which also resets every flag.
            ReDim qd_PipeIsLoaded(SelectPipe.Count - 1)
            ReDim PipeNames(SelectPipe.Count - 1)
            For j = 0 To SelectPipe.Count - 1
                qd_PipeIsLoaded(j) = False
                CurrentPipe = SelectPipe.Item(j)
                PipeNames(j) = CurrentPipe.Name
            Next

            ' Starting from the first picked pipe, each pass loads the whole run containing it.
            ' The loop ends once every flag is True and the finder returns Nothing.
            CurrentPipe = SelectPipe.Item(0)
            While CurrentPipe Is Nothing = False
                Load_One_Pipe_Run(CurrentPipe)
                Seg = Seg + 1
                CurrentPipe = qD_Find_A_Pipe_That_Has_Not_Been_Loaded()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Scans the flags in index order and resolves the first unloaded name back to a pipe in the
    ''' current network, so runs are started in the order the pipes were picked.
    ''' </summary>
    Private Function qD_Find_A_Pipe_That_Has_Not_Been_Loaded() As AeccPipe
        'purpose - returns a valid pipe (that eneds linking) until none remain

        Dim i As Integer
        For i = LBound(qd_PipeIsLoaded) To UBound(qd_PipeIsLoaded)
            If qd_PipeIsLoaded(i) = False Then
                Dim x As String
                x = PipeNames(i)
                Return CurrentPipeNetwork.Pipes.Item(x)
            End If
        Next
        Return Nothing
    End Function

    Private Sub Load_One_Pipe_Run(ByVal CurrentPipe As AeccPipe)
        'purpose - loads all pipes that ae connected to the current pipe (by following it upstream)
        Dim SelectedPipesIdx As Integer
        ' The run is built from its most upstream selected pipe, not from the pipe passed in, so a
        ' pipe picked mid-run still yields a single run.
        Dim PipeStart As AeccPipe = Get_Upstream_Pipe_Start(CurrentPipe)

        If PipeStart Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " & CurrentPipe.Name, vbApplicationModal)
            Exit Sub
        End If

        ' The list-box position is remembered so the run's header can be inserted above its pipes
        ' once the last pipe is known.
        Dim CurrentPipeIndex = lstPipe.Items.Count
        Dim CurrentPipeName As String = PipeStart.Name
        CurrentPipe = PipeStart
        ' The start pipe is added here; each pipe after it is added as the loop steps to it.
        qGL_SelectedPipes.Add(PipeStart)
        Dim NextDownStreamPipe As AeccPipe
        Do While CurrentPipe Is Nothing = False
            lstPipe.Items.Add("     " & CurrentPipe.Name)
            SelectedPipesList.Add(CurrentPipe)
            SelectedPipesIdx = Find_Index_From_Pipe_Name(CurrentPipe.Name)
            ' Flagging here keeps the finder and the upstream and downstream searches from
            ' choosing this pipe again.
            qd_PipeIsLoaded(SelectedPipesIdx) = True ' so we don't come here a second time

            NextDownStreamPipe = Get_Next_Downstream_Pipe(CurrentPipe)
            ' At the end of the run the header becomes "start to end". For example, P1, P2, P3
            ' gives "P1 to P3" above the three indented lines, while a one-pipe run keeps just its
            ' name.
            If NextDownStreamPipe Is Nothing = True AndAlso CurrentPipe.Name <> CurrentPipeName Then
                CurrentPipeName = CurrentPipeName & " to " & CurrentPipe.Name
            End If
            CurrentPipe = NextDownStreamPipe
            If CurrentPipe Is Nothing = False Then
                qGL_SelectedPipes.Add(CurrentPipe)
            End If
        Loop
        lstPipe.Items.Insert(CurrentPipeIndex, CurrentPipeName)

    End Sub


    ''' <summary>
    ''' Climbs upstream recursively. At the pipe's upstream structure it looks for another selected,
    ''' not yet loaded pipe whose downstream end is that same structure, then repeats from there.
    ''' The pipe where no such inflow exists is returned as the run's start. If several inflows
    ''' qualify, the last one in connection order is followed.
    ''' </summary>
    Private Function Get_Upstream_Pipe_Start(ByVal CurrentPipe As AeccPipe) As AeccPipe

        Dim x, y As Integer

        Dim fBedroomWindowConnectedPipes As Boolean = False
        Dim NewPipe As AeccPipe
        Dim ConnectedPipe As AeccPipe
        Dim ConnectedStruct As AeccStructure
        Dim CurrentStruct As AeccStructure

        x = 0
        y = 0
        NewPipe = Nothing
        CurrentStruct = PipeStartStructure(CurrentPipe)


        ' With SelectedOnly, ConnectedPipesCount returns one more than the highest connection
        ' index that holds a selected pipe. A value of 1 or less therefore means no selected pipe
        ' sits past index 0, and the climb stops here.
        If ConnectedPipesCount(CurrentStruct, True) <= 1 Then
            PipesUsedWhileGoingUpstream = New ArrayList
            Return CurrentPipe
        End If

        If ConnectedPipesCount(CurrentStruct, True) >= 2 Then
            ' All connections are scanned here, not only selected ones, up to the last non-empty
            ' connection index.
            y = ConnectedPipesCount(CurrentStruct, False)
            While x < y
                ConnectedPipe = ceStructure.ConnectedPipe(CurrentStruct, x, Me.CurrentPipeNetwork)
                ConnectedStruct = PipeEndStructure(ConnectedPipe)
                If ConnectedStruct Is Nothing = False Then
                    If ConnectedStruct.ObjectID = CurrentStruct.ObjectID And ConnectedPipe.ObjectID <> CurrentPipe.ObjectID Then
                        ' Pipes already climbed through are skipped so that a cycle cannot recurse
                        ' without end.
                        If Check_Pipe_Is_Loaded(ConnectedPipe) = False And Find_Index_From_Pipe_Name(ConnectedPipe.Name) <> -1 And PipesUsedWhileGoingUpstream.Contains(ConnectedPipe.Name) = False Then
                            fBedroomWindowConnectedPipes = True
                            NewPipe = ConnectedPipe
                        End If
                    End If
                End If
                x = x + 1
            End While

            If fBedroomWindowConnectedPipes = False Then
                PipesUsedWhileGoingUpstream = New ArrayList
                Return CurrentPipe
            End If
            If fBedroomWindowConnectedPipes = True Then
                PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name)
                Dim PipeToGoUp As AeccPipe = Get_Upstream_Pipe_Start(NewPipe)
                ' The visited list is cleared after the recursive call so the next climb starts
                ' fresh.
                PipesUsedWhileGoingUpstream = New ArrayList
                Return PipeToGoUp
            End If


        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the highest index plus one rather than a tally. For a structure with three
    ''' connections where only index 2 is selected, SelectedOnly True gives 3; with only index 0
    ''' selected it gives 1. Without SelectedOnly, any non-Nothing connection counts. A null
    ''' structure gives 0. An InvalidCastException or ArgumentException while reading a connection
    ''' ends the scan and keeps the value found so far.
    ''' </summary>
    Private Function ConnectedPipesCount(ByVal myStructure As AeccStructure, ByVal SelectedOnly As Boolean) As Integer
        Dim x As Integer
        Dim ThisPipe As AeccPipe
        Dim ThisPipeObject

        Dim NetworkPipeCount = 0
        If myStructure Is Nothing Then
            NetworkPipeCount = 0
        Else
            For x = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    ThisPipeObject = ceStructure.ConnectedPipe(myStructure, x, CurrentPipeNetwork)
                    If ThisPipeObject Is Nothing = False Then
                        If SelectedOnly = True Then
                            ThisPipe = ThisPipeObject
                            If Find_Index_From_Pipe_Name(ThisPipe.Name) <> -1 Then
                                NetworkPipeCount = x + 1
                            End If
                        Else
                            NetworkPipeCount = x + 1
                        End If
                    Else
                        ThisPipeObject = 1

                    End If
                Catch invalidCast As System.InvalidCastException
                    x = myStructure.ConnectedPipesCount
                Catch argumentException As System.ArgumentException
                    x = myStructure.ConnectedPipesCount
                End Try
            Next
        End If


        Return NetworkPipeCount

    End Function

    ''' <summary>
    ''' Gives the structure at the pipe's upstream end. That is the start structure when flow runs
    ''' start to end, and the end structure for any other flow direction. PipeEndStructure below is
    ''' its mirror.
    ''' </summary>
    Private Function PipeStartStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If myPipe.StartStructure Is Nothing = False Then
                Return myPipe.StartStructure
            Else
                Return Nothing
            End If
        Else
            If myPipe.EndStructure Is Nothing = False Then
                Return myPipe.EndStructure
            Else
                Return Nothing
            End If
        End If
    End Function

    Private Function PipeEndStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If myPipe.EndStructure Is Nothing = False Then
                Return myPipe.EndStructure
            Else
                Return Nothing
            End If
        Else
            If myPipe.StartStructure Is Nothing = False Then
                Return myPipe.StartStructure
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False both for unloaded pipes and for pipes outside the selection, so callers also
    ''' test Find_Index_From_Pipe_Name to exclude the latter.
    ''' </summary>
    Private Function Check_Pipe_Is_Loaded(ByVal PipeToCheck As AeccPipe) As Boolean
        'purpose - check whether the structure has already been loaded. if not return false

        Dim PipeName As String = PipeToCheck.Name
        Dim RetVal = Find_Index_From_Pipe_Name(PipeName)

        If RetVal >= 0 Then
            If qd_PipeIsLoaded(RetVal) = False Then
                Return False
            Else
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Linear search of PipeNames by exact name that returns -1 when the name is absent; PipeNames
    ''' must already be sized by ListSelectedPipes.
    ''' </summary>
    Private Function Find_Index_From_Pipe_Name(ByVal PipeName As String) As Integer
        Dim i, PipeArrayLBound, PipeArrayUBound As Integer
        PipeArrayLBound = LBound(PipeNames)
        PipeArrayUBound = UBound(PipeNames)

        For i = PipeArrayLBound To PipeArrayUBound
            If PipeNames(i) = PipeName Then
                Return i
            End If
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Returns the first connection at the pipe's downstream structure that starts there, is
    ''' selected, is not yet loaded and is not the pipe itself. At a branch, the other outgoing
    ''' pipes are left for later runs found by the finder.
    ''' </summary>
    Private Function Get_Next_Downstream_Pipe(ByVal Pipe As AeccPipe) As AeccPipe
        Dim i As Integer
        Dim ThisPipe As AeccPipe
        Dim CurrentStruct As AeccStructure
        CurrentStruct = PipeEndStructure(Pipe)

        If CurrentStruct Is Nothing = True Then
            Return Nothing
        Else
            ' A value of 1 means only connection index 0 holds a selected pipe, so the search ends
            ' without scanning.
            If ConnectedPipesCount(CurrentStruct, True) = 1 Then
                Return Nothing
            End If

            For i = 0 To ConnectedPipesCount(CurrentStruct, False) - 1
                ThisPipe = ceStructure.ConnectedPipe(CurrentStruct, i, Me.CurrentPipeNetwork)
                If PipeStartStructure(ThisPipe) Is Nothing = False Then
                    If ThisPipe.ObjectID <> Pipe.ObjectID And PipeStartStructure(ThisPipe).ObjectID = CurrentStruct.ObjectID Then
                        If Check_Pipe_Is_Loaded(ThisPipe) = False And Find_Index_From_Pipe_Name(ThisPipe.Name) <> -1 Then
                            Return ThisPipe
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function


    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click

        Dim ThisForm As frmPipeEdit4LoadSelection
        ThisForm = New frmPipeEdit4LoadSelection

        Dim RetVal As DialogResult
        Dim i As Integer

        ' The dialog is reshown with a refreshed list after each deletion. An Ignore result
        ' deletes the highlighted saved set, OK loads it, and any other result leaves everything
        ' unchanged.
        Do
            ThisForm.lstSavedSelections.Items.Clear()
            For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                ThisForm.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items.Item(i).ToString)
            Next
            RetVal = MgdApplication.ShowModalDialog(ThisForm)

            If RetVal = DialogResult.Ignore Then

                SelectPipe.DeleteSelectionSet(ThisForm.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(ThisForm.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While RetVal = DialogResult.Ignore

        If RetVal = DialogResult.OK Then
            ' Points the control's own saved-selection list at the same entry before loading it.
            SelectPipe.lstSavedSelection.SelectedIndex = ThisForm.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(ThisForm.lstSavedSelections.SelectedItem.ToString)
        End If


    End Sub

    ''' <summary>
    ''' Splits the form into halves. For a 600-pixel-wide form, the selector and the list are each
    ''' 280 wide, with the list starting at x 310; the list's height leaves 145 pixels for the rest
    ''' of the form.
    ''' </summary>
    Private Sub ceSelectPipe2_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        SelectPipe.Width = (Me.Width / 2) - 20
        lstPipe.Width = (Me.Width / 2) - 20
        lstPipe.Left = Me.Width / 2 + 10
        lstPipe.Height = Me.Height - 145
        lstPipe.Top = 33
    End Sub
End Class
