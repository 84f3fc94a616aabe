Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.Pipe

''' <summary>
''' Dialog that groups the selected pipes into runs by following flow direction. OK is enabled only
''' when the whole selection forms exactly one run.
''' </summary>
Public Class frmPipeEdit4SelectRun

    ''' <summary>
    ''' PipeNames and PipeIsLoaded are parallel arrays in SelectPipe item order, rebuilt on every
    ''' selection change. A name missing from PipeNames means the pipe is outside the selection.
    ''' </summary>
    Dim PipeNames() As String
    Dim PipeIsLoaded() As Boolean
    Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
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

    Dim oPipeEditForm As frmPipeEdit6

    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Dim TempSortOrder As Integer

    Public ReadOnly Property SelectedPipesNetwork() As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property
    Public ReadOnly Property SelectedPipesCount() As Integer
        Get
            Return SelectedPipesList.Count
        End Get
    End Property
    Public ReadOnly Property SelectedPipes() As ArrayList
        Get
            Return SelectedPipesList
        End Get
    End Property

    Public Property HelpTopic As String
    Sub New(ByVal hlpTopic As String)
        MyBase.New()
        InitializeComponent()
        Me.HelpTopic = hlpTopic
    End Sub

    Private WithEvents SelectPipe As New ceSelectPipe 'the proxy object for select -- not actually displayed
    ''' <summary>
    ''' Names passed during one upstream walk, so the walk does not step back onto a pipe it already
    ''' crossed. Every return from Get_Upstream_Pipe_Start replaces it with an empty list, so each
    ''' walk starts clean.
    ''' </summary>
    Dim PipesUsedWhileGoingUpstream As New ArrayList

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The edit dialog is modal and this form stays hidden meanwhile. A "SELECT" return code
        ' reshows this form modeless for a new pick; any other code closes it.
        Me.Hide()

        oPipeEditForm = New frmPipeEdit6(HelpTopic)
        oPipeEditForm.Selectform = Me
        ' Lets the hide take effect before the modal dialog opens.
        Application.DoEvents()
        Acad.ShowModalDialog(oPipeEditForm)

        If oPipeEditForm.ReturnCode = "SELECT" Then

            Acad.ShowModelessDialog(Me)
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
    ''' Drops the COM references and closes the edit dialog if one is still held.
    ''' </summary>
    Private Sub frmPipeEdit4SelectRun_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        doc = Nothing
        CurrentPipeNetwork = Nothing

        If oPipeEditForm IsNot Nothing Then
            oPipeEditForm.Close()
            oPipeEditForm.Dispose()
            oPipeEditForm = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The label only reserves the layout. The selection control takes its size, location and
    ''' anchor, and the label is hidden.
    ''' </summary>
    Private Sub MyLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblProxy.Visible = False

        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)

        If SelectedPipesList Is Nothing Then SelectedPipesList = New ArrayList

    End Sub
    Sub ForceSelectFromPlan()
        Dim sver As String = ceApp.AeccCOMApp.Application.Version
        Dim sCurrentVersion As String = GetVersionNumberFromString(sver)
        Dim NumericVersion As Double = sCurrentVersion
        ' Versions below 16 stop here without starting a selection.
        If NumericVersion < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Contoso Labs for more info.")
            Exit Sub
        End If
        Me.SelectPipe.ssGetFilter()
    End Sub

    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        Dim sver As String = ceApp.AeccCOMApp.Application.Version
        Dim sCurrentVersion As String = GetVersionNumberFromString(sver)
        Dim NumericVersion As Double = sCurrentVersion
        If NumericVersion < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Contoso Labs for more info.")
            Exit Sub
        End If

        ' The form is hidden while the user picks in the drawing, then the list is rebuilt from
        ' the new selection.
        Me.Hide()
        Application.DoEvents()
        Me.SelectPipe.ssGetFilter()
        Application.DoEvents()
        Me.Show()
        ListSelectedPipes()

    End Sub
    Private Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        'get the current selected active network (may have changed)
        Dim NetworkInUse As String
        NetworkInUse = SelectPipe.SelectedNetwork
        Dim PipeLoaded As Integer
        'Set the doc object for later processing
        'This should be updated before anything

        CatalogCriteriaDefinded = False

        NetworkPipeGUID = ""
        PipeCatalogDescription = ""
        PipeFamilytMaterial = ""
        DarcyWeisbachFactor = -1
        HazenWilliamsCoefficient = -1
        ManningCoefficient = -1

        Dim CurrentPipe As AeccPipe
        Dim CurrentDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = Nothing

        If CurrentDoc Is Nothing Then
            CurrentDoc = ceApp.PipeCOMApp.ActiveDocument
        End If

        ' The network is fetched again only when the selection names a non-empty network other
        ' than the current one.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = CurrentDoc.PipeNetworks.Item(NetworkInUse)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = CurrentDoc.PipeNetworks.Item(NetworkInUse)
        End If

        SelectPipe.GetListOfPipes()
        Dim i As Integer
        Dim y As Integer
        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New ArrayList
        Else
            SelectedPipesList.Clear()
        End If

        PipeLoaded = 0

        ' With an empty selection the arrays are left as they were, PipeLoaded stays 0, and OK is
        ' disabled with no error shown.
        If SelectPipe.Count > 0 Then
            y = SelectPipe.Count - 1
            TempSortOrder = 0
            ReDim PipeIsLoaded(y)
            ReDim PipeNames(y)

            'Initialize Parallel Arrays
            For i = 0 To y
                PipeIsLoaded(i) = False
                CurrentPipe = SelectPipe.Item(i)
                PipeNames(i) = CurrentPipe.Name
            Next

            'Find segment start point -- look at one pipe
            CurrentPipe = SelectPipe.Item(0)

            'Are there other pipes upstream that have not been loaded?
            'This will find the start point
            'if there is only one pipe in a segment, then this will still 
            'put the single Pipe into the ArrayList
            Do Until CurrentPipe Is Nothing

                Call Load_One_Pipe_Run(CurrentPipe)
                PipeLoaded += 1

                CurrentPipe = Find_A_Pipe_That_Has_Not_Been_Loaded()
                'when all pipes in the network have been loaded, then this is nothing

            Loop

        End If

        If PipeLoaded = 1 Then
            cmdOk.Enabled = True
            lblError.Visible = False

        ElseIf PipeLoaded = 0 Then
            cmdOk.Enabled = False
            lblError.Visible = False

        Else
            cmdOk.Enabled = False
            lblError.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Walks up to the start of the run, then down, adding each pipe as an indented line. The title
    ''' goes in front of the run's first line afterwards: the single pipe's name, or "first to last"
    ''' for several pipes, e.g. "P1 to P4".
    ''' </summary>
    Private Sub Load_One_Pipe_Run(ByVal CurrentPipe As AeccPipe)
        Dim A As Integer
        Dim SegmentTitle As String 'name = title when there is only one pipe

        Dim FirstPipe As AeccPipe = Get_Upstream_Pipe_Start(CurrentPipe)

        If FirstPipe Is Nothing Then
            MsgBox("Error - Unable to find Pipe Segment Start: " & CurrentPipe.Name)
            Exit Sub
        End If

        Dim CurrentLine As Integer = lstPipe.Items.Count
        SegmentTitle = FirstPipe.Name

        'Add all downstream pipes to the listbox and the Find the Pipe in the PipeNames() array, and check it off as loaded

        CurrentPipe = FirstPipe
        Do Until CurrentPipe Is Nothing

            ' The leading spaces are how the rename code tells pipe lines from title lines.
            lstPipe.Items.Add("     " & CurrentPipe.Name) 'add the pipe to the list
            SelectedPipesList.Add(CurrentPipe) 'add it to the arraylist of pipes
            A = Find_Index_From_Pipe_Name(CurrentPipe.Name) 'Find its index in the pipe name array
            PipeIsLoaded(A) = True 'mark it as loaded

            'Find the next pipe downstream
            Dim TempPipe As AeccPipe = Get_Next_Downstream_Pipe(CurrentPipe)
            If TempPipe Is Nothing Then
                If CurrentPipe.Name <> SegmentTitle Then
                    SegmentTitle = SegmentTitle & " to " & CurrentPipe.Name
                End If
            End If
            CurrentPipe = TempPipe
            'if this is nothing, it exits the do loop

        Loop

        'Add the segment title to the list
        lstPipe.Items.Insert(CurrentLine, SegmentTitle)

    End Sub

    ''' <summary>
    ''' Recursively follows a selected, not yet loaded pipe that flows into this pipe's upstream
    ''' structure. If several qualify, the last one in connection order is taken. Returns the pipe
    ''' itself when none is found.
    ''' </summary>
    Private Function Get_Upstream_Pipe_Start(ByVal CurrentPipe As AeccPipe) As AeccPipe

        Dim FoundNextUpStreamPipe As Boolean = False
        Dim ConnectedPipeDown As AeccPipe
        Dim ConnectedStructureUp As AeccStructure
        Dim p As Integer = 0
        Dim pCount As Integer = 0
        Dim NextUpStreamPipe As AeccPipe = Nothing
        Dim CurrentPipeStartStructure As AeccStructure

        'Get the StartStructure of the Current Pipe
        CurrentPipeStartStructure = PipeStartStructure(CurrentPipe)

        'Get the other pipes connected to that structure
        'if none, exit the function and return the CurrentPipe as the First
        If ConnectedPipesCount(CurrentPipeStartStructure, True) <= 1 Then
            ' Only the one pipe counts here, so it is the start of the run.
            PipesUsedWhileGoingUpstream = New ArrayList
            Return CurrentPipe
        End If

        If ConnectedPipesCount(CurrentPipeStartStructure, True) >= 2 Then
            'count how many pipes are connected.

            pCount = ConnectedPipesCount(CurrentPipeStartStructure, False)
            Do Until p >= pCount

                ConnectedPipeDown = ceStructure.ConnectedPipe(CurrentPipeStartStructure, p, CurrentPipeNetwork)
                ConnectedStructureUp = PipeEndStructure(ConnectedPipeDown)
                If ConnectedStructureUp IsNot Nothing Then 'we need to exclude anything that is in a different direction
                    If ConnectedStructureUp.ObjectID = CurrentPipeStartStructure.ObjectID And ConnectedPipeDown.ObjectID <> CurrentPipe.ObjectID Then 'it is correctly directed but ignore the current pipe
                        If Not Check_Pipe_Is_Loaded(ConnectedPipeDown) _
                                And Find_Index_From_Pipe_Name(ConnectedPipeDown.Name) <> -1 _
                                And Not PipesUsedWhileGoingUpstream.Contains(ConnectedPipeDown.Name) Then
                            'if the pipe is not loaded, and if it is one of the selected pipes (Check the name)
                            FoundNextUpStreamPipe = True
                            'Get the Connected Pipe that has a start structure that is theCurrentPipeStartStructure
                            NextUpStreamPipe = ConnectedPipeDown
                        End If
                    End If
                End If
                p += 1
            Loop

            If FoundNextUpStreamPipe = False Then
                'if none are found, exit the function and return the CurrentPipe as the First
                PipesUsedWhileGoingUpstream = New ArrayList
                Return CurrentPipe
            End If

            If FoundNextUpStreamPipe = True Then
                'if a connected pipe is found, then set the NextUpStreamPipe object to the first found pipe
                'call this function from that pipe -- recursive
                'How do you make sure you don't go into an endless loop - should not need to with structure direction so long as 
                'the user enters the data correctly.
                PipesUsedWhileGoingUpstream.Add(CurrentPipe.Name) 'Add the pipe name to the array list
                Dim TempPipe As AeccPipe = Get_Upstream_Pipe_Start(NextUpStreamPipe)
                PipesUsedWhileGoingUpstream = New ArrayList
                Return TempPipe
            End If

        End If

        'this should never be reached
        Return Nothing

    End Function
    ''' <summary>
    ''' With SelectedOnly, the result is one past the position of the last selected connected pipe,
    ''' not the number of selected pipes. For example, connections [unselected, selected] give 2. A
    ''' Nothing structure returns 0.
    ''' </summary>
    Private Function ConnectedPipesCount(ByVal myStructure As AeccStructure, ByVal SelectedOnly As Boolean) As Integer

        Dim ConnectedObject As Object
        Dim ConnectedPipe As AeccPipe

        Dim i As Integer
        Dim Count As Integer = 0
        If myStructure Is Nothing Then
            Count = 0
            Exit Function
        End If

        For i = 0 To myStructure.ConnectedPipesCount - 1
            Try
                ConnectedObject = ceStructure.ConnectedPipe(myStructure, i, CurrentPipeNetwork)
                If ConnectedObject IsNot Nothing Then

                    If SelectedOnly Then
                        'Find Selected Pipes
                        ConnectedPipe = ConnectedObject
                        If Find_Index_From_Pipe_Name(ConnectedPipe.Name) <> -1 Then
                            Count = i + 1
                        End If
                    Else
                        Count = i + 1 'if it is not selected only, then it doesn't matter
                    End If

                Else
                    ' A Nothing connection leaves the count unchanged.
                    ConnectedObject = 1
                End If
            Catch ex As InvalidCastException
                ' Ends the loop, so connections after the failing position are not counted.
                i = myStructure.ConnectedPipesCount
            Catch ex As ArgumentException
                i = myStructure.ConnectedPipesCount
            End Try

        Next

        Return Count

    End Function

    ''' <summary>
    ''' The upstream structure follows FlowDirection. For any direction other than StartToEnd the
    ''' pipe's end structure is used. Returns Nothing when that end has no structure.
    ''' </summary>
    Private Function PipeStartStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If myPipe.StartStructure IsNot Nothing Then
                Return myPipe.StartStructure
            End If
        Else
            If myPipe.EndStructure IsNot Nothing Then
                Return myPipe.EndStructure
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Mirror of PipeStartStructure: the downstream end according to FlowDirection.
    ''' </summary>
    Private Function PipeEndStructure(ByVal myPipe As AeccPipe) As AeccStructure
        If myPipe.FlowDirection = AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
            If myPipe.EndStructure IsNot Nothing Then
                Return myPipe.EndStructure
            End If
        Else
            If myPipe.StartStructure IsNot Nothing Then
                Return myPipe.StartStructure
            End If
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' Pipes outside the selection report False.
    ''' </summary>
    Private Function Check_Pipe_Is_Loaded(ByVal PipeToCheck As AeccPipe) As Boolean

        Dim PipeNameToFind As String = PipeToCheck.Name
        Dim PipeIndexNumber As Integer = Find_Index_From_Pipe_Name(PipeNameToFind)

        If PipeIndexNumber >= 0 Then
            If PipeIsLoaded(PipeIndexNumber) = False Then
                Return False
            Else
                Return True
            End If
        End If

        Return False

    End Function
    ''' <summary>
    ''' Returns the first unloaded pipe in array order, fetched again by name from the current
    ''' network. Nothing means every selected pipe is placed, which ends the loop in
    ''' ListSelectedPipes.
    ''' </summary>
    Private Function Find_A_Pipe_That_Has_Not_Been_Loaded() As AeccPipe
        Dim x As Integer
        Dim PipeName As String
        For x = LBound(PipeIsLoaded) To UBound(PipeIsLoaded)
            If PipeIsLoaded(x) = False Then
                PipeName = PipeNames(x)
                Dim Temp As AeccPipe
                Temp = CurrentPipeNetwork.Pipes.Item(PipeName)
                Return Temp
            End If
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Linear search returning the first match, or -1 when the name is absent. With duplicate names
    ''' only the first index is ever marked.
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
    ''' Returns the first selected, unloaded pipe whose upstream structure is this pipe's downstream
    ''' structure. Any other branch at that structure is left for a later run.
    ''' </summary>
    Private Function Get_Next_Downstream_Pipe(ByVal Pipe As AeccPipe) As AeccPipe

        Dim CurrentPipeEndStructure As AeccStructure
        Dim ConnectedPipeDown As AeccPipe
        Dim p As Integer

        CurrentPipeEndStructure = PipeEndStructure(Pipe)

        If CurrentPipeEndStructure Is Nothing Then
            Return Nothing
        End If

        'Get the other pipes connected to that structure
        'if only this pipe is connected, there is no next pipe downstream
        If ConnectedPipesCount(CurrentPipeEndStructure, True) = 1 Then
            Return Nothing
        End If

        For p = 0 To ConnectedPipesCount(CurrentPipeEndStructure, False) - 1
            ConnectedPipeDown = ceStructure.ConnectedPipe(CurrentPipeEndStructure, p, CurrentPipeNetwork)
            If PipeStartStructure(ConnectedPipeDown) IsNot Nothing Then
                If ConnectedPipeDown.ObjectID <> Pipe.ObjectID And PipeStartStructure(ConnectedPipeDown).ObjectID = CurrentPipeEndStructure.ObjectID Then
                    If Not Check_Pipe_Is_Loaded(ConnectedPipeDown) And Find_Index_From_Pipe_Name(ConnectedPipeDown.Name) <> -1 Then
                        'if the pipe is not loaded, and if it is one of the selected pipes (Check the name)
                        Return ConnectedPipeDown
                    End If
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Renames the listed pipes in list order as "RunName - (n)". The run name is prefilled from
    ''' the text before the first "-" in the first selected pipe's name, and only when that name
    ''' contains "-".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        'display a form asking us what name we want to use for the 
        'pipes.

        If SelectPipe.Count < 1 Then Exit Sub

        Dim frmPipeRename As New frmPipeEdit4RenamePipes
        Dim s() As String
        Dim ResultCode As DialogResult
        'Get the text from the selected pipe
        s = SelectPipe.Item(0).Name.Split("-")

        If UBound(s) > 0 Then
            frmPipeRename.txtRunName.Text = (s(0).Trim)
        End If
        ResultCode = Acad.ShowModalDialog(frmPipeRename)

        If ResultCode = Windows.Forms.DialogResult.OK Then
            Dim ListLine As Integer
            'Rename the pipes to follow the naming convention
            'Name of pipe will be "PipeName - (index)

            'rename all the old pipes with a temp name 
            'but scan for existing names and make sure that the temp renamed pipe does not
            'exist -- potential infinate loop here
            'get the starting index 
            Dim PipeIndex As Integer = CInt(frmPipeRename.txtIndex.Text)
            ' SortCount advances on every attempt, including names skipped because another pipe
            ' holds them. For example, with start index 1 and "Run - (2)" already taken elsewhere,
            ' the first two listed pipes become (1) and (3).
            Dim SortCount As Integer = 0

            'RENAME THE PIPES
            For ListLine = 0 To lstPipe.Items.Count - 1
                Dim TempString As String = lstPipe.Items(ListLine).ToString

                ' Only indented lines are pipe names; title lines are skipped.
                If Mid(TempString, 1, 4) = "    " Then
                    'currently rename pipes.
                    Dim FoundPipeName As Boolean = True
                    Do While FoundPipeName
                        TempString = TempString.Trim
                        Dim oldPipe As AeccPipe = CurrentPipeNetwork.Pipes.Item(TempString)
                        Dim i As Integer = PipeIndex + SortCount
                        Dim NewName As String = frmPipeRename.txtRunName.Text.Trim & " - (" & i.ToString & ")"
                        ' A pipe that already has the target name keeps it and uses up that
                        ' number.
                        If NewName = oldPipe.Name Then
                            FoundPipeName = False
                        Else
                            Try
                                Dim newPipe As AeccPipe = CurrentPipeNetwork.Pipes.Item(NewName)
                            Catch ex As ArgumentException
                                ' The lookup raising ArgumentException is treated as the name
                                ' being free.
                                oldPipe.Name = NewName
                                FoundPipeName = False
                            End Try
                        End If

                        ' Stops searching after more than 10000 attempts, leaving that pipe with
                        ' its old name.
                        If FoundPipeName = True And SortCount > 10000 Then
                            FoundPipeName = False
                        End If

                        SortCount = SortCount + 1
                    Loop
                End If
            Next

            ' Refreshes the selection control first, so the rebuilt list shows the new names.
            SelectPipe.ProcessNetworkChange()
            ListSelectedPipes()

        End If

    End Sub

    Private Sub cmdSaveSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim frm As New frmPipeEdit4SaveSelection
        Dim ResultCode As DialogResult

        ResultCode = Acad.ShowModalDialog(frm)

        If ResultCode = Windows.Forms.DialogResult.OK Then
            ' A blank or whitespace-only name saves nothing.
            If Trim(frm.txtSavedSelectionName.Text) = "" Then
                Exit Sub
            Else
                SelectPipe.SaveSelectionSet(Trim(frm.txtSavedSelectionName.Text))
            End If
        End If

    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click

        Dim frm As New frmPipeEdit4LoadSelection
        Dim ResultCode As DialogResult
        Dim i As Integer

        ' An Ignore result means delete. The dialog reopens with the refreshed list until any
        ' other result.
        Do

            frm.lstSavedSelections.Items.Clear()
            For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                frm.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(i).ToString)
            Next

            ResultCode = Acad.ShowModalDialog(frm)

            If ResultCode = Windows.Forms.DialogResult.Ignore Then
                'Delete the selection
                SelectPipe.DeleteSelectionSet(frm.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(frm.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While ResultCode = Windows.Forms.DialogResult.Ignore

        If ResultCode = Windows.Forms.DialogResult.OK Then
            ' Keeps the control's list in step with the chosen entry before loading it.
            SelectPipe.lstSavedSelection.SelectedIndex = frm.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(frm.lstSavedSelections.SelectedItem.ToString)
        End If

    End Sub

End Class
