' A pipe-picking window for a Civil 3D drawing that fills its lists from the active pipe network,
' lets the user choose pipes by list, alignment proximity, alignment assignment, run name, saved
' selection, profile view or on-screen pick, and exposes the result through Count, Item,
' ArrayOfPipes and SelectedNetwork. The window's Load fills the network combo, and
' ProcessNetworkChange sets PipeNetwork, which every selection path then reads. cboSelectionMethod
' and TabControl1 share indices, and GetListOfPipes picks its rule by the current tab's Name.
' Results are kept in SelectedPipes and SelectedPipesCount, and saved selections live on the pipes
' as "runname" xdata. Listeners are told of changes only by the argument-less SelectionChanged
' event.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports acApp =  Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk
Imports System.Linq
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports System.Collections.Generic


''' <summary>
''' SelectedPipesCount, not the array length, is the number of valid pipes: every reset does ReDim
''' SelectedPipes(0), so an empty selection still has one slot holding Nothing.
''' </summary>
Public Class ceSelectPipe
    ''' <summary>
    ''' Carries no data; listeners read Count, Item, ArrayOfPipes or SelectedNetwork after it fires.
    ''' Raised for network, method, list, alignment, run, saved-selection and profile-view changes.
    ''' </summary>
    Public Event SelectionChanged()

    ''' <summary>
    ''' Raised by both plan buttons; the drawing pick itself is done by ActiveXSSGet or ssGetFilter,
    ''' which are public.
    ''' </summary>
    Public Event SelectFromPlan()

    ''' <summary>
    ''' While True, lstPipes_SelectedIndexChanged stays silent, so bulk selection changes made in
    ''' code raise at most one SelectionChanged, fired by the caller afterwards.
    ''' </summary>
    Private SuspendEventFire As Boolean

    ''' <summary>
    ''' Set only in Load and only when at least one pipe network exists; the ProximityToAlign search
    ''' in GetListOfPipes reads its Sites and siteless alignments.
    ''' </summary>
    Private g_odocument As AeccDocument
    ''' <summary>
    ''' Set by FillPipeNetworks; ProcessNetworkChange looks networks up in it by name, so
    ''' FillPipeNetworks must run first.
    ''' </summary>
    Private PipeDoc As IAeccPipeDocument
    ''' <summary>
    ''' After FillPipeNetworks this is the last network in the document; ProcessNetworkChange then
    ''' replaces it with the network chosen in cboNetworks. Every selection rule and the xdata save,
    ''' load and delete methods work only on this network's pipes.
    ''' </summary>
    Private PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' Grown one slot at a time with ReDim Preserve as matches are found; Nothing until the first
    ''' reset, which makes Item fail before any selection has been made.
    ''' </summary>
    Private SelectedPipes() As AeccPipe
    Private SelectedPipesCount As Integer = 0
    ''' <summary>
    ''' Filled from solleRen_GetAllAlignments when the object is built, then cleared and refilled in
    ''' Load with only the alignments that have profile views. Its order matches cmbPV_Aign, so a
    ''' combo index is also an index into this list.
    ''' </summary>
    Public qGL_AlignmentLs As List(Of AeccAlignment) = qM_PickAndConvert.solleRen_GetAllAlignments
    ''' <summary>
    ''' Kept parallel to cmbPV_ProfileV: item i of the combo is the profile view at index i here,
    ''' which GetListOfPipes relies on.
    ''' </summary>
    Public qGL_ProfileViewLsLs As New List(Of AeccProfileView)
    ''' <summary>
    ''' Holds the pipes found by the last profile-view test; reassigned to the new list returned by
    ''' qF_SelectByAlignmentAndProfileView each time.
    ''' </summary>
    Public qGL_TempPipes As New List(Of AeccPipe)
    Public qGL_Flag As Boolean
    Public qGL_Flag1 As Boolean
    Public qGL_Flag2 As Boolean
    ''' <summary>
    ''' This and the five fields below are set only by qF_Civil3DAndPipesObtained.
    ''' </summary>
    Public g_oCivil3D As AeccApplication
    Public g_oCivil3DDoc As IAeccDocument
    Public g_oCivil3DDb As IAeccDatabase
    Public g_oPipe As AeccPipeApplication
    Public g_oPipeDoc As IAeccPipeDocument
    Public g_oPipeDb As IAeccPipeDatabase

    ''' <summary>
    ''' Maps a network name to the runs GetNetworkAsRuns built for it, so each network is split into
    ''' runs once per instance and reused when it is chosen again.
    ''' </summary>
    Public g_oPipeRunsProcessed As Dictionary(Of String, List(Of PipeRun))

    Public Sub New()
        InitializeComponent()

        ' Created before any network is processed because ProcessNetworkChange reads it on the
        ' first network change.
        g_oPipeRunsProcessed = New Dictionary(Of String, List(Of PipeRun))

    End Sub

    Private Sub ceSelectPipe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Rebuilt so that only alignments with at least one profile view remain; the By Profile
        ' View code needs each listed alignment to have a view at index 0.
        qGL_AlignmentLs.Clear()

        ' Passed ByRef to FillPipeNetworks and left holding the name of the last network added.
        Dim g_oPipeNetworkName As String
        For Each q_Alignment As AeccAlignment In qM_PickAndConvert.solleRen_GetAllAlignments
            If q_Alignment.ProfileViews.Count > 0 Then
                qGL_AlignmentLs.Add(q_Alignment)
            End If
        Next
        ' FillPipeNetworks only appends, so the combo is cleared here first.
        cboNetworks.Items.Clear()
        FillPipeNetworks(g_oPipeNetworkName)

        ' With no networks nothing else is set up: g_odocument stays Nothing and the alignment
        ' lists stay empty.
        If cboNetworks.Items.Count > 0 Then
            ' Moving from no selection to index 0 fires cboNetworks_SelectedIndexChanged, which
            ' already runs ProcessNetworkChange; the explicit call below then finds the network in
            ' g_oPipeRunsProcessed and only refills the lists.
            cboNetworks.SelectedIndex = 0
            cboSelectionMethod.SelectedIndex = 0
            Me.TabControl1.SelectedIndex = 3
            ProcessNetworkChange()

            g_odocument = ceApp.AeccCOMApp.ActiveDocument
            ' Site alignments are listed first, then siteless ones, in the same order in both list
            ' boxes; GetListOfPipes looks alignments up again by name in that same order.
            For Each Site As AeccSite In g_odocument.Sites
                For Each q_Alignment As AeccAlignment In Site.Alignments
                    lstAlignment.Items.Add(q_Alignment.Name)
                    lstAlignment2.Items.Add(q_Alignment.Name)
                Next
            Next

            For Each q_Alignment As AeccAlignment In g_odocument.AlignmentsSiteless
                lstAlignment.Items.Add(q_Alignment.Name)
                lstAlignment2.Items.Add(q_Alignment.Name)
            Next

            ' Called directly because the method combo may already have been at index 0, in which
            ' case its change handler would not fire.
            Call cboSelectionMethodSelectedIndexChanged()

            RaiseEvent SelectionChanged()
        End If



    End Sub


    ''' <summary>
    ''' Adds one combo item per network in index order, leaving PipeNetwork on the last one and
    ''' PipeNetworkName holding its name; with no networks, both keep their old values.
    ''' </summary>
    Public Sub FillPipeNetworks(ByRef PipeNetworkName As String)

        PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        Dim TotalPipeNetworks As Integer = PipeDoc.PipeNetworks.Count
        For i As Integer = 0 To TotalPipeNetworks - 1
            PipeNetwork = PipeDoc.PipeNetworks.Item(i)
            PipeNetworkName = PipeNetwork.Name
            cboNetworks.Items.Add(PipeNetworkName)
        Next

    End Sub

    ''' <summary>
    ''' Re-reads the runs for the newly chosen network before listeners are told of the change.
    ''' </summary>
    Private Sub cboNetworks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNetworks.SelectedIndexChanged
        ProcessNetworkChange()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Needs an item selected in cboNetworks, since the name is read from SelectedItem. The version
    ''' text goes through GetVersionNumberFromString and an implicit conversion to Double, which
    ''' throws if the extracted text is not numeric.
    ''' </summary>
    Public Sub ProcessNetworkChange()
        Dim PipeNetworkName As String
        Dim CivilVersion As String = ceApp.AeccCOMApp.Application.Version
        Dim ClVersion As String = GetVersionNumberFromString(CivilVersion)
        Dim dCivVer As Double = ClVersion
        PipeNetworkName = cboNetworks.SelectedItem.ToString
        ' The network is looked up by the name shown in the combo, so the combo must hold the
        ' names added by FillPipeNetworks.
        PipeNetwork = PipeDoc.PipeNetworks.Item(PipeNetworkName)
        ' populate the lsb with Run names
        lstRun.Items.Clear()

        'check if the user has already processed a given pipe network and if so use the last results to try
        If g_oPipeRunsProcessed.ContainsKey(PipeNetworkName) Then
            ' ContainsKey has already shown the key exists, so TryGetValue always fills the list
            ' here.
            Dim lsProcessedPipeRuns As List(Of PipeRun) = Nothing
            g_oPipeRunsProcessed.TryGetValue(PipeNetworkName, lsProcessedPipeRuns)
            ' The List overload only refills the lists; the String overload below also builds and
            ' caches the runs.
            ProcessPipeNetworkByElevations(lsProcessedPipeRuns)
        Else
            ProcessPipeNetworkByElevations(PipeNetworkName)
        End If

        ' If the box was checked, this fires chkSelectAll_CheckedChanged, which deselects every
        ' pipe and raises SelectionChanged; if it was already clear, nothing fires.
        chkSelectAll.Checked = False

    End Sub

    ''' <summary>
    ''' Adds to the cache with Add, which throws on a duplicate key, so this is called only for
    ''' networks not yet in g_oPipeRunsProcessed.
    ''' </summary>
    Private Sub ProcessPipeNetworkByElevations(ByVal CurrentPipeNetworkName As String)
        Dim lsProcessedPipeRuns As List(Of PipeRun) = PipeNetwork.GetNetworkAsRuns
        g_oPipeRunsProcessed.Add(CurrentPipeNetworkName, lsProcessedPipeRuns)
        Call FillPipeRuns(lsProcessedPipeRuns)


    End Sub

    Private Sub ProcessPipeNetworkByElevations(ByRef pipeRuns As List(Of PipeRun))

        ' populate the lists with Run names
        Call FillPipeRuns(pipeRuns)

    End Sub

    ''' <summary>
    ''' Clears lstPipes and lstSavedSelection but not lstRun, which the caller clears. Pipes are
    ''' listed run by run in each run's AeccPipeList order, and each run's name is set from its
    ''' first pipe every time the lists are rebuilt.
    ''' </summary>
    Private Sub FillPipeRuns(ByRef pipeRuns As List(Of PipeRun))
        Dim q_Pipe As AeccPipe
        lstPipes.Items.Clear()
        lstSavedSelection.Items.Clear()
        For Each q_PipeRun As PipeRun In pipeRuns

            q_PipeRun.SetPipeRunNameByFirstPipe()
            lstRun.Items.Add(q_PipeRun.PipeRunName)


            For Each q_SavedPipeRun As String In q_PipeRun.GetSavedPipeRunNames
                lstSavedSelection.Items.Add(q_SavedPipeRun)
            Next
            For Each q_Pipe In q_PipeRun.AeccPipeList
                lstPipes.Items.Add(q_Pipe.Name)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Selects or clears every pipe in one pass with events suspended, then raises a single
    ''' SelectionChanged instead of one per item.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged

        SuspendEventFire = True
        For i As Integer = 0 To lstPipes.Items.Count - 1
            lstPipes.SetSelected(i, chkSelectAll.Checked)
        Next

        SuspendEventFire = False
        RaiseEvent SelectionChanged()
    End Sub

    ReadOnly Property Count() As Integer
        Get
            Return SelectedPipesCount
        End Get
    End Property

    ''' <summary>
    ''' Only the upper bound is checked, so a negative index throws. With an empty selection UBound
    ''' is 0, and Item(0) returns the Nothing left in the reset slot.
    ''' </summary>
    Default ReadOnly Property Item(ByVal PipeIndex As Integer) As AeccPipe
        Get
            If PipeIndex <= UBound(SelectedPipes) Then
                Return SelectedPipes(PipeIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the array itself, whose length can be 1 when Count is 0, so callers should loop to
    ''' Count rather than to the array's length.
    ''' </summary>
    ReadOnly Property ArrayOfPipes() As AeccPipe()
        Get
            Return SelectedPipes
        End Get
    End Property

    ''' <summary>
    ''' Returns the combo's text, which ActiveXSSGet and ssGetFilter also set to the network of the
    ''' first picked pipe.
    ''' </summary>
    ReadOnly Property SelectedNetwork() As String
        Get
            Return cboNetworks.Text
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the selection by the rule of the current tab, matched on the tab's Name. The
    ''' SelectFromDrawing tab returns at once so pipes picked on screen are kept; every other path
    ''' first resets the selection to empty. A tab name not handled below leaves the selection
    ''' empty.
    ''' </summary>
    Public Sub GetListOfPipes()
        If TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "SelectFromDrawing" Then
            Exit Sub
        End If
        ReDim SelectedPipes(0)
        SelectedPipesCount = 0
        Dim q_PipeName As String
        Dim q_Pipe As AeccPipe
        Dim i As Integer
        Dim dblPipeStart() As Double
        Dim dblPipeEnd() As Double
        ReDim dblPipeStart(2)
        ReDim dblPipeEnd(2)
        Dim dblPntProjStartStation As Double
        Dim dblPntProjStartOffset As Double
        Dim dblPntProjEndStation As Double
        Dim dblPntProjEndOffset As Double
        Dim oSelectedAeccAlign As AeccAlignment = Nothing
        Dim dblOffsetDistance As Double
        ' Each selected list item is looked up by name in the current network, so list names must
        ' be pipe names of PipeNetwork.
        If TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "SelectFromList" Then
            'Return an array of the pipes selected from the list
            For i = 0 To lstPipes.SelectedItems.Count - 1
                q_PipeName = lstPipes.SelectedItems.Item(i).ToString
                q_Pipe = PipeNetwork.Pipes.Item(q_PipeName)
                ReDim Preserve SelectedPipes(SelectedPipesCount)
                SelectedPipes(SelectedPipesCount) = q_Pipe
                SelectedPipesCount += 1
            Next
        ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ProximityToAlign" Then
            'Return an array of the pipes whose endpoints are within
            'the given distance of the selected alignment

            Dim oSelectedSite As AeccSite
            Dim oAlign As AeccAlignment
            ' Text that is not numeric becomes -1, which fails the greater-than-zero test below,
            ' so no pipes are selected; for example "5" gives 5 and "abc" gives -1.
            If IsNumeric(Me.txtOffsetDistance.Text) Then
                dblOffsetDistance = Me.txtOffsetDistance.Text
            Else
                dblOffsetDistance = -1
            End If
            ' Site alignments are searched first and the last one with a matching name wins;
            ' siteless alignments are searched only when no site alignment matched.
            If Not (lstAlignment.SelectedItem Is Nothing) Then
                For Each oSelectedSite In g_odocument.Sites
                    For Each oAlign In oSelectedSite.Alignments
                        If oAlign.Name = lstAlignment.SelectedItem.ToString Then
                            oSelectedAeccAlign = oAlign
                        End If
                    Next
                Next

                'If no alignment was found on a site, we look at the siteless alignments
                If oSelectedAeccAlign Is Nothing Then

                    For Each oAlign In g_odocument.AlignmentsSiteless
                        If oAlign.Name = lstAlignment.SelectedItem.ToString Then
                            oSelectedAeccAlign = oAlign
                        End If
                    Next
                End If
            End If


            Dim q_Start As Double
            Dim q_End As Double
            Dim q_OffsetStartAbs As Double
            Dim q_OffsetEndAbs As Double
            If Not (oSelectedAeccAlign Is Nothing) And dblOffsetDistance > 0 Then
                For i = 0 To PipeNetwork.Pipes.Count - 1
                    q_Pipe = PipeNetwork.Pipes.Item(i)

                    ' Only X and Y of each end are projected; StationOffset returns each end's
                    ' signed offset from the alignment, and Z plays no part.
                    q_Pipe.StartPoint.GetPoint(dblPipeStart(0), dblPipeStart(1), dblPipeStart(2))
                    q_Pipe.EndPoint.GetPoint(dblPipeEnd(0), dblPipeEnd(1), dblPipeEnd(2))
                    oSelectedAeccAlign.StationOffset(dblPipeStart(0), dblPipeStart(1), dblPntProjStartStation, dblPntProjStartOffset)
                    oSelectedAeccAlign.StationOffset(dblPipeEnd(0), dblPipeEnd(1), dblPntProjEndStation, dblPntProjEndOffset)

                    ' Both ends must lie strictly inside the distance on either side. With a
                    ' distance of 5, offsets of -3 and 4 select the pipe, while -3 and 5 do not.
                    If Math.Abs(dblPntProjStartOffset) < dblOffsetDistance And Math.Abs(dblPntProjEndOffset) < dblOffsetDistance Then
                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                        SelectedPipes(SelectedPipesCount) = q_Pipe
                        SelectedPipesCount += 1
                    End If
                Next
            End If


        ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "AssignedToAlign" Then
            'Return an array of the pipes assigned to the selected alignment
            If Not (lstAlignment2.SelectedItem Is Nothing) Then

                For i = 0 To PipeNetwork.Pipes.Count - 1
                    q_Pipe = PipeNetwork.Pipes.Item(i)

                    ' Pipes with no alignment are skipped before their alignment's name is read.
                    If Not ((q_Pipe.Alignment Is Nothing)) Then
                        If q_Pipe.Alignment.Name = lstAlignment2.SelectedItem.ToString Then
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = q_Pipe
                            SelectedPipesCount += 1
                        End If
                    End If
                Next
            End If
        ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ByRunName" Then
            'Return an array of the pipes whose name starts with the selected run name
            If Not (lstRun.SelectedItem Is Nothing) Then
                'If the user selects a Run, then list the pipes in the runs
                Dim PipeRunName As String = lstRun.SelectedItem.ToString
                Dim q_PipeNameSplit() As String
                For i = 0 To PipeNetwork.Pipes.Count - 1
                    q_Pipe = PipeNetwork.Pipes.Item(i)
                    ' Only pipes whose name has at least one hyphen are candidates, and the text
                    ' before the first hyphen must equal the run name: "R1-3" splits to "R1" and
                    ' "3" and matches run "R1", while a bare "R1" has one part and is never
                    ' selected.
                    q_PipeNameSplit = q_Pipe.Name.Split("-"c)
                    If UBound(q_PipeNameSplit) > 0 Then
                        If q_PipeNameSplit(0) = PipeRunName Then

                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = q_Pipe
                            SelectedPipesCount += 1
                        End If
                    Else

                    End If
                Next
            End If

        ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "BySavedSelection" Then
            If Not (Me.lstSavedSelection.SelectedItem Is Nothing) Then
                Dim SelectedRunName As String = Me.lstSavedSelection.SelectedItem.ToString
                ' The selection is rebuilt from the pipes' "runname" xdata, not from the run
                ' lists.
                LoadSelectionSetInternal(SelectedRunName)
            End If

        ElseIf TabControl1.TabPages.Item(TabControl1.SelectedIndex).Name = "ByProfileView" Then

            ' If no profile view is chosen, the selection stays empty.
            ReDim SelectedPipes(0)
            qGL_TempPipes.Clear()
            SelectedPipesCount = 0
            If Me.cmbPV_ProfileV.SelectedIndex > -1 Then

                ' The combo index is used directly as an index into qGL_ProfileViewLsLs, which is
                ' filled in the same order as the combo.
                qGL_TempPipes = qF_SelectByAlignmentAndProfileView(qGL_ProfileViewLsLs.Item(Me.cmbPV_ProfileV.SelectedIndex))
                ' When no pipes are found this gives an empty array (upper bound -1), and Count
                ' becomes 0.
                ReDim SelectedPipes(qGL_TempPipes.Count - 1)
                For i = 0 To qGL_TempPipes.Count - 1
                    SelectedPipes(i) = qGL_TempPipes.Item(i)
                Next
                SelectedPipesCount = SelectedPipes.Length
            End If


        End If
    End Sub

    ''' <summary>
    ''' Scans every pipe in PipeNetwork for "runname" xdata. Index 0 of the returned values holds
    ''' the application name and index 1 the string written by SaveSelectionSet, so pipes with only
    ''' the application entry are skipped.
    ''' </summary>
    Private Sub LoadSelectionSetInternal(ByVal SelectedRunName As String)
        SelectedPipesCount = 0
        ReDim SelectedPipes(SelectedPipesCount)
        Dim q_Pipe As AeccPipe
        For i As Integer = 0 To PipeNetwork.Pipes.Count - 1
            q_Pipe = PipeNetwork.Pipes.Item(i)

            ' Declared with initializers inside the loop, so both are reset to Nothing for every
            ' pipe.
            Dim XdataTyped As Object = Nothing
            Dim XDataValue As Object = Nothing
            q_Pipe.GetXData("runname", XdataTyped, XDataValue)

            If Not (XDataValue Is Nothing) Then

                If UBound(XDataValue) > 0 Then
                    Dim myRunName As String
                    myRunName = XDataValue(1).ToString
                    If myRunName = SelectedRunName Then
                        ReDim Preserve SelectedPipes(SelectedPipesCount)
                        SelectedPipes(SelectedPipesCount) = q_Pipe
                        SelectedPipesCount += 1
                    End If
                End If


            End If
        Next

    End Sub

    ''' <summary>
    ''' LoadSelectionSet switches the selection method to "Select From List", looks at the xdata in all the pipes
    ''' in the network and selects the pipes whose "runname" matches the given name. 
    ''' </summary>
    ''' <param name="SelectedRunName"></param>
    ''' <remarks></remarks>
    Public Sub LoadSelectionSet(ByVal SelectedRunName As String)
        ' If this changes the method, its change handler first rebuilds the selection from the
        ' current tab; the next call then replaces that with the saved set.
        Me.cboSelectionMethod.Text = "Select From List"
        LoadSelectionSetInternal(SelectedRunName)
        ' Makes the list box show the loaded pipes with events suspended, so only the event below
        ' fires.
        MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' DeleteSelectionSet will look in the pipe network for any pipe with xdata "runname" set to the name to be deleted
    ''' and will clear that run name from the pipe
    ''' </summary>
    ''' <param name="DeleteName"></param>
    ''' <remarks></remarks>
    Public Sub DeleteSelectionSet(ByVal DeleteName As String)
        Dim PipeObject As AeccPipe
        Dim q_Pipe As AeccPipe
        Dim i As Integer
        ' An xdata list holding only the 1001 application-name entry removes that application's
        ' data from the pipe, which is how a saved name is cleared.
        Dim xDataTypes(0) As Short
        Dim xDataValues(0) As Object
        xDataTypes(0) = 1001
        xDataValues(0) = "runname"
        Dim XdataTyped As Object = Nothing
        Dim XDataValue As Object = Nothing
        Dim myRunName As String
        ' Clears only pipes whose saved name equals DeleteName; lstSavedSelection is left
        ' unchanged.
        For i = 0 To PipeNetwork.Pipes.Count - 1
            PipeObject = PipeNetwork.Pipes.Item(i)
            PipeObject.GetXData("runname", XdataTyped, XDataValue)
            If Not (XDataValue Is Nothing) Then
                If UBound(XDataValue) > 0 Then
                    myRunName = XDataValue(1).ToString
                    If myRunName = DeleteName Then
                        PipeObject.SetXData(xDataTypes, xDataValues)
                    End If
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' The SaveSelectionSet will look in the pipe network and clear the run name from any pipe that already has it.
    ''' Then it will write the run name to the currently selected pipes and add it to the list of saved selections. 
    ''' </summary>
    ''' <param name="SavedName">This is the name of the selection set</param>
    ''' <remarks></remarks>
    Public Sub SaveSelectionSet(ByVal SavedName As String)
        ' A pipe holds one "runname" value, so saving a name onto a pipe that already carries
        ' another name replaces it. For example, if P1 was saved as "A" and is selected when "B"
        ' is saved, P1 now carries "B", and "A" stays in lstSavedSelection even if no pipe has it
        ' any more.
        Dim PipeObject As AeccPipe
        Dim q_Pipe As AeccPipe
        Dim i As Integer
        Dim xDataTypes(0) As Short
        Dim xDataValues(0) As Object
        xDataTypes(0) = 1001
        xDataValues(0) = "runname"
        Dim XdataTyped As Object = Nothing
        Dim XDataValue As Object = Nothing
        Dim myRunName As String
        'First clear the saved selection in case it already exists
        For i = 0 To PipeNetwork.Pipes.Count - 1
            PipeObject = PipeNetwork.Pipes.Item(i)
            PipeObject.GetXData("runname", XdataTyped, XDataValue)
            If Not (XDataValue Is Nothing) Then
                If UBound(XDataValue) > 0 Then
                    myRunName = XDataValue(1).ToString
                    If myRunName = SavedName Then
                        PipeObject.SetXData(xDataTypes, xDataValues)
                    End If
                End If
            End If
        Next

        ' Code 1001 is the registered application name and 1000 the string value;
        ' LoadSelectionSetInternal reads that string back at index 1.
        xDataTypes = New Short(1) {}
        xDataValues = New Object(1) {}

        xDataTypes(0) = 1001
        xDataValues(0) = "runname"
        xDataTypes(1) = 1000
        xDataValues(1) = SavedName
        For i = 0 To SelectedPipesCount - 1
            PipeObject = SelectedPipes(i)
            PipeObject.SetXData(xDataTypes, xDataValues)
        Next
        ' The list gets the name only if it is not already there, so resaving an existing name
        ' adds no duplicate.
        Dim FoundValue As Boolean = False
        For i = 0 To lstSavedSelection.Items.Count - 1
            If lstSavedSelection.Items(i).ToString = SavedName Then
                FoundValue = True
            End If
        Next
        If FoundValue = False Then
            lstSavedSelection.Items.Add(SavedName)
        End If
    End Sub
    Private Sub cmdSelectFromPlan_Click(sender As Object, e As EventArgs) Handles cmdSelectFromPlan.Click
        RaiseEvent SelectFromPlan()

    End Sub

    ''' <summary>
    ''' Uses the COM selection API with a filter of group code 0 (entity type) equal to "AECC_PIPE",
    ''' so only pipe entities can be picked.
    ''' </summary>
    Public Sub ActiveXSSGet()
        Dim ErrorFlag As Boolean = False
        Dim PipeNetworkName As String
        Dim oDoc As Autodesk.AutoCAD.Interop.AcadDocument
        Dim oSS As Autodesk.AutoCAD.Interop.AcadSelectionSet
        Dim oAcadApplication As Autodesk.AutoCAD.Interop.AcadApplication


        Dim nI As Short
        Dim nT(0) As Short
        Dim vD(0)
        Dim j As Integer
        nI = 0
        nT(0) = nI
        vD(0) = "AECC_PIPE"
        oAcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        oDoc = oAcadApplication.ActiveDocument
        Try
            ' A selection set named "pipes" left from an earlier call would make Add fail, so it
            ' is deleted first; the exception raised when it does not exist is ignored.
            oDoc.SelectionSets("pipes").Delete()
        Catch ex As Exception

        End Try
        oSS = oDoc.SelectionSets.Add("pipes")
        oSS.SelectOnScreen(nT, vD)
        ReDim SelectedPipes(0)
        SelectedPipesCount = 0
        Dim SelectedPipe As AeccPipe

        ' The first pipe with a known network sets the network for the whole pick; if
        ' GetNetworkName returns an empty string, the count stays 0 and the next pipe is treated
        ' as the first.
        For j = 0 To oSS.Count - 1
            SelectedPipe = oSS.Item(j)
            If SelectedPipesCount = 0 Then
                PipeNetworkName = cePipe.GetNetworkName(SelectedPipe)
                If PipeNetworkName <> "" Then
                    ' Setting the text moves the combo to that network, which can fire its change
                    ' handler; ProcessNetworkChange then makes PipeNetwork and the lists match it.
                    cboNetworks.Text = PipeNetworkName
                    ProcessNetworkChange()
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = SelectedPipe
                    SelectedPipesCount += 1
                End If
            Else
                'check if the pipe is on the same network
                If cePipe.GetNetworkName(SelectedPipe) = PipeNetworkName Then
                    ReDim Preserve SelectedPipes(SelectedPipesCount)
                    SelectedPipes(SelectedPipesCount) = SelectedPipe
                    SelectedPipesCount += 1
                Else

                    ' Pipes from other networks are dropped, and the message is shown once per
                    ' pick however many are dropped.
                    If ErrorFlag = False Then
                        MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " + PipeNetworkName + " network have been selected")
                        ErrorFlag = True
                    End If
                End If
            End If
        Next
        Call MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
    End Sub

    ''' <summary>
    ''' Does the same pick through the managed editor. Duplicate picks are allowed at the prompt and
    ''' removed by Distinct before processing. When the prompt is cancelled, the selection is left
    ''' empty and neither the count label nor lstPipes is updated.
    ''' </summary>
    Public Sub ssGetFilter()
        Dim ErrorFlag As Boolean = False

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.ApplicationServices.Document = Core.Application.DocumentManager.MdiActiveDocument

        ReDim SelectedPipes(0)
        SelectedPipesCount = 0

        Dim filterlist As Autodesk.AutoCAD.DatabaseServices.TypedValue() = New Autodesk.AutoCAD.DatabaseServices.TypedValue() _
        {New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_PIPE")}

        Dim sf As SelectionFilter = New SelectionFilter(filterlist)
        Dim pso As PromptSelectionOptions = New PromptSelectionOptions()
        pso.MessageForAdding = "Select Pipes:"
        pso.AllowDuplicates = True

        Dim prSelection As PromptSelectionResult = ed.GetSelection(pso, sf)

        If prSelection.Status = PromptStatus.OK Then

            Dim SelSet As SelectionSet = prSelection.Value

            Dim EntityIDs As List(Of ObjectId) = SelSet.GetObjectIds.ToList

            Dim acOjectIDList As ObjectId() = EntityIDs.Distinct.ToArray

            Dim acCurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            Dim myTM As Autodesk.AutoCAD.DatabaseServices.TransactionManager
            myTM = acCurDb.TransactionManager

            Dim SelectedEntity As ObjectId
            Dim SelectedPipe As AeccPipe
            Dim PipeNetworkNameSt As String

            Using myTrans As Transaction = myTM.StartTransaction
                For Each SelectedEntity In acOjectIDList
                    Dim obj As Entity
                    ' Opened for read inside the transaction (erased objects included), and its
                    ' COM object is used as the AeccPipe, so the same network checks as
                    ' ActiveXSSGet apply.
                    obj = CType(myTM.GetObject(SelectedEntity, OpenMode.ForRead, True), Entity)
                    SelectedPipe = obj.AcadObject

                    If SelectedPipesCount = 0 Then
                        PipeNetworkNameSt = cePipe.GetNetworkName(SelectedPipe)
                        If PipeNetworkNameSt <> "" Then
                            cboNetworks.Text = PipeNetworkNameSt
                            ProcessNetworkChange()
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = SelectedPipe
                            SelectedPipesCount += 1
                        End If
                    Else
                        'check if the pipe is on the same network
                        If cePipe.GetNetworkName(SelectedPipe) = PipeNetworkNameSt Then
                            ReDim Preserve SelectedPipes(SelectedPipesCount)
                            SelectedPipes(SelectedPipesCount) = SelectedPipe
                            SelectedPipesCount += 1
                        Else

                            If ErrorFlag = False Then
                                MsgBox("Cross Network Selection Not Allowed. The pipes selected were not all in the same pipe network. Only pipes in the " + PipeNetworkNameSt + " network have been selected")
                                ErrorFlag = True
                            End If
                        End If
                    End If


                Next
            End Using
            ' The label shows the pipes kept after pipes from other networks are dropped, not the
            ' number picked.
            LblCount.Text = SelectedPipesCount.ToString + " Pipes Selected"
            MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
        End If
    End Sub


    ''' <summary>
    ''' MakeSelectionOnPipesListMatchCurrentlySelectedPipes will check all the pipes in the structure that is 
    ''' holding selected pipes information "SelectedPipes" and will then check the listbox "Pipes" and select
    ''' the items with the same names. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeSelectionOnPipesListMatchCurrentlySelectedPipes()
        Dim q_PipeName As String
        Dim j As Integer
        Dim i As Integer
        Dim SaveFlag As Boolean = SuspendEventFire
        SuspendEventFire = True
        lstPipes.SelectedItems.Clear()

        For j = 0 To SelectedPipesCount - 1
            q_PipeName = SelectedPipes(j).Name
            For i = 0 To lstPipes.Items.Count - 1
                If q_PipeName = lstPipes.Items.Item(i).ToString Then
                    lstPipes.SelectedIndices.Add(i)
                End If
            Next
        Next
        SuspendEventFire = SaveFlag
    End Sub
    Private Sub cboSelectionMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectionMethod.SelectedIndexChanged

        Call cboSelectionMethodSelectedIndexChanged()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' The method combo and TabControl1 share indices, so each method shows the tab with the same
    ''' index. For "Select From List", GetListOfPipes runs before the tab switches, so the pipes
    ''' chosen by the previous method's tab become the list selection; if that tab was
    ''' SelectFromDrawing, the drawing pick is kept.
    ''' </summary>
    Private Sub cboSelectionMethodSelectedIndexChanged()

        If cboSelectionMethod.Text = "Select From List" Then
            SuspendEventFire = True
            Dim q_PipeName As String
            Dim j As Integer
            Dim i As Integer
            lstPipes.SelectedItems.Clear()

            Call GetListOfPipes()

            For j = 0 To SelectedPipesCount - 1
                q_PipeName = SelectedPipes(j).Name
                For i = 0 To lstPipes.Items.Count - 1
                    If q_PipeName = lstPipes.Items.Item(i).ToString Then
                        lstPipes.SelectedIndices.Add(i)
                    End If
                Next
            Next

            SuspendEventFire = False
            Me.TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex

        ElseIf cboSelectionMethod.Text = "By Profile View" Then
            Dim i As Integer = 0
            Dim j As Integer = 0

            Me.TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex

            cmbPV_Aign.Items.Clear()
            For Each q_Alignment As AeccAlignment In qGL_AlignmentLs
                cmbPV_Aign.Items.Add(q_Alignment.Name.ToString)
            Next

            ' With no alignment that has a profile view, both profile-view stores are emptied and
            ' no test is run.
            If qGL_AlignmentLs.Count = 0 Then
                qGL_ProfileViewLsLs.Clear()
                cmbPV_ProfileV.Items.Clear()
                Exit Sub
            End If

            cmbPV_Aign.SelectedIndex = i

            qGL_ProfileViewLsLs.Clear()
            cmbPV_ProfileV.Items.Clear()
            For Each q_View As AeccProfileView In qGL_AlignmentLs.Item(i).ProfileViews
                qGL_ProfileViewLsLs.Add(q_View)
                cmbPV_ProfileV.Items.Add(q_View.Name.ToString)

            Next
            ' Safe to pick index 0 because Load kept only alignments with at least one profile
            ' view; this fires ComboBox2_SelectedIndexChanged and so SelectionChanged.
            cmbPV_ProfileV.SelectedIndex = j
            Dim q_ProfileView As AeccProfileView
            q_ProfileView = qGL_ProfileViewLsLs.Item(j)
            qGL_TempPipes.Clear()
            qGL_TempPipes = qF_SelectByAlignmentAndProfileView(q_ProfileView)
            Dim q_PipeNameLs As New List(Of String)
            For Each q_pipe As AeccPipe In qGL_TempPipes
                q_PipeNameLs.Add(q_pipe.Name)
            Next

        Else
            Me.TabControl1.SelectedIndex = cboSelectionMethod.SelectedIndex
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
    ''' Runs whenever the alignment combo changes. A cleared combo gives index -1 and leaves the
    ''' profile-view lists empty; otherwise the index is read into qGL_AlignmentLs, whose order the
    ''' combo shares, and the first view is chosen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPV_Aign.SelectedIndexChanged
        Dim q_ProfileView As AeccProfileView
        Dim j As Integer = 0
        Dim i As Integer = cmbPV_Aign.SelectedIndex

        qGL_ProfileViewLsLs.Clear()
        cmbPV_ProfileV.Items.Clear()
        If i < 0 Then Exit Sub
        For Each q_ProfileView In qGL_AlignmentLs.Item(i).ProfileViews
            qGL_ProfileViewLsLs.Add(q_ProfileView)
            cmbPV_ProfileV.Items.Add(q_ProfileView.Name.ToString)
        Next
        cmbPV_ProfileV.SelectedIndex = j

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPV_ProfileV.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub


    ''' <summary>
    ''' The alignment is chosen first so its views are loaded into cmbPV_ProfileV before the picked
    ''' view's name is looked up there. A name not in a combo gives IndexOf -1, which clears that
    ''' combo's selection.
    ''' </summary>
    Private Sub cmdPickProfileView_Click(sender As Object, e As EventArgs) Handles cmdPickProfileView.Click
        Dim q_ProfileView As AeccProfileView
        Dim q_Alginment As AeccAlignment
        qF_PickPipeProfileAndHisAlignment(q_ProfileView, q_Alginment)
        If q_ProfileView Is Nothing OrElse q_Alginment Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer = cmbPV_Aign.Items.IndexOf(q_Alginment.Name)
        cmbPV_Aign.SelectedIndex = cmbPV_Aign.Items.IndexOf(q_Alginment.Name)
        Dim j As Integer = cmbPV_ProfileV.Items.IndexOf(q_ProfileView.Name)
        cmbPV_ProfileV.SelectedIndex = cmbPV_ProfileV.Items.IndexOf(q_ProfileView.Name)
    End Sub

    ''' <summary>
    ''' Ignored while SuspendEventFire is set, so selections made in code do not notify listeners.
    ''' </summary>
    Private Sub lstPipes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPipes.SelectedIndexChanged
        If SuspendEventFire = False Then
            RaiseEvent SelectionChanged()
        End If
    End Sub

    Private Sub cmdSelectFromPlan2_Click(sender As Object, e As EventArgs) Handles cmdSelectFromPlan2.Click
        RaiseEvent SelectFromPlan()
    End Sub

    Private Sub lstSavedSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSavedSelection.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Returns False only when the Civil 3D COM application is missing; the pipe application is not
    ''' checked before its document and database are read.
    ''' </summary>
    Public Function qF_Civil3DAndPipesObtained() As Boolean
        Dim oAcadApplication As Autodesk.AutoCAD.Interop.AcadApplication
        oAcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        'Get the Civil 3D Application (Note: not as a new instance)
        g_oCivil3D = ceApp.AeccCOMApp
        g_oPipe = ceApp.PipeCOMApp
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            qF_Civil3DAndPipesObtained = False
            Exit Function
        End If

        ' Get the current document.
        g_oCivil3DDoc = g_oCivil3D.ActiveDocument
        g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database

        g_oPipeDoc = g_oPipe.ActiveDocument
        g_oPipeDb = g_oPipe.ActiveDocument.Database


        qF_Civil3DAndPipesObtained = True
    End Function

    ''' <summary>
    ''' Gathers every profile-view network part in the drawing, keeps those whose model part is a
    ''' pipe of the current network, and takes their COM objects. Each kept part counts if its
    ''' lower-left or upper-right corner lies inside the view's bounding box, with X tested
    ''' inclusively and Y strictly. With a view box of (0,0)-(100,50), a part from (90,10) to
    ''' (120,20) counts, since its lower-left corner is inside.
    ''' </summary>
    Public Function qF_SelectByAlignmentAndProfileView(ByVal q_ProfileView As AeccProfileView) As List(Of AeccPipe)
        Dim q_PipeLs As New List(Of AeccPipe)

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim filterlist As Autodesk.AutoCAD.DatabaseServices.TypedValue() = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0) {}
        filterlist.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_GRAPH_PROFILE_NETWORK_PART"), 0)

        Dim sf As SelectionFilter = New SelectionFilter(filterlist)

        Dim prSelection As PromptSelectionResult = ed.SelectAll(sf)

        If prSelection.Status = PromptStatus.OK Then
            Dim SelSet As SelectionSet = prSelection.Value
            Dim GraphProfileNetworkPartLsLs As New List(Of AeccGraphProfileNetworkPart)
            Dim acOjectIDColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            acOjectIDColl = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

            acOjectIDColl = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(SelSet.GetObjectIds)

            Dim ProfileNetworkPartID As ObjectId = acOjectIDColl.Item(0)

            ' The transaction is only read from and is ended by Using without a commit.
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                For Each entId As ObjectId In acOjectIDColl

                    Dim ProfileViewPartObj As Autodesk.Civil.DatabaseServices.ProfileViewPart = TryCast(entId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart)
                    Dim ModelPartObj As ObjectId = ProfileViewPartObj.ModelPartId
                    Dim PipeObj As Autodesk.Civil.DatabaseServices.Pipe = TryCast(ModelPartObj.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)
                    ' Parts whose model part is not a pipe, such as structures, give Nothing from
                    ' TryCast and are skipped.
                    If PipeObj IsNot Nothing Then
                        If PipeObj.NetworkName = PipeNetwork.Name Then
                            Dim aecNetwork As AeccGraphProfileNetworkPart = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CType(entId.OldIdPtr, Long)), AeccGraphProfileNetworkPart)
                            GraphProfileNetworkPartLsLs.Add(aecNetwork)
                        End If
                    End If
                Next
            End Using
            Dim pLowerLeft As Object
            Dim pUpperRight As Object
            pLowerLeft = Nothing
            pUpperRight = Nothing

            Dim Rect1 As Array
            Dim Rect2 As Array

            Dim Rect3 As Array

            q_ProfileView.GetBoundingBox(pLowerLeft, pUpperRight)
            Rect1 = pLowerLeft
            Rect2 = pUpperRight

            'Look through all the pipes
            For Each page_pNetworkPart As AeccGraphProfileNetworkPart In GraphProfileNetworkPartLsLs
                Dim PipeLowerLeft As Object
                Dim PipeUpperRight As Object
                PipeLowerLeft = Nothing
                PipeUpperRight = Nothing
                page_pNetworkPart.GetBoundingBox(PipeLowerLeft, PipeUpperRight)
                Rect3 = PipeLowerLeft
                Dim Rect4 As Array = PipeUpperRight

                'Check to see if a corner of the pipe is inside the rectangle of the profile view
                If ((Rect1(0) <= Rect3(0) And Rect3(0) <= Rect2(0)) And (Rect1(1) < Rect3(1) And Rect3(1) < Rect2(1))) Or ((Rect1(0) <= Rect4(0) And Rect4(0) <= Rect2(0)) And (Rect1(1) < Rect4(1) And Rect4(1) < Rect2(1))) Then
                    ' Graph parts carry only a name, so they are matched back to pipes by name
                    ' within the current network.
                    For Each myPipeNetworkPart As AeccPipe In PipeNetwork.Pipes
                        If page_pNetworkPart.Name = myPipeNetworkPart.Name Then
                            q_PipeLs.Add(myPipeNetworkPart)
                        End If
                    Next
                End If
            Next
        End If
        Return q_PipeLs
    End Function

    ''' <summary>
    ''' Prompts until the user picks an entity of class AeccDbGraphProfile (a profile view) or
    ''' leaves the prompt; other entities get a message and a new prompt. The alignment returned is
    ''' the one whose ProfileViews contain a view with the same ObjectID. On cancel, or if no
    ''' alignment owns the view, the ByRef arguments stay as passed and the caller exits on Nothing.
    ''' </summary>
    Public Sub qF_PickPipeProfileAndHisAlignment(ByRef q_ProfileView As AeccProfileView, ByRef q_Alignment As AeccAlignment)
        Dim q_Pipe As AeccPipe
        Dim q_Pipe_Prop As AeccPartData
        Dim q_acadEntLoop As PromptEntityResult
        Dim q_ArrayObj As Object
        Dim q_Object As Object
        Dim q_entRes As PromptEntityResult
        Dim q_alyId As ObjectId
        Dim q_Entity As Entity

        Dim q_acadEnt As Object
        Dim Flag As Boolean = True


        While Flag = True
            Try
                q_acadEntLoop = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf + "Pick Pipe on ProfileVIew or Esc")
                If q_acadEntLoop.Status = PromptStatus.OK Then
                    If q_acadEntLoop.ObjectId.ObjectClass.Name.ToString = "AeccDbGraphProfile" Then
                        q_ProfileView = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CType(q_acadEntLoop.ObjectId.OldIdPtr, Long)), AeccProfileView)
                        Flag = False

                        Dim q_AlignmentLs As New List(Of AeccAlignment)
                        For Each q_Align As AeccAlignment In qM_PickAndConvert.solleRen_GetAllAlignments
                            If q_Align.ProfileViews.Count > 0 Then
                                q_AlignmentLs.Add(q_Align)
                            End If
                        Next

                        For Each q_Alignment0 As AeccAlignment In q_AlignmentLs
                            For Each q_ProfileView0 As AeccProfileView In q_Alignment0.ProfileViews
                                If q_ProfileView.ObjectID = q_ProfileView0.ObjectID Then
                                    q_Alignment = q_Alignment0
                                End If
                            Next
                        Next


                    Else
                        MsgBox("This is not a ProfileVIew" + vbCrLf + "Please try again")
                    End If
                Else
                    Flag = False
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End While
    End Sub

End Class
