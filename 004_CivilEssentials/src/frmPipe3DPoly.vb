' Provides a dialog that gathers pipes from a Civil 3D pipe network, groups them into runs and
' collects the options for turning those runs into 3D polylines or feature lines. An embedded
' pipe-selection control raises selection events; ListSelectedPipes rebuilds the run lists and the
' on-screen listing from it. The Run button copies every option into CommandSettings, saves the
' options to the current user's registry and closes the form with OK, so the caller then reads
' CommandSettings, SelectedPipesList, LastPipesInRun and PipeRunsFound. LoadSettings restores the
' last saved options at construction, falling back to unit-based defaults. Option Compare Text
' makes the string "=" comparisons in this file, such as the network-name check, case-insensitive.
Option Compare Text
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.Civil.ApplicationServices
Imports Microsoft.Win32
Public Class frmPipe3DPoly

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on ListSelectedPipes and SelectFromPlan receive
    ''' its SelectionChanged and SelectFromPlan events.
    ''' </summary>
    Private WithEvents SelectPipe As New ceSelectPipe
    ''' <summary>
    ''' Rebuilt on every selection change from the pipes of all runs found, in run order; read by
    ''' the caller once the dialog returns OK.
    ''' </summary>
    Public SelectedPipesList As List(Of PipeRunPipe)
    ''' <summary>
    ''' Kept between selection events so the network is looked up again only when a different,
    ''' non-empty network name is chosen.
    ''' </summary>
    Private CurrentPipeNetwork As AeccPipeNetwork
    ''' <summary>
    ''' Holds one entry per run, the pipe returned by GetLastPipe, in the same order as
    ''' PipeRunsFound.
    ''' </summary>
    Public LastPipesInRun As List(Of PipeRunPipe)
    Private PipeNames As List(Of String)
    Public PipeRunsFound As List(Of PipeRun)
    Public CommandSettings As Pipe3DPolySettings
    Private PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument


    ''' <summary>
    ''' Creates every list and the settings object before LoadSettings and the control placement
    ''' run, so event handlers never see them as Nothing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SelectedPipesList = New List(Of PipeRunPipe)
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeRunsFound = New List(Of PipeRun)
        PipeNames = New List(Of String)
        CommandSettings = New Pipe3DPolySettings()
        'set up the document object from the active pipe application
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        ' Restores the controls from saved options first; the pipe-selection control is added to
        ' the form only afterwards.
        LoadSettings()
        LoadSelectPipeListForExport()

    End Sub
    ''' <summary>
    ''' Places the selection control exactly where the hidden lblProxy label sits, so the label acts
    ''' as a layout placeholder on the designer surface.
    ''' </summary>
    Public Sub LoadSelectPipeListForExport()

        'add the user control to the form
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.GroupBoxSelectPipeRuns.Controls.Add(SelectPipe)
        If SelectedPipesList Is Nothing Then SelectedPipesList = New List(Of PipeRunPipe)

    End Sub
    ''' <summary>
    ''' Runs whenever the selection control reports a change, and clears all three per-selection
    ''' lists before filling them again from the current pipes.
    ''' </summary>
    Public Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        SelectedPipesList.Clear()
        LastPipesInRun.Clear()
        PipeNames.Clear()
        Dim NetworkName As String
        Dim PipeRunLocalCount As Integer
        Dim SelectedItemIndex As Integer

        NetworkName = SelectPipe.SelectedNetwork

        ' The first event always resolves the network by name; later events reuse it unless the
        ' chosen name is non-empty and differs from it.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(NetworkName)
        Else
            If Not SelectPipe.SelectedNetwork = "" And Not SelectPipe.SelectedNetwork = CurrentPipeNetwork.Name Then
                CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(NetworkName)

            End If
        End If

        ' Refreshes the control's ArrayOfPipes and Count, which the block below reads.
        SelectPipe.GetListOfPipes()
        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If
        PipeRunLocalCount = 0
        If SelectPipe.Count > 0 Then
            Dim FoundPipes As List(Of PipeRunPipe) = (From p In SelectPipe.ArrayOfPipes
                                                      Select New PipeRunPipe(p)).ToList()
            ' Each pipe is wrapped as a PipeRunPipe before grouping, and the resulting runs
            ' replace any earlier PipeRunsFound.
            PipeRunsFound = PipeRun.SortProvidedAeccPipesIntoRuns(FoundPipes)
            For Each Run As PipeRun In PipeRunsFound 'start by iterating through all the pipe runs found'

                LastPipesInRun.Add(Run.GetLastPipe())
                Run.SetPipeRunNameByRangeOfPipes()
                ' Each run's name goes at the end of the list, followed by its pipe names indented
                ' by five spaces, so the list shows each run above its own pipes.
                SelectedItemIndex = Me.lstPipe.Items.Count
                Me.lstPipe.Items.Insert(SelectedItemIndex, Run.PipeRunName)
                For Each PipeInCurrentRun As AeccPipe In Run.AeccPipeList
                    PipeNames.Add(PipeInCurrentRun.Name)
                    Me.lstPipe.Items.Add("     " & PipeInCurrentRun.Name)
                    SelectedPipesList.Add(New PipeRunPipe(PipeInCurrentRun))
                Next
                PipeRunLocalCount += 1

            Next

        End If
        If PipeRunLocalCount = 1 Then
            cmdRun.Enabled = True

        ElseIf PipeRunLocalCount = 0 Then
            cmdRun.Enabled = False

        Else
            cmdRun.Enabled = False
        End If
        ' This check decides the final state: the Run button is enabled whenever at least one pipe
        ' was listed, however many runs were found.
        If SelectedPipesList.Count > 0 Then
            cmdRun.Enabled = True
        Else
            cmdRun.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Copies the form's controls into CommandSettings, persists them, then sets DialogResult to
    ''' OK, which closes the modal form and hands the settings to the caller.
    ''' </summary>
    Private Sub cmdRun_Click(sender As System.Object, e As System.EventArgs) Handles cmdRun.Click
        CommandSettings.ShouldAddAtCenter = RadioButtonShouldAddAtCenter.Checked
        CommandSettings.ShouldAddAtInsideWall = RadioButtonShouldAddAtInside.Checked
        CommandSettings.ShouldAddAtOutsideWall = RadioButtonShouldAddAtOutside.Checked
        CommandSettings.ShouldMergePipeRuns = CheckBoxMergePipeRuns.Checked
        CommandSettings.ShouldOutput3DPolyline = RadioButton3DPolyline.Checked
        ' The checks go Top, Crown, Center, Invert in order; when none of these four is checked,
        ' Bottom is stored.
        If RadioButtonTop.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Top
        ElseIf RadioButtonCrown.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Crown
        ElseIf RadioButtonCenter.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Center
        ElseIf RadioButtonInvert.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Invert
        Else
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Bottom
        End If
        If RadioButtonBreakAtStructures.Checked Then
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.BreakAtStructures
        Else
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.Continuous
        End If
        CommandSettings.ShouldIgnoreNullStructures = CheckBoxIgnoreNullStructures.Checked
        ' The curve spacing is taken from the text box even when feature-line output is chosen and
        ' the box is disabled.
        CommandSettings.CurvePipeDistance = TextBoxCurveIncrement.Text.ToDouble()
        SaveSettings()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Asks for a name in a modal dialog and saves the control's current selection under the
    ''' trimmed name; a blank name or a cancelled dialog saves nothing.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveSelection.Click
        Dim frmPipeEdit4SaveSelection_ As New frmPipeEdit4SaveSelection()
        Dim RetVal As System.Windows.Forms.DialogResult

        RetVal = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmPipeEdit4SaveSelection_)
        If RetVal = Windows.Forms.DialogResult.OK Then
            If Not Trim(frmPipeEdit4SaveSelection_.txtSavedSelectionName.Text) = "" Then
                'call to save the selection
                SelectPipe.SaveSelectionSet(Trim(frmPipeEdit4SaveSelection_.txtSavedSelectionName.Text))

            End If

        End If
    End Sub

    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click
        LoadSavedPipeRuns()
    End Sub

    ''' <summary>
    ''' Returns True only when a saved selection set was loaded; returns False when none are saved
    ''' or the dialog ends with anything but OK.
    ''' </summary>
    Public Function LoadSavedPipeRuns() As Boolean

        Dim frmPipeEdit4LoadSelection_ As New frmPipeEdit4LoadSelection()
        Dim RetVal As System.Windows.Forms.DialogResult

        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            'there are no items
            MsgBox("There are no saved items to load")
            Return False
        Else
            ' The dialog is shown again after each Ignore result, which deletes the highlighted
            ' set; the list is refilled each pass so the deleted entry disappears.
            Do
                Dim i As Integer

                frmPipeEdit4LoadSelection_.lstSavedSelections.Items.Clear()

                For i = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                    frmPipeEdit4LoadSelection_.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(i).ToString())
                Next

                RetVal = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmPipeEdit4LoadSelection_)

                If RetVal = Windows.Forms.DialogResult.Ignore Then
                    'delete the selected item

                    SelectPipe.DeleteSelectionSet(frmPipeEdit4LoadSelection_.lstSavedSelections.SelectedItem.ToString())
                    ' The entry is removed from the control's own list as well, keeping the next
                    ' pass and the empty check in step with the stored sets.
                    SelectPipe.lstSavedSelection.Items.Remove(frmPipeEdit4LoadSelection_.lstSavedSelections.SelectedItem.ToString())

                End If

            Loop While RetVal = Windows.Forms.DialogResult.Ignore
            If RetVal = Windows.Forms.DialogResult.OK Then

                'call to load the selected selection set
                SelectPipe.lstSavedSelection.SelectedIndex = frmPipeEdit4LoadSelection_.lstSavedSelections.SelectedIndex

                ' The index is synchronised first so the control's list highlights the same set
                ' that is then loaded by name.
                SelectPipe.LoadSelectionSet(frmPipeEdit4LoadSelection_.lstSavedSelections.SelectedItem.ToString())

                Return True
            Else
                Return False
            End If
        End If

    End Function


#Region "Register Functions to save and Load settings"

    ''' <summary>
    ''' Registry value names; each option is stored as a string under these names and read back by
    ''' LoadSettings.
    ''' </summary>
    Private Const AtStructureCenterSettingName As String = "AtStructureCenter"
    Private Const AtStructureInsideWallSettingName As String = "AtStructureInsideWall"
    Private Const AtStructureOutsideWallSettingName As String = "AtStructureOutsideWall"
    Private Const PipeElevLocationSettingName As String = "PipeElevLocation"
    Private Const PipeCurveIncrementSettingName As String = "PipeCurveIncrement"
    Private Const PipeShouldOutput3DPolylineName As String = "PipeShouldOutput3DPolyline"
    Private Const PipeShouldContinuousName As String = "PipeShouldContinuous"
    Private Const PipeShouldIgnoreNullStructuresName As String = "PipeShouldIgnoreNullStructures"

    ''' <summary>
    ''' Writes each option as text: booleans become "True" or "False" and the enums become their
    ''' member names, which LoadSettings compares against in lower case.
    ''' </summary>
    Private Sub SaveSettings()
        Dim RegUser As RegistryKey
        RegUser = Registry.CurrentUser
        SaveRegistryValue(RegUser, AtStructureCenterSettingName, CommandSettings.ShouldAddAtCenter.ToString())
        SaveRegistryValue(RegUser, AtStructureInsideWallSettingName, CommandSettings.ShouldAddAtInsideWall.ToString())
        SaveRegistryValue(RegUser, AtStructureOutsideWallSettingName, CommandSettings.ShouldAddAtOutsideWall.ToString())
        SaveRegistryValue(RegUser, PipeElevLocationSettingName, CommandSettings.PipeElevationLocation.ToString())
        SaveRegistryValue(RegUser, PipeCurveIncrementSettingName, CommandSettings.CurvePipeDistance.ToString())
        SaveRegistryValue(RegUser, PipeShouldOutput3DPolylineName, CommandSettings.ShouldOutput3DPolyline.ToString())
        SaveRegistryValue(RegUser, PipeShouldContinuousName, CommandSettings.SegmentType.ToString())
        SaveRegistryValue(RegUser, PipeShouldIgnoreNullStructuresName, CommandSettings.ShouldIgnoreNullStructures.ToString())
    End Sub

    ''' <summary>
    ''' Each radio group is restored from text; an empty or unknown value leaves the default branch
    ''' in effect, for example an unreadable elevation location selects Invert.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            Dim RegUser As RegistryKey
            Dim CurveIncrement As Double
            RegUser = Registry.CurrentUser

            RadioButtonShouldAddAtCenter.Checked = (GetRegistryvalue(RegUser, AtStructureCenterSettingName).Trim().ToLower() = "true")
            RadioButtonShouldAddAtInside.Checked = (GetRegistryvalue(RegUser, AtStructureInsideWallSettingName).Trim().ToLower() = "true")
            RadioButtonShouldAddAtOutside.Checked = (GetRegistryvalue(RegUser, AtStructureOutsideWallSettingName).Trim().ToLower() = "true")

            RadioButton3DPolyline.Checked = (GetRegistryvalue(RegUser, PipeShouldOutput3DPolylineName).Trim().ToLower() = "true")
            RadioButtonFeatureLine.Checked = Not RadioButton3DPolyline.Checked
            TextBoxCurveIncrement.Enabled = RadioButton3DPolyline.Checked
            ' A stored value that converts to 0, as a missing one may, is replaced by a
            ' drawing-unit default: 1.5 in a metric drawing, 5 otherwise.
            CurveIncrement = GetRegistryvalue(RegUser, PipeCurveIncrementSettingName).ToDouble()
            If CurveIncrement = 0 Then
                If CivilApplication.ActiveDocument.IsMetricDrawing() Then
                    CurveIncrement = 1.5
                Else
                    CurveIncrement = 5
                End If

            End If
            TextBoxCurveIncrement.Text = CStr(CurveIncrement)

            Dim PipeLocationString As String = GetRegistryvalue(RegUser, PipeElevLocationSettingName).Trim().ToLower()
            If PipeLocationString = Pipe3DPolySettings.PipeLocation.Top.ToString().ToLower() Then
                RadioButtonTop.Checked = True
            ElseIf PipeLocationString = Pipe3DPolySettings.PipeLocation.Crown.ToString().ToLower() Then
                RadioButtonCrown.Checked = True
            ElseIf PipeLocationString = Pipe3DPolySettings.PipeLocation.Center.ToString().ToLower() Then
                RadioButtonCenter.Checked = True
            ElseIf PipeLocationString = Pipe3DPolySettings.PipeLocation.Bottom.ToString().ToLower() Then
                RadioButtonBottom.Checked = True
            Else
                RadioButtonInvert.Checked = True
            End If
            ' Only the BreakAtStructures name selects that option; anything else, including an
            ' empty value, selects Continuous.
            If GetRegistryvalue(RegUser, PipeShouldContinuousName).Trim().ToLower() = Pipe3DPolySettings.SegmentTypes.BreakAtStructures.ToString().ToLower() Then
                RadioButtonBreakAtStructures.Checked = True
            Else
                RadioButtonContinuous.Checked = True
            End If
            CheckBoxIgnoreNullStructures.Checked = (GetRegistryvalue(RegUser, PipeShouldIgnoreNullStructuresName).Trim().ToLower() = "true")
        Catch
            ' Reached when reading fails, for example when the settings subkey does not yet exist;
            ' only the curve spacing gets its metric or imperial default here.
            Dim CurveIncrement As Double
            If CivilApplication.ActiveDocument.IsMetricDrawing() Then
                CurveIncrement = 1.5
            Else
                CurveIncrement = 5
            End If

            TextBoxCurveIncrement.Text = CStr(CurveIncrement)

        End Try
        ' Guarantees one structure position is selected after every load; on a first run all three
        ' values read false, so Center gets checked.
        If Not (RadioButtonShouldAddAtCenter.Checked Or RadioButtonShouldAddAtInside.Checked Or RadioButtonShouldAddAtOutside.Checked) Then
            RadioButtonShouldAddAtCenter.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the Software subkey and the settings subkey beneath it, creating them if
    ''' missing; both are disposed after the value is written.
    ''' </summary>
    Private Sub SaveRegistryValue(ByRef RegUser As RegistryKey, ByVal name As String, ByVal value As String)
        Using SoftwareKey As RegistryKey = RegUser.CreateSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.CreateSubKey("Civil Essentials")
                CompanyKey.SetValue(name, value)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns an empty string when the value is absent; when a subkey is absent OpenSubKey returns
    ''' Nothing, so the next call throws and LoadSettings moves to its Catch.
    ''' </summary>
    Private Function GetRegistryvalue(ByRef RegUser As RegistryKey, ByVal name As String) As String
        Using SoftwareKey As RegistryKey = RegUser.OpenSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.OpenSubKey("Civil Essentials")
                Return CompanyKey.GetValue(name, "").ToString()
            End Using
        End Using
    End Function
#End Region

    ''' <summary>
    ''' Turns a negative spacing into its positive value when the box loses focus, for example -3
    ''' becomes 3; zero and positive values are left as typed.
    ''' </summary>
    Private Sub TextBoxCurveIncrement_Validated(sender As System.Object, e As System.EventArgs) Handles TextBoxCurveIncrement.Validated
        Dim CurveIncrement As Double
        CurveIncrement = TextBoxCurveIncrement.Text.ToDouble
        If CurveIncrement < 0 Then
            CurveIncrement = Math.Abs(CurveIncrement)
            TextBoxCurveIncrement.Text = CurveIncrement
        End If
    End Sub

    Private Sub frmPipe3DPoly_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' For application versions below 16 only a message is shown; otherwise the form hides so the
    ''' user can pick pipes in the drawing.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Fabrikam Tools for more info.")
        Else
            Me.Hide()
            ' DoEvents lets the hide finish before the drawing selection starts, and again before
            ' the form returns.
            Application.DoEvents()
            SelectPipe.ssGetFilter()
            Application.DoEvents()
            Me.Show()
            ' The listing is rebuilt directly after the pick, so it reflects the new selection as
            ' soon as the form reappears.
            ListSelectedPipes()
        End If

    End Sub
    ''' <summary>
    ''' The curve spacing applies only to 3D polyline output, so the box is enabled just while that
    ''' option is selected, as LoadSettings also sets it.
    ''' </summary>
    Private Sub RadioButton3DPolyline_CheckedChanged(sender As Object, e As System.EventArgs) Handles RadioButton3DPolyline.CheckedChanged
        TextBoxCurveIncrement.Enabled = RadioButton3DPolyline.Checked
    End Sub
End Class
