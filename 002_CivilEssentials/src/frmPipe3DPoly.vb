' Dialog that gathers a set of pipe runs and the output options for them: elevation location,
' point at structures, 3D polyline or feature line, segment type and curve increment. Pipes are
' picked through an embedded selection control. Each SelectionChanged event rebuilds the run list
' shown in lstPipe, plus the flat pipe list and the list of last pipes. Options are loaded from
' the current user's registry when the form is constructed. Clicking Run copies them into
' CommandSettings, writes them back to the registry and closes the dialog with OK. Saved
' selections are stored, loaded and deleted through two helper dialogs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports AecUiPipe = Autodesk.AECC.Interop.UiPipe
Imports AeccPipe = Autodesk.AECC.Interop.Pipe

Imports System.Runtime.InteropServices
Imports Microsoft.Win32


Public Class frmPipe3DPoly

    ''' <summary>
    ''' Declared WithEvents so that its SelectionChanged and SelectFromPlan events reach
    ''' ListSelectedPipes and SelectFromPlan below.
    ''' </summary>
    Private WithEvents SelectPipe As New ceSelectPipe
    ''' <summary>
    ''' Holds every listed pipe in run order, not in the order picked; it is rebuilt on each
    ''' selection change.
    ''' </summary>
    Public SelectedPipesList As List(Of PipeRunPipe)
    ''' <summary>
    ''' Kept across selection changes so the network is looked up again only when the control
    ''' reports a different, non-empty network name.
    ''' </summary>
    Private CurrentPipeNetwork As AeccPipe.AeccPipeNetwork
    ''' <summary>
    ''' One entry per run, taken from GetLastPipe, in the same order as PipeRunsFound.
    ''' </summary>
    Public LastPipesInRun As List(Of PipeRunPipe)
    Private PipeNames As List(Of String)


    Public PipeRunsFound As List(Of PipeRun)

    ''' <summary>
    ''' Filled from the form controls only when Run is clicked; until then it holds the defaults of
    ''' a new Pipe3DPolySettings.
    ''' </summary>
    Public CommandSettings As Pipe3DPolySettings
    Private PipeDoc As AecUiPipe.IAeccPipeDocument


    ''' <summary>
    ''' Registry value names under the current user's Software subkey. The PipeShouldContinuous
    ''' value stores the SegmentType enum name, not a Boolean.
    ''' </summary>
    Private Const AtStructureCenterSettingName As String = "AtStructureCenter"
    Private Const AtStructureInsideWallSettingName As String = "AtStructureInsideWall"
    Private Const AtStructureOutsideWallSettingName As String = "AtStructureOutsideWall"
    Private Const PipeElevLocationSettingName As String = "PipeElevLocation"
    Private Const PipeCurveIncrementSettingName As String = "PipeCurveIncrement"
    Private Const PipeShouldOutput3DPolylineName As String = "PipeShouldOutput3DPolyline"
    Private Const PipeShouldContinuousName As String = "PipeShouldContinuous"
    Private Const PipeShouldIgnoreNullStructuresName As String = "PipeShouldIgnoreNullStructures"


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SelectedPipesList = New List(Of PipeRunPipe)
        ' The lists are created before LoadSettings and the selection control are set up, because
        ' a SelectionChanged raised later clears and refills them.
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeRunsFound = New List(Of PipeRun)
        PipeNames = New List(Of String)

        CommandSettings = New Pipe3DPolySettings
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument

        'Load Registry Values to Radio Buttons

        LoadSettings()
        ' Runs after LoadSettings, so the registry-driven control states are in place before the
        ' selection control is added.
        LoadSelectPipeListForExport()

    End Sub


    Public Sub LoadSelectPipeListForExport()

        ' lblProxy only marks where the selection control goes. Its size, location and anchor are
        ' copied so the control resizes with the form in the same way, and then the placeholder is
        ' hidden.
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor

        GroupBoxSelectPipeRuns.Controls.Add(SelectPipe)

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the whole listing from the control's current selection. Pipes are wrapped as
    ''' PipeRunPipe and grouped by PipeRun.SortProvidedAeccPipesIntoRuns. Each run then adds a
    ''' header line named after its pipe range, followed by its pipes.
    ''' </summary>
    Public Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged

        '-------------------------------------------------------------------------------
        '---Set the correct network to consider ---------------------------------------
        '-------------------------------------------------------------------------------

        SelectedPipesList.Clear()
        LastPipesInRun.Clear()
        PipeNames.Clear()
        Dim tempNetwork As String = SelectPipe.SelectedNetwork
        ' On the first call the network is taken from the control unconditionally. After that, an
        ' empty or unchanged network name keeps the cached network.
        If CurrentPipeNetwork Is Nothing Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(tempNetwork)
        Else
            If SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
                CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(tempNetwork)
            End If
        End If

        SelectPipe.GetListOfPipes()

        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If

        Dim numPipeRuns As Integer = 0
        If SelectPipe.Count > 0 Then

            ' Only the control's ArrayOfPipes feeds the run sorting; SelectedPipesList is refilled
            ' afterwards from the sorted runs.
            Dim FoundPipes As List(Of PipeRunPipe) = SelectPipe.ArrayOfPipes.Select(Function(p) New PipeRunPipe(p)).ToList


            PipeRunsFound = PipeRun.SortProvidedAeccPipesIntoRuns(FoundPipes)


            'We now proceed to list all the pipes in the list view
            Dim aRun As PipeRun
            For Each aRun In PipeRunsFound
                LastPipesInRun.Add(aRun.GetLastPipe)
                aRun.SetPipeRunNameByRangeOfPipes()

                ' Inserting at the current count appends, so the run header lands directly after
                ' the previous run's pipes.
                Dim a As Integer = lstPipe.Items.Count
                lstPipe.Items.Insert(a, aRun.PipeRunName)

                '------------------------------------------
                For Each aPipe As Autodesk.AECC.Interop.Pipe.AeccPipe In aRun.AeccPipeList
                    PipeNames.Add(aPipe.Name)
                    ' The five leading spaces indent pipe names under their run header. PipeNames
                    ' and SelectedPipesList get the same pipes in the same order as these lines.
                    lstPipe.Items.Add("     " & aPipe.Name)
                    SelectedPipesList.Add(New PipeRunPipe(aPipe))
                Next
                '------------------------------------------

                numPipeRuns = numPipeRuns + 1
            Next


        End If
        '==================================================

        If numPipeRuns = 1 Then
            cmdRun.Enabled = True
        ElseIf numPipeRuns = 0 Then
            cmdRun.Enabled = False
        Else
            cmdRun.Enabled = False
        End If
        ' This test decides the final state of Run. With two runs the button is disabled above but
        ' re-enabled here, because pipes were listed. It is left disabled only when no pipe was
        ' listed.
        If SelectedPipesList.Count > 0 Then
            cmdRun.Enabled = True
        Else
            cmdRun.Enabled = False
        End If

    End Sub


    Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click

        CommandSettings.ShouldAddAtCenter = RadioButtonShouldAddAtCenter.Checked
        CommandSettings.ShouldAddAtInsideWall = RadioButtonShouldAddAtInside.Checked
        CommandSettings.ShouldAddAtOutsideWall = RadioButtonShouldAddAtOutside.Checked
        CommandSettings.ShouldMergePipeRuns = CheckBoxMergePipeRuns.Checked
        CommandSettings.ShouldOutput3DPolyline = RadioButton3DPolyline.Checked

        ' Exactly one elevation option is expected to be checked. If none of the first four is
        ' checked, the value falls through to Bottom.
        If RadioButtonTop.Checked = True Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Top
        ElseIf RadioButtonCrown.Checked = True Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Crown
        ElseIf RadioButtonCenter.Checked = True Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Center
        ElseIf RadioButtonInvert.Checked = True Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Invert
        Else 'RadioButtonBottom.Checked = True Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Bottom
        End If


        If RadioButtonBreakAtStructures.Checked = True Then
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.BreakAtStructures
        Else 'RadioButtonContinuous.Checked = True Then
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.Continuous
        End If

        CommandSettings.ShouldIgnoreNullStructures = CheckBoxIgnoreNullStructures.Checked
        ' The curve increment is parsed from the text box as it stands.
        ' TextBoxCurveIncrement_Validated has already turned a negative entry positive.
        CommandSettings.CurvePipeDistance = TextBoxCurveIncrement.Text.ToDouble

        SaveSettings()

        ' Setting DialogResult on a modal form closes it, so the settings must be complete and
        ' saved before this line.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click

        Dim fresn As New frmPipeEdit4SaveSelection

        Dim dcResult As DialogResult = Application.ShowModalDialog(fresn)
        If dcResult = Windows.Forms.DialogResult.OK Then
            ' A name that is blank after trimming saves nothing, but the dialog still closes.
            If Trim(fresn.txtSavedSelectionName.Text) <> "" Then
                SelectPipe.SaveSelectionSet(Trim(fresn.txtSavedSelectionName.Text))
            End If
        End If

    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click

        LoadSavedPipeRuns()

    End Sub
    ''' <summary>
    ''' Returns True only when a saved selection was chosen with OK and loaded into the selection
    ''' control.
    ''' </summary>
    Public Function LoadSavedPipeRuns() As Boolean

        Dim fSelect As New frmPipeEdit4LoadSelection
        ' With nothing saved, the picker is never shown and the call returns False at once.
        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            MsgBox("There are no saved items to load")
            Return False
        End If


        Dim dcResult As DialogResult
        ' The picker is refilled and shown again after every deletion, because an Ignore result is
        ' used here as the delete request. Any other result ends the loop.
        Do
            Dim a As Integer


            'get selections and fill up the form (fresh new form)
            fSelect.lstSavedSelections.Items.Clear()
            For a = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                fSelect.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items(a).ToString)
            Next

            'Show the form
            dcResult = Application.ShowModalDialog(fSelect)
            If dcResult = Windows.Forms.DialogResult.Ignore Then
                'something to delete??
                SelectPipe.DeleteSelectionSet(fSelect.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(fSelect.lstSavedSelections.SelectedItem.ToString)
            End If

        Loop Until dcResult <> Windows.Forms.DialogResult.Ignore
        If dcResult = Windows.Forms.DialogResult.OK Then
            ' The picker was filled in the same order as the control's saved list, so the same
            ' index selects the same entry in both.
            SelectPipe.lstSavedSelection.SelectedIndex = fSelect.lstSavedSelections.SelectedIndex
            SelectPipe.LoadSelectionSet(fSelect.lstSavedSelections.SelectedItem.ToString)
            Return True
        Else
            Return False
        End If

    End Function


    Private Sub SaveSettings()
        ' Values go under Software plus a fixed subkey of HKEY_CURRENT_USER, so each Windows user
        ' keeps their own settings.
        Dim RegUser As RegistryKey = Registry.CurrentUser

        ' Booleans are saved as "True" or "False"; LoadSettings compares them after trimming and
        ' lower-casing.
        SaveRegistryValue(RegUser, AtStructureCenterSettingName, CommandSettings.ShouldAddAtCenter.ToString)
        SaveRegistryValue(RegUser, AtStructureInsideWallSettingName, CommandSettings.ShouldAddAtInsideWall.ToString)
        SaveRegistryValue(RegUser, AtStructureOutsideWallSettingName, CommandSettings.ShouldAddAtOutsideWall.ToString)
        SaveRegistryValue(RegUser, PipeElevLocationSettingName, CommandSettings.PipeElevationLocation.ToString)
        SaveRegistryValue(RegUser, PipeCurveIncrementSettingName, CommandSettings.CurvePipeDistance.ToString)
        SaveRegistryValue(RegUser, PipeShouldOutput3DPolylineName, CommandSettings.ShouldOutput3DPolyline.ToString)
        SaveRegistryValue(RegUser, PipeShouldContinuousName, CommandSettings.SegmentType.ToString)
        SaveRegistryValue(RegUser, PipeShouldIgnoreNullStructuresName, CommandSettings.ShouldIgnoreNullStructures.ToString)
    End Sub

    ''' <summary>
    ''' Restores the control states from the registry. If the subkeys do not exist yet, opening them
    ''' yields Nothing and the next call throws. The Catch block then sets only the default curve
    ''' increment and leaves every other control as designed.
    ''' </summary>
    Private Sub LoadSettings()
        Try

            Dim RegUser As RegistryKey = Registry.CurrentUser

            RadioButtonShouldAddAtCenter.Checked = (GetRegistryvalue(RegUser, AtStructureCenterSettingName).Trim.ToLower = "true")
            RadioButtonShouldAddAtInside.Checked = (GetRegistryvalue(RegUser, AtStructureInsideWallSettingName).Trim.ToLower = "true")
            RadioButtonShouldAddAtOutside.Checked = (GetRegistryvalue(RegUser, AtStructureOutsideWallSettingName).Trim.ToLower = "true")


            RadioButton3DPolyline.Checked = (GetRegistryvalue(RegUser, PipeShouldOutput3DPolylineName).Trim.ToLower = "true")
            ' The feature line option is set as the opposite of the 3D polyline option, and the
            ' curve increment box is usable only for 3D polylines.
            RadioButtonFeatureLine.Checked = Not RadioButton3DPolyline.Checked
            TextBoxCurveIncrement.Enabled = RadioButton3DPolyline.Checked

            Dim curveIncrement As Double = GetRegistryvalue(RegUser, PipeCurveIncrementSettingName).ToDouble
            ' A value that reads as 0.0 is replaced by a unit-based default: 1.5 in a metric
            ' drawing, otherwise 5.
            If curveIncrement = 0.0 Then
                Dim civilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                If civilDoc.IsMetricDrawing Then
                    curveIncrement = 1.5
                Else
                    curveIncrement = 5
                End If

            End If
            TextBoxCurveIncrement.Text = curveIncrement


            ' The stored enum name is matched case-insensitively against Top, Crown, Center and
            ' Bottom. Anything else, including an empty value, checks Invert. For example, "crown
            ' " trims to "crown" and checks RadioButtonCrown.
            Dim strLoc As String = GetRegistryvalue(RegUser, PipeElevLocationSettingName).Trim.ToLower
            Dim sameAsSettings As Boolean = (strLoc = Pipe3DPolySettings.PipeLocation.Top.ToString.ToLower)
            If sameAsSettings Then
                RadioButtonTop.Checked = True
            Else
                sameAsSettings = (strLoc = Pipe3DPolySettings.PipeLocation.Crown.ToString.ToLower)
                If sameAsSettings Then
                    RadioButtonCrown.Checked = True
                Else
                    sameAsSettings = (strLoc = Pipe3DPolySettings.PipeLocation.Center.ToString.ToLower)
                    If sameAsSettings Then
                        RadioButtonCenter.Checked = True
                    Else
                        sameAsSettings = (strLoc = Pipe3DPolySettings.PipeLocation.Bottom.ToString.ToLower)
                        If sameAsSettings Then
                            RadioButtonBottom.Checked = True
                        Else
                            RadioButtonInvert.Checked = True
                        End If
                    End If
                End If
            End If

            Dim strBreak As String = GetRegistryvalue(RegUser, PipeShouldContinuousName).Trim.ToLower
            ' Only a stored "BreakAtStructures" selects breaking at structures; an empty or
            ' unknown value selects Continuous.
            sameAsSettings = (strBreak = Pipe3DPolySettings.SegmentTypes.BreakAtStructures.ToString.ToLower)
            If sameAsSettings Then
                RadioButtonBreakAtStructures.Checked = True
            Else
                RadioButtonContinuous.Checked = True
            End If

            CheckBoxIgnoreNullStructures.Checked = (GetRegistryvalue(RegUser, PipeShouldIgnoreNullStructuresName).Trim.ToLower = "true")


        Catch ex As Exception
            Dim curveIncrement As Double
            Dim civilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            If civilDoc.IsMetricDrawing Then
                curveIncrement = 1.5
            Else
                curveIncrement = 5
            End If
            TextBoxCurveIncrement.Text = curveIncrement
        End Try

        ' Ensures one structure-position option is checked. With no stored values at all, Center
        ' is checked.
        If RadioButtonShouldAddAtCenter.Checked = False And RadioButtonShouldAddAtInside.Checked = False And RadioButtonShouldAddAtOutside.Checked = False Then
            RadioButtonShouldAddAtCenter.Checked = True
        End If

    End Sub

    Private Sub SaveRegistryValue(ByRef RegUser As RegistryKey, name As String, value As String)
        ' CreateSubKey opens each key or creates it when missing. The Using blocks close both keys
        ' after the value is written.
        Using SoftwareKey As RegistryKey = RegUser.CreateSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.CreateSubKey("Civil Essentials")
                CompanyKey.SetValue(name, value)
            End Using
        End Using
    End Sub

    Private Function GetRegistryvalue(ByRef RegUser As RegistryKey, name As String) As String
        Using SoftwareKey As RegistryKey = RegUser.OpenSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.OpenSubKey("Civil Essentials")
                ' A value that is missing under an existing key comes back as an empty string,
                ' which the callers treat as False or as no setting.
                Return CompanyKey.GetValue(name, "").ToString
            End Using
        End Using
    End Function

    Private Sub TextBoxCurveIncrement_Validated(sender As Object, e As EventArgs) Handles TextBoxCurveIncrement.Validated
        Dim value As Double = TextBoxCurveIncrement.Text.ToDouble
        ' Negative entries are made positive; for example, -2.5 becomes 2.5. Zero and positive
        ' values are left as typed.
        If value < 0 Then
            value = Math.Abs(value)
            TextBoxCurveIncrement.Text = value
        End If

    End Sub

    Private Sub frmPipe3DPoly_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Handles the selection control's request to pick pipes in the drawing. If the version number
    ''' parsed from the application's Version string is below 16, the user gets a message and
    ''' nothing else happens.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan

        Dim tempstrVER As String = ceApp.AeccCOMApp.Application.Version
        Dim tempstrV As String = GetVersionNumberFromString(tempstrVER)
        Dim tempVERN As Double = CDbl(tempstrV)

        If tempVERN < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
            Exit Sub
        End If

        ' The form is hidden and pending window messages are processed before selecting in the
        ' drawing. After selection it is shown again and the listing is rebuilt from the new
        ' selection.
        Me.Hide()
        Windows.Forms.Application.DoEvents()
        SelectPipe.ssGetFilter()
        Windows.Forms.Application.DoEvents()
        Me.Show()

        ListSelectedPipes()
    End Sub


    Private Sub RadioButton3DPolyline_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3DPolyline.CheckedChanged
        ' Keeps the curve increment box enabled only while 3D polyline output is chosen, matching
        ' the state LoadSettings sets at start-up.
        TextBoxCurveIncrement.Enabled = RadioButton3DPolyline.Checked
    End Sub


End Class
