Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.UiPipe

''' <summary>
''' Lets the user pick pipes, lists them as runs in flow order and passes a single run on to
''' frmPipeEdit6.
''' </summary>
Public Class frmPipeEdit4SelectRun

    Private PipeNames() As String                           'These two arrays are used to monitor which pipes have been loaded since you may have selected pipes that are not in a run.
    Private PipeIsLoaded() As Boolean                       'PipeIsLoaded is a boolean array which will be set to true when the associated pipe name has been reloaded.
    Private CurrentPipeNetwork As AeccPipeNetwork           'This is the current pipe network that is being imported. We need to set this and then check it everytime we import a drawing since it may have changed.
    Private SelectedPipesList As ArrayList                  'This is the arraylist that we will fill from the selectionset, then as we add the pipes to the arraylist we will remove one element. Once we are done the arraylist should be empty.
    Private CatalogCriteriaDefinded As Boolean              'within select pipes this determines if we have a catalog defined or not. Once we have a catalog defined, then we check every pipe that has been selected to ensure it is compatable.
    Private NetworkPipeGUID As String                       'The pipe network object CatalogGUID key
    Private PipeCatalogDescription As String                'The Description of the pipe family in the CatalogGUID
    Private PipeFamilyName As String
    Private PipeFamilytMaterial As String
    Private DarcyWeisbachFactor As Double
    Private HazenWilliamsCoefficient As Double
    Private ManningCoefficient As Double
    Private PipeSizeUnits As String
    Private StructureCatalogDescription As String           'This stores the Description and GUID of the Structure acording to Civil 3d
    Private StructureFamilyName As String
    Private NetworkStructureGUID As String
    Private oPipeEditForm As frmPipeEdit6
    Private doc As IAeccPipeDocument
    Private TempSortOrder As Integer

    Public ReadOnly Property SelectedPipesNetwork As AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property

    ''' <summary>
    ''' Valid only after Load or a selection change has created the list.
    ''' </summary>
    Public ReadOnly Property SelectedPipesCount As Integer
        Get
            Return SelectedPipesList.Count
        End Get
    End Property

    ''' <summary>
    ''' Pipes are added run by run, each run from its upstream start downwards, so the order matches
    ''' lstPipe with the header lines left out.
    ''' </summary>
    Public ReadOnly Property SelectedPipes As ArrayList                 'We are going to add all of the pipe information into an ArrayList. 
        Get                                                             'Arrays will work also, but since we do not know how many pipes we are creating it will be easier to add an arraylist.
            Return SelectedPipesList                                    'The issue with adding the pipes to an arraylist, is that the pipes will not be default ordered.
        End Get                                                         'We will need to order them.
    End Property

    Private WithEvents SelectPipe As New ceSelectPipe

    Private PipesUsedWhileGoingUpstream As New ArrayList                'Names of the pipes already passed while walking upstream.

    Public Property HelpTopic As String         'on the help button add the string "../Pipe/index.htm#DomcumentName"

    Public Sub New(ByVal hlpTopic As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.HelpTopic = hlpTopic
    End Sub

    ''' <summary>
    ''' This form hides while frmPipeEdit6 runs modally. A ReturnCode of "SELECT" shows this form
    ''' again, modeless, to pick another run; any other code closes it.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Hide()
        Me.oPipeEditForm = New frmPipeEdit6(Me.HelpTopic)
        Me.oPipeEditForm.Selectform = Me
        ' DoEvents lets the hide take effect before the modal dialog opens.
        System.Windows.Forms.Application.DoEvents()
        ShowModalDialog(Me.oPipeEditForm)

        If Me.oPipeEditForm.ReturnCode = "SELECT" Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Me)
            Me.oPipeEditForm.Close()
            Me.oPipeEditForm.Dispose()
            Me.oPipeEditForm = Nothing
        Else
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releasing the COM references and closing frmPipeEdit6 here covers both the Cancel and the Ok
    ''' paths.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        doc = Nothing                           'Releasing the doc so not to lock the object.
        CurrentPipeNetwork = Nothing            'another item to release.
        If Not Me.oPipeEditForm Is Nothing Then
            Me.oPipeEditForm.Close()
            Me.oPipeEditForm.Dispose()
            Me.oPipeEditForm = Nothing
        End If
    End Sub

    Private Sub MyLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' lblProxy only marks where the selection control goes. The control takes the label's
        ' size, position and anchor.
        lblProxy.Visible = False                            'This sets the location of the Pipe Select Form.
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)                         'this adds another control to the frmImportPipes form.

        ' Created here so SelectedPipesCount works before any selection is made.
        If SelectedPipesList Is Nothing Then                'This creates an arraylist for adding Pipes into
            SelectedPipesList = New ArrayList
        End If
    End Sub

    Public Sub ForceSelectFromPlan()
        If GetVersionNumberFromString(AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Fabrikam Tools for more info.")
            Exit Sub
        End If

        SelectPipe.ssGetFilter()
    End Sub

    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If GetVersionNumberFromString(AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Fabrikam Tools for more info.")
            Exit Sub
        End If

        ' The form hides so the user can pick in the drawing, then relists the new pick.
        Me.Hide()
        System.Windows.Forms.Application.DoEvents()
        SelectPipe.ssGetFilter()
        System.Windows.Forms.Application.DoEvents()
        Me.Show()
        ListSelectedPipes()
    End Sub

    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        Dim IsMultiNetwork As Boolean                            'Used to set to true if there are multiple networks being selected.
        Dim CurrentNetwork As String

        'First, check to see if there are multiple networks being selected.
        CurrentNetwork = SelectPipe.SelectedNetwork
        CatalogCriteriaDefinded = False                          'this is going to be called EVERY time the user changes the selection in the Pipe_Select Window
        NetworkPipeGUID = ""
        PipeCatalogDescription = ""
        PipeFamilytMaterial = ""
        DarcyWeisbachFactor = -1                                'default
        HazenWilliamsCoefficient = -1                           'default
        ManningCoefficient = -1                                 'default

        Dim doc As IAeccPipeDocument = Nothing
        ' The local doc hides the field of the same name, so the active document is fetched on
        ' every call.
        If doc Is Nothing Then doc = PipeCOMApp.ActiveDocument          'This is an instance of the drawing.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = doc.PipeNetworks.Item(CurrentNetwork)
        Else                                                     'We need to set this as though it failed it last time.
            ' The network is replaced only when the control reports a non-empty network name that
            ' differs from the current one.
            If Not SelectPipe.SelectedNetwork = "" And Not SelectPipe.SelectedNetwork = CurrentPipeNetwork.Name Then
                CurrentPipeNetwork = doc.PipeNetworks.Item(CurrentNetwork)    'This gets us the Network in which the pipe is found
            End If
        End If

        'now add the pipes from the SelectPipe to an ArrayList called SelectedPipesList
        Dim i As Integer
        Dim PipeCounter1 As AeccPipe
        Dim IsLoadedCount As Integer = 0

        SelectPipe.GetListOfPipes()                               'This gathers the list so SelectPipe.count will update.
        lstPipe.Items.Clear()                                   'this will clear the listbox to populate with selected items.
        If SelectedPipesList Is Nothing Then                    'This creates an arraylist for adding Pipes into.
            SelectedPipesList = New ArrayList
        Else
            SelectedPipesList.Clear()                           'Else, this clears all objects within the arraylist.
        End If

        If SelectPipe.Count > 0 Then
            Dim UpperBound As Integer
            UpperBound = SelectPipe.Count - 1                             'This gets the length of the number of pipes selected.
            TempSortOrder = 0

            ' PipeNames and PipeIsLoaded share indexes in selection order and are rebuilt on every
            ' selection change.
            ReDim PipeIsLoaded(UpperBound)
            ReDim PipeNames(UpperBound)
            For i = 0 To UpperBound
                PipeIsLoaded(i) = False
                PipeCounter1 = SelectPipe.Item(i)
                PipeNames(i) = PipeCounter1.Name
            Next

            ' Each pass loads one whole run, first from the first selected pipe, then from the
            ' first pipe still unloaded, so IsLoadedCount counts runs rather than pipes.
            PipeCounter1 = SelectPipe.Item(0)
            While Not PipeCounter1 Is Nothing
                Load_One_Pipe_Run(PipeCounter1)
                PipeCounter1 = Find_A_Pipe_That_Has_Not_Been_Loaded()
                IsLoadedCount += 1
            End While
        End If

        ' Only a single run enables Ok. Several runs keep Ok disabled and show lblError.
        If IsLoadedCount = 1 Then
            Me.cmdOk.Enabled = True
            lblError.Visible = False
        ElseIf IsLoadedCount = 0 Then
            Me.cmdOk.Enabled = False
            lblError.Visible = False
        Else
            'They have selected multiple runs. Need to make sure they cannot select Next!
            Me.cmdOk.Enabled = False
            lblError.Visible = True
        End If
    End Sub

    Private Sub Load_One_Pipe_Run(ByVal CurrentPipe As AeccPipe)                'This calls a subroutine which will load all pipes of a run
        Dim UpStreamPipe As AeccPipe
        Dim PipeNameIndex As Integer
        UpStreamPipe = Get_Upstream_Pipe_Start(CurrentPipe)                     'all upstream nodes.

        If UpStreamPipe Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " & CurrentPipe.Name)
            'At this point it no longer goes tot he pipe run stuff
            Exit Sub
        End If

        Dim PipeRunText As String
        Dim PipeRunIndex As Integer
        ' PipeRunIndex records where the run header goes, and the header is inserted above the
        ' pipe lines once the run end is known. Example: Pipe-1, Pipe-2, Pipe-3 give the header
        ' "Pipe-1 to Pipe-3", while a one-pipe run keeps just its own name.
        PipeRunIndex = lstPipe.Items.Count
        PipeRunText = UpStreamPipe.Name
        CurrentPipe = UpStreamPipe

        While Not CurrentPipe Is Nothing
            ' The five leading spaces mark a pipe line. cmdRename relies on them to tell pipes
            ' from run headers.
            lstPipe.Items.Add("     " & CurrentPipe.Name)                      'This adds the current pipe to the sorted list
            SelectedPipesList.Add(CurrentPipe)                                 'This adds the pipe at the Pipe Index Number (which may not be 0, 1, 2 ...)
            PipeNameIndex = Find_Index_From_Pipe_Name(CurrentPipe.Name)
            ' Marking the pipe before looking downstream keeps Get_Next_Downstream_Pipe and
            ' Find_A_Pipe_That_Has_Not_Been_Loaded from picking it again. The index is never -1
            ' here, because only selected pipes enter a run.
            PipeIsLoaded(PipeNameIndex) = True                                 'And lastly, we created the current Pipe at a DownStreamPipeIndex. This means THIS pipe has been loaded.

            'Now, get the name of the last pipe in the run we are loading.
            Dim DS_Pipe As AeccPipe
            DS_Pipe = Get_Next_Downstream_Pipe(CurrentPipe)
            If DS_Pipe Is Nothing Then
                If CurrentPipe.Name <> PipeRunText Then
                    PipeRunText = PipeRunText & " to " & CurrentPipe.Name
                End If
            End If
            CurrentPipe = DS_Pipe
        End While

        'This adds the text to the listbox to say what we are adding.
        lstPipe.Items.Insert(PipeRunIndex, PipeRunText)
    End Sub

    Private Function Get_Upstream_Pipe_Start(ByVal CurrentPipe As AeccPipe) As AeccPipe      'Returns all usptream pipes at a certain structure/
        Dim FoundUpstreamPipe As Boolean = False        'used to determine if the Upstream Pipe has been found and is selected or not. If true we have found it.
        Dim BestUpStreamPipe As AeccPipe                'The best found pipe (if found) which has been selected in the PipeSelect control
        Dim TempPipe As AeccPipe                        'just used to store the currently found pipe.
        Dim Iteration As Integer = 0                            'used a counter on how many pipes are found.
        Dim UpperPipeCount As Integer = 0                        'the number of pipes connected to a structure node. This is the same as ownership status.

        Dim TempStructure As AeccStructure

        BestUpStreamPipe = Nothing
        TempStructure = PipeStartStructure(CurrentPipe)

        ' A result of 1 or less means no selected pipe sits above connection index 0, so the walk
        ' stops here and this pipe becomes the start of the run.
        If ConnectedPipesCount(TempStructure, True) <= 1 Then  '| The start structure has 1 or less Pipes connected 
            PipesUsedWhileGoingUpstream = New ArrayList         'This variable is reset everytime we begin a new pipe run.
            Return CurrentPipe                                  '| No pipes going upstream, return startpipe as the first upstream
        ElseIf ConnectedPipesCount(TempStructure, True) >= 2 Then   '| The start structure has at least 2 pipes connected (Current pipe, and upstream pipe)
            UpperPipeCount = ConnectedPipesCount(TempStructure, False)
            While Iteration < UpperPipeCount
                TempPipe = ceStructure.ConnectedPipe(TempStructure, Iteration, CurrentPipeNetwork)    'checks the structure to see if it connects with our current pipe structure.
                Dim TempStructure2 As AeccStructure
                TempStructure2 = PipeEndStructure(TempPipe)
                If TempStructure2 Is Nothing Then
                    '| Skipped
                ElseIf (TempStructure2.ObjectID = TempStructure.ObjectID) And Not (TempPipe.ObjectID = CurrentPipe.ObjectID) Then
                    ' A candidate must end at this pipe's start structure, be selected, not be
                    ' loaded yet and not have been passed on this walk. When several qualify, the
                    ' last one in connection order wins.
                    If Not Check_Pipe_Is_Loaded(TempPipe) And Not Find_Index_From_Pipe_Name(TempPipe.Name) = -1 And Not PipesUsedWhileGoingUpstream.Contains(TempPipe.Name) Then            '| We have found the Upstream End Pipe for the current structure and pipe
                        FoundUpstreamPipe = True
                        BestUpStreamPipe = TempPipe
                    End If
                Else                                                                            '| We have found a Pipe but not what we are looking for, as it ends in this node and does not start in this node
                    '| SKIP
                End If
                Iteration = Iteration + 1
            End While

            If FoundUpstreamPipe = False Then                           'If the pipe is NOT connected at all to a structure
                PipesUsedWhileGoingUpstream = New ArrayList         'This variable is reset everytime we begin a new pipe run.
                Return CurrentPipe                                  '| No pipes going upstream, return startpipe as the first upstream
            End If

            If FoundUpstreamPipe = True Then                            'we should come here when we have examined a pipe and we have found the upstream has been started at least.
                ' Recording the name before recursing keeps a loop of selected pipes from
                ' recursing forever.
                PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name)       'When we move upstream we store the name so it will not be used again. We could have a loop that would kill this procedure.
                Dim ReturnValue As AeccPipe
                ReturnValue = Get_Upstream_Pipe_Start(BestUpStreamPipe)
                ' Each level clears the list on return, so it is empty again once the outermost
                ' call finishes.
                PipesUsedWhileGoingUpstream = New ArrayList             'This variable is reset everytime we begin a new pipe run.
                Return ReturnValue
            End If
        Else
            'No Connected Pipes in this node (not possible as we must have one pipe connected for this routine to work.
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one more than the highest connection index that holds a pipe (a selected pipe when
    ''' SelectedOnly is True), not a count of pipes. Example: three connected pipes with only index
    ''' 2 selected gives 3, and only index 0 selected gives 1. The first cast or argument exception
    ''' ends the scan early.
    ''' </summary>
    Private Function ConnectedPipesCount(ByVal myStructure As AeccStructure, ByVal SelectedOnly As Boolean) As Integer
        If myStructure Is Nothing Then
            Return 0
        End If
        Dim NumberOfPipes As Integer
        Dim j As Integer = 0
        Dim TempPipe As Object
        Dim PipeSelected As AeccPipe
        For j = 0 To myStructure.ConnectedPipesCount - 1                        'this ensures we pick up all the pipes, if the number of connected pipes is 4, then it should loop only 0 to 3 not 4. 
            Try
                TempPipe = ceStructure.ConnectedPipe(myStructure, j, CurrentPipeNetwork)
                If Not TempPipe Is Nothing Then
                    If SelectedOnly = True Then                         'we just want pipes that are selected to count!
                        PipeSelected = TempPipe
                        If Find_Index_From_Pipe_Name(PipeSelected.Name) <> -1 Then
                            NumberOfPipes = j + 1
                        End If
                    Else
                        NumberOfPipes = j + 1                  'and if there are three pipes connected, then the max will be 2. 0 
                    End If

                Else
                    TempPipe = 1
                End If
            Catch ex As System.InvalidCastException
                j = myStructure.ConnectedPipesCount
            Catch ex As ArgumentException
                j = myStructure.ConnectedPipesCount
            End Try

        Next
        Return NumberOfPipes
    End Function

    ''' <summary>
    ''' The flow start is StartStructure only for slope-based pipes. For any other flow direction
    ''' the drawn end is taken as the start. Returns Nothing when that end has no structure.
    ''' </summary>
    Private Function PipeStartStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirection_SlopeBased Then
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
    ''' Mirror of PipeStartStructure; the two must stay swapped together or runs will be walked the
    ''' wrong way.
    ''' </summary>
    Private Function PipeEndStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirection_SlopeBased Then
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
    ''' Unselected pipes also return False. Callers add Find_Index_From_Pipe_Name &lt;&gt; -1 to
    ''' exclude them.
    ''' </summary>
    Private Function Check_Pipe_Is_Loaded(ByVal PipeToCheck As AeccPipe) As Boolean
        Dim PipeName As String
        PipeName = PipeToCheck.Name
        Dim curIndex As Integer
        curIndex = Find_Index_From_Pipe_Name(PipeName)
        If curIndex >= 0 Then
            If PipeIsLoaded(curIndex) = False Then                            'If this is false then we have found a pipe that has not yet been loaded. We must now iterate through pipes up or downstream until all have been restored.
                Return False
            Else
                Return True
            End If
        Else
            Return False                                                   'if we do not find it in the array then we must ensure we do not use it.
        End If
    End Function

    Private Function Find_A_Pipe_That_Has_Not_Been_Loaded() As AeccPipe
        For i = LBound(PipeIsLoaded) To UBound(PipeIsLoaded)
            If PipeIsLoaded(i) = False Then                             'If we find a pipe that wass not found Then we have a pipe to return that has not bee loaded.
                Dim PipeName As String                              'This identifies the name of the Pipe which is NOT sorted yet.
                Dim CurrentPipeCounter As AeccPipe                  'This is an unsorted pipe.
                PipeName = PipeNames(i)
                ' Looked up by name in CurrentPipeNetwork, so every selected pipe must belong to
                ' that network.
                CurrentPipeCounter = CurrentPipeNetwork.Pipes.Item(PipeName)
                Return CurrentPipeCounter
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search in which the first match wins. A result of -1 means the pipe is not in the
    ''' selection.
    ''' </summary>
    Private Function Find_Index_From_Pipe_Name(ByVal PipeName As String) As Integer
        For i = LBound(PipeNames) To UBound(PipeNames)
            If PipeNames(i) = PipeName Then                             'This looks for the pipe name in the array.
                Return i
            End If
        Next
        Return -1
    End Function

    Private Function Get_Next_Downstream_Pipe(ByVal Pipe As AeccPipe) As AeccPipe
        Dim PipeCurrent As AeccPipe                                         'This is used to fetch the current pipe by name from the Network
        Dim PipeDownStream As AeccPipe
        Dim DownStrucutre As AeccStructure

        DownStrucutre = PipeEndStructure(Pipe)

        If DownStrucutre Is Nothing Then
            Return Nothing
        ElseIf ConnectedPipesCount(DownStrucutre, True) = 1 Then
            Return Nothing                                                'if the number of pipes connected to this pipe downstream structure is 1, then we only want this pipe and there are no other pipes downstream.
        Else
            Dim i As Integer
            For i = 0 To ConnectedPipesCount(DownStrucutre, False) - 1
                ' loop through all of the pipes connected to the end structure of the current pipe
                PipeCurrent = ceStructure.ConnectedPipe(DownStrucutre, i, CurrentPipeNetwork)
                If Not PipeStartStructure(PipeCurrent) Is Nothing Then
                    If Not PipeCurrent.ObjectID = Pipe.ObjectID And PipeStartStructure(PipeCurrent).ObjectID = DownStrucutre.ObjectID Then
                        ' The first qualifying pipe in connection order is taken and unselected or
                        ' loaded pipes are skipped, so where the network splits downstream only
                        ' one path is followed.
                        If Not Check_Pipe_Is_Loaded(PipeCurrent) And Not Find_Index_From_Pipe_Name(PipeCurrent.Name) = -1 Then
                            PipeDownStream = PipeCurrent
                            Return PipeDownStream
                        End If
                    End If
                End If
            Next
        End If

        Return Nothing                                                       'Else, This presently is not connected to another pipe so we return nothing.
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        If SelectPipe.Count < 1 Then Exit Sub

        Dim objFrm As New frmPipeEdit4RenamePipes
        Dim NamePartsArray As String()
        ' The run name defaults to the text before the first "-" of the first selected pipe, and
        ' only when the name contains a "-". Example: "Storm - (3)" proposes "Storm".
        NamePartsArray = SelectPipe.Item(0).Name.Split("-"c)

        If UBound(NamePartsArray, 1) > 0 Then
            objFrm.txtRunName.Text = NamePartsArray(0).Trim()
        End If

        If ShowModalDialog(objFrm) = DialogResult.OK Then
            'Now loop through the pipes in the pipe run here.
            Dim i1 As Integer
            Dim PipeNameInRun As String
            Dim PipeNetworkPipe As AeccPipe
            Dim PipeSequenceCounter As Integer
            ' CInt throws when the index box is not numeric.
            PipeSequenceCounter = CInt(objFrm.txtIndex.Text)

            Dim AddOneCounter As Integer
            AddOneCounter = 0
            For i1 = 0 To lstPipe.Items.Count - 1
                PipeNameInRun = lstPipe.Items(i1).ToString
                ' Header lines have no leading spaces and are skipped.
                If Mid(PipeNameInRun, 1, 4) = "    " Then                 'If the line starts with this, each line looks like: "     Pipe-1"
                    'Now we have found the pipe we want to look at.
                    Dim Repeat As Boolean = True
                    While Repeat = True
                        PipeNameInRun = PipeNameInRun.Trim                                 'This removes any extra spaces that may be included in the pipe naem.
                        PipeNetworkPipe = CurrentPipeNetwork.Pipes.Item(PipeNameInRun)
                        Dim WhatShouldBeThere As Integer
                        ' AddOneCounter grows once per attempt across the whole run, so a name
                        ' that is taken skips its number. Example: run name "A" and index 1, with
                        ' "A - (2)" owned by another pipe, gives "A - (1)", "A - (3)", "A - (4)".
                        WhatShouldBeThere = PipeSequenceCounter + AddOneCounter
                        Dim NewName As String

                        NewName = objFrm.txtRunName.Text.Trim & " - (" & WhatShouldBeThere.ToString & ")"
                        ' A pipe that already has the expected name keeps it and still uses up its
                        ' number.
                        If NewName = PipeNetworkPipe.Name Then
                            'In this case we cannot repeat, as this is the correct name.
                            Repeat = False
                        Else
                            'In this case, we can probably change the name, but make sure we are not repeating 'the name which would cause an error.
                            Try
                                ' The rename happens only when this lookup throws
                                ' ArgumentException, which is taken to mean the name is free.
                                CurrentPipeNetwork.Pipes.Item(NewName)              'this checks if the pipe name is used.
                            Catch ex As ArgumentException
                                'if it is not used, then we set the name and then repeat=false
                                PipeNetworkPipe.Name = NewName                      'This sets the new name for the pipe
                                Repeat = False
                            End Try
                        End If

                        'I will add a safety feature, just in case the drawing is corrupted and the entire networka has repeating pipe names this will be hard to fix.
                        If Repeat = True And AddOneCounter > 10000 Then
                            ' The limit applies to the counter total for the whole rename, not per
                            ' pipe. Past 10000, a pipe whose next name is taken keeps its old
                            ' name.
                            Repeat = False
                        End If

                        AddOneCounter = AddOneCounter + 1
                    End While
                End If
            Next

            'Now, we need to update various lists, and then relist the pipes.
            SelectPipe.ProcessNetworkChange()
            ' Relisting after ProcessNetworkChange rebuilds PipeNames with the new names, which
            ' the run walk looks up by name.
            ListSelectedPipes()
        End If


    End Sub

    Private Sub cmdSaveSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim objFrm As New frmPipeEdit4SaveSelection

        If ShowModalDialog(objFrm) = DialogResult.OK Then
            ' Blank names are ignored.
            If Trim(objFrm.txtSavedSelectionName.Text) <> "" Then         'if this name is blank, then we will use it to stop the add!
                SelectPipe.SaveSelectionSet(Trim(objFrm.txtSavedSelectionName.Text))
            End If
        End If

    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim objFrm As New frmPipeEdit4LoadSelection
        Dim lgResult As DialogResult

        ' A DialogResult of Ignore deletes the chosen saved selection and shows the dialog again
        ' with a rebuilt list. Any other result ends the loop.
        Do
            objFrm.lstSavedSelections.Items.Clear()

            'for the items in the listbox above, we want to add them to the objFrm.lstSavedSelections
            For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                objFrm.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(i).ToString)
            Next

            'now show the modeal dialog.
            lgResult = ShowModalDialog(objFrm)
            If lgResult = DialogResult.Ignore Then
                ' Assumes an item is selected, since SelectedItem is Nothing otherwise.
                SelectPipe.DeleteSelectionSet(objFrm.lstSavedSelections.SelectedItem.ToString)
                'now, we must also remove the item from the lstSavedSelection listbox
                SelectPipe.lstSavedSelection.Items.Remove(objFrm.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop Until lgResult <> DialogResult.Ignore

        If lgResult = DialogResult.OK Then
            ' The dialog list is copied in the same order, so its index matches lstSavedSelection.
            SelectPipe.lstSavedSelection.SelectedIndex = objFrm.lstSavedSelections.SelectedIndex              'This sets the index in the lstSaveSelection listbox to the index we chose in this window
            SelectPipe.LoadSelectionSet(objFrm.lstSavedSelections.SelectedItem.ToString)
        End If
    End Sub
End Class
