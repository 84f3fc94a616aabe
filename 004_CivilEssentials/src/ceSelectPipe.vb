' Lets the user build a set of pipes from one pipe network in the active drawing. The pipes can
' come from a list, from closeness to an alignment, from the alignment each pipe is assigned to,
' from a run-name prefix, from a saved "runname" XData tag, from a profile view, or from picking
' on screen. Each method fills the shared SelectedPipes array and SelectedPipesCount, which
' callers read through Count, Item and ArrayOfPipes after calling GetListOfPipes or one of the
' on-screen pick routines. The pipe runs for each network are built once and cached by network
' name. SuspendEventFire stops lstPipes from raising SelectionChanged while the code itself
' changes the list selection. Option Compare Text makes every string "=" and "<>" below
' case-insensitive, including tab page names, pipe names and saved run names.
Option Compare Text

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports CivilEssentials.AutoCAD

Public Class ceSelectPipe
    
    ''' <summary>
    ''' Civil 3D document whose sites and siteless alignments feed the alignment lists; it is set in
    ''' Load and later used by the proximity search.
    ''' </summary>
    Dim g_odocument As AeccDocument
    ''' <summary>
    ''' Pipe document of the active drawing, set by FillPipeNetworks; ProcessNetworkChange looks
    ''' networks up by name through it, so FillPipeNetworks must run first.
    ''' </summary>
    Dim PipeDoc As IAeccPipeDocument
    ''' <summary>
    ''' Network that all selection methods search. ProcessNetworkChange sets it to the combo's
    ''' current item.
    ''' </summary>
    Dim PipeNetwork As AeccPipeNetwork
    ''' <summary>
    ''' Current selection. Only the first SelectedPipesCount entries are real; when nothing is
    ''' selected the array still has one empty slot.
    ''' </summary>
    Dim SelectedPipes() As AeccPipe
    ''' <summary>
    ''' Number of valid entries in SelectedPipes, grown one at a time as each ReDim Preserve adds a
    ''' slot.
    ''' </summary>
    Dim SelectedPipesCount As Integer = 0
    ''' <summary>
    ''' When True, lstPipes selection changes made by code do not raise SelectionChanged.
    ''' </summary>
    Dim SuspendEventFire As Boolean
    ''' <summary>
    ''' Any time the user selects a different PipeRun or changes any setting in this control.
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Event SelectionChanged()
    ''' <summary>
    ''' When they click the "Select from Plan" button, this event is fired to give the 
    ''' parent form a chance to close.
    ''' </summary>
    ''' <remarks></remarks>
    Event SelectFromPlan()

    ''' <summary>
    ''' Alignments that have at least one profile view, used by the "By Profile View" method. Load
    ''' rebuilds this list, so the initializer's contents are replaced before use.
    ''' </summary>
    Public qGL_AlignmentLs As List(Of AeccAlignment) = qM_PickAndConvert.solleRen_GetAllAlignments
    ''' <summary>
    ''' Profile views of the alignment chosen in cmbPV_Aign, kept in the same order as
    ''' cmbPV_ProfileV items so a combo index maps straight to a view.
    ''' </summary>
    Public qGL_ProfileViewLsLs As New List(Of AeccProfileView)
    ''' <summary>
    ''' Pipes found for the chosen profile view, copied into SelectedPipes by GetListOfPipes.
    ''' </summary>
    Public qGL_TempPipes As New List(Of AeccPipe)

    Public qGL_Flag As Boolean
    Public qGL_Flag1 As Boolean
    Public qGL_Flag2 As Boolean
    Public g_oCivil3D As AeccApplication
    Public g_oCivil3DDoc As IAeccDocument
    Public g_oCivil3DDb As IAeccDatabase
            Public g_oPipe As AeccPipeApplication
            Public g_oPipeDoc As IAeccPipeDocument
            Public g_oPipeDb As IAeccPipeDatabase

            ''' <summary>
            ''' Cache of pipe runs keyed by network name. Runs are computed once per network and
            ''' reused on later network changes.
            ''' </summary>
            Public g_oPipeRunsProcessed As Generic.Dictionary(Of String, Generic.List(Of PipeRun))

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
                g_oPipeRunsProcessed = New Generic.Dictionary(Of String, Generic.List(Of PipeRun))


    End Sub

            ''' <summary>
            ''' Fills the alignment lists and network combo, then selects the first network and
            ''' first selection method. Nothing past the network fill happens if the drawing has no
            ''' pipe networks.
            ''' </summary>
            Private Sub ceSelectPipe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        qGL_AlignmentLs.Clear()
        For Each qL_Alignment In qM_PickAndConvert.solleRen_GetAllAlignments()
            ' Only alignments with profile views are kept, because the profile-view method indexes
            ' into each alignment's ProfileViews.
            If qL_Alignment.ProfileViews.Count > 0 Then qGL_AlignmentLs.Add(qL_Alignment)
        Next

        cboNetworks.Items.Clear()

        Dim PipeNetworkName As String

        ' PipeNetworkName is passed ByRef and ends up holding the last network's name; it is not
        ' used afterwards here.
        FillPipeNetworks(PipeNetworkName)

        If cboNetworks.Items.Count > 0 Then
            ' Setting SelectedIndex also raises the combo change handlers, so ProcessNetworkChange
            ' may run before the explicit call below; the run cache stops the runs being rebuilt
            ' the second time.
            cboNetworks.SelectedIndex = 0

            cboSelectionMethod.SelectedIndex = 0
            TabControl1.SelectedIndex = 3
            ProcessNetworkChange()

            ' A sloppy sloppy way of filling the alignments 
            g_odocument = ceApp.AeccCOMApp.ActiveDocument
            ' Alignments inside sites are listed first, then siteless ones. lstAlignment and
            ' lstAlignment2 get the same names in the same order.
            For Each Site As Autodesk.AECC.Interop.Land.AeccSite In g_odocument.Sites
                For Each Alignment As Autodesk.AECC.Interop.Land.AeccAlignment In Site.Alignments
                    lstAlignment.Items.Add(Alignment.Name)
                    lstAlignment2.Items.Add(Alignment.Name)
                Next
            Next

            For Each Alignment As Autodesk.AECC.Interop.Land.AeccAlignment In g_odocument.AlignmentsSiteless
                lstAlignment.Items.Add(Alignment.Name)
                lstAlignment2.Items.Add(Alignment.Name)
            Next

            ' This sets up everything depending on was was selected.

            cboSelectionMethodSelectedIndexChanged()
            RaiseEvent SelectionChanged()
        End If

    End Sub

            ''' <summary>
            ''' Adds every pipe network name in the active pipe document to cboNetworks in
            ''' collection order, and leaves PipeDoc set for later name lookups.
            ''' </summary>
            Public Sub FillPipeNetworks(ByRef PipeNetworkName As String)
                PipeDoc = ceApp.PipeCOMApp.ActiveDocument
                For i As Integer = 0 To PipeDoc.PipeNetworks.Count - 1
                    PipeNetwork = PipeDoc.PipeNetworks.Item(i)
                    PipeNetworkName = PipeNetwork.Name
                    cboNetworks.Items.Add(PipeNetworkName)
                Next
            End Sub

    Private Sub cboNetworks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNetworks.SelectedIndexChanged
        ProcessNetworkChange()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Rebinds PipeNetwork to the combo's current network and refills the run, pipe and
    ''' saved-selection lists. The runs come from the cache when present, otherwise they are
    ''' computed and cached. Throws if no network item is selected.
    ''' </summary>
    Public Sub ProcessNetworkChange()
                Dim VersionNumber As Double = GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version)
                ' NETWORK CODE TO GET LIST OF PIPE RUNS
                Dim CurrentPipeNetworkName As String = cboNetworks.SelectedItem.ToString
                PipeNetwork = PipeDoc.PipeNetworks.Item(CurrentPipeNetworkName)
                ' GET A LIST OF PIPE RUNS AND COLORS

                lstRun.Items.Clear()
                ' Only the first visit to a network calls GetNetworkAsRuns; later visits reuse the
                ' stored list, so runs reflect the network as it was when first shown.
                If g_oPipeRunsProcessed.ContainsKey(CurrentPipeNetworkName) Then
                    Dim v As Generic.List(Of PipeRun)
                    g_oPipeRunsProcessed.TryGetValue(CurrentPipeNetworkName, v)
                    ProcessPipeNetworkByElevations(v)
                Else
                    ProcessPipeNetworkByElevations(CurrentPipeNetworkName)
                End If


                ' Resetting the check box starts the new network with no select-all. If it was
                ' checked, its handler runs and deselects all list items.
                chkSelectAll.Checked = False

    End Sub

            ''' <summary>
            ''' Builds the runs for a network not yet cached, stores them under its name and fills
            ''' the lists. Add would throw on a duplicate key, which is why callers check
            ''' ContainsKey first.
            ''' </summary>
            Private Sub ProcessPipeNetworkByElevations(ByVal CurrentPipeNetworkName As String)

                Dim b As Generic.List(Of PipeRun) = PipeNetwork.GetNetworkAsRuns
                g_oPipeRunsProcessed.Add(CurrentPipeNetworkName, b)
                FillPipeRuns(b)

            End Sub
            ''' <summary>
            ''' Overload for runs already in the cache; it only refills the lists.
            ''' </summary>
            Private Sub ProcessPipeNetworkByElevations(ByRef pipeRuns As Generic.List(Of PipeRun))

                FillPipeRuns(pipeRuns)

            End Sub


            ''' <summary>
            ''' Refills lstRun, lstSavedSelection and lstPipes from the runs. Each run is first
            ''' named after its first pipe, then its saved names and its pipe names are appended.
            ''' lstRun is cleared by the caller, not here.
            ''' </summary>
            Private Sub FillPipeRuns(ByRef pipeRuns As Generic.List(Of PipeRun))

                lstPipes.Items.Clear()
                lstSavedSelection.Items.Clear()

                For Each Run As PipeRun In pipeRuns
                    Run.SetPipeRunNameByFirstPipe()
                    lstRun.Items.Add(Run.PipeRunName)
                    For Each SavedRunName As String In Run.GetSavedPipeRunNames
                        lstSavedSelection.Items.Add(SavedRunName)
                    Next
                    For Each oPipe As AeccPipe In Run.AeccPipeList
                        lstPipes.Items.Add(oPipe.Name)
                    Next

                Next


            End Sub

    ''' <summary>
    ''' Selects or deselects every pipe in the list. Events are suspended during the loop so only
    ''' one SelectionChanged is raised at the end instead of one per item.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        SuspendEventFire = True
        For i As Integer = 0 To lstPipes.Items.Count - 1
            lstPipes.SetSelected(i, chkSelectAll.Checked)
        Next
        SuspendEventFire = False
        RaiseEvent SelectionChanged()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return SelectedPipesCount
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an index past the array's upper bound. When Count is 0 the array still
    ''' has one slot, so index 0 also returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal PipeIndex As Integer) As AeccPipe
        Get
            If PipeIndex <= UBound(SelectedPipes) Then
                Return SelectedPipes(PipeIndex)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the array itself. Its length can exceed Count by one when nothing is selected.
    ''' </summary>
    Public ReadOnly Property ArrayOfPipes() As AeccPipe()
        Get
            Return SelectedPipes
        End Get
    End Property

    Public ReadOnly Property SelectedNetwork() As String
        Get
            Return cboNetworks.Text
        End Get
    End Property

            ''' <summary>
            ''' Rebuilds SelectedPipes according to the tab page now shown. Each branch exits once
            ''' it has run. If a branch's list has no selected item, control falls past the later
            ''' tab checks and the selection stays empty. The "SelectFromDrawing" tab leaves
            ''' SelectedPipes untouched, keeping whatever the on-screen pick produced.
            ''' </summary>
            Public Sub GetListOfPipes()
                '       Return an array of pipes for the selected Network.
                '       Can handle selecting by PipeRuns, Proximity to Align, and Assigned to Align.


                If TabControl1.TabPages(TabControl1.SelectedIndex).Name <> "SelectFromDrawing" Then
                    ' Each method below starts from an empty selection, with one empty slot and a
                    ' count of 0.
                    ReDim SelectedPipes(0)
                    SelectedPipesCount = 0

                    ' SELECT ByPipeRunName CODE
                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "SelectFromList" Then

                        Dim SelectedNetworkName As String
                        Dim oPipe As AeccPipe
                        For i As Integer = 0 To lstPipes.SelectedItems.Count - 1
                            SelectedNetworkName = lstPipes.SelectedItems(i).ToString
                            ' Pipes are looked up by the names shown in lstPipes, so the list must
                            ' belong to the current PipeNetwork.
                            oPipe = PipeNetwork.Pipes.Item(SelectedNetworkName)
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = oPipe
                            SelectedPipesCount = SelectedPipesCount + 1
                        Next
                        Exit Sub
                    End If

                    ' SELCT BY PROXIMITY TO Align
                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "ProximityToAlign" Then
                        Dim dblTopPoint As Double()
                        ReDim dblTopPoint(2)
                        Dim dblEndPoint As Double()
                        ReDim dblEndPoint(2)

                        Dim dblStartStation, dblEndStation, dblStartOffset, dblEndOffset As Double

                        Dim oAlignment As AeccAlignment = Nothing
                        Dim dblOffset As Double
                        ' A non-numeric offset becomes -1, which fails the "dblOffset > 0" test
                        ' below and leaves the selection empty.
                        If IsNumeric(txtOffsetDistance.Text) = True Then
                            dblOffset = txtOffsetDistance.Text
                        Else
                            dblOffset = -1
                        End If

                        'Find Network
                        If lstAlignment.SelectedItem Is Nothing = False Then
                            Dim qL_Site As AeccSite

                            ' Looks the chosen name up in every site. If names repeat, the last
                            ' match wins. Siteless alignments are searched only when no site
                            ' alignment matched.
                            For Each qL_Site In g_odocument.Sites
                                Dim qL_Alignment As AeccAlignment
                                For Each qL_Alignment In qL_Site.Alignments
                                    If qL_Alignment.Name = lstAlignment.SelectedItem.ToString Then oAlignment = qL_Alignment
                                Next
                            Next
                            If oAlignment Is Nothing Then
                                Dim qL_Alignment As AeccAlignment
                                For Each qL_Alignment In g_odocument.AlignmentsSiteless
                                    If qL_Alignment.Name = lstAlignment.SelectedItem.ToString Then oAlignment = qL_Alignment
                                Next
                            End If

                        End If


                        If oAlignment Is Nothing = False And dblOffset > 0 Then
                            ' A pipe is taken only when both its start and end lie strictly within
                            ' the offset of the alignment on either side. For example, with an
                            ' offset of 10, a start offset of -4 and an end offset of 12, the pipe
                            ' is rejected because 12 is not below 10. Only plan X and Y are used;
                            ' elevation is ignored.
                            For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
                                Dim OPipe As AeccPipe = PipeNetwork.Pipes.Item(i)

                                OPipe.StartPoint.GetPoint(dblTopPoint(0), dblTopPoint(1), dblTopPoint(2))
                                OPipe.EndPoint.GetPoint(dblEndPoint(0), dblEndPoint(1), dblEndPoint(2))
                                oAlignment.StationOffset(dblTopPoint(0), dblTopPoint(1), dblStartStation, dblStartOffset)
                                oAlignment.StationOffset(dblEndPoint(0), dblEndPoint(1), dblEndStation, dblEndOffset)

                                If Math.Abs(dblStartOffset) < dblOffset And Math.Abs(dblEndOffset) < dblOffset Then
                                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                                    SelectedPipes(SelectedPipesCount) = OPipe
                                    SelectedPipesCount = SelectedPipesCount + 1
                                End If
                            Next
                            Exit Sub
                        End If
                    End If

                    'ASSIGNED TO ALIGN

                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "AssignedToAlign" Then
                        If lstAlignment2.SelectedItem Is Nothing = False Then
                            For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
                                Dim oPipe As AeccPipe = PipeNetwork.Pipes.Item(i)
                                ' Pipes with no assigned alignment are skipped before their
                                ' alignment's name is read.
                                If oPipe.Alignment Is Nothing = False Then
                                    If oPipe.Alignment.Name = lstAlignment2.SelectedItem.ToString Then
                                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                                        SelectedPipes(SelectedPipesCount) = oPipe
                                        SelectedPipesCount = SelectedPipesCount + 1
                                    End If
                                End If
                            Next
                            Exit Sub
                        End If
                    End If

                    'BY RUN NAME
                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "ByRunName" Then

                        If lstRun.SelectedItem Is Nothing = False Then
                            Dim SelectedRunName As String = lstRun.SelectedItem.ToString
                            For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
                                Dim oPipe As AeccPipe = PipeNetwork.Pipes.Item(i)
                                ' The run is taken from the text before the first hyphen. For
                                ' example, "STM1-3" splits to {"STM1","3"} and matches run "STM1".
                                ' A name with no hyphen has an upper bound of 0 and is never
                                ' matched.
                                Dim strName As String() = oPipe.Name.Split("-")
                                If UBound(strName) > 0 Then
                                    If strName(0) = SelectedRunName Then
                                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                                        SelectedPipes(SelectedPipesCount) = oPipe
                                        SelectedPipesCount = SelectedPipesCount + 1
                                    End If
                                End If
                            Next
                            Exit Sub
                        End If
                    End If

                    'SELECT BY SAVED SELECTION
                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "BySavedSelection" Then

                        If lstSavedSelection.SelectedItem Is Nothing = False Then
                            Dim SelectedRunName As String = lstSavedSelection.SelectedItem.ToString
                            ' Saved selections are read from each pipe's "runname" XData by
                            ' LoadSelectionSetInternal.
                            LoadSelectionSetInternal(SelectedRunName)
                            Exit Sub
                        End If
                    End If
                    'SELECT BY ProfileVIew
                    If TabControl1.TabPages(TabControl1.SelectedIndex).Name = "ByProfileView" Then

                        ' The profile-view list is indexed in step with cmbPV_ProfileV, so the
                        ' combo index picks the matching view.
                        ReDim SelectedPipes(0)
                        qGL_TempPipes.Clear()
                        SelectedPipesCount = 0

                        If cmbPV_ProfileV.SelectedIndex > -1 Then

                            Dim qL_ProfileView As AeccProfileView = qGL_ProfileViewLsLs(cmbPV_ProfileV.SelectedIndex)
                            qGL_TempPipes = qF_SelectByAlignmentAndProfileView(qL_ProfileView)
                            ' Resizes the array to exactly the helper's result. An empty result
                            ' gives an empty array, so the count becomes 0.
                            ReDim SelectedPipes(qGL_TempPipes.Count - 1)
                            For i As Integer = 0 To qGL_TempPipes.Count - 1
                                SelectedPipes(i) = qGL_TempPipes.Item(i)
                            Next
                            SelectedPipesCount = SelectedPipes.Length

                        End If



                        Exit Sub
                    End If
                End If
            End Sub


    ''' <summary>
    ''' Selects every pipe in the current network whose "runname" XData string equals
    ''' SelectedRunName. XDat(0) holds the application name and XDat(1) the saved string, so entries
    ''' with only the application name are skipped.
    ''' </summary>
    Private Sub LoadSelectionSetInternal(ByVal SelectedRunName As String)

        ' Get the pipes from the SelectSet Run Name and Put them in the ArrayOfPies
        ' Update the List
        ' Update the Network and Selection Control

        SelectedPipesCount = 0
        ReDim SelectedPipes(SelectedPipesCount)
        For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
            Dim oPipe As AeccPipe = PipeNetwork.Pipes.Item(i)
            Dim AppNames, XDat As Object
            AppNames = Nothing
            XDat = Nothing
            oPipe.GetXData("runname", AppNames, XDat)
            If XDat Is Nothing = False Then
                If UBound(XDat) > 0 Then
                    If XDat(1).ToString = SelectedRunName Then
                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                        SelectedPipes(SelectedPipesCount) = oPipe
                        SelectedPipesCount = SelectedPipesCount + 1
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads a saved selection, switches the method to "Select From List", highlights the loaded
    ''' pipes in lstPipes and notifies the parent. Changing the method text first can run the method
    ''' handler, which rebuilds the selection from the active tab; the load that follows replaces
    ''' it.
    ''' </summary>
    Public Sub LoadSelectionSet(ByVal SelectedRunName As String)


        ' Update the List so that the correct Pipes are selected in the List 
        ' Make sure the "Select From List" Selection Method is Selected

        cboSelectionMethod.Text = "Select From List"

        LoadSelectionSetInternal(SelectedRunName)

        ' Makes sure the correct items are selected in the PipeRunList
        MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

        ' Update the Parent Control
        RaiseEvent SelectionChanged()

    End Sub

    ''' <summary>
    ''' Removes the saved name from every pipe in the current network that carries it. The pipe's
    ''' "runname" XData is rewritten with only the application name, so the string that
    ''' LoadSelectionSetInternal matches is gone.
    ''' </summary>
    Public Sub DeleteSelectionSet(ByVal DeleteName As String)
        ' Deletes the XData from all pipes
        Dim oPipe As AeccPipe
        Dim XCodes(0) As Short
        Dim XData(0) As Object

        ' Group code 1001 names the registered application that owns the XData; a list with only
        ' this entry leaves the pipe with no saved name.
        XCodes(0) = 1001
        XData(0) = "runname"

        Dim AppNames, XDat As Object
        AppNames = Nothing
        XDat = Nothing

        ' Delete the XData for DeleteName
        For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
            oPipe = PipeNetwork.Pipes.Item(i)
            oPipe.GetXData("runname", AppNames, XDat)
            If XDat Is Nothing = False Then
                If UBound(XDat) > 0 Then
                    If XDat(1).ToString = DeleteName Then
                        oPipe.SetXData(XCodes, XData)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves the current selection under SavedName. First every pipe already tagged with that name
    ''' is cleared, so pipes no longer selected drop out. Then each selected pipe is tagged. A pipe
    ''' holds one "runname" value, so tagging overwrites any other saved name it had.
    ''' </summary>
    Public Sub SaveSelectionSet(ByVal SavedName As String)

        ' Save the Selection as SavedName in all the Pipes

        Dim oPipe As AeccPipe
        Dim XCodes(0) As Short
        Dim XData(0) As Object

        XCodes(0) = 1001
        XData(0) = "runname"

        Dim AppNames, XDat As Object
        AppNames = Nothing
        XDat = Nothing
        For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
            oPipe = PipeNetwork.Pipes.Item(i)
            oPipe.GetXData("runname", AppNames, XDat)
            If XDat Is Nothing = False Then
                If UBound(XDat) > 0 Then
                    If XDat(1).ToString = SavedName Then
                        oPipe.SetXData(XCodes, XData)
                    End If
                End If
            End If
        Next

        '  Now Name the selected pipes with the new RunName
        ReDim XCodes(1)
        ReDim XData(1)
        XCodes(0) = 1001
        XData(0) = "runname"
        ' Group code 1000 carries the string that LoadSelectionSetInternal reads back as XDat(1).
        XCodes(1) = 1000
        XData(1) = SavedName
        ' Uses SelectedPipesCount rather than the array length, so the empty slot of an empty
        ' selection is never written.
        For i As Integer = 0 To SelectedPipesCount - 1
            oPipe = SelectedPipes(i)
            oPipe.SetXData(XCodes, XData)
        Next

        ' The the string name gets added to the Saved List
        Dim IsInsideLst As Boolean = False
        ' The name is added to lstSavedSelection only if no existing entry already matches it,
        ' ignoring case.
        For i As Integer = 0 To lstSavedSelection.Items.Count - 1
            If lstSavedSelection.Items(i).ToString = SavedName Then
                IsInsideLst = True
            End If
        Next
        If IsInsideLst = False Then
            lstSavedSelection.Items.Add(SavedName)
        End If

    End Sub

    Private Sub cmdSelectFromPlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFromPlan.Click
        RaiseEvent SelectFromPlan()
    End Sub

    ''' <summary>
    ''' Lets the user pick pipes on screen through the COM selection-set API. The first pipe with a
    ''' network name picks the network, and pipes from any other network are dropped with a single
    ''' warning. Afterwards lstPipes highlights the kept pipes.
    ''' </summary>
    Public Sub ActiveXSSGet()

        Dim NetworkNameHold As String
        Dim IsMixedFlag As Boolean = False
        Dim acadDoc As AcadDocument
        Dim AcadSego As AcadApplication

        Dim SS As AcadSelectionSet
        Dim arrFilter(0) As Short
        Dim arrFilterData(0) As Object

        Dim oEnt As AeccPipe

        Dim layerFilter() As String

        ' DXF group 0 filters on entity type, so only pipe entities can be picked.
        arrFilter(0) = DxfCode.Start
        arrFilterData(0) = "AECC_PIPE"

        acadDoc = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication).ActiveDocument
        Try
            ' A selection set named "pipes" may remain from an earlier call; Add would fail on the
            ' duplicate name, so it is deleted first. The error raised when none exists is
            ' ignored.
            Call acadDoc.SelectionSets.Item("pipes").Delete()
        Catch ex As Exception
        End Try

        SS = acadDoc.SelectionSets.Add("pipes")

        SS.SelectOnScreen(arrFilter, arrFilterData)

        ReDim SelectedPipes(0)
        SelectedPipesCount = 0

        For i As Integer = 0 To SS.Count - 1
            oEnt = SS.Item(i)

            ' Until a pipe with a non-empty network name has been taken, each picked pipe can
            ' still set the network. Switching the network rebuilds lstPipes so the pipe names
            ' there match the new network.
            If SelectedPipesCount = 0 Then
                NetworkNameHold = oEnt.GetNetworkName
                If NetworkNameHold <> "" Then
                    cboNetworks.Text = NetworkNameHold
                    ProcessNetworkChange()
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = oEnt
                    SelectedPipesCount = SelectedPipesCount + 1
                End If
            Else
                If oEnt.GetNetworkName = NetworkNameHold Then
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = oEnt
                    SelectedPipesCount = SelectedPipesCount + 1
                Else
                    ' The mixed-network message is shown at most once per pick, however many pipes
                    ' are rejected.
                    If IsMixedFlag = False Then


                        MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " & NetworkNameHold & " network have been selected")
                        IsMixedFlag = True
                    End If
                End If
            End If
        Next

        MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

    End Sub

    ''' <summary>
    ''' Does the same on-screen pick as ActiveXSSGet through the managed Editor API, then updates
    ''' the count label and the list highlight. A cancelled or failed prompt leaves the selection
    ''' empty and the label unchanged.
    ''' </summary>
    Public Sub ssGetFilter()
        Dim IsMixedFlag As Boolean = False
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ReDim SelectedPipes(0)
        SelectedPipesCount = 0

        ' Create TypedValue array to define filter criteria
        Dim acTypValAr(0) As TypedValue
        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "AECC_PIPE"), 0)

        Dim acSelFtr As New SelectionFilter(acTypValAr)
        Dim acSSPrompt As New PromptSelectionOptions()

        acSSPrompt.MessageForAdding = "Select Pipes:"
        ' Duplicates are allowed in the prompt, and the ids are made distinct below so a pipe
        ' picked twice is counted once.
        acSSPrompt.AllowDuplicates = True

        Dim acSSPromptRes As PromptSelectionResult _
            = ed.GetSelection(acSSPrompt, acSelFtr)
        ' Do nothing if selection is unsuccessful
        If acSSPromptRes.Status = PromptStatus.OK Then
            Dim ids() As ObjectId = acSSPromptRes.Value.GetObjectIds().ToList.Distinct.ToArray


            Dim NetworkNameHold As String

            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

            ' The transaction only reads objects. It is never committed, so disposing it at the
            ' end of the Using block changes nothing in the drawing.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction

                For Each id In ids

                    'Get AECC_PIPE
                    Dim oEnt As AeccPipe = DirectCast(tm.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True), Autodesk.AutoCAD.DatabaseServices.Entity).AcadObject

                    ' Process Entity to selection set and is same network
                    If SelectedPipesCount = 0 Then
                        NetworkNameHold = oEnt.GetNetworkName
                        If NetworkNameHold <> "" Then
                            cboNetworks.Text = NetworkNameHold
                            ProcessNetworkChange()
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = oEnt
                            SelectedPipesCount = SelectedPipesCount + 1
                        End If
                    Else
                        If oEnt.GetNetworkName = NetworkNameHold Then
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = oEnt
                            SelectedPipesCount = SelectedPipesCount + 1
                        Else
                            If IsMixedFlag = False Then
                                MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " & NetworkNameHold & " network have been selected")
                                IsMixedFlag = True
                            End If
                        End If
                    End If


                Next
            End Using

            lblCount.Text = SelectedPipesCount.ToString & " Pipes Selected"

            MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

        End If
    End Sub

    ''' <summary>
    ''' Highlights in lstPipes every entry whose name matches a selected pipe, comparing each
    ''' selected pipe against every list item. The previous suspend flag is restored rather than
    ''' cleared, so a caller that had already suspended events stays suspended.
    ''' </summary>
    Public Sub MakeSelectionOnPipesListMatchCurrentlySelectedPipes()

        ' Makes Sure that the pipes in the List are highlighted so they match the selected Pipe Array
        ' This changes when new pipes get selected on the drawing 

        Dim OldSuspendSetting As Boolean = SuspendEventFire
        SuspendEventFire = True
        lstPipes.SelectedItems.Clear()

        For i As Integer = 0 To SelectedPipesCount - 1
            Dim IsSelected As String = SelectedPipes(i).Name
            For j As Integer = 0 To lstPipes.Items.Count - 1
                If IsSelected = lstPipes.Items(j).ToString Then
                    lstPipes.SelectedIndices.Add(j)

                End If
            Next
        Next
        SuspendEventFire = OldSuspendSetting
    End Sub

    Private Sub cboSelectionMethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectionMethod.SelectedIndexChanged
        cboSelectionMethodSelectedIndexChanged()
        RaiseEvent SelectionChanged()
    End Sub

            ''' <summary>
            ''' Switches the tab to match the chosen method; combo item order must match tab page
            ''' order because the index is copied across. For "Select From List", GetListOfPipes
            ''' runs while the previous tab is still shown, so the pipes chosen by the previous
            ''' method become the highlighted list selection before the tab changes.
            ''' </summary>
            Private Sub cboSelectionMethodSelectedIndexChanged()
                Dim i, Index, J As Integer
                Dim strn As String

                If cboSelectionMethod.Text = "Select From List" Then


                    SuspendEventFire = True
                    lstPipes.SelectedItems.Clear()
                    Call GetListOfPipes()
                    For i = 0 To SelectedPipesCount - 1
                        strn = SelectedPipes(i).Name
                        For Index = 0 To lstPipes.Items.Count - 1
                            If strn = lstPipes.Items(Index).ToString Then
                                lstPipes.SelectedIndices.Add(Index)
                            End If
                        Next
                    Next
                    SuspendEventFire = False
                    TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
                Else
                    ' For "By Profile View", fills the alignment combo and selects the first
                    ' alignment and its first profile view. It then computes that view's pipes
                    ' into qGL_TempPipes.
                    If cboSelectionMethod.Text = "By Profile View" Then
                        TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex

                        Dim qL_Alignment As AeccAlignment
                        Dim qL_ProfileView As AeccProfileView

                        Dim IndexAlign As Integer = 0
                        Dim IndexProV As Integer = 0


                        cmbPV_Aign.Items.Clear()
                        For Each qL_Alignment In qGL_AlignmentLs
                            cmbPV_Aign.Items.Add(qL_Alignment.Name.ToString)
                        Next
                        ' With no alignment that has profile views, both profile-view lists are
                        ' left empty and nothing is computed.
                        If qGL_AlignmentLs.Count = 0 Then
                            qGL_ProfileViewLsLs.Clear()
                            cmbPV_ProfileV.Items.Clear()
                            Exit Sub
                        End If
                        ' Setting this index also runs the alignment combo handler, which fills
                        ' the profile-view combo. The lines below clear and refill the same lists.
                        cmbPV_Aign.SelectedIndex = IndexAlign

                        qGL_ProfileViewLsLs.Clear()
                        cmbPV_ProfileV.Items.Clear()
                        For Each qL_ProfileView In qGL_AlignmentLs.Item(IndexAlign).ProfileViews
                            qGL_ProfileViewLsLs.Add(qL_ProfileView)
                            cmbPV_ProfileV.Items.Add(qL_ProfileView.Name.ToString)
                        Next

                        ' Index 0 exists because qGL_AlignmentLs keeps only alignments with at
                        ' least one profile view.
                        cmbPV_ProfileV.SelectedIndex = IndexProV
                        qL_ProfileView = qGL_ProfileViewLsLs.Item(IndexProV)

                        qGL_TempPipes.Clear()
                        qGL_TempPipes = qF_SelectByAlignmentAndProfileView(qL_ProfileView)

                        Dim qL_PVSelection As New List(Of String)
                        For Each qL_Pipe As AeccPipe In qGL_TempPipes
                            qL_PVSelection.Add(qL_Pipe.Name)
                        Next

                    Else
                        TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
                    End If
                End If
            End Sub

    Private Sub lstAlignment2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlignment2.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub lstAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlignment.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub lstRun_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRun.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Refills the profile-view combo and list for the chosen alignment and selects its first view.
    ''' With no alignment chosen, both are left empty.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPV_Aign.SelectedIndexChanged
        Dim IndexAlign As Integer = cmbPV_Aign.SelectedIndex

        Dim qL_ProfileView As AeccProfileView
        qGL_ProfileViewLsLs.Clear()
        cmbPV_ProfileV.Items.Clear()
        If IndexAlign < 0 Then Exit Sub
        For Each qL_ProfileView In qGL_AlignmentLs.Item(IndexAlign).ProfileViews
            qGL_ProfileViewLsLs.Add(qL_ProfileView)
            cmbPV_ProfileV.Items.Add(qL_ProfileView.Name.ToString)
        Next
        cmbPV_ProfileV.SelectedIndex = 0
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPV_ProfileV.SelectedIndexChanged

        RaiseEvent SelectionChanged()

    End Sub

    ''' <summary>
    ''' Lets the user pick a profile view in the drawing, then selects its alignment and the view in
    ''' the two combos. A name not found gives an index of -1, which clears that combo's selection.
    ''' </summary>
    Private Sub cmdPickProfileView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickProfileView.Click

        Dim qL_ProfileView As AeccProfileView
        Dim qL_Alignment As AeccAlignment
        qF_PickPipeProfileAndHisAlignment(qL_ProfileView, qL_Alignment)
        If qL_ProfileView Is Nothing OrElse qL_Alignment Is Nothing Then Exit Sub
        Dim Index As Integer
        Index = cmbPV_Aign.Items.IndexOf(qL_Alignment.Name)
        ' Selecting the alignment refills cmbPV_ProfileV, so the view is looked up only after
        ' that.
        cmbPV_Aign.SelectedIndex = Index
        Index = cmbPV_ProfileV.Items.IndexOf(qL_ProfileView.Name)
        cmbPV_ProfileV.SelectedIndex = Index

    End Sub

    ''' <summary>
    ''' Forwards user changes to the pipe list, but ignores changes made while code has suspended
    ''' events.
    ''' </summary>
    Private Sub lstPipes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPipes.SelectedIndexChanged
        If SuspendEventFire = False Then
            RaiseEvent SelectionChanged()
        End If
    End Sub

    Private Sub cmdSelectFromPlan2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFromPlan2.Click
        RaiseEvent SelectFromPlan()
    End Sub


    Private Sub lstSavedSelection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSavedSelection.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Fills the shared Civil 3D and pipe application, document and database fields from ceApp.
    ''' Returns False, after a message, only when the Civil 3D application object is Nothing;
    ''' otherwise the active documents and databases are stored and True is returned.
    ''' </summary>
    Public Function qF_Civil3DAndPipesObtained() As Boolean

        Dim AcadSego As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        g_oPipe = ceApp.PipeCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            Return False

        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database

            g_oPipeDoc = g_oPipe.ActiveDocument
            g_oPipeDb = g_oPipe.ActiveDocument.Database
            Return True
        End If

    End Function

            ''' <summary>
            ''' Prompts until the user picks a profile view or ends the prompt, such as with Esc. A
            ''' picked object that is not a profile view gives a message and a new prompt. After a
            ''' view is found, the alignment that owns it is returned through q_Alignment; if none
            ''' matches, q_Alignment keeps the value passed in.
            ''' </summary>
            Public Sub qF_PickPipeProfileAndHisAlignment(ByRef q_ProfileView As AeccProfileView, ByRef q_Alignment As AeccAlignment)

                Dim qB_Picking As Boolean = True
                Dim qL_Entity As PromptEntityResult


                While qB_Picking = True

                    Try



                        qL_Entity = _
                            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbCrLf & _
                                                                                                    "Pick Pipe on ProfileVIew or Esc")
                        'Esc exit
                        If qL_Entity.Status = PromptStatus.OK = True Then
                            ' Objects of class "AeccDbGraphProfile" are treated as profile views;
                            ' the entity is turned into its COM object through the id's old
                            ' pointer.
                            If qL_Entity.ObjectId.ObjectClass.Name.ToString = "AeccDbGraphProfile" Then
                                q_ProfileView = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(qL_Entity.ObjectId.OldIdPtr)
                                ' The loop flag is cleared before the alignment search, so an
                                ' exception during the search shows a message and still ends the
                                ' loop.
                                qB_Picking = False


                                Dim qL_AlignmentLs As New List(Of AeccAlignment)
                                For Each qL_Alignment In qM_PickAndConvert.solleRen_GetAllAlignments()
                                    If qL_Alignment.ProfileViews.Count > 0 Then qL_AlignmentLs.Add(qL_Alignment)
                                Next

                                For Each qL_Alignment In qL_AlignmentLs
                                    Dim qL_View As AeccProfileView
                                    For Each qL_View In qL_Alignment.ProfileViews
                                        ' Views are matched by ObjectID across all alignments with
                                        ' profile views. If several match, the last one found
                                        ' wins.
                                        If q_ProfileView.ObjectID = qL_View.ObjectID Then q_Alignment = qL_Alignment
                                    Next
                                Next

                            Else
                                MsgBox("This is not a ProfileVIew" & vbCrLf & _
                                       "Please try again")
                            End If
                        Else
                            qB_Picking = False
                        End If
                    Catch ex As Exception
                        ' Any error is shown in full and the prompt repeats, unless a view was
                        ' already found.
                        MsgBox(ex.ToString)
                    End Try
                End While

            End Sub

End Class
