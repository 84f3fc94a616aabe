' A Windows Forms control lets the user choose pipes from one Civil 3D pipe network in several
' ways, and exposes the result as an indexed, counted collection. Load fills the network and
' alignment lists. Changing the network splits it into pipe runs, caches those runs by network
' name, and fills the run, pipe and saved-selection lists. GetListOfPipes uses the active tab page
' to rebuild the shared SelectedPipes array and SelectedPipesCount. Drawing picks fill the same
' pair directly, and named selections are stored as "runname" extended data on each pipe.
' SelectionChanged is raised after user changes, while SuspendEventFire stops programmatic list
' updates from raising it once per item.
Imports AeccPressurePipesMgd

Public Class ceSelectPipe
    ''' <summary>
    ''' Assigned only in Load, and only when at least one network exists; the "ProximityToAlign"
    ''' branch of GetListOfPipes searches its sites and siteless alignments.
    ''' </summary>
    Dim g_odocument As Autodesk.AECC.Interop.UiLand.AeccDocument
    Dim PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    ''' <summary>
    ''' The network now being worked on. FillPipeNetworks leaves it at the last network listed, and
    ''' ProcessNetworkChange resets it from the combo; every pipe lookup by name or index goes
    ''' through it.
    ''' </summary>
    Dim PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' The current result. Only the first SelectedPipesCount slots are valid: after a reset with
    ''' ReDim (0), the array keeps one empty slot while the count is 0, so readers must rely on
    ''' Count, not on the array length.
    ''' </summary>
    Dim SelectedPipes() As Autodesk.AECC.Interop.Pipe.AeccPipe
    Dim SelectedPipesCount As Integer = 0
    ''' <summary>
    ''' True while code changes lstPipes selection itself, so that lstPipes_SelectedIndexChanged
    ''' does not raise SelectionChanged once per item.
    ''' </summary>
    Dim SuspendEventFire As Boolean

    Public Event SelectionChanged()
    ''' <summary>
    ''' Raised by both plan buttons. Nothing in this class picks in response; the picking itself is
    ''' done by the public ActiveXSSGet and ssGetFilter.
    ''' </summary>
    Public Event SelectFromPlan()

    Public Sub New()
        ' Filled here with every alignment returned by qM_PickAndConvert; Load later cuts it down
        ' to alignments that have a profile view.
        qGL_AlignmentLs = qM_PickAndConvert.solleRen_GetAllAlignments()
        qGL_ProfileViewLsLs = New List(Of Autodesk.AECC.Interop.Land.AeccProfileView)
        qGL_TempPipes = New List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
        InitializeComponent()
        ' The run cache is created after InitializeComponent and before Load; ProcessNetworkChange
        ' reads it on the first network change.
        g_oPipeRunsProcessed = New Dictionary(Of String, List(Of PipeRun))
    End Sub

    Private Sub ceSelectPipe_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Only alignments with at least one profile view are kept. cmbPV_Aign is filled from this
        ' list, so every alignment it offers has a profile view to select at index 0.
        qGL_AlignmentLs.Clear()
        Dim qlQ_Alingment = qM_PickAndConvert.solleRen_GetAllAlignments()

        For Each I In qlQ_Alingment
            'I is a single element in the list qlQ_Alingment
            'here we filter alignment with no PV
            Dim ProfVCount As Integer = I.ProfileViews.Count
            If ProfVCount > 0 Then
                qGL_AlignmentLs.Add(I)
            End If
        Next

        cboNetworks.Items.Clear()
        Dim strNetworkName As String
        ' The ByRef argument only carries back the name of the last network listed; the combo
        ' items are what matter here.
        FillPipeNetworks(strNetworkName)

        If cboNetworks.Items.Count > 0 Then
            ' In Windows Forms, setting SelectedIndex in code raises the change handlers.
            ' ProcessNetworkChange therefore runs here, and again a few lines down, where the runs
            ' come from the cache.
            cboNetworks.SelectedIndex = 0
            cboSelectionMethod.SelectedIndex = 0
            ' The tab is forced before the method handler runs, so GetListOfPipes sees that tab
            ' page's name, not the designer default.
            TabControl1.SelectedIndex = 3

            ProcessNetworkChange()

            g_odocument = ceApp.AeccCOMApp.ActiveDocument
            Dim Site As Autodesk.AECC.Interop.Land.AeccSite
            Dim iAeccAlignment As Autodesk.AECC.Interop.Land.AeccAlignment

            ' Both alignment lists get the same names in the same order: site alignments first,
            ' then siteless ones. GetListOfPipes later resolves a selected name back to an
            ' alignment by searching in that same order.
            For Each Site In g_odocument.Sites
                For Each iAeccAlignment In Site.Alignments
                    lstAlignment.Items.Add(iAeccAlignment.Name)
                    lstAlignment2.Items.Add(iAeccAlignment.Name)
                Next
            Next

            For Each iAeccAlignment In g_odocument.AlignmentsSiteless
                lstAlignment.Items.Add(iAeccAlignment.Name)
                lstAlignment2.Items.Add(iAeccAlignment.Name)
            Next

            cboSelectionMethodSelectedIndexChanged()

            RaiseEvent SelectionChanged()
        End If

    End Sub

    ''' <summary>
    ''' Lists every network of the active pipe document by name. The combo index and the network
    ''' collection index line up only because the combo was cleared before this call.
    ''' </summary>
    Public Sub FillPipeNetworks(ByRef PipeNetworkName As String)
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        For Network As Integer = 0 To PipeDoc.PipeNetworks.Count - 1
            PipeNetwork = PipeDoc.PipeNetworks.Item(Network)
            PipeNetworkName = PipeNetwork.Name
            cboNetworks.Items.Add(PipeNetworkName)
        Next
    End Sub

#Region "cboNetworks"

    ''' <summary>
    ''' Pipe runs by network name, so GetNetworkAsRuns runs at most once per network. Within this
    ''' class nothing removes entries, so later edits to a network are not picked up while the
    ''' control lives.
    ''' </summary>
    Public g_oPipeRunsProcessed As Generic.Dictionary(Of String, Generic.List(Of PipeRun))

    Private Sub cboNetworks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNetworks.SelectedIndexChanged

        ProcessNetworkChange()
        RaiseEvent SelectionChanged()

    End Sub

    Public Sub ProcessNetworkChange()

        Dim iAcadVersion As Double
        iAcadVersion = GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)

        Dim CurrentPipeNetworkName As String
        ' The network is looked up by the displayed name, so this needs a selected item; Load only
        ' calls it after SelectedIndex has been set.
        CurrentPipeNetworkName = cboNetworks.SelectedItem.ToString

        PipeNetwork = PipeDoc.PipeNetworks.Item(CurrentPipeNetworkName)

        ' lstRun is cleared here because FillPipeRuns clears only the pipe and saved-selection
        ' lists before it appends.
        lstRun.Items.Clear()

        ' Cache hit: the stored runs are shown again. Cache miss: the string overload computes
        ' them and adds them to the cache.
        If g_oPipeRunsProcessed.ContainsKey(CurrentPipeNetworkName) Then
            Dim LocalPipeRuns As List(Of PipeRun)
            g_oPipeRunsProcessed.TryGetValue(CurrentPipeNetworkName, LocalPipeRuns)
            ProcessPipeNetworkByElevations(LocalPipeRuns)
        Else
            ProcessPipeNetworkByElevations(CurrentPipeNetworkName)
        End If

        ' Windows Forms raises CheckedChanged only when the value really changes. So if "select
        ' all" was on, this clears the pipe selection and raises a single SelectionChanged.
        chkSelectAll.Checked = False

    End Sub

    Private Sub ProcessPipeNetworkByElevations(CurrentPipeNetworkName As String)

        ' Only called when the key is missing; Dictionary.Add would throw on a network name that
        ' is already cached.
        Dim PipeRuns As List(Of PipeRun) = PipeNetwork.GetNetworkAsRuns
        g_oPipeRunsProcessed.Add(CurrentPipeNetworkName, PipeRuns)

        FillPipeRuns(PipeRuns)

    End Sub

    Private Sub ProcessPipeNetworkByElevations(ByRef pipeRuns As List(Of PipeRun))
        FillPipeRuns(pipeRuns)
    End Sub

    ''' <summary>
    ''' For each run, adds its name to lstRun, the saved selection names it reports to
    ''' lstSavedSelection, and each of its pipe names to lstPipes. Pipe names are matched back to
    ''' pipes by text in GetListOfPipes and MakeSelectionOnPipesListMatchCurrentlySelectedPipes.
    ''' </summary>
    Private Sub FillPipeRuns(ByRef pipeRuns As List(Of PipeRun))
        lstPipes.Items.Clear()
        lstSavedSelection.Items.Clear()

        For Each ThisRun As PipeRun In pipeRuns

            ThisRun.SetPipeRunNameByFirstPipe()
            lstRun.Items.Add(ThisRun.PipeRunName)

            For Each SelectionSet In ThisRun.GetSavedPipeRunNames()
                lstSavedSelection.Items.Add(SelectionSet)
            Next

            For Each iAeccPipe As Autodesk.AECC.Interop.Pipe.AeccPipe In ThisRun.AeccPipeList
                lstPipes.Items.Add(iAeccPipe.Name)
            Next

        Next

    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        ' Suspends per-item notifications so that selecting N pipes raises one SelectionChanged,
        ' not N.
        SuspendEventFire = True
        For Inc As Integer = 0 To lstPipes.Items.Count - 1
            lstPipes.SetSelected(Inc, chkSelectAll.Checked)
        Next
        SuspendEventFire = False
        RaiseEvent SelectionChanged()
    End Sub

#End Region 'Done

#Region "Return List of Pipe"

    Public ReadOnly Property Count() As Integer
        Get
            Return SelectedPipesCount
        End Get
    End Property

    Default Public ReadOnly Property Pipe(ByVal PipeIndex As Integer) As Autodesk.AECC.Interop.Pipe.AeccPipe
        Get
            ' Being the Default property, it allows indexing like ctl(i). An index past the last
            ' slot gives Nothing instead of throwing; with Count 0, index 0 returns the empty
            ' slot, which is Nothing.
            If PipeIndex <= UBound(SelectedPipes) Then
                Return SelectedPipes(PipeIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ArrayOfPipes() As Autodesk.AECC.Interop.Pipe.AeccPipe()
        Get
            ' Returns the array itself, with the spare slot when Count is 0.
            Return SelectedPipes
        End Get
    End Property

    Public ReadOnly Property SelectedNetwork() As String
        Get
            ' The combo text, which ActiveXSSGet and ssGetFilter set to the network of the first
            ' picked pipe.
            Return cboNetworks.Text
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds SelectedPipes from the active tab page, which is found by its Name. On
    ''' "SelectFromDrawing" the array is left as the last drawing pick left it. Every other page
    ''' first resets it to a count of 0, then appends matches by growing the array one slot at a
    ''' time with ReDim Preserve.
    ''' </summary>
    Public Sub GetListOfPipes()
        If TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name <> "SelectFromDrawing" Then
            ReDim SelectedPipes(0)
            SelectedPipesCount = 0
            If TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "SelectFromList" Then
                For IndexPipe As Integer = 0 To lstPipes.SelectedItems.Count - 1
                    Dim PipeName As String = lstPipes.SelectedItems.Item(IndexPipe).ToString
                    ' Pipes are looked up by the displayed name in the current network; this
                    ' relies on pipe names being unique within that network.
                    Dim Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe = PipeNetwork.Pipes.Item(PipeName)
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = Pipe
                    SelectedPipesCount = SelectedPipesCount + 1
                Next
            ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ProximityToAlign" Then
                Dim PipeStartPoint(2), PipeEndPoint(2) As Double
                Dim Alignment As Autodesk.AECC.Interop.Land.AeccAlignment = Nothing
                Dim TempOffsetDistance As Double
                ' Text that is not numeric becomes -1, and zero or less fails the "> 0" test
                ' below, so the tab then returns no pipes rather than raising an error.
                If IsNumeric(txtOffsetDistance.Text) Then
                    TempOffsetDistance = txtOffsetDistance.Text
                Else
                    TempOffsetDistance = -1
                End If
                If lstAlignment.SelectedItem IsNot Nothing Then
                    ' If several alignments share the chosen name, the last match wins. Siteless
                    ' alignments are searched only when no site alignment matched.
                    For Each iAeccSite As Autodesk.AECC.Interop.Land.AeccSite In g_odocument.Sites
                        For Each Alignment2 As Autodesk.AECC.Interop.Land.AeccAlignment In iAeccSite.Alignments
                            If Alignment2.Name = lstAlignment.SelectedItem.ToString Then
                                Alignment = Alignment2
                            End If
                        Next
                    Next
                    If Alignment Is Nothing Then
                        For Each Alignment2 As Autodesk.AECC.Interop.Land.AeccAlignment In g_odocument.AlignmentsSiteless
                            If Alignment2.Name = lstAlignment.SelectedItem.ToString Then
                                Alignment = Alignment2
                            End If
                        Next
                    End If
                End If
                If Alignment IsNot Nothing And TempOffsetDistance > 0 Then
                    Dim PipeStartStation, PipeStartOffset, PipeEndStation, PipeEndOffset As Double
                    For IndexPipe As Integer = 0 To PipeNetwork.Pipes.Count - 1
                        Dim iPipeloop As Autodesk.AECC.Interop.Pipe.AeccPipe = PipeNetwork.Pipes.Item(IndexPipe)
                        iPipeloop.StartPoint.GetPoint(PipeStartPoint(0), PipeStartPoint(1), PipeStartPoint(2))
                        iPipeloop.EndPoint.GetPoint(PipeEndPoint(0), PipeEndPoint(1), PipeEndPoint(2))
                        ' StationOffset projects each pipe end's X,Y onto the alignment; elevation
                        ' is ignored.
                        Alignment.StationOffset(PipeStartPoint(0), PipeStartPoint(1), PipeStartStation, PipeStartOffset)
                        Alignment.StationOffset(PipeEndPoint(0), PipeEndPoint(1), PipeEndStation, PipeEndOffset)
                        ' Both ends must lie strictly inside the band. For example, with a
                        ' distance of 5, offsets -3 and 4.9 select the pipe, while an end offset
                        ' of exactly 5 leaves it out.
                        If Math.Abs(PipeStartOffset) < TempOffsetDistance And Math.Abs(PipeEndOffset) < TempOffsetDistance Then
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = iPipeloop
                            SelectedPipesCount = SelectedPipesCount + 1
                        End If
                    Next
                End If
            ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "AssignedToAlign" Then
                If lstAlignment2.SelectedItem IsNot Nothing Then
                    For IndexPipe As Integer = 0 To PipeNetwork.Pipes.Count - 1
                        Dim iPipeloop As Autodesk.AECC.Interop.Pipe.AeccPipe = PipeNetwork.Pipes.Item(IndexPipe)
                        ' Pipes with no reference alignment are skipped before their name is
                        ' compared.
                        If iPipeloop.Alignment IsNot Nothing Then
                            If iPipeloop.Alignment.Name = lstAlignment2.SelectedItem.ToString Then
                                ReDim Preserve SelectedPipes(SelectedPipesCount)
                                SelectedPipes(SelectedPipesCount) = iPipeloop
                                SelectedPipesCount = SelectedPipesCount + 1
                            End If
                        End If
                    Next
                End If
            ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ByRunName" Then
                If lstRun.SelectedItem IsNot Nothing Then
                    Dim RunName As String = lstRun.SelectedItem.ToString
                    For IndexPipe As Integer = 0 To PipeNetwork.Pipes.Count - 1
                        Dim iPipeloop As Autodesk.AECC.Interop.Pipe.AeccPipe = PipeNetwork.Pipes.Item(IndexPipe)
                        ' The run is taken from the text before the first "-". For example, "R1-3"
                        ' splits into "R1" and "3" and matches run "R1"; a name with no hyphen
                        ' gives one part and is skipped.
                        Dim Split As String() = iPipeloop.Name.Split("-")
                        If UBound(Split) > 0 Then
                            If Split(0) = RunName Then
                                ReDim Preserve SelectedPipes(SelectedPipesCount)
                                SelectedPipes(SelectedPipesCount) = iPipeloop
                                SelectedPipesCount = SelectedPipesCount + 1
                            End If
                        End If
                    Next
                End If
            ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "BySavedSelection" Then
                If lstSavedSelection.SelectedItem IsNot Nothing Then
                    Dim SavedSelection As String = lstSavedSelection.SelectedItem.ToString
                    ' The saved-set lookup resets and fills SelectedPipes itself.
                    LoadSelectionSetInternal(SavedSelection)
                End If
            ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ByProfileView" Then

                ReDim SelectedPipes(0)
                qGL_TempPipes.Clear()
                SelectedPipesCount = 0

                If cmbPV_ProfileV.SelectedIndex > -1 Then

                    ' qGL_ProfileViewLsLs is filled in step with cmbPV_ProfileV's items, so the
                    ' combo index picks the matching profile view.
                    qGL_TempPipes = qF_SelectByAlignmentAndProfileView(qGL_ProfileViewLsLs.Item(cmbPV_ProfileV.SelectedIndex))

                    ' With no pipes found this gives a zero-length array, so the count below is 0
                    ' and no spare slot remains.
                    ReDim SelectedPipes(qGL_TempPipes.Count - 1)

                    For i = 0 To qGL_TempPipes.Count - 1
                        SelectedPipes(i) = qGL_TempPipes.Item(i)
                    Next
                    SelectedPipesCount = SelectedPipes.Length

                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects every pipe in the current network whose "runname" extended data holds exactly the
    ''' given name. Pipes with no data under that application, or with only the application entry,
    ''' are passed over.
    ''' </summary>
    Private Sub LoadSelectionSetInternal(SelectedRunName As String)

        Dim iPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

        SelectedPipesCount = 0
        ReDim SelectedPipes(SelectedPipesCount)

        For Index As Integer = 0 To PipeNetwork.Pipes.Count - 1
            iPipe = PipeNetwork.Pipes(Index)

            Dim XDataType As Object = Nothing
            Dim XDataValues As Object = Nothing
            ' The returned arrays hold the registered application name at index 0 and the stored
            ' name at index 1; see SaveSelectionSet.
            iPipe.GetXData("runname", XDataType, XDataValues)

            If XDataValues IsNot Nothing Then
                ' The entry at index 1 is read only when at least two entries exist.
                If UBound(XDataValues) > 0 Then
                    If XDataValues(1).ToString = SelectedRunName Then
                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                        SelectedPipes(SelectedPipesCount) = iPipe
                        SelectedPipesCount = SelectedPipesCount + 1
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Loads a named set, mirrors it onto lstPipes and raises SelectionChanged. The order matters:
    ''' the list can only mirror SelectedPipes after the array has been filled.
    ''' </summary>
    Public Sub LoadSelectionSet(SelectedRunName As String)

        cboSelectionMethod.Text = "Select From List"

        LoadSelectionSetInternal(SelectedRunName)

        MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

        RaiseEvent SelectionChanged()

    End Sub

    ''' <summary>
    ''' Untags every pipe in the current network that holds this name. Setting extended data that
    ''' has only the application name (group code 1001) removes that application's data from the
    ''' pipe. Pipes are left in place, and lstSavedSelection is not changed here.
    ''' </summary>
    Public Sub DeleteSelectionSet(DeleteName As String)

        Dim oNewPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim Index As Integer

        'Remove Saved Selection Set
        Dim cMyXDataType(0) As Short
        Dim cMyXDataValue(0) As Object
        cMyXDataType(0) = 1001 : cMyXDataValue(0) = "runname"

        Dim XDataType As Object = Nothing
        Dim XDataValues As Object = Nothing

        For Index = 0 To PipeNetwork.Pipes.Count - 1

            oNewPipe = PipeNetwork.Pipes.Item(Index)
            oNewPipe.GetXData("runname", XDataType, XDataValues)

            If XDataValues IsNot Nothing Then
                If UBound(XDataValues) > 0 Then
                    If XDataValues(1).ToString = DeleteName Then
                        ' The same one-entry array is reused for every matching pipe, since it
                        ' holds nothing specific to a pipe.
                        oNewPipe.SetXData(cMyXDataType, cMyXDataValue)
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Stores the current SelectedPipes under a name. Old holders of the name are untagged first,
    ''' so the set ends up with exactly the current pipes. Because each pipe has one "runname"
    ''' value, tagging a pipe also moves it out of any other named set.
    ''' </summary>
    Public Sub SaveSelectionSet(SavedName As String)
        'Remove Saved Selection Set
        Dim oNewPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim cMyXDataType(0) As Short
        Dim cMyXDataValue(0) As Object
        cMyXDataType(0) = 1001 : cMyXDataValue(0) = "runname"

        Dim XDataType As Object = Nothing
        Dim XDataValues As Object = Nothing
        Dim blnAlreadySaved As Boolean

        'First remove a selection set 
        For Index As Integer = 0 To PipeNetwork.Pipes.Count - 1
            oNewPipe = PipeNetwork.Pipes.Item(Index)
            oNewPipe.GetXData("runname", XDataType, XDataValues)
            If XDataValues IsNot Nothing Then
                If UBound(XDataValues) > 0 Then
                    If XDataValues(1).ToString = SavedName Then
                        oNewPipe.SetXData(cMyXDataType, cMyXDataValue)
                    End If
                End If
            End If
        Next

        'Tag the new selection set
        ReDim cMyXDataType(1) : ReDim cMyXDataValue(1)
        cMyXDataType(0) = 1001 : cMyXDataValue(0) = "runname"
        cMyXDataType(1) = 1000 : cMyXDataValue(1) = SavedName

        ' Only the first SelectedPipesCount slots are read, so the spare empty slot is never
        ' tagged.
        For Index As Integer = 0 To SelectedPipesCount - 1
            oNewPipe = SelectedPipes(Index)
            oNewPipe.SetXData(cMyXDataType, cMyXDataValue)
        Next

        blnAlreadySaved = False
        ' Adds the name to the saved list only if it is not already there, so saving again under a
        ' name just replaces its pipes.
        For Index As Integer = 0 To lstSavedSelection.Items.Count - 1
            If lstSavedSelection.Items(Index).ToString = SavedName Then
                blnAlreadySaved = True
            End If
        Next

        If Not blnAlreadySaved Then
            lstSavedSelection.Items.Add(SavedName)
        End If

    End Sub

    Private Sub cmdSelectFromPlan_Click(sender As Object, e As EventArgs) Handles cmdSelectFromPlan.Click
        RaiseEvent SelectFromPlan()
    End Sub

    ''' <summary>
    ''' Picks pipes on screen through the COM selection-set API, filtered by entity type, and keeps
    ''' only pipes from the first picked pipe's network.
    ''' </summary>
    Public Sub ActiveXSSGet()
        Dim CrossNetwork As Boolean = False
        Dim PreviousNetworkName As String
        Dim odoc2 As Autodesk.AutoCAD.Interop.AcadDocument
        Dim mySS As Autodesk.AutoCAD.Interop.AcadSelectionSet
        Dim myGpCode(0) As Short
        Dim myDataValue(0) As Object
        ' Group code 0 filters on entity type, so only AECC_PIPE objects can be picked.
        myGpCode(0) = 0 : myDataValue(0) = "AECC_PIPE"
        odoc2 = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Try
            ' A selection set named "pipes" may be left over from an earlier pick, and Add fails
            ' on a name that already exists, so any old one is deleted first; the error when none
            ' exists is ignored.
            odoc2.SelectionSets.Item("pipes").Delete()
        Catch ex As Exception

        End Try

        mySS = odoc2.SelectionSets.Add("pipes")
        mySS.SelectOnScreen(myGpCode, myDataValue)

        ReDim SelectedPipes(0)
        SelectedPipesCount = 0

        For Index As Integer = 0 To mySS.Count - 1

            Dim iPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = mySS.Item(Index)

            ' The first pipe with a non-empty network name fixes the network. A pipe with an empty
            ' name is skipped, and the next pipe becomes the candidate.
            If SelectedPipesCount = 0 Then
                PreviousNetworkName = cePipe.GetNetworkName(iPipe)
                If PreviousNetworkName <> "" Then
                    cboNetworks.Text = PreviousNetworkName
                    ' The combo and the run lists switch to the picked pipe's network, so lstPipes
                    ' holds its names before the selection is mirrored onto it.
                    ProcessNetworkChange()
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = iPipe
                    SelectedPipesCount = SelectedPipesCount + 1
                End If
            Else
                If cePipe.GetNetworkName(iPipe) = PreviousNetworkName Then
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = iPipe
                    SelectedPipesCount = SelectedPipesCount + 1
                Else
                    ' Pipes from any other network are dropped, with the message shown at most
                    ' once per pick.
                    If Not CrossNetwork Then
                        MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " & PreviousNetworkName & " network have been selected")
                        CrossNetwork = True
                    End If
                End If
            End If

        Next

        MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

    End Sub

    ''' <summary>
    ''' Does the same as ActiveXSSGet through the managed editor API, and also updates LblCount. A
    ''' cancelled or empty prompt leaves SelectedPipes reset to a count of 0.
    ''' </summary>
    Public Sub ssGetFilter()
        Dim CrossNetwork As Boolean = False
        Dim PreviousNetworkName As String
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ReDim SelectedPipes(0)
        SelectedPipesCount = 0

        Dim acTypValAr(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        Dim acSelFtr As Autodesk.AutoCAD.EditorInput.SelectionFilter
        ' Add our element to the SelectionFilter
        acTypValAr.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_PIPE"), 0)

        ' Assign the SelectionFilter to the array with the itemization
        acSelFtr = New Autodesk.AutoCAD.EditorInput.SelectionFilter(acTypValAr)
        ' We don't want to use the constructors in this instance
        ' we will set up the properties manually:

        Dim acSSPrompt As Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
        acSSPrompt = New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
        acSSPrompt.MessageForAdding = "Select Pipes:"
        ' The prompt may return the same object more than once, so the IDs go through Distinct
        ' before use and each pipe is added only once.
        acSSPrompt.AllowDuplicates = True

        ' The pick set object
        Dim acSSPrompRes3 As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
        acSSPrompRes3 = ed.GetSelection(acSSPrompt, acSelFtr)
        If acSSPrompRes3.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

            ' Loop through the object ID array
            Dim _selectedPipeObjectIds As Autodesk.AutoCAD.DatabaseServices.ObjectId() = acSSPrompRes3.Value.GetObjectIds
            Dim upgradedList = _selectedPipeObjectIds.ToList()
            Dim eliminateDuplicates = upgradedList.Distinct()
            Dim _trustedSelectedPipeObjectIds = eliminateDuplicates.ToArray

            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
            ' The transaction is used only to open the entities for reading; they are converted to
            ' COM pipes through AcadObject, and nothing is written.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction()

                For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In _trustedSelectedPipeObjectIds
                    'go to database, access the pipe that was selected by user
                    Dim _foundPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = CType(CType(tm.GetObject(objId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True), Autodesk.AutoCAD.DatabaseServices.Entity).AcadObject, Autodesk.AECC.Interop.Pipe.AeccPipe)
                    ' Same network rule as ActiveXSSGet: the first pipe with a network name sets
                    ' the combo and reloads the lists, and pipes from other networks are dropped
                    ' with a single message.
                    If SelectedPipesCount = 0 Then
                        PreviousNetworkName = cePipe.GetNetworkName(_foundPipe)
                        If PreviousNetworkName <> "" Then
                            cboNetworks.Text = PreviousNetworkName
                            ProcessNetworkChange()
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = _foundPipe
                            SelectedPipesCount = SelectedPipesCount + 1
                        End If
                    Else
                        If cePipe.GetNetworkName(_foundPipe) = PreviousNetworkName Then
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = _foundPipe
                            SelectedPipesCount = SelectedPipesCount + 1
                        Else
                            If Not CrossNetwork Then
                                MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " & PreviousNetworkName & " network have been selected")
                                CrossNetwork = True
                            End If
                        End If
                    End If
                Next

            End Using
            LblCount.Text = SelectedPipesCount.ToString & " Pipes Selected"
            MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
        End If

    End Sub

    ''' <summary>
    ''' Selects every lstPipes entry whose text equals the name of a current pipe. It saves and
    ''' restores the caller's suspend flag instead of forcing it to False, so a caller that is
    ''' already suspended stays suspended.
    ''' </summary>
    Public Sub MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
        Dim PrevFire As Boolean
        PrevFire = SuspendEventFire
        SuspendEventFire = True
        lstPipes.SelectedItems.Clear()
        Dim ThisPipeName As String
        For PipeC As Integer = 0 To SelectedPipesCount - 1
            ThisPipeName = SelectedPipes(PipeC).Name
            For ItemC As Integer = 0 To lstPipes.Items.Count - 1
                If ThisPipeName = lstPipes.Items(ItemC).ToString Then
                    lstPipes.SelectedIndices.Add(ItemC)
                End If
            Next
        Next
        SuspendEventFire = PrevFire
    End Sub

    ''' <summary>
    ''' Rebuilds state for the chosen method, then raises one SelectionChanged.
    ''' </summary>
    Private Sub cboSelectionMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectionMethod.SelectedIndexChanged

        cboSelectionMethodSelectedIndexChanged()

        RaiseEvent SelectionChanged()

    End Sub

    ''' <summary>
    ''' Tab pages must stay in the same order as cboSelectionMethod's items, because the tab is
    ''' chosen by the combo's index.
    ''' </summary>
    Private Sub cboSelectionMethodSelectedIndexChanged()
        Dim PipeC, ItemC As Integer
        Dim ThisPipeName As String
        If Me.cboSelectionMethod.Text = "Select From List" Then
            SuspendEventFire = True
            lstPipes.SelectedItems.Clear()
            ' GetListOfPipes runs before the tab is switched, so it still reads the previous
            ' method's page. That result is carried over as the list selection; if the previous
            ' page was the list itself, it reads the selection just cleared.
            GetListOfPipes()
            For PipeC = 0 To SelectedPipesCount - 1
                ThisPipeName = SelectedPipes(PipeC).Name
                For ItemC = 0 To lstPipes.Items.Count - 1
                    If ThisPipeName = lstPipes.Items(ItemC).ToString Then
                        lstPipes.SelectedIndices.Add(ItemC)
                    End If
                Next
            Next
            SuspendEventFire = False
            TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
        Else
            ' Each time this method is chosen, the combos reset to the first alignment and its
            ' first profile view. With no alignment that has a profile view, both stay empty.
            If cboSelectionMethod.Text = "By Profile View" Then

                TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
                ' Fixed indexes: the first alignment and its first profile view.
                Dim myI As Integer = 0
                Dim myL As Integer = 0

                cmbPV_Aign.Items.Clear()
                For Each i In qGL_AlignmentLs
                    cmbPV_Aign.Items.Add(i.Name.ToString)
                Next
                If qGL_AlignmentLs.Count = 0 Then
                    qGL_ProfileViewLsLs.Clear()
                    cmbPV_ProfileV.Items.Clear()
                    Exit Sub
                End If
                ' Setting the index raises ComboBox1_SelectedIndexChanged, which already fills the
                ' profile views; the lines below clear them and fill them again, so the outcome is
                ' the same.
                cmbPV_Aign.SelectedIndex = myI

                qGL_ProfileViewLsLs.Clear()

                cmbPV_ProfileV.Items.Clear()
                For Each i As Autodesk.AECC.Interop.Land.AeccProfileView In qGL_AlignmentLs.Item(myI).ProfileViews
                    qGL_ProfileViewLsLs.Add(i)
                    cmbPV_ProfileV.Items.Add(i.Name.ToString)
                Next
                cmbPV_ProfileV.SelectedIndex = myL


                Dim qL_AeccProfileView As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing
                qL_AeccProfileView = qGL_ProfileViewLsLs.Item(myL)
                qGL_TempPipes.Clear()
                ' Runs the profile-view query for the first view; the names gathered below are not
                ' used elsewhere in this method.
                qGL_TempPipes = qF_SelectByAlignmentAndProfileView(qL_AeccProfileView)

                Dim _computationListOfPipes As List(Of String) = New List(Of String)

                For Each arefPipe As Autodesk.AECC.Interop.Pipe.AeccPipe In qGL_TempPipes
                    _computationListOfPipes.Add(arefPipe.Name)
                Next

            Else
                TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
            End If
        End If
    End Sub

    Private Sub lstAlignment2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAlignment2.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub lstAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAlignment.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub lstRun_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRun.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Reloads the profile views for the chosen alignment, in the same order in both the list and
    ''' the combo. Index 0 always exists because Load kept only alignments with profile views. An
    ''' index of -1, from a cleared selection, leaves both empty.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPV_Aign.SelectedIndexChanged
        Dim qL_Alignment_Index As Integer = cmbPV_Aign.SelectedIndex
        qGL_ProfileViewLsLs.Clear()

        cmbPV_ProfileV.Items.Clear()
        If qL_Alignment_Index < 0 Then Exit Sub
        For Each i As Autodesk.AECC.Interop.Land.AeccProfileView In qGL_AlignmentLs.Item(qL_Alignment_Index).ProfileViews
            qGL_ProfileViewLsLs.Add(i)
            cmbPV_ProfileV.Items.Add(i.Name.ToString)
        Next
        cmbPV_ProfileV.SelectedIndex() = 0

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPV_ProfileV.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Lets the user pick a profile view in the drawing, then selects its alignment and view in the
    ''' combos by name. An unknown name gives IndexOf -1, which clears that combo's selection.
    ''' </summary>
    Private Sub cmdPickProfileView_Click(sender As Object, e As EventArgs) Handles cmdPickProfileView.Click

        Dim ProfileView As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing
        Dim Alignment As Autodesk.AECC.Interop.Land.AeccAlignment = Nothing

        Call qF_PickPipeProfileAndHisAlignment(ProfileView, Alignment)

        If ProfileView Is Nothing OrElse Alignment Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer = cmbPV_Aign.Items.IndexOf(Alignment.Name)
        ' Changing the alignment index reloads cmbPV_ProfileV through its handler, so the profile
        ' view name is looked up in the new list.
        cmbPV_Aign.SelectedIndex = cmbPV_Aign.Items.IndexOf(Alignment.Name)
        cmbPV_ProfileV.Items.IndexOf((ProfileView).Name)
        cmbPV_ProfileV.SelectedIndex = cmbPV_ProfileV.Items.IndexOf((ProfileView).Name)

    End Sub

    Private Sub lstPipes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPipes.SelectedIndexChanged
        ' Notifications are dropped while code changes the selection itself (see
        ' SuspendEventFire).
        If Not SuspendEventFire Then
            RaiseEvent SelectionChanged()
        End If
    End Sub

    ''' <summary>
    ''' Alignments that have profile views, in the same order as cmbPV_Aign's items.
    ''' </summary>
    Public qGL_AlignmentLs As List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
    ''' <summary>
    ''' Profile views of the alignment chosen in cmbPV_Aign, in the same order as cmbPV_ProfileV's
    ''' items.
    ''' </summary>
    Public qGL_ProfileViewLsLs As List(Of Autodesk.AECC.Interop.Land.AeccProfileView)
    Public qGL_TempPipes As List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)
    Public qGL_Flag As Boolean
    Public qGL_Flag1 As Boolean
    Public qGL_Flag2 As Boolean

    ''' <summary>
    ''' Filled by qF_Civil3DAndPipesObtained from ceApp's COM applications and their active
    ''' documents.
    ''' </summary>
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    Public g_oPipe As Autodesk.AECC.Interop.UiPipe.AeccPipeApplication
    Public g_oPipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Public g_oPipeDb As Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase

    Private Sub cmdSelectFromPlan2_Click(sender As Object, e As EventArgs) Handles cmdSelectFromPlan2.Click
        RaiseEvent SelectFromPlan()
    End Sub

    Private Sub lstSavedSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSavedSelection.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Caches the Civil 3D and pipe COM applications, their active documents and their databases in
    ''' the public fields. It returns False, after a message, only when the Civil 3D application is
    ''' Nothing.
    ''' </summary>
    Public Function qF_Civil3DAndPipesObtained() As Boolean
        Dim oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        g_oCivil3D = ceApp.AeccCOMApp
        g_oPipe = ceApp.PipeCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            Return False
        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            ' The database is reached by casting the Civil 3D document to the AutoCAD COM document
            ' interface.
            g_oCivil3DDb = CType(g_oCivil3D.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database

            g_oPipeDoc = g_oPipe.ActiveDocument
            g_oPipeDb = CType(g_oPipe.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database

            Return True
        End If
    End Function

    ''' <summary>
    ''' Keeps prompting until a profile view is picked or the prompt ends without OK, for example on
    ''' Esc. Picking another kind of object, or an exception, shows a message and prompts again. If
    ''' no alignment with profile views owns the picked view, q_Alignment keeps the caller's value.
    ''' </summary>
    Public Sub qF_PickPipeProfileAndHisAlignment(ByRef q_ProfileView As Autodesk.AECC.Interop.Land.AeccProfileView,
                                                 ByRef q_Alignment As Autodesk.AECC.Interop.Land.AeccAlignment)

        Dim zFlag As Boolean = True

        While zFlag = True

            Try


                Dim pr As Autodesk.AutoCAD.EditorInput.PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Pipe on ProfileVIew or Esc")

                If pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = pr.ObjectId

                    ' The object class name identifies a profile view before the ID is converted
                    ' to a COM object.
                    If id.ObjectClass.Name.ToString = "AeccDbGraphProfile" Then


                        ' OldIdPtr gives the numeric ID that the COM ObjectIdToObject call
                        ' expects.
                        q_ProfileView = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(id.OldIdPtr)

                        zFlag = False

                        Dim AllAlignLs As New List(Of Autodesk.AECC.Interop.Land.AeccAlignment)

                        For Each iAeccAlignment In qM_PickAndConvert.solleRen_GetAllAlignments()
                            If iAeccAlignment.ProfileViews.Count > 0 Then
                                AllAlignLs.Add(iAeccAlignment)
                            End If
                        Next

                        For Each tempAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In AllAlignLs
                            For Each alignProfileVw As Autodesk.AECC.Interop.Land.AeccProfileView In tempAlignment.ProfileViews
                                ' The owning alignment is found by comparing object IDs. The loop
                                ' does not stop at the first match, so the last owning alignment
                                ' found wins.
                                If q_ProfileView.ObjectID = alignProfileVw.ObjectID Then
                                    q_Alignment = tempAlignment
                                End If
                            Next
                        Next

                    Else
                        MsgBox("This is not a ProfileVIew" & vbCrLf & "Please try again")
                    End If

                Else

                    ' Any status other than OK ends the loop, leaving the ByRef arguments as they
                    ' were.
                    zFlag = False

                End If

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        End While

    End Sub


#End Region

End Class
