' Lets the user pick pipes in one pipe network through an embedded ceSelectPipe control, groups
' the picked pipes into runs ordered from upstream to downstream, lists them, and on OK passes
' this form to frmPipeEdit6. Each selection change goes to ListSelectedPipes, which rebuilds
' PipeNames and PipeIsLoaded and then loads one run at a time until every selected pipe is marked
' loaded. The traversal helpers all read those two arrays and CurrentPipeNetwork, so the arrays
' must be rebuilt before the helpers run. OK is enabled only when the selection forms exactly one
' run. Option Compare Text makes every string comparison here case-insensitive, including
' pipe-name lookups and the indent test in the rename handler.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Public Class frmPipeEdit4SelectRun
    ''' <summary>
    ''' Names of the currently selected pipes, indexed like SelectPipe.Item; a pipe whose name is
    ''' absent here counts as not selected.
    ''' </summary>
    Dim PipeNames() As String
    ''' <summary>
    ''' Parallel to PipeNames; set True once a pipe has been placed in a listed run, which keeps it
    ''' out of any later run.
    ''' </summary>
    Dim PipeIsLoaded() As Boolean
    ''' <summary>
    ''' Network used for name lookups and by ceStructure.ConnectedPipe; it is replaced only when the
    ''' selection names a different network.
    ''' </summary>
    Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' Pipes in listed order, one run after another, each run from its upstream start downward; it
    ''' is exposed through SelectedPipes.
    ''' </summary>
    Dim SelectedPipesList As ArrayList
    Dim CatalogCriteriaDefinded As Boolean
    Dim NetworkPipeGUID As String
    Dim PipeCatalogDescription As String
    Dim PipeFamilyName As String
    Dim PipeFamilytMaterial As String
    Dim DarcyWeisbachFactor As Double
    Dim HazenWilliamsCoefficient As Double
    Dim ManningCoefficient As Double

    Dim PipeSizeUnits As String
    Dim StructureCatalogDescription As String
    Dim StructureFamilyName As String
    Dim NetworkStructureGUID As String
    ''' <summary>
    ''' Kept as a field so FormClosed can close and dispose the editor if it is still open.
    ''' </summary>
    Dim oPipeEditForm As frmPipeEdit6
    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Dim TempSortOrder As Integer
    ''' <summary>
    ''' Created with the form, then placed at run time where lblProxy sits; its SelectFromPlan and
    ''' SelectionChanged events drive the listing.
    ''' </summary>
    Private WithEvents SelectPipe As New ceSelectPipe

    Private _HelpTopic As String

    ''' <summary>
    ''' Passed unchanged to frmPipeEdit6 when OK is pressed.
    ''' </summary>
    Property HelpTopic() As String
        Get
            Return _HelpTopic
        End Get
        Set(ByVal cmdValue As String)
            _HelpTopic = cmdValue
        End Set
    End Property

    Public ReadOnly Property SelectedPipesNetwork() As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property
    Public ReadOnly Property SelectedPipesCount() As Integer
        Get
            ' Reads SelectedPipesList, which exists only after Load or a listing has created it.
            Return SelectedPipesList.Count
        End Get
    End Property

    Public ReadOnly Property SelectedPipes() As ArrayList
        Get
            Return SelectedPipesList
        End Get
    End Property

    Public Sub New(ByVal hlpTopic As String)

        ' This call is required by designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        HelpTopic = hlpTopic
    End Sub

    ''' <summary>
    ''' Hides this form and shows the editor modally with a back reference to this form. The
    ''' editor's ReturnCode "SELECT" brings this form back modeless so the user can pick again; any
    ''' other code closes this form.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Me.Hide()
        oPipeEditForm = New frmPipeEdit6(HelpTopic)
        oPipeEditForm.Selectform = Me
        ' Lets the hide take effect before the modal editor takes over.
        System.Windows.Forms.Application.DoEvents()
        Dim x As DialogResult
        x = Application.ShowModalDialog(oPipeEditForm)
        If oPipeEditForm.ReturnCode = "SELECT" Then

            ' The editor is disposed only after this form is shown again, so both forms are never
            ' gone at the same time.
            Application.ShowModelessDialog(Me)

            oPipeEditForm.Close()
            oPipeEditForm.Dispose()
            oPipeEditForm = Nothing
        Else

            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the document and network references and disposes any editor still held, whichever way
    ''' the form closes.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        doc = Nothing
        CurrentPipeNetwork = Nothing
        If Not oPipeEditForm Is Nothing Then
            oPipeEditForm.Close()
            oPipeEditForm.Dispose()
            oPipeEditForm = Nothing
        End If

    End Sub

    ''' <summary>
    ''' lblProxy only marks the position at design time; the selection control takes its size,
    ''' location and anchor, and the list is created if nothing created it earlier.
    ''' </summary>
    Private Sub MyLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        End If
    End Sub

    ''' <summary>
    ''' Starts plan selection without hiding the form; when the version number parsed from the
    ''' application is below 16, a message is shown instead.
    ''' </summary>
    Public Sub ForceSelectFromPlan()
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            SelectPipe.ssGetFilter()
        End If
    End Sub

    ''' <summary>
    ''' Hides the form while the user picks in the drawing, shows it again and relists; the DoEvents
    ''' calls let each hide and show take effect before the next step.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            SelectPipe.ssGetFilter()
            System.Windows.Forms.Application.DoEvents()
            Me.Show()
            ListSelectedPipes()

        End If
    End Sub

    ''' <summary>
    ''' Example: the user picks B, A and C, where A flows into B and B into C. The loop starts at
    ''' Item(0)=B, climbs to A, lists A, B, C with the header "A to C", and marks all three loaded.
    ''' Find_A_Pipe_That_Has_Not_Been_Loaded then returns Nothing, so PipeCount is 1 and OK is
    ''' enabled.
    ''' </summary>
    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        Dim CurrentNetworkName As String
        Dim PipeCount As Integer
        Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

        CurrentNetworkName = SelectPipe.SelectedNetwork
        CatalogCriteriaDefinded = False
        NetworkPipeGUID = ""
        PipeCatalogDescription = ""
        PipeFamilytMaterial = ""
        DarcyWeisbachFactor = -1
        HazenWilliamsCoefficient = -1
        ManningCoefficient = -1

        ' This local doc is always Nothing here, so the active document is fetched on every call.
        If doc Is Nothing Then
            doc = ceApp.PipeCOMApp.ActiveDocument
        End If

        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = doc.PipeNetworks.Item(CurrentNetworkName)
        Else
            ' An empty SelectedNetwork keeps the current network instead of looking up a blank
            ' name.
            If SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
                CurrentPipeNetwork = doc.PipeNetworks.Item(CurrentNetworkName)
            End If
        End If

        SelectPipe.GetListOfPipes()
        lstPipe.Items.Clear()

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        Else
            SelectedPipesList.Clear()
        End If

        PipeCount = 0

        If SelectPipe.Count > 0 Then
            Dim LastPipeIndex As Integer
            Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim i As Integer

            LastPipeIndex = SelectPipe.Count - 1
            TempSortOrder = 0
            ' Both arrays are resized to the selection count and cleared, so flags from an earlier
            ' selection cannot carry over.
            ReDim PipeIsLoaded(LastPipeIndex)
            ReDim PipeNames(LastPipeIndex)
            For i = 0 To LastPipeIndex
                PipeIsLoaded(i) = False
                CurrentPipe = SelectPipe.Item(i)
                PipeNames(i) = CurrentPipe.Name
            Next

            CurrentPipe = SelectPipe.Item(0)
            ' Each pass loads a whole run and marks its pipes, so the loop ends once every flag is
            ' True; PipeCount therefore counts runs, not pipes.
            Do While Not CurrentPipe Is Nothing
                Call Load_One_Pipe_Run(CurrentPipe)
                PipeCount = PipeCount + 1
                CurrentPipe = Find_A_Pipe_That_Has_Not_Been_Loaded()
            Loop

        End If

        ' More than one run disables OK and shows lblError; an empty selection disables OK without
        ' showing an error.
        If PipeCount = 1 Then
            cmdOk.Enabled = True
            lblError.Visible = False
        ElseIf PipeCount = 0 Then
            cmdOk.Enabled = False
            lblError.Visible = False
        Else
            cmdOk.Enabled = False
            lblError.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Walks from the run's upstream start downward, adding each pipe as a row indented by five
    ''' spaces and appending it to SelectedPipesList, then inserts an unindented header above those
    ''' rows. The rename handler relies on this indent to tell pipe rows from headers.
    ''' </summary>
    Private Sub Load_One_Pipe_Run(ByVal CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe)

        Dim StartIndex As Integer

        'this procedure needs to find the first pipe in the run. It is easy to find the last pipe, but we should start with the first
        Dim StartPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim StartPipeName As String

        StartPipe = Get_Upstream_Pipe_Start(CurrentPipe)

        If StartPipe Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " & CurrentPipe.Name)
        Else

            Dim NodeTextListCount As Integer
            ' Remembers where this run's rows begin so the header can be inserted above them
            ' afterwards.
            NodeTextListCount = Me.lstPipe.Items.Count
            StartPipeName = StartPipe.Name
            CurrentPipe = StartPipe

            Do While Not CurrentPipe Is Nothing
                Me.lstPipe.Items.Add("     " & CurrentPipe.Name)
                SelectedPipesList.Add(CurrentPipe)

                ' Get_Next_Downstream_Pipe only returns selected pipes, so the index found here is
                ' a valid array position.
                StartIndex = Find_Index_From_Pipe_Name(CurrentPipe.Name)
                PipeIsLoaded(StartIndex) = True
                Dim NextPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                NextPipe = Get_Next_Downstream_Pipe(CurrentPipe)
                ' At the last pipe, a run of more than one pipe gets the header "Start to End"; a
                ' single pipe keeps just its own name.
                If NextPipe Is Nothing Then
                    If CurrentPipe.Name <> StartPipeName Then
                        StartPipeName = StartPipeName & " to " & CurrentPipe.Name
                    End If
                End If
                CurrentPipe = NextPipe
            Loop

            Me.lstPipe.Items.Insert(NodeTextListCount, StartPipeName)

        End If

    End Sub

    ''' <summary>
    ''' Looks at the structure at the pipe's upstream end. If the selected-only count there is at
    ''' most 1, the pipe is the start. Otherwise it picks a connected pipe that drains into that
    ''' structure, is not this pipe, is selected, is not loaded and has not been visited on this
    ''' climb, then recurses from that pipe. When several pipes qualify, the last one scanned is
    ''' used.
    ''' </summary>
    Private Function Get_Upstream_Pipe_Start(ByVal CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim FoundAtLeastOne As Boolean
        Dim NextPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim TempCurrent As Autodesk.AECC.Interop.Pipe.AeccPipe


        Dim CurrentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim TempStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim PipeIndex As Integer
        Dim NumberOfPipesAtThisStructure As Integer
        FoundAtLeastOne = False
        PipeIndex = 0
        NumberOfPipesAtThisStructure = 0
        NextPipe = Nothing

        CurrentStructure = PipeStartStructure(CurrentPipe)
        ' This uses the position-based value from ConnectedPipesCount, not a plain count of
        ' selected pipes.
        If ConnectedPipesCount(CurrentStructure, True) <= 1 Then
            PipesUsedWhileGoingUpstream = New ArrayList
            Get_Upstream_Pipe_Start = CurrentPipe
        ElseIf ConnectedPipesCount(CurrentStructure, True) >= 2 Then
            ' The scan covers every connected pipe, selected or not; the selected test happens
            ' inside the loop.
            NumberOfPipesAtThisStructure = ConnectedPipesCount(CurrentStructure)

            Do While PipeIndex < NumberOfPipesAtThisStructure

                TempCurrent = ceStructure.ConnectedPipe(CurrentStructure, PipeIndex, CurrentPipeNetwork)
                TempStructure = PipeEndStructure(TempCurrent)
                If Not TempStructure Is Nothing Then
                    ' The pipe's downstream structure must be this same structure, which means it
                    ' flows into the current pipe's upstream end.
                    If TempStructure.ObjectID = CurrentStructure.ObjectID And Not TempCurrent.ObjectID = CurrentPipe.ObjectID Then
                        If Not Check_Pipe_Is_Loaded(TempCurrent) And Not Find_Index_From_Pipe_Name(TempCurrent.Name) = -1 And Not PipesUsedWhileGoingUpstream.Contains(TempCurrent.Name) Then
                            FoundAtLeastOne = True
                            NextPipe = TempCurrent
                        End If
                    End If
                End If
                PipeIndex = PipeIndex + 1
            Loop

            If FoundAtLeastOne = False Then
                PipesUsedWhileGoingUpstream = New ArrayList
                Get_Upstream_Pipe_Start = CurrentPipe
            ElseIf FoundAtLeastOne = True Then
                ' The name is recorded before recursing so the climb cannot return to this pipe if
                ' pipes form a loop.
                PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name)
                Get_Upstream_Pipe_Start = Get_Upstream_Pipe_Start(NextPipe)
                ' Cleared after the climb returns so the next run starts with an empty history.
                PipesUsedWhileGoingUpstream = New ArrayList
            Else
                Get_Upstream_Pipe_Start = Nothing
            End If

        End If

    End Function
    ''' <summary>
    ''' Names of pipes already passed while climbing upstream; it is reset whenever a start pipe is
    ''' returned.
    ''' </summary>
    Private PipesUsedWhileGoingUpstream As New ArrayList

    ''' <summary>
    ''' Returns one more than the index of the last connected pipe that qualifies, where
    ''' SelectedOnly counts only pipes named in PipeNames. Example: with three connected pipes of
    ''' which indexes 0 and 2 are selected, the result is 3; if only index 0 is selected, it is 1. A
    ''' Nothing structure gives 0.
    ''' </summary>
    Private Function ConnectedPipesCount(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, Optional ByVal SelectedOnly As Boolean = False) As Integer
        'this finds the number of pipes connected to a pipe at that structure
        Dim PipeIndex As Integer

        Dim TempCurrent As Object

        Dim TempCurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim PipeCount As Integer

        PipeCount = 0
        If myStructure Is Nothing Then
            PipeCount = 0
        Else
            ' A VB For evaluates its upper bound once, so the catch blocks below set PipeIndex to
            ' that count and the following Next moves past the bound, which ends the loop.
            For PipeIndex = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    TempCurrent = ceStructure.ConnectedPipe(myStructure, PipeIndex, CurrentPipeNetwork)
                    If Not TempCurrent Is Nothing Then
                        If SelectedOnly Then
                            TempCurrentPipe = TempCurrent 'cast the object to a pipe so we can get the name
                            If Not Find_Index_From_Pipe_Name(TempCurrentPipe.Name) = -1 Then
                                PipeCount = PipeIndex + 1
                            End If
                        Else
                            PipeCount = PipeIndex + 1
                        End If


                    Else
                        TempCurrent = 1
                    End If
                Catch e1 As InvalidCastException
                    'casting error: we got a structure and now the connected pipe is null. 
                    PipeIndex = myStructure.ConnectedPipesCount
                Catch e2 As ArgumentException

                    PipeIndex = myStructure.ConnectedPipesCount
                End Try

            Next
        End If
        Return PipeCount

    End Function
    ''' <summary>
    ''' Returns the upstream structure according to flow direction: the start structure for
    ''' StartToEnd, the end structure for any other direction, or Nothing when no structure is
    ''' attached there.
    ''' </summary>
    Private Function PipeStartStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
        If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If Not myPipe.StartStructure Is Nothing Then
                PipeStartStructure = myPipe.StartStructure
            Else
                PipeStartStructure = Nothing
            End If
        Else
            If Not myPipe.EndStructure Is Nothing Then
                PipeStartStructure = myPipe.EndStructure
            Else
                PipeStartStructure = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirror of PipeStartStructure that returns the downstream structure, also Nothing when none
    ''' is attached.
    ''' </summary>
    Private Function PipeEndStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
        If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If Not myPipe.EndStructure Is Nothing Then
                PipeEndStructure = myPipe.EndStructure
            Else
                PipeEndStructure = Nothing
            End If
        Else
            If Not myPipe.StartStructure Is Nothing Then
                PipeEndStructure = myPipe.StartStructure
            Else
                PipeEndStructure = Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Reports False for pipes outside the selection, so callers also test
    ''' Find_Index_From_Pipe_Name to exclude them.
    ''' </summary>
    Private Function Check_Pipe_Is_Loaded(ByVal PipeToCheck As Autodesk.AECC.Interop.Pipe.AeccPipe) As Boolean
        Dim Name As String

        Name = PipeToCheck.Name


        Dim index As Integer
        index = Find_Index_From_Pipe_Name(Name)
        If index >= 0 Then
            If PipeIsLoaded(index) = False Then
                Check_Pipe_Is_Loaded = False
            Else
                Check_Pipe_Is_Loaded = True
            End If
        Else
            Check_Pipe_Is_Loaded = False
            'this is an error.
        End If

    End Function

    ''' <summary>
    ''' Returns the first unloaded pipe in array order, fetched from the network by name; Nothing
    ''' ends the run loop in ListSelectedPipes.
    ''' </summary>
    Private Function Find_A_Pipe_That_Has_Not_Been_Loaded() As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim Count As Integer
        For Count = LBound(PipeIsLoaded) To UBound(PipeIsLoaded)
            If PipeIsLoaded(Count) = False Then
                Dim PipeName As String
                PipeName = PipeNames(Count)
                Find_A_Pipe_That_Has_Not_Been_Loaded = CurrentPipeNetwork.Pipes.Item(PipeName)
                Exit Function
            End If
        Next
        Find_A_Pipe_That_Has_Not_Been_Loaded = Nothing

    End Function

    ''' <summary>
    ''' A linear search returning the first match; -1 is the not-selected signal used by every
    ''' traversal helper.
    ''' </summary>
    Private Function Find_Index_From_Pipe_Name(ByVal PipeName As String) As Integer
        Dim index As Integer
        For index = LBound(PipeNames) To UBound(PipeNames)
            If PipeNames(index) = PipeName Then
                Return index
            End If
        Next
        Find_Index_From_Pipe_Name = -1

    End Function

    ''' <summary>
    ''' At the pipe's downstream structure, returns the first connected pipe whose upstream
    ''' structure is that same structure and that is another pipe, selected and not yet loaded. The
    ''' run ends with Nothing when there is no downstream structure, when the selected-only count
    ''' there is 1, or when no pipe qualifies.
    ''' </summary>
    Private Function Get_Next_Downstream_Pipe(ByVal Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim NextPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim i As Integer

        myStructure = PipeEndStructure(Pipe)
        If myStructure Is Nothing Then
            Get_Next_Downstream_Pipe = Nothing
            Exit Function
        Else
            If ConnectedPipesCount(myStructure, True) = 1 Then
                Get_Next_Downstream_Pipe = Nothing
            Else
                For i = 0 To ConnectedPipesCount(myStructure) - 1
                    TempPipe = ceStructure.ConnectedPipe(myStructure, i, CurrentPipeNetwork)
                    If Not PipeStartStructure(TempPipe) Is Nothing Then
                        If Not TempPipe.ObjectID = Pipe.ObjectID And _
                        PipeStartStructure(TempPipe).ObjectID = myStructure.ObjectID AndAlso _
                        Not Check_Pipe_Is_Loaded(TempPipe) And Not Find_Index_From_Pipe_Name(TempPipe.Name) = -1 Then
                            Get_Next_Downstream_Pipe = TempPipe
                            Exit Function
                        End If
                    End If

                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Proposes the text before the first "-" of the first selected pipe's name as the run name,
    ''' and only when that name contains a dash. On OK, each pipe row is renamed to "RunName - (n)",
    ''' where n starts at txtIndex and keeps counting across all runs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        If SelectPipe.Count < 1 Then
            'nothing to do
        Else
            Dim Rename As frmPipeEdit4RenamePipes
            Dim PipeName() As String
            PipeName = SelectPipe.Item(0).Name.Split("-")
            Rename = New frmPipeEdit4RenamePipes
            If UBound(PipeName) > 0 Then
                Rename.txtRunName.Text = PipeName(0).Trim
            End If
            If Application.ShowModalDialog(Rename) = Windows.Forms.DialogResult.OK Then
                Dim StartLineNumber As Integer
                StartLineNumber = CInt(Rename.txtIndex.Text)
                Dim i As Integer
                Dim TextLine As String
                Dim TempPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim myIndex As Integer
                Dim NewName As String
                Dim Count As Integer
                Count = 0
                For i = 0 To Me.lstPipe.Items.Count - 1

                    TextLine = Me.lstPipe.Items.Item(i).ToString()
                    ' Only indented rows are pipes; header rows from Load_One_Pipe_Run are
                    ' skipped.
                    If Mid(TextLine, 1, 4) = "    " Then  'this has been made in indented item so we must rename it
                        Dim KeepGoing As Boolean
                        KeepGoing = True
                        Do While KeepGoing
                            TextLine = TextLine.Trim
                            TempPipe = CurrentPipeNetwork.Pipes.Item(TextLine)
                            myIndex = StartLineNumber + Count
                            NewName = Rename.txtRunName.Text.Trim & " - (" & myIndex.ToString & ")"
                            ' A pipe that already has the target name keeps it and uses up that
                            ' number.
                            If NewName = TempPipe.Name Then
                                KeepGoing = False
                            Else
                                Try
                                    ' Pipes.Item throws ArgumentException when no pipe has that
                                    ' name, so the catch is where a free name is assigned.
                                    ' Example: start 1, run "Main", with "Main - (1)" held by
                                    ' another pipe: the counter moves on and "Main - (2)" is
                                    ' tried.
                                    CurrentPipeNetwork.Pipes.Item(NewName)
                                Catch e1 As ArgumentException
                                    TempPipe.Name = NewName
                                    KeepGoing = False
                                End Try
                            End If
                            ' Stops searching for a free number once the counter passes 10000.
                            If KeepGoing And Count > 10000 Then
                                KeepGoing = False
                            End If
                            ' The counter advances after every attempt, so the next pipe continues
                            ' from the following number.
                            Count = Count + 1
                        Loop
                    End If
                    'do the renaming and increment the counter

                Next
                ' Refreshes the control with the new names before relisting, because rows are
                ' matched to pipes by name.
                SelectPipe.ProcessNetworkChange()
                ListSelectedPipes()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves the control's current selection under the trimmed name; a blank name saves nothing.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim SaveSelection As New frmPipeEdit4SaveSelection

        If Application.ShowModalDialog(SaveSelection) = Windows.Forms.DialogResult.OK Then

            If Trim(SaveSelection.txtSavedSelectionName.Text) <> "" Then

                SelectPipe.SaveSelectionSet(Trim(SaveSelection.txtSavedSelectionName.Text))

            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog returns Ignore to delete the highlighted saved set; the list is then refilled
    ''' from the control and the dialog shown again. OK loads the chosen set and matches the
    ''' control's list index to it.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim LoadSelection As New frmPipeEdit4LoadSelection
        Dim z As DialogResult
        Do
            LoadSelection.lstSavedSelections.Items.Clear()
            ' Refilled on every pass so deleted sets disappear before the dialog is shown again.
            For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                LoadSelection.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items.Item(i).ToString)
            Next

            z = Application.ShowModalDialog(LoadSelection)
            If z = Windows.Forms.DialogResult.Ignore Then
                SelectPipe.DeleteSelectionSet(LoadSelection.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(LoadSelection.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While z = Windows.Forms.DialogResult.Ignore

        If z = Windows.Forms.DialogResult.OK Then
            SelectPipe.lstSavedSelection.SelectedIndex = LoadSelection.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(LoadSelection.lstSavedSelections.SelectedItem.ToString)
        End If
    End Sub


End Class
