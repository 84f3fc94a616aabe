' Partial form logic that lists pipe runs in the lstPipe ListView, renames the listed pipes in
' sequence, saves and loads named pipe selections, and matches a pipe to a part family and size.
' FillPipeListView rebuilds the list from qGL_ListOfPipeRuns and recurses through
' AddPipeRunPipesToListView into attached upstream runs, filling SelectedPipesList,
' qGL_SelectedPipes, PipeNames and LastPipesInRun on the way. Checking a branch pipe's box in
' lstPipe_ItemChecked attaches or detaches an upstream run and then rebuilds the whole list.
' ShouldHideCheckBox is held False during every programmatic rebuild so the ItemChecked handler
' ignores the checks the code itself sets.
Imports Autodesk.AutoCAD.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Runtime.InteropServices


Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pipes currently shown in the list, in the order AddPipeRunPipesToListView visits them;
    ''' cleared and refilled on every rebuild.
    ''' </summary>
    Public qGL_SelectedPipes As List(Of PipeRunPipe)
    ''' <summary>
    ''' Names of every listed pipe, refilled alongside qGL_SelectedPipes.
    ''' </summary>
    Private PipeNames As List(Of String)

    ''' <summary>
    ''' Network whose Pipes collection cmdRename_Click uses to look up pipes by name and to test
    ''' whether a new name is taken.
    ''' </summary>
    Private CurrentPipeNetwork As AeccPipeNetwork
    ''' <summary>
    ''' Last pipe of each top-level run shown, one entry per run header row.
    ''' </summary>
    Public LastPipesInRun As List(Of PipeRunPipe)


    ''' <summary>
    ''' Mask for the state-image bits of a ListView item; writing 0 into these bits removes the
    ''' checkbox image for that item.
    ''' </summary>
    Const LVIS_STATEIMAGEMASK As Integer = &HF000

    ''' <summary>
    ''' ListView set-item message, sent by HideCheckBox with an LVITEM.
    ''' </summary>
    Const LVM_SETITEM As Integer = &H1000 + 76


    ''' <summary>
    ''' Sequential managed copy of the native ListView item record passed with LVM_SETITEM;
    ''' HideCheckBox sets only iItem, mask, stateMask and state.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)>
    Private Structure LVITEM
        Public mask As Int32
        Public iItem As Int32
        Public iSubItem As Int32
        Public state As Int32
        Public stateMask As Int32
        <MarshalAs(UnmanagedType.LPTStr)>
        Public lpszText As String
        Public cchTextMax As Int32
        Public iImage As Int32
        Public lParam As IntPtr
    End Structure

    ''' <summary>
    ''' Rebuilds lstPipe from scratch: for each run flagged IncludeAsDownStreamPipeRun it adds a
    ''' header row named from the run's pipe range, with its checkbox hidden, followed by the run's
    ''' pipes. NumberOfStraightRuns is only added to, so the caller must pass a starting value
    ''' (usually 0). Any exception is shown in a message box and leaves the list partly filled.
    ''' </summary>
    Private Sub FillPipeListView(ByRef NumberOfStraightRuns As Integer)
        Try
            lstPipe.Items.Clear()
            LastPipesInRun.Clear()
            PipeNames.Clear()
            SelectedPipesList.Clear()
            qGL_SelectedPipes.Clear()
            ' Suppresses lstPipe_ItemChecked while rows are added and checked programmatically.
            ShouldHideCheckBox = False
            For Each currentrun In qGL_ListOfPipeRuns
                If currentrun.IncludeAsDownStreamPipeRun Then
                    LastPipesInRun.Add(currentrun.GetLastPipe)
                    currentrun.SetPipeRunNameByRangeOfPipes()
                    Dim ite As ListViewItem = lstPipe.Items.Add(currentrun.PipeRunName)

                    HideCheckBox(lstPipe, ite)
                    ' Second column holds a marker that lstPipe_ItemChecked reads to decide
                    ' whether a clicked checkbox must be hidden again.
                    ite.SubItems.Add("HideCheckbox")
                    AddPipeRunPipesToListView(currentrun)
                    NumberOfStraightRuns = NumberOfStraightRuns + 1
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Placed outside the Try so the handler is re-enabled even when the rebuild fails.
        ShouldHideCheckBox = True
    End Sub

    ''' <summary>
    ''' Adds one row per pipe of the run, indented by five spaces. A pipe with a second upstream
    ''' branch keeps a visible checkbox unless ShouldHideUpstreamCheckBox is set; if an upstream run
    ''' is attached, the row is checked and that run's pipes are inserted right after it,
    ''' recursively, at the same indent. Because the recursion runs before the pipe is appended, the
    ''' selected-pipe lists hold a branch's upstream pipes ahead of the branch pipe itself.
    ''' </summary>
    Private Sub AddPipeRunPipesToListView(ByRef currentPipeRun As PipeRun)
        For Each currentpipe In currentPipeRun.PipeRunPipeList
            PipeNames.Add(currentpipe.PipeName)
            Dim item As ListViewItem = lstPipe.Items.Add("     " & currentpipe.PipeName)
            If currentpipe.HasSecondUpstreamBranch = False Then
                HideCheckBox(lstPipe, item)
                item.SubItems.Add("HideCheckbox")
            Else
                If currentpipe.ShouldHideUpstreamCheckBox Then
                    HideCheckBox(lstPipe, item)
                    item.SubItems.Add("HideCheckbox")
                Else
                    item.SubItems.Add("ShownCheckbox")
                End If


                If currentpipe.UpstreamPipeRun IsNot Nothing Then
                    ' Checking here does not trigger run re-linking because FillPipeListView has
                    ' ShouldHideCheckBox set to False.
                    item.Checked = True
                    AddPipeRunPipesToListView(currentpipe.UpstreamPipeRun)

                End If
            End If
            SelectedPipesList.Add(currentpipe)
            qGL_SelectedPipes.Add(currentpipe)

        Next


    End Sub

    ''' <summary>
    ''' Renames every indented pipe row as "RunName - (n)", numbering from the entered start index.
    ''' When the first selected pipe's name contains a hyphen, the text before the first hyphen is
    ''' offered as the run name.
    ''' </summary>
    Private Sub cmdRename_Click(sender As Object, e As System.EventArgs) Handles cmdRename.Click
        If SelectPipe.Count >= 1 Then

            Dim RenamePipeForm As New frmPipeEdit4RenamePipes
            Dim pn As String() = SelectPipe(0).Name().Split("-"c)
            If UBound(pn) > 0 Then
                RenamePipeForm.txtRunName.Text = pn(0).Trim
            End If


            If Application.ShowModalDialog(RenamePipeForm) = System.Windows.Forms.DialogResult.OK Then
                ' Text that is not numeric is reported and the rename is not run.
                If Not IsNumeric(RenamePipeForm.txtIndex.Text) Then
                    MsgBox("The start index must be a number")
                    Exit Sub
                End If
                Dim renameindex As Integer = RenamePipeForm.txtIndex.Text
                Dim indexoffset As Integer = 0
                ' indexoffset is shared across all rows, so numbers keep climbing from pipe to
                ' pipe: with start 1 and pipes A and B, A gets "Main - (1)"; if "Main - (2)"
                ' already belongs to another pipe, B skips to "Main - (3)".
                For kj = 0 To lstPipe.Items.Count - 1
                    Dim currentpipename As String = lstPipe.Items.Item(kj).Text
                    ' Only pipe rows are indented; run header rows are not, so they are skipped.
                    If Mid(currentpipename, 1, 4) = "    " Then
                        Dim donewithtrim As Boolean = True
                        While donewithtrim
                            currentpipename = currentpipename.Trim()
                            Dim curpipe As PipeImportExportItem = AeccPipeExtensions.ToPipeImportExportItem(CurrentPipeNetwork.Pipes.Item(currentpipename))
                            Dim newindex As Integer = renameindex + indexoffset

                            Dim newname As String = RenamePipeForm.txtRunName.Text.Trim & " - (" & newindex.ToString & ")"
                            ' A pipe that already has the candidate name keeps it and uses up that
                            ' number.
                            If newname = curpipe.Name Then
                                donewithtrim = False
                            Else
                                Try
                                    ' A successful lookup means the name is taken, so the loop
                                    ' tries the next number; the ArgumentException thrown for an
                                    ' unknown name is what marks it free and triggers the rename.
                                    Dim x As PipeImportExportItem = AeccPipeExtensions.ToPipeImportExportItem(CurrentPipeNetwork.Pipes.Item(newname))
                                Catch ex As ArgumentException
                                    curpipe.Name = newname
                                    donewithtrim = False
                                End Try
                            End If
                            ' Stops searching for a single pipe once the offset exceeds 10000,
                            ' leaving that pipe unrenamed.
                            If donewithtrim And indexoffset > 10000 Then
                                donewithtrim = False
                            End If
                            indexoffset = indexoffset + 1
                        End While
                    End If
                Next
                ' The network is refreshed and the list rebuilt so the rows show the new names.
                SelectPipe.ProcessNetworkChange()
                ListSelectedPipes()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves the current selection under the entered name; a blank or whitespace-only name is
    ''' ignored without a message.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(sender As Object, e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim mySavePipeSelectionform As New frmPipeEdit4SaveSelection
        If Application.ShowModalDialog(mySavePipeSelectionform) = System.Windows.Forms.DialogResult.OK Then
            If Trim(mySavePipeSelectionform.txtSavedSelectionName.Text) <> "" Then
                SelectPipe.SaveSelectionSet(Trim(mySavePipeSelectionform.txtSavedSelectionName.Text))
            End If
        End If
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As System.EventArgs) Handles cmdLoad.Click
        LoadSavedPipeRuns()
    End Sub

    ''' <summary>
    ''' Shows the saved selections and loads the chosen one, returning True only when the dialog
    ''' ends with OK. An Abort result deletes the highlighted selection and reopens the dialog with
    ''' the shortened list, so several sets can be deleted before loading or cancelling.
    ''' </summary>
    Function LoadSavedPipeRuns() As Boolean
        Dim mySavePipeSelectionform As New frmPipeEdit4LoadSelection

        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            MsgBox("There are no saved items to load")
            Return False
        End If
        Dim dresult As Windows.Forms.DialogResult
        Do
            mySavePipeSelectionform.lstSavedSelections.Items.Clear()
            For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1

                mySavePipeSelectionform.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(i).ToString)
            Next
            dresult = Application.ShowModalDialog(mySavePipeSelectionform)
            If dresult = System.Windows.Forms.DialogResult.Abort Then
                SelectPipe.DeleteSelectionSet(mySavePipeSelectionform.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(mySavePipeSelectionform.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While dresult = System.Windows.Forms.DialogResult.Abort
        If dresult = System.Windows.Forms.DialogResult.OK Then
            ' The index is copied before loading, so the saved-selection list box matches the
            ' loaded set.
            SelectPipe.lstSavedSelection.SelectedIndex = mySavePipeSelectionform.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(mySavePipeSelectionform.lstSavedSelections.SelectedItem.ToString)
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Returns the name of the first size filter whose value at context 401, converted by its unit,
    ''' exactly equals the pipe's inner diameter or width, or "" when none does. Millimetres are
    ''' divided by 1000 and inches by 12, so 300 mm compares as 0.3 and 12 inch as 1.0; any other
    ''' unit is compared unconverted.
    ''' </summary>
    Private Function GetPipeDescriptionToMatchPipeSize(ByVal currentpipe As PipeImportExportItem, ByVal PartFamily As AeccPartFamily) As String

        Dim mySizeFilters As AeccPartSizeFilters = PartFamily.SizeFilters
        For jk = 0 To mySizeFilters.Count - 1
            Dim thissizefilter As AeccPartSizeFilter = mySizeFilters.Item(jk)
            Dim testdescription As String = thissizefilter.Name
            Dim testdiameter As Double = thissizefilter.PartDataRecord.FindByContext(401).Tag()
            Dim units As String = thissizefilter.PartDataRecord.FindByContext(401).Units
            If units = "mm" Then testdiameter = testdiameter / 1000
            If units = "inch" Then testdiameter = testdiameter / 12.0
            If testdiameter = currentpipe.InnerDiameterOrWidth Then
                Return testdescription
            End If
        Next

        Return ""
    End Function
    ''' <summary>
    ''' Reads several fields of the pipe's part data by context code, then looks for part families
    ''' with the same GUID across every part list of the pipe settings. With no match it returns
    ''' Nothing, and with one match it returns that family.
    ''' </summary>
    Private Function FigureOutPipPartFamily(ByVal CurrentPipe As PipeImportExportItem) As AeccPartFamily
        Dim PipeDescription As String = ""
        Dim partfamilyname As String = ""
        Dim Material As String = ""
        Dim Diameter As Double = 0.0
        Dim P1 As Double = 0.0
        Dim P2 As Double = 0.0
        Dim GUID As String = ""
        For h1 = 0 To CurrentPipe.PartDataRecord.Count - 1
            Dim CurrentPartDateField As AeccPartDataField = CurrentPipe.PartDataRecord.Item(h1)
            PipeDescription = CurrentPipe.Description
            If CurrentPartDateField.Context = 205 Then
                partfamilyname = CurrentPartDateField.Tag.ToString()
            End If
            If CurrentPartDateField.Context = 208 Then
                GUID = CurrentPartDateField.Tag.ToString()
            End If
            If CurrentPartDateField.Context = 300 Then
                Material = CurrentPartDateField.Tag.ToString()
            End If

            If CurrentPartDateField.Context = 408 Then
                Diameter = CurrentPartDateField.Tag
            End If
            If CurrentPartDateField.Context = 407 Then
                P2 = CurrentPartDateField.Tag
            End If
            If CurrentPartDateField.Context = 406 Then
                P1 = CurrentPartDateField.Tag
            End If

        Next


        Dim MatchNameCount As Integer = 0
        Dim MatchMaterial As Integer = 0
        Dim maxmatch As Integer = 0
        Dim pf As AeccPartFamily = Nothing
        ' PipeDoc is used here without being set in this method, so it must already be assigned
        ' before the call.
        Dim myPartLists As AeccPartLists = CType(PipeDoc.Settings, AeccPipeSettingsRoot).PartLists

        Dim NumberOfPartLists As Integer = myPartLists.Count
        For i = 0 To NumberOfPartLists - 1
            Dim myPartList As AeccPartList = myPartLists.Item(i)
            For j = 0 To myPartList.Count - 1
                Dim myPartFamily As AeccPartFamily = myPartList.Item(j)
                If myPartFamily.Guid() = GUID Then
                    MatchNameCount = MatchNameCount + 1
                    pf = myPartFamily
                End If
            Next
        Next
        ' With several families sharing the GUID, every size filter is scored: 1 base point plus
        ' one for each of family name, size name, and the values at contexts 300, 406, 407 and 408
        ' that match the pipe's. A filter matching name and the value at 408 scores 3; the first
        ' family reaching the highest score wins ties.
        If MatchNameCount > 1 Then
            For i = 0 To NumberOfPartLists - 1
                Dim myPartList As AeccPartList = myPartLists.Item(i)
                For j = 0 To myPartList.Count - 1
                    Dim myPartFamily As AeccPartFamily = myPartList.Item(j)
                    If myPartFamily.Guid = GUID Then
                        Dim mySizeFilters As AeccPartSizeFilters = myPartFamily.SizeFilters
                        For jk = 0 To mySizeFilters.Count - 1
                            Dim thissizefilter As AeccPartSizeFilter = mySizeFilters.Item(jk)
                            MatchMaterial = 1
                            If myPartFamily.Name = partfamilyname Then
                                MatchMaterial = MatchMaterial + 1
                            End If
                            If thissizefilter.Name = PipeDescription Then
                                MatchMaterial = MatchMaterial + 1
                            End If
                            Try
                                If thissizefilter.PartDataRecord.FindByContext(300).Tag().ToString() = Material Then
                                    MatchMaterial = MatchMaterial + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If thissizefilter.PartDataRecord.FindByContext(406).Tag = P1 Then
                                    MatchMaterial = MatchMaterial + 1
                                End If
                            Catch ex As ArgumentException

                            End Try
                            Try
                                If thissizefilter.PartDataRecord.FindByContext(407).Tag = P2 Then
                                    MatchMaterial = MatchMaterial + 1
                                End If
                            Catch ex As ArgumentException

                            End Try
                            Try
                                If thissizefilter.PartDataRecord.FindByContext(408).Tag = Diameter Then
                                    MatchMaterial = MatchMaterial + 1
                                End If
                            Catch ex As ArgumentException

                            End Try
                            If MatchMaterial > maxmatch Then
                                pf = myPartFamily
                                maxmatch = MatchMaterial
                            End If
                        Next
                    End If
                Next
            Next
        End If
        Return pf
    End Function

    ''' <summary>
    ''' Hides the item's checkbox by clearing its state-image bits through a native set-item
    ''' message; the checked value itself is not changed.
    ''' </summary>
    Private Sub HideCheckBox(lvw As ListView, item As ListViewItem)
        Dim lv As LVITEM = New LVITEM()
        lv.iItem = item.Index
        lv.mask = 8
        lv.stateMask = LVIS_STATEIMAGEMASK
        lv.state = 0
        SendMessage(lvw.Handle, LVM_SETITEM, IntPtr.Zero, lv)
    End Sub

    ''' <summary>
    ''' When False, lstPipe_ItemChecked does nothing; the code lowers it around its own list changes
    ''' to stop re-entry.
    ''' </summary>
    Public Property ShouldHideCheckBox As Boolean
    Private Sub lstPipe_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lstPipe.ItemChecked
        If ShouldHideCheckBox Then

            Dim item As ListViewItem = e.Item
            ' Rows without the marker column (such as the empty trailing row) are ignored.
            If item.SubItems.Count < 2 Then
                Exit Sub
            End If
            ' Lowered so the HideCheckBox call and the rebuild below do not re-enter this handler.
            ShouldHideCheckBox = False
            If item.SubItems(1).Text = "HideCheckbox" Then
                HideCheckBox(lstPipe, item)
            Else
                ' For a visible checkbox, the pipe's run is found and its upstream branch pipe
                ' chosen: index 1 when there are two or more upstream branch pipes, otherwise
                ' index 0.
                Dim pr As PipeRun = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, item.Text.Trim)

                If pr IsNot Nothing Then

                    Dim isselected As Boolean = e.Item.Checked
                    Dim ldp As PipeRunPipe = pr.GetPipe(item.Text.Trim)
                    Dim upstreamPipeName As String
                    If ldp.upstreamBranchPipes.Count > 1 Then
                        upstreamPipeName = ldp.upstreamBranchPipes(1).Name
                    Else
                        upstreamPipeName = ldp.upstreamBranchPipes(0).Name
                    End If

                    Dim github As PipeRun = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, upstreamPipeName)
                    ldp.UpstreamPipeRun = github
                    If github IsNot Nothing Then
                        ' Checking attaches the upstream run under this pipe, hides the checkbox
                        ' of that run's pipe, removes the run from the top-level list and calls
                        ' ChangePipeDirection(True); unchecking reverses all four.
                        github.GetPipe(upstreamPipeName).ShouldHideUpstreamCheckBox = isselected
                        github.IncludeAsDownStreamPipeRun = Not isselected
                        If isselected Then
                            ldp.UpstreamPipeRun = github
                            github.ChangePipeDirection(True)
                        Else
                            github.ChangePipeDirection(False)
                            ldp.UpstreamPipeRun = Nothing
                        End If
                    End If
                    Dim numberofpiperuns As Integer
                    ' The run count is not used here; the call is made only to rebuild the list.
                    FillPipeListView(numberofpiperuns)
                    ' A blank last row with a hidden checkbox is appended after every rebuild made
                    ' from this handler.
                    Dim ite2 As ListViewItem = lstPipe.Items.Add("")
                    HideCheckBox(lstPipe, ite2)

                End If
            End If
            ShouldHideCheckBox = True

        End If
    End Sub

End Class
