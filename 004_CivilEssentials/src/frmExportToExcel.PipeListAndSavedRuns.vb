' Gives the pipe export form its pipe-list actions: renaming the listed pipes of a run with
' sequential numbers, saving, loading and deleting named pipe selections, matching a pipe to a
' part family and size description from the drawing's part lists, and linking pipe runs when a row
' in the pipe list view is checked. Option Compare Text makes every string comparison here
' case-insensitive, including pipe names, unit strings and the "HideCheckbox" marker. The
' list-view handlers share the ShouldHideCheckBox flag, which suppresses nested ItemChecked events
' while the list is rebuilt. Check boxes are hidden by sending a raw list-view message with the
' LVITEM structure declared at the end of the class.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects the state-image bits of a list-view item's state, where the check box image is held;
    ''' HideCheckBox writes zero into these bits.
    ''' </summary>
    Private Const LVIS_STATEIMAGEMASK As Integer = &HF000
    ''' <summary>
    ''' Window message that applies an LVITEM to an existing row; HideCheckBox sends it through
    ''' SendMessage.
    ''' </summary>
    Private Const LVM_SETITEM As Integer = &H104C

#Region " USER INPUT "
#Region "Select Pipe Form"
    Private Sub cmdRename_Click(sender As System.Object, e As System.EventArgs) Handles cmdRename.Click
        If SelectPipe.Count < 1 Then
            Exit Sub
        End If
        Dim mfrmPipeEdit4RenmPpes As New frmPipeEdit4RenamePipes

        ' Prefills the run name with the text before the first hyphen, so a first selected pipe
        ' named "Storm - (3)" offers "Storm"; a name with no hyphen leaves the box empty.
        Dim nameParts As String() = SelectPipe(0).Name.Split("-")
        If UBound(nameParts) > 0 Then
            mfrmPipeEdit4RenmPpes.txtRunName.Text = nameParts(0).Trim
        End If

        If Application.ShowModalDialog(mfrmPipeEdit4RenmPpes) = DialogResult.OK Then
            ' Text that is not numeric is reported and the rename is not run.
            If Not IsNumeric(mfrmPipeEdit4RenmPpes.txtIndex.Text) Then
                MsgBox("The start index must be a number")
                Exit Sub
            End If
            Dim lv As Integer = mfrmPipeEdit4RenmPpes.txtIndex.Text
            Dim loopindex As Integer = 0
            For tmpcounter = 0 To lstPipe.Items.Count - 1
                Dim tmpPipeName As String = lstPipe.Items(tmpcounter).ToString
                ' Only rows indented by four spaces are renamed; other rows are skipped.
                If Mid(tmpPipeName, 1, 4) = "    " Then
                    Dim continuerunning As Boolean = True
                    ' Tries numbers in turn until this pipe either already carries the candidate
                    ' name or gets a name no other pipe in the network has.
                    Do While continuerunning
                        tmpPipeName = tmpPipeName.Trim
                        Dim RenamedPipeImportExportItem As PipeImportExportItem = CurrentPipeNetwork.Pipes.Item(tmpPipeName).ToPipeImportExportItem
                        ' loopindex is never reset between pipes, so numbering continues across
                        ' the run: with start index 5, the first pipe gets "Storm - (5)" and the
                        ' next "Storm - (6)", unless a number is already used and is skipped.
                        Dim NewNumber = lv + loopindex
                        Dim NewPipeName As String = mfrmPipeEdit4RenmPpes.txtRunName.Text.Trim & " - (" & NewNumber.ToString & ")"
                        If NewPipeName = RenamedPipeImportExportItem.Name Then
                            continuerunning = False
                        Else
                            ' A lookup that throws ArgumentException means no pipe has the
                            ' candidate name, so only then is the rename applied.
                            Try
                                Dim CheckPipeName As PipeImportExportItem = CurrentPipeNetwork.Pipes.Item(NewPipeName).ToPipeImportExportItem
                            Catch ex As System.ArgumentException
                                RenamedPipeImportExportItem.Name = NewPipeName
                                continuerunning = False
                            End Try
                        End If
                        ' Stops the search once the shared counter passes 10000; since the counter
                        ' is shared, this limit applies to the whole rename pass, not to each
                        ' pipe.
                        If (continuerunning = True) And (loopindex > 10000) Then
                            continuerunning = False
                        End If
                        loopindex = loopindex + 1
                    Loop
                End If
            Next
            ' Runs after every rename so the selection and the list reflect the new names.
            SelectPipe.ProcessNetworkChange()
            ListSelectedPipes()
        End If
    End Sub
    Private Sub cmdSaveSelection_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim mfrmPipeEdit4SaveSlctn As New frmPipeEdit4SaveSelection
        If Application.ShowModalDialog(mfrmPipeEdit4SaveSlctn) = DialogResult.OK Then
            ' A name that is blank after trimming is ignored and nothing is saved.
            If (Trim(mfrmPipeEdit4SaveSlctn.txtSavedSelectionName.Text)) <> "" Then
                SelectPipe.SaveSelectionSet(Trim(mfrmPipeEdit4SaveSlctn.txtSavedSelectionName.Text))
            End If
        End If
    End Sub
#End Region
#Region "Saved Selection Form"
    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click
        LoadSavedPipeRuns()
    End Sub
    ''' <summary>
    ''' Returns True only when a saved selection was chosen and loaded; False when none exist or the
    ''' dialog ends in any other way.
    ''' </summary>
    Public Function LoadSavedPipeRuns() As Boolean
        Dim frmPipeEdit4LdSlctnInstance As New frmPipeEdit4LoadSelection
        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            MsgBox("There are no saved items to load")
            Return False
        End If
        Dim myresult As DialogResult
        ' Reuses one dialog instance and rebuilds its list from the saved selections on each pass,
        ' so a deleted entry disappears when the dialog is shown again.
        Do
            frmPipeEdit4LdSlctnInstance.lstSavedSelections.Items.Clear()
            For ListViewItemslooper = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                frmPipeEdit4LdSlctnInstance.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items.Item(ListViewItemslooper).ToString)
            Next
            myresult = Application.ShowModalDialog(frmPipeEdit4LdSlctnInstance)

            ' An Ignore result deletes the highlighted selection and reopens the dialog; any other
            ' result ends the loop.
            If myresult = DialogResult.Ignore Then
                SelectPipe.DeleteSelectionSet(frmPipeEdit4LdSlctnInstance.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(frmPipeEdit4LdSlctnInstance.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop Until myresult <> DialogResult.Ignore
        If myresult = DialogResult.OK Then
            ' Keeps the saved-selection list's index in step with the dialog's list, which was
            ' filled in the same order.
            SelectPipe.lstSavedSelection.SelectedIndex = frmPipeEdit4LdSlctnInstance.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(frmPipeEdit4LdSlctnInstance.lstSavedSelections.SelectedItem.ToString)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the name of the first size filter whose value under context 401 equals the pipe's
    ''' InnerDiameterOrWidth, or "" when none match.
    ''' </summary>
    Private Function GetPipeDescriptionToMatchPipeSize(ByVal currentpipe As PipeImportExportItem, ByVal PartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily) As String
        Dim possibleSizeFilters As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters = PartFamily.SizeFilters
        Dim tmpoutsidediameter As Double
        Dim tmpdescription As String
        For tmpcounter = 0 To possibleSizeFilters.Count - 1
            Dim possibleSizeFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter = possibleSizeFilters.Item(tmpcounter)
            tmpdescription = possibleSizeFilter.Name
            tmpoutsidediameter = possibleSizeFilter.PartDataRecord.FindByContext(401).Tag
            Dim units = possibleSizeFilter.PartDataRecord.FindByContext(401).Units
            ' Values in "mm" are divided by 1000 and values in "inch" by 12, so 300 mm becomes 0.3
            ' and 12 inch becomes 1; other units are compared unscaled, and the match needs exact
            ' equality.
            If units = "mm" Then
                tmpoutsidediameter = tmpoutsidediameter / 1000
            End If
            If units = "inch" Then
                tmpoutsidediameter = tmpoutsidediameter / 12
            End If
            If tmpoutsidediameter = currentpipe.InnerDiameterOrWidth Then
                Return tmpdescription
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Finds the part family whose Guid equals the pipe's context 208 value; when several families
    ''' across the part lists share that Guid, their size filters are scored against the pipe's
    ''' other part data.
    ''' </summary>
    Private Function FigureOutPipPartFamily(ByVal CurrentPipe As PipeImportExportItem) As Autodesk.AECC.Interop.Pipe.AeccPartFamily
        Dim tmpDescription As String = ""
        Dim tmpSizeandType As String = ""
        Dim tmpGuid As String = ""
        Dim tmpouterdiam As Double = 0
        Dim tmpInnerDiam As Double = 0
        Dim tmpThickness As Double = 0
        Dim tmpEntityStyleID As String = ""
        Dim tmpcounter As Integer
        Dim tmpCurrentPartListRecord As Autodesk.AECC.Interop.Pipe.AeccPartDataField
        ' Copies the pipe's part data into locals by context code; if a code repeats, the last
        ' field wins, and a code that is absent keeps its default.
        For tmpcounter = 0 To CurrentPipe.PartDataRecord.Count - 1
            tmpCurrentPartListRecord = CurrentPipe.PartDataRecord.Item(tmpcounter)
            tmpDescription = CurrentPipe.Description
            If tmpCurrentPartListRecord.Context = 205 Then
                tmpSizeandType = tmpCurrentPartListRecord.Tag.ToString
            End If

            If tmpCurrentPartListRecord.Context = 208 Then
                tmpEntityStyleID = tmpCurrentPartListRecord.Tag.ToString
            End If
            If tmpCurrentPartListRecord.Context = 300 Then
                tmpGuid = tmpCurrentPartListRecord.Tag.ToString
            End If
            If tmpCurrentPartListRecord.Context = 408 Then
                tmpouterdiam = tmpCurrentPartListRecord.Tag
            End If
            If tmpCurrentPartListRecord.Context = 407 Then
                tmpInnerDiam = tmpCurrentPartListRecord.Tag
            End If
            If tmpCurrentPartListRecord.Context = 406 Then
                tmpThickness = tmpCurrentPartListRecord.Tag
            End If
        Next
        Dim numberoftimes As Integer = 0
        Dim tmPOverAllScore As Integer = 0
        Dim BestScore As Integer = 0
        Dim bestselection As Autodesk.AECC.Interop.Pipe.AeccPartFamily = Nothing
        Dim tmpPartLists As Autodesk.AECC.Interop.Pipe.AeccPartLists = CType(PipeDoc.Settings, Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot).PartLists
        Dim tmppartlistscount As Integer = tmpPartLists.Count
        ' Counts the families across all part lists whose Guid matches, keeping the last one
        ' found; with exactly one match it is returned as is, and with none the result is Nothing.
        For Tmppartlistloop = 0 To tmppartlistscount - 1
            Dim currentpartlist As Autodesk.AECC.Interop.Pipe.AeccPartList
            currentpartlist = tmpPartLists.Item(Tmppartlistloop)
            For TmppartFamilyloop = 0 To currentpartlist.Count - 1
                Dim possiblepartfamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily = currentpartlist.Item(TmppartFamilyloop)
                If possiblepartfamily.Guid = tmpEntityStyleID Then
                    numberoftimes = numberoftimes + 1
                    bestselection = possiblepartfamily
                End If
            Next
        Next
        ' Each size filter starts at 1 and earns a point for each agreement: family name, filter
        ' name against the description, and the context 300, 406, 407 and 408 values. A filter
        ' matching on family name and inner diameter scores 3, and the maximum is 6.
        If numberoftimes > 1 Then
            For Tmppartlistloop = 0 To tmppartlistscount - 1
                Dim currentpartlist As Autodesk.AECC.Interop.Pipe.AeccPartList
                currentpartlist = tmpPartLists.Item(Tmppartlistloop)
                For TmppartFamilyloop = 0 To currentpartlist.Count - 1
                    Dim possiblepartfamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily = currentpartlist.Item(TmppartFamilyloop)
                    If possiblepartfamily.Guid = tmpEntityStyleID Then
                        Dim possiblepartfilterlist As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters
                        possiblepartfilterlist = possiblepartfamily.SizeFilters
                        For sizeFilterLoop = 0 To possiblepartfilterlist.Count - 1
                            Dim tmpSizeFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter
                            tmpSizeFilter = possiblepartfilterlist.Item(sizeFilterLoop)
                            tmPOverAllScore = 1
                            If possiblepartfamily.Name = tmpSizeandType Then
                                tmPOverAllScore = tmPOverAllScore + 1
                            End If
                            If tmpSizeFilter.Name = tmpDescription Then
                                tmPOverAllScore = tmPOverAllScore + 1
                            End If
                            ' A lookup that throws ArgumentException simply earns no point, so
                            ' filters missing a field are still scored.
                            Try
                                If tmpSizeFilter.PartDataRecord.FindByContext(300).Tag.ToString = tmpGuid Then
                                    tmPOverAllScore = tmPOverAllScore + 1
                                End If
                            Catch ex As System.ArgumentException
                            End Try
                            Try
                                If CDbl(tmpSizeFilter.PartDataRecord.FindByContext(406).Tag) = tmpThickness Then
                                    tmPOverAllScore = tmPOverAllScore + 1
                                End If
                            Catch ex As System.ArgumentException
                            End Try
                            Try
                                If CDbl(tmpSizeFilter.PartDataRecord.FindByContext(407).Tag) = tmpInnerDiam Then
                                    tmPOverAllScore = tmPOverAllScore + 1
                                End If
                            Catch ex As System.ArgumentException
                            End Try
                            Try
                                If CDbl(tmpSizeFilter.PartDataRecord.FindByContext(408).Tag) = tmpouterdiam Then
                                    tmPOverAllScore = tmPOverAllScore + 1
                                End If
                            Catch ex As System.ArgumentException
                            End Try
                            ' Strictly greater, so on a tie the first filter reached is kept; if
                            ' the matching families have no size filters, the last Guid match
                            ' found above is returned.
                            If tmPOverAllScore > BestScore Then
                                bestselection = possiblepartfamily
                                BestScore = tmPOverAllScore
                            End If
                        Next
                    End If
                Next
            Next
        End If
        Return bestselection
    End Function
#End Region
#End Region

#Region "PositionPipeInNetwork"

    ''' <summary>
    ''' Setting the state image to zero removes the row's check box image, so the row shows no check
    ''' box.
    ''' </summary>
    Private Sub HideCheckBox(ByVal lvw As ListView, ByVal item As ListViewItem)
        Dim lvi As LVITEM
        lvi.iItem = item.Index
        lvi.mask = 8
        lvi.stateMask = LVIS_STATEIMAGEMASK
        lvi.state = 0
        SendMessage(lvw.Handle, LVM_SETITEM, IntPtr.Zero, lvi)
    End Sub

    Public Property ShouldHideCheckBox As Boolean
    ''' <summary>
    ''' Only acts when ShouldHideCheckBox is True and the row has at least two subitems; the flag is
    ''' cleared while working so the check events raised by refilling the list are ignored.
    ''' </summary>
    Private Sub lstPipe_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstPipe.ItemChecked
        If ShouldHideCheckBox = True Then
            Dim item As System.Windows.Forms.ListViewItem = e.Item
            If item.SubItems.Count >= 2 Then
                ShouldHideCheckBox = False
                ' Rows marked "HideCheckbox" in their second column lose their check box instead
                ' of linking runs.
                If item.SubItems(1).Text = "HideCheckbox" Then
                    HideCheckBox(lstPipe, item)
                Else
                    Dim currentPipeRun As PipeRun = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, item.Text.Trim)
                    If currentPipeRun IsNot Nothing Then
                        Dim ishiding As Boolean = e.Item.Checked
                        Dim currentPipe As PipeRunPipe = currentPipeRun.GetPipe(item.Text.Trim)
                        Dim UpstreamPipename As String
                        ' With more than one upstream branch pipe, the second is used; otherwise
                        ' the first.
                        If currentPipe.upstreamBranchPipes.Count > 1 Then
                            UpstreamPipename = currentPipe.upstreamBranchPipes(1).Name
                        Else
                            UpstreamPipename = currentPipe.upstreamBranchPipes(0).Name
                        End If
                        Dim UpStreamPipeRun As PipeRun = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, UpstreamPipename)

                        ' Assigned before the null check, so the link is cleared when no run
                        ' contains the upstream pipe.
                        currentPipe.UpstreamPipeRun = UpStreamPipeRun

                        If UpStreamPipeRun IsNot Nothing Then
                            UpStreamPipeRun.GetPipe(UpstreamPipename).ShouldHideUpstreamCheckBox = ishiding
                            UpStreamPipeRun.IncludeAsDownStreamPipeRun = Not ishiding
                            ' Checking links the upstream run to this pipe, flags its pipe and
                            ' calls ChangePipeDirection(True); unchecking reverses both, and
                            ' IncludeAsDownStreamPipeRun follows the inverse of the check state.
                            If ishiding = True Then
                                currentPipe.UpstreamPipeRun = UpStreamPipeRun
                                UpStreamPipeRun.ChangePipeDirection(True)
                            Else
                                UpStreamPipeRun.ChangePipeDirection(False)
                                currentPipe.UpstreamPipeRun = Nothing
                            End If
                        End If
                        Dim tmppipecount As Integer
                        ' Rebuilds the list from the updated runs, then appends an empty row whose
                        ' check box is hidden.
                        FillPipeListView(tmppipecount)
                        Dim lvi = lstPipe.Items.Add("")
                        HideCheckBox(lstPipe, lvi)
                    End If
                End If
                ' Restored after every handled row, so the next user check is processed.
                ShouldHideCheckBox = True
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sequential layout so SendMessage can marshal the fields in the order the native list-view
    ''' item structure expects; CharSet.Auto picks the native string form for lpszText.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)>
    Private Structure LVITEM
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        <MarshalAs(UnmanagedType.LPTStr)>
        Public lpszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As IntPtr
    End Structure

End Class
