' Backs the export form's pipe list with renaming, named selection sets, part-family matching and
' the check boxes that join or split pipe runs. Renaming walks the indented rows of lstPipe, gives
' each pipe the next unused "Run - (n)" name in CurrentPipeNetwork, then has SelectPipe process
' the network change before the list is rebuilt. Saving, loading and deleting selection sets go
' through SelectPipe and its lstSavedSelection list, using modal dialogs shown through AutoCAD.
' The ItemChecked handler relies on the ShouldHideCheckBox flag to ignore the check events raised
' while it rebuilds the list, and it hides check boxes by sending LVM_SETITEM to the list view.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop


Imports AeccDbMgd

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors the native list-view item record for SendMessage: sequential layout keeps the field
    ''' order the native side reads, and CharSet.Auto matches the Declare Auto below so lpszText is
    ''' marshalled at the same character width as the chosen function.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto, Pack:=8)>
    Private Structure LVITEM
        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim state As Integer
        Dim stateMask As Integer
        <MarshalAs(UnmanagedType.LPTStr)> Dim lpszText As String
        Dim cchTextMax As Integer
        Dim iImage As Integer
        Dim lParam As IntPtr
    End Structure
    ''' <summary>
    ''' lParam is ByRef so the structure is passed by address and the list view reads the fields set
    ''' in HideCheckBox.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As LVITEM) As IntPtr
    Private Const LVM_SETITEM As Integer = 4172


    ''' <summary>
    ''' Needs at least one selected pipe. The first pipe's name fills the run-name box: "Main - (3)"
    ''' splits on "-" to give "Main". A name with no "-" leaves the box empty.
    ''' </summary>
    Private Sub cmdRename_Click(sender As Object, e As EventArgs) Handles cmdRename.Click


        If SelectPipe.Count < 1 Then Exit Sub
        Dim frmRename As New frmPipeEdit4RenamePipes

        Dim NamePared() As String
        Dim CurrName As String
        CurrName = SelectPipe.Item(0).Name
        NamePared = CurrName.Split("-"c)
        If UBound(NamePared) > 0 Then

            frmRename.txtRunName.Text = NamePared(0).Trim
        End If
        Dim ReturnVal As System.Windows.Forms.DialogResult

        ReturnVal = (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmRename))

        If ReturnVal = Windows.Forms.DialogResult.OK Then
            ' A blank or non-numeric index is reported and the rename is not run.
            If Not IsNumeric(frmRename.txtIndex.Text) Then
                MsgBox("The start index must be a number")
                Exit Sub
            End If
            ' The index is converted only after IsNumeric passes; a fractional entry is rounded by
            ' CInt.
            Dim TagCounter As Integer = CInt(frmRename.txtIndex.Text)
            Dim ActualIndex As Integer

            Dim NewName As String
            ' Arraystart is never reset between pipes, so successive pipes get rising numbers.
            ' With start index 5, the first pipe is tried as "Run - (5)", the next as "Run - (6)",
            ' and so on. Any number already used by another pipe is skipped.
            Dim Arraystart As Integer = 0
            Dim PipeName As String
            Dim CurrentPipeImport As PipeImportExportItem
            Dim CurrentPipeImport2 As PipeImportExportItem
            For counter As Integer = 0 To lstPipe.Items.Count - 1
                PipeName = lstPipe.Items(counter).ToString
                ' Only rows that begin with four spaces are pipe rows; the trimmed text must be a
                ' pipe name in CurrentPipeNetwork.
                If Mid(PipeName, 1, 4) = "    " Then
                    Dim KeepLooping As Boolean = True
                    Do While KeepLooping = True
                        PipeName = PipeName.Trim
                        CurrentPipeImport = CurrentPipeNetwork.Pipes.Item(PipeName).ToPipeImportExportItem

                        ActualIndex = TagCounter + Arraystart
                        NewName = frmRename.txtRunName.Text.Trim & " - (" & ActualIndex.ToString & ")"
                        ' A pipe that already has the candidate name keeps it, but Arraystart
                        ' still moves on, so the next pipe starts one number higher.
                        If NewName = CurrentPipeImport.Name Then
                            KeepLooping = False  ' no renaming needed
                        Else
                            ' A successful lookup means another pipe already holds NewName, so the
                            ' loop tries the next number. An ArgumentException from the lookup is
                            ' treated as the name being free, and only then is the pipe renamed.
                            Try
                                CurrentPipeImport2 = CurrentPipeNetwork.Pipes.Item(NewName).ToPipeImportExportItem
                            Catch ex As ArgumentException
                                CurrentPipeImport.Name = NewName
                                KeepLooping = False
                            End Try
                        End If
                        ' Once Arraystart passes 10000 the loop stops, and the current pipe keeps
                        ' its old name.
                        If KeepLooping = True And Arraystart > 10000 Then
                            ' we have a problem exit!
                            KeepLooping = False
                        End If
                        Arraystart = Arraystart + 1

                    Loop

                End If
            Next
            ' we are done renaming the pipes in the network, we need to process the change
            SelectPipe.ProcessNetworkChange()

            ListSelectedPipes() ' refresh the list 


        End If


    End Sub

    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click
        ' we just want to save the names of the objects selected

        Dim frmContinueindex As New frmPipeEdit4SaveSelection
        Dim result As System.Windows.Forms.DialogResult
        result = (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmContinueindex))

        If result = Windows.Forms.DialogResult.OK Then
            ' A blank or all-space name closes without saving.
            If Trim(frmContinueindex.txtSavedSelectionName.Text) <> "" Then
                SelectPipe.SaveSelectionSet(Trim(frmContinueindex.txtSavedSelectionName.Text))
            End If
        End If

    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        LoadSavedPipeRuns()


    End Sub

    ''' <summary>
    ''' Returns True only when a set was picked and loaded. It returns False when no sets exist or
    ''' the dialog ends any other way.
    ''' </summary>
    Public Function LoadSavedPipeRuns() As Boolean
        ' restore a saved selection set

        ' open a dialog box to pick a selection set
        Dim frmContinueRename As New frmPipeEdit4LoadSelection

        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            MsgBox("There are no saved items to load")
            Return False

        End If
        Dim result As System.Windows.Forms.DialogResult
        ' A dialog result of Ignore means "delete the selected set". The set is removed from
        ' storage and from lstSavedSelection, then the picker is refilled and shown again. This
        ' repeats until any other result is returned.
        Do
            ' need to clear and reload the listbox until the user picks cancel or a valid option
            frmContinueRename.lstSavedSelections.Items.Clear()
            For counter As Integer = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                frmContinueRename.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items.Item(counter).ToString)
            Next


            result = (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmContinueRename))
            If result = Windows.Forms.DialogResult.Ignore Then
                ' delete the selected item
                SelectPipe.DeleteSelectionSet(frmContinueRename.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(frmContinueRename.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop While result = Windows.Forms.DialogResult.Ignore


        If result = Windows.Forms.DialogResult.OK Then
            ' then update the selected index of the selection sets

            SelectPipe.lstSavedSelection.SelectedIndex = frmContinueRename.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(frmContinueRename.lstSavedSelections.SelectedItem.ToString)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the name of the first size filter whose context-401 value equals the pipe's inner
    ''' diameter or width, or "" when none match. Values tagged "mm" are divided by 1000, so 300
    ''' becomes 0.3. Values tagged "inch" are divided by 12, so 12 becomes 1.0. Any other unit is
    ''' compared as stored. An exact Double match is needed.
    ''' </summary>
    Private Function GetPipeDescriptionToMatchPipeSize(ByVal currentpipe As PipeImportExportItem, ByVal PartFamily As AeccPartFamily) As String
        Dim PartSizeFilters As AeccPartSizeFilters = PartFamily.SizeFilters
        Dim PartNumberOfFilters As Integer = PartSizeFilters.Count
        Dim CurrentFilter As AeccPartSizeFilter
        Dim FilterName As String
        Dim DiaOfFilter As Double
        Dim strDiaoffilter As String

        For counter As Integer = 0 To PartNumberOfFilters - 1
            CurrentFilter = PartSizeFilters.Item(counter)
            FilterName = CurrentFilter.Name
            DiaOfFilter = CDbl(CurrentFilter.PartDataRecord.FindByContext(401).Tag)
            strDiaoffilter = CurrentFilter.PartDataRecord.FindByContext(401).Units
            If strDiaoffilter = "mm" Then DiaOfFilter = DiaOfFilter / 1000
            If strDiaoffilter = "inch" Then DiaOfFilter = DiaOfFilter / 12

            If DiaOfFilter = currentpipe.InnerDiameterOrWidth Then
                ' we have a match
                Return FilterName
            End If
        Next
        Return ""
    End Function


    ''' <summary>
    ''' Reads the pipe's part data once, then searches every part list for families whose Guid
    ''' equals the context-208 value. With one match, that family is returned. With none, Nothing is
    ''' returned. With several, each size filter of each match is scored and the highest-scoring
    ''' family wins.
    ''' </summary>
    Private Function FigureOutPipPartFamily(ByVal CurrentPipe As PipeImportExportItem) As AeccPartFamily
        ' see if the pipe partfamily
        Dim PipeDescription As String = ""
        Dim PipePartSize As String = ""
        Dim ShortCode As String = ""
        Dim Width As Double = 0.0
        Dim Height As Double = 0.0
        Dim Diameter As Double = 0.0
        Dim StandardCode As String = ""

        Dim counter As Integer = 0

        Dim TagDataField As AeccPartDataField
        ' Search to see if short code and description of existing pipe

        For counter = 0 To CurrentPipe.PartDataRecord.Count - 1
            TagDataField = CurrentPipe.PartDataRecord.Item(counter)
            PipeDescription = CurrentPipe.Description

            If TagDataField.Context = 205 Then
                ShortCode = TagDataField.Tag.ToString
            End If
            If TagDataField.Context = 208 Then
                StandardCode = TagDataField.Tag.ToString
            End If

            If TagDataField.Context = 300 Then
                PipePartSize = TagDataField.Tag.ToString
            End If
            If TagDataField.Context = 408 Then
                Diameter = CDbl(TagDataField.Tag)
            End If
            If TagDataField.Context = 407 Then
                Width = CDbl(TagDataField.Tag)
            End If
            If TagDataField.Context = 406 Then
                Height = CDbl(TagDataField.Tag)
            End If
        Next
        ' Now that we have all the needed info we need to search the part family to see if it matches anything
        Dim FoundMatch As Integer = 0
        Dim FoundInCounter As Integer = 0

        Dim BestFoundin As Integer = 0

        Dim ReturnPartFamily As AeccPartFamily = Nothing

        Dim PipeSetting As AeccPipeSettingsRoot
        PipeSetting = PipeDoc.Settings

        Dim PartDatalist As AeccPartLists = PipeSetting.PartLists
        Dim PartDataListCounter As Integer = PartDatalist.Count
        Dim PartListOne As AeccPartList
        Dim PartFamilyIndex As Integer
        Dim PartFamilyCounter As Integer
        Dim PartFamily As AeccPartFamily
        Dim CurrentSizeFilter As AeccPartSizeFilter
        Dim FilterCounter As Integer
        Dim TestVarString As String

        ' make sure the pipe run part family is set

        For PartListCounter As Integer = 0 To PartDataListCounter - 1
            PartListOne = PartDatalist.Item(PartListCounter)
            PartFamilyIndex = PartListOne.Count
            For PartFamilyCounter = 0 To PartFamilyIndex - 1
                PartFamily = PartListOne.Item(PartFamilyCounter)
                If PartFamily.Guid = StandardCode Then
                    FoundMatch = FoundMatch + 1
                    ReturnPartFamily = PartFamily
                End If

            Next
        Next
        ' Scores start at 1 per filter, plus 1 for each of the following that matches: family name
        ' to the 205 value, filter name to the description, and the filter's 300, 406, 407 and 408
        ' values. The highest possible score is 7. For example, a matching family name and
        ' diameter give 3. Only a strictly higher score replaces the best, so ties keep the
        ' earlier family. A family with no size filters is never chosen here.
        If FoundMatch > 1 Then
            For PartListCounter As Integer = 0 To PartDataListCounter - 1
                ' for more than one pipe
                PartListOne = PartDatalist.Item(PartListCounter)
                PartFamilyIndex = PartListOne.Count

                For PartFamilyCounter = 0 To PartFamilyIndex - 1
                    PartFamily = PartListOne.Item(PartFamilyCounter)
                    If PartFamily.Guid = StandardCode Then

                        Dim SizeFilters As AeccPartSizeFilters = PartFamily.SizeFilters
                        Dim NumberOfSizeFilters As Integer = SizeFilters.Count

                        For FilterCounter = 0 To NumberOfSizeFilters - 1
                            CurrentSizeFilter = SizeFilters.Item(FilterCounter)
                            FoundInCounter = 1 ' only one if we find the correct standard
                            ' we need to see if the partFamily name matches - if it does we have a solid match and probably don't need to search more
                            If PartFamily.Name = ShortCode Then
                                FoundInCounter = FoundInCounter + 1
                            End If
                            If CurrentSizeFilter.Name = PipeDescription Then
                                FoundInCounter = FoundInCounter + 1
                            End If
                            ' A filter without a given context raises ArgumentException, and that
                            ' criterion simply adds nothing.
                            Try
                                TestVarString = CurrentSizeFilter.PartDataRecord.FindByContext(300).Tag.ToString
                                If TestVarString = PipePartSize Then
                                    FoundInCounter = FoundInCounter + 1
                                End If
                            Catch ex As ArgumentException
                            End Try

                            Try
                                If CDbl(CurrentSizeFilter.PartDataRecord.FindByContext(406).Tag) = Height Then
                                    FoundInCounter = FoundInCounter + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If CDbl(CurrentSizeFilter.PartDataRecord.FindByContext(407).Tag) = Width Then
                                    FoundInCounter = FoundInCounter + 1
                                End If
                            Catch ex As ArgumentException
                            End Try

                            Try
                                If CDbl(CurrentSizeFilter.PartDataRecord.FindByContext(408).Tag) = Diameter Then
                                    FoundInCounter = FoundInCounter + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            If FoundInCounter > BestFoundin Then
                                ReturnPartFamily = PartFamily
                                BestFoundin = FoundInCounter
                            End If
                        Next
                    End If
                Next
            Next

        End If
        ' then return the part family
        Return ReturnPartFamily

    End Function
#Region "Hide Item listview methods"

    ''' <summary>
    ''' Sends LVM_SETITEM with the state bits under LVIS_STATEIMAGEMASK cleared to zero. The row is
    ''' left with no state image, so its check box is not drawn.
    ''' </summary>
    Private Sub HideCheckBox(ByVal lvw As System.Windows.Forms.ListView, ByVal item As System.Windows.Forms.ListViewItem)
        Dim lvi As New LVITEM() With {
            .iItem = item.Index,
            .mask = &H8,
            .stateMask = LVIS_STATEIMAGEMASK,
            .state = &H0
        }
        SendMessage(lvw.Handle, LVM_SETITEM, IntPtr.Zero, lvi)
    End Sub


    ''' <summary>
    ''' Must be True for lstPipe_ItemChecked to act. The handler sets it False while it works, so
    ''' check events raised by its own list changes are ignored, and sets it True again at the end.
    ''' </summary>
    Property ShouldHideCheckBox As Boolean

#End Region


    Private Sub lstPipe_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstPipe.ItemChecked
        If Not ShouldHideCheckBox Then Exit Sub
        Dim item As ListViewItem = e.Item
        ' Rows with fewer than two sub-items are ignored. A second sub-item of "HideCheckbox"
        ' marks a row whose check box is only hidden.
        If item.SubItems.Count < 2 Then Exit Sub
        ShouldHideCheckBox = False
        If item.SubItems(1).Text = "HideCheckbox" Then
            HideCheckBox(lstPipe, item)
        Else
            Dim pr = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, item.Text.Trim)
            If pr IsNot Nothing Then
                Dim val = e.Item.Checked
                Dim CurrentRunPipe As PipeRunPipe = pr.GetPipe(item.Text.Trim)
                Dim NewPipeString As String
                ' With more than one upstream branch pipe the second one is used; otherwise the
                ' first.
                If CurrentRunPipe.upstreamBranchPipes.Count > 1 Then
                    NewPipeString = CurrentRunPipe.upstreamBranchPipes(1).Name
                Else
                    NewPipeString = CurrentRunPipe.upstreamBranchPipes(0).Name
                End If

                ' The run that contains the chosen upstream branch pipe is the one being joined to
                ' or split from this run.
                Dim TempPipeRun As PipeRun = PipeRun.GetPipeRunByPipeName(qGL_ListOfPipeRuns, NewPipeString)


                ' The link is set before the null check, so when no run contains the branch pipe,
                ' the link ends up as Nothing.
                CurrentRunPipe.UpstreamPipeRun = TempPipeRun
                If TempPipeRun IsNot Nothing Then
                    Dim TempPipe As PipeRunPipe = TempPipeRun.GetPipe(NewPipeString)
                    ' Checking joins the runs: the upstream pipe's check box is flagged to hide,
                    ' that run stops being included as a downstream run, and its pipe direction is
                    ' changed with True. Unchecking reverses each step and clears the link.
                    TempPipe.ShouldHideUpstreamCheckBox = val
                    TempPipeRun.IncludeAsDownStreamPipeRun = Not val
                    If val Then

                        CurrentRunPipe.UpstreamPipeRun = TempPipeRun
                        TempPipeRun.ChangePipeDirection(True)


                    Else
                        TempPipeRun.ChangePipeDirection(False)


                        CurrentRunPipe.UpstreamPipeRun = Nothing
                    End If
                End If


                Dim counter As Integer
                ' The list is rebuilt from the updated runs. Any check events this raises return
                ' at once because the flag is still False.
                FillPipeListView(counter)

                ' After the rebuild, a blank row is appended and its check box is hidden.
                Dim tempItem As ListViewItem = lstPipe.Items.Add("")
                HideCheckBox(lstPipe, tempItem)
            End If
        End If
        ShouldHideCheckBox = True

    End Sub


End Class
