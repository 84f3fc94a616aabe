' Shows the pipes picked in a pipe-network selection control as runs that follow flow from
' upstream to downstream. The embedded selection control raises events, and ListSelectedPipes
' answers them by rebuilding two index-aligned arrays: pipe names and a loaded flag for each. It
' then walks from each pipe not yet loaded up to the start of its run and back down through
' connected selected pipes, marking each pipe it passes. The listbox gets a header line for each
' run, followed by indented pipe names. The rename, save and load buttons work on that list or
' pass the work to the control, and two small list controls fill themselves from site collections.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop.Pipe
Public Class ceSelectPipe2
    Private WithEvents SelectPipe As New CivilEssentials.ceSelectPipe
    ''' <summary>
    ''' Names of the pipes in the current selection, in the control's item order; qd_PipeIsLoaded
    ''' uses the same indexes, so both are resized together in ListSelectedPipes.
    ''' </summary>
    Private PipeNames() As String
    ''' <summary>
    ''' True once a pipe has been placed in a run; the outer loop in ListSelectedPipes ends when no
    ''' entry is False.
    ''' </summary>
    Private qd_PipeIsLoaded() As Boolean
    ''' <summary>
    ''' Pipes in the same order as their indented lines in lstPipe, rebuilt on every relisting.
    ''' </summary>
    Private SelectedPipesList As ArrayList
    Private CurrentPipeNetwork As AeccPipeNetwork
    ''' <summary>
    ''' Pipes in run order (each run from its start pipe downstream), cleared at the start of each
    ''' relisting.
    ''' </summary>
    Public qGL_SelectedPipes As New List(Of AeccPipe)
    ''' <summary>
    ''' Names of pipes already passed while climbing upstream in Get_Upstream_Pipe_Start, so the
    ''' climb cannot revisit a pipe and loop forever; it is replaced with an empty list whenever a
    ''' start pipe is returned.
    ''' </summary>
    Private PipesUsedWhileGoingUpstream As New ArrayList

    Private Sub ceSelectPipe2_Load(sender As Object, e As EventArgs) Handles Me.Load
        PipeDoc = CType(ceApp.PipeCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument)

        ' The selection control takes the place, size and anchoring of the hidden placeholder
        ' label, with its width set to half the form minus 20.
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Width = (Me.Width / 2) - 20
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        End If
    End Sub
    Public ReadOnly Property SelectedPipesNetwork As AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property
    Public ReadOnly Property SelectedPipesCount As Integer
        Get
            ' Nothing until Load or the first relisting creates the list, so callers get 0 rather
            ' than an exception.
            If SelectedPipesList Is Nothing Then
                Return 0
            Else
                Return SelectedPipesList.Count
            End If
        End Get
    End Property
    Public ReadOnly Property SelectedPipes As ArrayList
        Get
            Return SelectedPipesList
        End Get
    End Property
    Public Sub ForceSelectFromPlan()
        'Making a call from a myform to my corusestControl is a terrible programming practice.
        'This makes it virtually impossible to extract the control if I want to create another form.
        'Then I have to extract the control and modify the hide / show commands.
        Dim aecccVer As String = ceApp.AeccCOMApp.Application.Version
        ' The application version string is reduced to a number that must convert with CDbl;
        ' versions below 16 only get a message.
        Dim sNumber As String = GetVersionNumberFromString(aecccVer)
        Dim dVnumber As Double = CDbl(sNumber)
        If dVnumber < 16 Then '2010
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else

            ' Unlike SelectFromPlan, this neither hides the form nor relists afterwards.
            SelectPipe.ssGetFilter()
        End If
    End Sub
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        Dim aecccVer As String = ceApp.AeccCOMApp.Application.Version
        Dim sNumber As String = GetVersionNumberFromString(aecccVer)
        Dim dVnumber As Double = CDbl(sNumber)
        If dVnumber < 16 Then '2010
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
        Else
            ' The form is hidden so the user can pick in the drawing; DoEvents lets the hide and
            ' the later show be processed around the blocking pick.
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            SelectPipe.ssGetFilter()
            System.Windows.Forms.Application.DoEvents()
            Me.Show()
            ListSelectedPipes()
        End If
    End Sub
    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        qGL_SelectedPipes.Clear()
        Dim SelectedNetwork As String = SelectPipe.SelectedNetwork
        ' The network is looked up again only when none is held yet or the control reports a
        ' different, non-empty network name.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(SelectedNetwork)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(SelectedNetwork)
        End If
        ' Refreshes the control's pipe items before they are counted and read below.
        SelectPipe.GetListOfPipes()
        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        Else
            SelectedPipesList.Clear()
        End If
        Dim TempPipe As AeccPipe
        Dim i, j As Integer
        Dim nQueue As Integer = 0
        If SelectPipe.Count > 0 Then
            j = SelectPipe.Count - 1

            ReDim qd_PipeIsLoaded(j)
            ReDim PipeNames(j)
            For i = 0 To j
                qd_PipeIsLoaded(i) = False
                TempPipe = SelectPipe.Item(i)
                PipeNames(i) = TempPipe.Name
            Next

            ' Starts with the first selected pipe, then keeps taking the lowest-indexed pipe still
            ' unloaded until every selected pipe sits in some run.
            TempPipe = SelectPipe.Item(0)
            While Not TempPipe Is Nothing
                Load_One_Pipe_Run(TempPipe)
                nQueue += 1
                TempPipe = qD_Find_A_Pipe_That_Has_Not_Been_Loaded()
            End While

        End If

    End Sub
    Private Function qD_Find_A_Pipe_That_Has_Not_Been_Loaded() As AeccPipe
        ' Returns the first unloaded pipe by index, fetched from the network by name, or Nothing
        ' when all are loaded, which ends the loop in ListSelectedPipes.
        For x As Integer = LBound(qd_PipeIsLoaded) To UBound(qd_PipeIsLoaded)
            If qd_PipeIsLoaded(x) = False Then
                Dim LoopPipeNam As String = PipeNames(x)
                Dim ResultPipe As AeccPipe = CurrentPipeNetwork.Pipes.Item(LoopPipeNam)
                Return ResultPipe
            End If
        Next
        Return Nothing
    End Function
    Private Sub Load_One_Pipe_Run(CurrentPipe As AeccPipe)
        Dim Index As Integer
        ' Climbs to the run's start first, so the list always reads from upstream to downstream
        ' whichever pipe was passed in.
        Dim BranchStartPipe As AeccPipe = Get_Upstream_Pipe_Start(CurrentPipe)
        If BranchStartPipe Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " + CurrentPipe.Name)
            Exit Sub
        End If
        ' The header's position is recorded before the run's pipes are added, so the header can be
        ' inserted above them once the run's last pipe is known.
        Dim ListpipeItemIndex As Integer = lstPipe.Items.Count
        Dim sRunName As String = BranchStartPipe.Name
        Dim PreviousPipe As AeccPipe
        CurrentPipe = BranchStartPipe
        ' The start pipe is added here; each pipe after it is added as the loop steps to it.
        qGL_SelectedPipes.Add(BranchStartPipe)
        While Not CurrentPipe Is Nothing
            lstPipe.Items.Add("     " + CurrentPipe.Name)
            SelectedPipesList.Add(CurrentPipe)
            Index = Find_Index_From_Pipe_Name(CurrentPipe.Name)
            qd_PipeIsLoaded(Index) = True
            PreviousPipe = Get_Next_Downstream_Pipe(CurrentPipe)
            If PreviousPipe Is Nothing Then
                ' Example: a run P1, P2, P3 gets the header "P1 to P3"; a one-pipe run keeps just
                ' its own name.
                If CurrentPipe.Name <> sRunName Then
                    sRunName = sRunName & " to " & CurrentPipe.Name
                End If
            End If
            CurrentPipe = PreviousPipe
            If Not CurrentPipe Is Nothing Then
                qGL_SelectedPipes.Add(CurrentPipe)
            End If
        End While
        lstPipe.Items.Insert(ListpipeItemIndex, sRunName)
    End Sub
    Private Function Get_Upstream_Pipe_Start(CurrentPipe As AeccPipe) As AeccPipe
        Dim bIsBranch As Boolean = False
        Dim MatchPipe As AeccPipe
        Dim PipeStartStruc, PipeEndStruc As AeccStructure
        Dim PipeIndex As Integer = 0
        Get_Upstream_Pipe_Start = Nothing
        'The Grand Scheme

        'In order to find the start pipe, systematically do 3 things
        'A. Identify every pipe where the downstream structure = current pipe start structure (assuming the end structure is no downstream)


        PipeStartStruc = PipeStartStructure(CurrentPipe)

        ' A missing upstream structure counts as 0, so that pipe is its own start; 1 means only
        ' this selected pipe touches the structure.
        If ConnectedPipesCount(PipeStartStruc, True) <= 1 Then
            'means the start of pipe structure currently has no other connecting pipe going upstream.
            PipesUsedWhileGoingUpstream = New ArrayList
            Return CurrentPipe
        End If

        'Part A - find all upstream pipes.
        If ConnectedPipesCount(PipeStartStruc, True) >= 2 Then

            Dim PipeCntCurr As Integer = ConnectedPipesCount(PipeStartStruc, False)
            ' Scans every pipe at the upstream structure for one that flows into it, is not the
            ' current pipe, belongs to the selection, is unloaded and was not passed on this
            ' climb; if several qualify, the last one found is kept.
            While PipeIndex < PipeCntCurr
                Dim CurrPipeBr As AeccPipe = ceStructure.ConnectedPipe(PipeStartStruc, PipeIndex, CurrentPipeNetwork)

                PipeEndStruc = PipeEndStructure(CurrPipeBr)
                If Not PipeEndStruc Is Nothing Then
                    If PipeEndStruc.ObjectID = PipeStartStruc.ObjectID And Not CurrPipeBr.ObjectID = CurrentPipe.ObjectID Then

                        If Not Check_Pipe_Is_Loaded(CurrPipeBr) And Not Find_Index_From_Pipe_Name(CurrPipeBr.Name) = -1 And Not PipesUsedWhileGoingUpstream.Contains(CurrPipeBr.Name) Then
                            bIsBranch = True
                            MatchPipe = CurrPipeBr
                        End If
                    End If
                End If
                PipeIndex += 1
            End While

            'B.  For each pipe where the downstream structure = the start structure.

            If bIsBranch = False Then
                PipesUsedWhileGoingUpstream = New ArrayList
                Return CurrentPipe
            End If

            'If there IS more than one upstream pipe, invoke this same function
            '   - Parameters CurrentPipe=What was previous


            If bIsBranch = True Then
                ' Records the current pipe before recursing so the deeper call cannot climb back
                ' through it.
                PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name)
                Dim Tpipe As AeccPipe = Get_Upstream_Pipe_Start(MatchPipe)
                'Must clear old list
                PipesUsedWhileGoingUpstream = New ArrayList
                Return Tpipe
            End If
        End If
    End Function
    Private Function ConnectedPipesCount(myStructure As AeccStructure, SelectedOnly As Boolean) As Integer
        Dim i As Integer
        ConnectedPipesCount = 0
        If myStructure Is Nothing Then
            ConnectedPipesCount = 0
        Else
            ' The result is one more than the highest index whose pipe passes the filter, not a
            ' tally: if pipes 0 and 2 pass and 1 does not, the result is 3.
            Dim PipeCnt3 As Integer = myStructure.ConnectedPipesCount
            For i = 0 To PipeCnt3 - 1
                Try
                    Dim PipeC As Object = ceStructure.ConnectedPipe(myStructure, i, CurrentPipeNetwork)
                    If Not PipeC Is Nothing Then
                        If SelectedOnly Then
                            Dim P As AeccPipe = PipeC

                            If Not Find_Index_From_Pipe_Name(P.Name) = -1 Then
                                ConnectedPipesCount = i + 1
                            End If
                        Else
                            ConnectedPipesCount = i + 1
                        End If
                    Else
                        PipeC = 1
                    End If
                Catch ex_ica As InvalidCastException
                    ' Setting i to the count makes Next step past the bound, so a cast or argument
                    ' error stops the scan and keeps the value found so far.
                    i = myStructure.ConnectedPipesCount
                Catch ex_aea As ArgumentException
                    i = myStructure.ConnectedPipesCount
                End Try
            Next

        End If
    End Function
    Private Function PipeStartStructure(myPipe As AeccPipe) As AeccStructure
        ' Start and end structures are swapped for pipes that flow end to start, so this always
        ' gives the upstream structure; PipeEndStructure gives the downstream one the same way.
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If Not myPipe.StartStructure Is Nothing Then
                Return myPipe.StartStructure
            End If
            Return Nothing
        Else
            If Not myPipe.EndStructure Is Nothing Then
                Return myPipe.EndStructure
            End If
            Return Nothing
        End If
    End Function
    Private Function PipeEndStructure(myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If Not myPipe.EndStructure Is Nothing Then
                Return myPipe.EndStructure
            End If
            Return Nothing
        Else
            If Not myPipe.StartStructure Is Nothing Then
                Return myPipe.StartStructure
            End If
            Return Nothing
        End If
    End Function
    Private Function Check_Pipe_Is_Loaded(PipeToCheck As AeccPipe) As Boolean
        Dim CheckPipeName As String = PipeToCheck.Name
        Dim Index As Integer = Find_Index_From_Pipe_Name(CheckPipeName)
        ' Pipes outside the selection return False here, so callers also check
        ' Find_Index_From_Pipe_Name for -1.
        If Index >= 0 Then
            If qd_PipeIsLoaded(Index) = False Then
                Return False
            Else
                Return True
            End If
        End If
        Return False
    End Function
    Private Function Find_Index_From_Pipe_Name(PipeName As String) As Integer
        ' Linear search; -1 means the name is not in the current selection, and with duplicate
        ' names the lowest index wins.
        For i As Integer = LBound(PipeNames) To UBound(PipeNames)
            If PipeNames(i) = PipeName Then
                Return i
            End If
        Next
        Return -1
    End Function
    Private Function Get_Next_Downstream_Pipe(Pipe As AeccPipe) As AeccPipe

        'Must be used only when all pipes are all connected.
        Dim TempStrucSt As AeccStructure = PipeEndStructure(Pipe)
        If TempStrucSt Is Nothing Then
            Return Nothing
        End If
        ' A value of 1 here means only the current pipe reaches this structure, so the run ends.
        If ConnectedPipesCount(TempStrucSt, True) = 1 Then
            Return Nothing
        End If
        ' The first qualifying pipe by connection index continues the run; other branches leaving
        ' the same structure stay unloaded and later become runs of their own.
        For i As Integer = 0 To ConnectedPipesCount(TempStrucSt, False) - 1

            Dim TempPipe As AeccPipe = ceStructure.ConnectedPipe(TempStrucSt, i, CurrentPipeNetwork)
            If Not PipeStartStructure(TempPipe) Is Nothing Then
                If Not TempPipe.ObjectID = Pipe.ObjectID And PipeStartStructure(TempPipe).ObjectID = TempStrucSt.ObjectID Then
                    If Not Check_Pipe_Is_Loaded(TempPipe) And Not Find_Index_From_Pipe_Name(TempPipe.Name) = -1 Then
                        Return TempPipe
                    End If
                End If
            End If
        Next
        'If the code gets to this point, 
        'Testing case - the start structure for the current pipe is important.
        'Then there may be a problem with inverted pipes somewhere

        Return Nothing


    End Function
    Private Sub cmdRename_Click(sender As Object, e As EventArgs) Handles cmdRename.Click
        If SelectPipe.Count < 1 Then
            Exit Sub
        End If
        Dim myform As New frmPipeEdit4RenamePipes
        ' A name such as "Storm - (3)" suggests "Storm" as the run name; a name without a hyphen
        ' leaves the field as the dialog sets it.
        Dim FirstPipe As String() = SelectPipe.Item(0).Name.Split("-"c)
        If UBound(FirstPipe) > 0 Then
            myform.txtRunName.Text = FirstPipe(0).Trim()
        End If

        Dim MyDialogResult As DialogResult = Application.ShowModalDialog(DirectCast(myform, System.Windows.Forms.Form))

        If MyDialogResult = DialogResult.OK Then
            ' The index field must hold an integer, or CInt throws.
            Dim indx As Integer = CInt(myform.txtIndex.Text)
            Dim ListBoxIndex As Integer = 0
            Dim lstPipeName As String
            Dim LoopPipe, NewNameDup As AeccPipe
            Dim LoopindexNumber As Integer
            Dim LoopPipeName As String
            For i As Integer = 0 To lstPipe.Items.Count - 1
                lstPipeName = lstPipe.Items(i).ToString
                ' Only pipe lines start with the indent added in Load_One_Pipe_Run; run headers
                ' are skipped.
                If Mid(lstPipeName, 1, 4) = "    " Then
                    Dim bContinueSearching As Boolean = True
                    While bContinueSearching = True
                        lstPipeName = lstPipeName.Trim
                        LoopPipe = CurrentPipeNetwork.Pipes.Item(lstPipeName)
                        ' ListBoxIndex grows on every attempt across all pipes, so numbers follow
                        ' list order and skip taken names: with index 1 and "Storm" - (1) owned by
                        ' another pipe, the first pipe tries (1), finds it taken, and is named
                        ' "Storm - (2)".
                        LoopindexNumber = indx + ListBoxIndex
                        LoopPipeName = myform.txtRunName.Text.Trim + " - (" + LoopindexNumber.ToString + ")"
                        If LoopPipeName = LoopPipe.Name Then
                            'We are good - the pipe is already named correctly.
                            bContinueSearching = False
                        Else
                            Try
                                ' A successful lookup means another pipe already has the name; the
                                ' ArgumentException from a missing name is what allows the rename.
                                NewNameDup = CurrentPipeNetwork.Pipes.Item(LoopPipeName)
                            Catch ex_nfoor As ArgumentException
                                LoopPipe.Name = LoopPipeName
                                bContinueSearching = False
                            End Try
                        End If
                        ' Gives up after more than 10000 attempts so a long run of taken names
                        ' cannot loop endlessly.
                        If bContinueSearching = True And ListBoxIndex > 10000 Then
                            bContinueSearching = False
                        End If
                        ListBoxIndex += 1
                    End While
                End If
            Next
            ' The control is refreshed before relisting so the list shows the new names.
            SelectPipe.ProcessNetworkChange()
            ListSelectedPipes()
        End If
    End Sub
   
    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click
        Dim myForm As New frmPipeEdit4SaveSelection
        Dim MyDialogResult As DialogResult = Application.ShowModalDialog(DirectCast(myForm, System.Windows.Forms.Form))
        If MyDialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Names that are blank after trimming are ignored.
            If Not Trim(myForm.txtSavedSelectionName.Text) = "" Then
                SelectPipe.SaveSelectionSet(Trim(myForm.txtSavedSelectionName.Text))
            End If
        End If
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim myForm As New frmPipeEdit4LoadSelection
        Dim MyDialogResult As DialogResult
        ' Ignore is the dialog's delete result: the set is deleted from the control and the dialog
        ' reopens with the shortened list, until the user chooses something else.
        Do
            myForm.lstSavedSelections.Items.Clear()
            For i As Integer = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                myForm.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(i).ToString)
            Next
            MyDialogResult = Application.ShowModalDialog(DirectCast(myForm, System.Windows.Forms.Form))
            If MyDialogResult = System.Windows.Forms.DialogResult.Ignore Then
                SelectPipe.DeleteSelectionSet(myForm.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(myForm.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While MyDialogResult = System.Windows.Forms.DialogResult.Ignore
        If MyDialogResult = System.Windows.Forms.DialogResult.OK Then
            ' The control's saved-selection index is synced before loading, matching the dialog's
            ' list, which was copied from it in order.
            SelectPipe.lstSavedSelection.SelectedIndex = myForm.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(myForm.lstSavedSelections.SelectedItem.ToString)
        End If
    End Sub

    Private Sub ceSelectPipe2_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The selection control fills the left half and the pipe list the right half, with a fixed
        ' 33-pixel top and 145 pixels of height taken off.
        SelectPipe.Width = (Me.Width / 2) - 20
        lstPipe.Width = (Me.Width / 2) - 20
        lstPipe.Left = Me.Width / 2 + 10
        lstPipe.Height = Me.Height - 145
        lstPipe.Top = 33
    End Sub

  
End Class
Public Class ceSiteComboBox
    Inherits ComboBox
    Public Property Sites As Autodesk.AECC.Interop.Land.AeccSites
        Get
            Return _Sites
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccSites)
            ' Names are appended without clearing existing items, so setting this twice lists the
            ' sites twice; Nothing or an empty collection is stored but adds nothing.
            _Sites = value
            If _Sites Is Nothing Then
                Exit Property
            End If
            If _Sites.Count = 0 Then
                Exit Property
            End If
            For Each ss As Autodesk.AECC.Interop.Land.AeccSite In _Sites
                Me.Items.Add(ss.Name)
            Next
        End Set
    End Property
    Private _Sites As Autodesk.AECC.Interop.Land.AeccSites
End Class
Public Class ceSiteListBox
    Inherits Windows.Forms.ListBox
    Public Property Sites As Autodesk.AECC.Interop.Land.AeccSites
        Get
            Return _Sites
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccSites)
            _Sites = value
            If _Sites Is Nothing Then
                Exit Property
            End If
            If _Sites.Count = 0 Then
                Exit Property
            End If
            For Each ss As Autodesk.AECC.Interop.Land.AeccSite In _Sites
                Me.Items.Add(ss.Name)
            Next
        End Set
    End Property
    Private _Sites As Autodesk.AECC.Interop.Land.AeccSites
    Public Property SiteCollection() As ArrayList
        Get
            Return _SiteCollection
        End Get
        Set(ByVal sites As ArrayList)
            ' Unlike Sites, Nothing or an empty list is ignored entirely and the previous binding
            ' stays.
            If sites Is Nothing Then
                Exit Property
            End If
            If sites.Count = 0 Then
                Exit Property
            End If
            _SiteCollection = sites
            ' Binds the list to its elements, showing each one's Name property and using its
            ' COMSite property as the value.
            Me.DataSource = _SiteCollection
            Me.DisplayMember = "Name"
            Me.ValueMember = "COMSite"
        End Set
    End Property
    Private _SiteCollection As ArrayList
End Class
