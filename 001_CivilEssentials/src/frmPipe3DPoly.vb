' A dialog for picking Civil 3D pipes, grouping them into runs and collecting the options for
' drawing those runs as 3D polylines or feature lines. A selection control is placed where a
' placeholder label sits, and its events rebuild the pipe lists and the list box from runs sorted
' by PipeRun. Options are read from the current user's registry when the form is built and used to
' set the controls. On Run they are copied from the controls into CommandSettings, written back to
' the registry, and the dialog closes with OK. The results stay in the public lists and in
' CommandSettings.
Imports AutoCAD3d
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices.CivilApplication

Public Class frmPipe3DPoly
    ''' <summary>
    ''' Declared WithEvents so that ListSelectedPipes and SelectFromPlan can handle its
    ''' SelectionChanged and SelectFromPlan events. It is added to the group box at run time instead
    ''' of by the designer.
    ''' </summary>
    Private WithEvents SelectPipe As New ceSelectPipe
    ''' <summary>
    ''' Flat list of every pipe in the found runs, in run order. It is rebuilt on each selection
    ''' change, and its count decides whether Run is enabled.
    ''' </summary>
    Public SelectedPipesList As List(Of PipeRunPipe)
    ''' <summary>
    ''' Cached network. After the first lookup it is replaced only when the control reports a
    ''' different, non-empty network name.
    ''' </summary>
    Private CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' Holds one entry per found run, that run's last pipe, in the same order as PipeRunsFound.
    ''' </summary>
    Public LastPipesInRun As List(Of PipeRunPipe)
    Private PipeNames As List(Of String)
    Public PipeRunsFound As List(Of PipeRun)
    Public CommandSettings As Pipe3DPolySettings
    Private PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    ''' <summary>
    ''' Value names under the settings registry key. SaveSettings and LoadSettings must use the same
    ''' names, or saved options will not come back.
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

        ' This call is required by the designer.
        InitializeComponent()
        SelectedPipesList = New List(Of PipeRunPipe)
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeRunsFound = New List(Of PipeRun)
        PipeNames = New List(Of String)
        CommandSettings = New Pipe3DPolySettings
        ' Add any initialization after the InitializeComponent() call.
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        LoadSettings()
        LoadSelectPipeListForExport()
    End Sub

    ''' <summary>
    ''' Gives the selection control the hidden placeholder label's size, location and anchor, so the
    ''' designer layout decides where it appears.
    ''' </summary>
    Public Sub LoadSelectPipeListForExport()
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.GroupBoxSelectPipeRuns.Controls.Add(SelectPipe)
        If SelectedPipesList Is Nothing = True Then SelectedPipesList = New List(Of PipeRunPipe)
    End Sub
    ''' <summary>
    ''' Runs on every selection change and rebuilds all three lists and the list box from scratch,
    ''' so nothing from an earlier selection survives.
    ''' </summary>
    Sub ListSelectedPipes() Handles SelectPipe.SelectionChanged
        SelectedPipesList.Clear()
        LastPipesInRun.Clear()
        PipeNames.Clear()
        Dim NewNetworkName As String = SelectPipe.SelectedNetwork
        If CurrentPipeNetwork Is Nothing Then
            ' The first event looks up the network with no check on the name. Later events keep
            ' the cached network unless the name is non-empty and different.
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(NewNetworkName)
        ElseIf SelectPipe.SelectedNetwork <> "" And SelectPipe.SelectedNetwork <> CurrentPipeNetwork.Name Then
            CurrentPipeNetwork = PipeDoc.PipeNetworks.Item(NewNetworkName)
        End If
        ' Asks the control to fill its pipe list, which is read below through Count and
        ' ArrayOfPipes.
        SelectPipe.GetListOfPipes()
        lstPipe.Items.Clear()
        If SelectedPipesList Is Nothing = True Then
            SelectedPipesList = New List(Of PipeRunPipe)
        Else
            SelectedPipesList.Clear()
        End If
        Dim PipeRunsFoundCount As Integer = 0
        If SelectPipe.Count > 0 Then
            ' Each selected pipe is wrapped, then PipeRun groups the wrapped pipes into runs.
            Dim FoundPipes As List(Of PipeRunPipe) = SelectPipe.ArrayOfPipes.Select(Function(p) New PipeRunPipe(p)).ToList
            PipeRunsFound = PipeRun.SortProvidedAeccPipesIntoRuns(FoundPipes)

            For Each PipeRunFound In PipeRunsFound

                LastPipesInRun.Add(PipeRunFound.GetLastPipe)
                PipeRunFound.SetPipeRunNameByRangeOfPipes()
                ' Inserting at the current item count appends, so each run's name is followed by
                ' its pipes indented with five spaces. For example, two runs of two pipes give
                ' five lines: name A, P1, P2, name B, P3, and so on.
                Dim StrucCount = lstPipe.Items.Count
                lstPipe.Items.Insert(StrucCount, PipeRunFound.PipeRunName)
                For Each apipe In PipeRunFound.AeccPipeList
                    PipeNames.Add(apipe.Name)
                    lstPipe.Items.Add("     " & apipe.Name)
                    ' A fresh wrapper is made from each pipe in run order, so SelectedPipesList
                    ' follows the runs and not the order of selection.
                    SelectedPipesList.Add(New PipeRunPipe(apipe))
                Next
                PipeRunsFoundCount += 1
            Next
        End If
        If PipeRunsFoundCount = 1 Then
            cmdRun.Enabled = True
        ElseIf PipeRunsFoundCount = 0 Then
            cmdRun.Enabled = False
        Else
            cmdRun.Enabled = False
        End If
        ' This check sets the final state: Run is enabled whenever at least one pipe is listed,
        ' whatever the run count above.
        If SelectedPipesList.Count > 0 Then
            cmdRun.Enabled = True
        Else
            cmdRun.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies every control into CommandSettings and saves it to the registry. It then sets
    ''' DialogResult, which closes the modal form with OK.
    ''' </summary>
    Private Sub cmdRun_Click(sender As Object, e As System.EventArgs) Handles cmdRun.Click
        CommandSettings.ShouldAddAtCenter = Me.RadioButtonShouldAddAtCenter.Checked
        CommandSettings.ShouldAddAtInsideWall = Me.RadioButtonShouldAddAtInside.Checked
        CommandSettings.ShouldAddAtOutsideWall = Me.RadioButtonShouldAddAtOutside.Checked
        CommandSettings.ShouldMergePipeRuns = Me.CheckBoxMergePipeRuns.Checked
        CommandSettings.ShouldOutput3DPolyline = Me.RadioButton3DPolyline.Checked
        ' The first checked elevation button wins. If none of the four is checked, Bottom is used.
        If Me.RadioButtonTop.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Top
        ElseIf Me.RadioButtonCrown.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Crown
        ElseIf Me.RadioButtonCenter.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Center
        ElseIf Me.RadioButtonInvert.Checked Then
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Invert
        Else
            CommandSettings.PipeElevationLocation = Pipe3DPolySettings.PipeLocation.Bottom
        End If
        If Me.RadioButtonBreakAtStructures.Checked = True Then
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.BreakAtStructures
        Else
            CommandSettings.SegmentType = Pipe3DPolySettings.SegmentTypes.Continuous
        End If
        CommandSettings.ShouldIgnoreNullStructures = Me.CheckBoxIgnoreNullStructures.Checked
        ' The increment text has already been made non-negative by the Validated handler.
        CommandSettings.CurvePipeDistance = TextBoxCurveIncrement.Text.ToDouble

        SaveSettings()

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The name is trimmed, and a blank name saves nothing even when the helper dialog returns OK.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click
        Dim FormSaveSelection = New frmPipeEdit4SaveSelection
        Dim intPostSelectForm As DialogResult = ShowModalDialog(FormSaveSelection)
        If intPostSelectForm = Windows.Forms.DialogResult.OK Then
            If Not Trim(FormSaveSelection.txtSavedSelectionName.Text) = "" Then
                SelectPipe.SaveSelectionSet(Trim(FormSaveSelection.txtSavedSelectionName.Text))
            End If
        End If
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        LoadSavedPipeRuns()
    End Sub

    ''' <summary>
    ''' Returns False at once, with a message, when no sets are saved. An Ignore result deletes the
    ''' highlighted set and reopens the dialog. OK loads the chosen set and returns True. Any other
    ''' result returns False.
    ''' </summary>
    Function LoadSavedPipeRuns() As Boolean
        Dim FormLoadSelection = New frmPipeEdit4LoadSelection
        If SelectPipe.lstSavedSelection.Items.Count = 0 Then
            MsgBox("There are no saved items to load")
            Return False
        End If
        Dim intPostLoadSelectionForm As DialogResult
        Do
            ' The list is refilled on every pass so that a set deleted in the previous pass no
            ' longer shows.
            FormLoadSelection.lstSavedSelections.Items.Clear()
            For Z = 0 To SelectPipe.lstSavedSelection.Items.Count - 1
                FormLoadSelection.lstSavedSelections.Items.Add(SelectPipe.lstSavedSelection.Items.Item(Z).ToString)
            Next
            intPostLoadSelectionForm = ShowModalDialog(FormLoadSelection)

            If intPostLoadSelectionForm = Windows.Forms.DialogResult.Ignore Then
                SelectPipe.DeleteSelectionSet(FormLoadSelection.lstSavedSelections.SelectedItem.ToString)
                SelectPipe.lstSavedSelection.Items.Remove(FormLoadSelection.lstSavedSelections.SelectedItem.ToString)
            End If
        Loop Until Not intPostLoadSelectionForm = Windows.Forms.DialogResult.Ignore
        If intPostLoadSelectionForm = Windows.Forms.DialogResult.OK Then
            ' Keeps the control's own saved-selection list pointing at the same entry before that
            ' set is loaded.
            SelectPipe.lstSavedSelection.SelectedIndex = FormLoadSelection.lstSavedSelections.SelectedIndex()
            SelectPipe.LoadSelectionSet(FormLoadSelection.lstSavedSelections.SelectedItem.ToString)
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Everything is stored as a string: Booleans as True or False, enums by member name, and the
    ''' distance through Double.ToString. LoadSettings parses these same forms back.
    ''' </summary>
    Private Sub SaveSettings()
        Dim regUser As Microsoft.Win32.RegistryKey = Registry.CurrentUser
        SaveRegistryValue(regUser, AtStructureCenterSettingName, CommandSettings.ShouldAddAtCenter.ToString)
        SaveRegistryValue(regUser, AtStructureInsideWallSettingName, CommandSettings.ShouldAddAtInsideWall.ToString)
        SaveRegistryValue(regUser, AtStructureOutsideWallSettingName, CommandSettings.ShouldAddAtOutsideWall.ToString)
        SaveRegistryValue(regUser, PipeElevLocationSettingName, CommandSettings.PipeElevationLocation.ToString)
        SaveRegistryValue(regUser, PipeCurveIncrementSettingName, CommandSettings.CurvePipeDistance.ToString)
        SaveRegistryValue(regUser, PipeShouldOutput3DPolylineName, CommandSettings.ShouldOutput3DPolyline.ToString)
        SaveRegistryValue(regUser, PipeShouldContinuousName, CommandSettings.SegmentType.ToString)
        SaveRegistryValue(regUser, PipeShouldIgnoreNullStructuresName, CommandSettings.ShouldIgnoreNullStructures.ToString)
    End Sub

    Private Sub LoadSettings()
        Try
            Dim regUser As Microsoft.Win32.RegistryKey = Registry.CurrentUser
            ' Booleans are compared to "true" after trimming and lowercasing, so a missing value,
            ' read as an empty string, gives False.
            Me.RadioButtonShouldAddAtCenter.Checked = GetRegistryvalue(regUser, AtStructureCenterSettingName).Trim.ToLower = "true"
            Me.RadioButtonShouldAddAtInside.Checked = GetRegistryvalue(regUser, AtStructureInsideWallSettingName).Trim.ToLower = "true"
            Me.RadioButtonShouldAddAtOutside.Checked = GetRegistryvalue(regUser, AtStructureOutsideWallSettingName).Trim.ToLower = "true"
            Me.RadioButton3DPolyline.Checked = GetRegistryvalue(regUser, PipeShouldOutput3DPolylineName).Trim.ToLower = "true"
            Me.RadioButtonFeatureLine.Checked = Not (Me.RadioButton3DPolyline.Checked)
            Me.TextBoxCurveIncrement.Enabled = Me.RadioButton3DPolyline.Checked
            Dim CurveIncrement As Double = GetRegistryvalue(regUser, PipeCurveIncrementSettingName).ToDouble
            If CurveIncrement = 0 Then
                If ActiveDocument.IsMetricDrawing Then
                    CurveIncrement = 1.5
                Else : CurveIncrement = 5
                End If
            End If
            Me.TextBoxCurveIncrement.Text = CurveIncrement
            ' Invert is the fallback for any text that matches no other location name, including
            ' an empty value.
            Select Case Me.GetRegistryvalue(regUser, PipeElevLocationSettingName).Trim.ToLower
                Case Pipe3DPolySettings.PipeLocation.Top.ToString.ToLower
                    Me.RadioButtonTop.Checked = True
                Case Pipe3DPolySettings.PipeLocation.Crown.ToString.ToLower
                    Me.RadioButtonCrown.Checked = True
                Case Pipe3DPolySettings.PipeLocation.Center.ToString.ToLower
                    Me.RadioButtonCenter.Checked = True
                Case Pipe3DPolySettings.PipeLocation.Bottom.ToString.ToLower
                    Me.RadioButtonBottom.Checked = True
                Case Else
                    Me.RadioButtonInvert.Checked = True
            End Select
            ' Any text other than the BreakAtStructures name, including an empty value, selects
            ' Continuous.
            If Me.GetRegistryvalue(regUser, PipeShouldContinuousName).Trim.ToLower = Pipe3DPolySettings.SegmentTypes.BreakAtStructures.ToString.ToLower Then
                Me.RadioButtonBreakAtStructures.Checked = True
            Else
                Me.RadioButtonContinuous.Checked = True
            End If
            CheckBoxIgnoreNullStructures.Checked = Me.GetRegistryvalue(regUser, PipeShouldIgnoreNullStructuresName).Trim().ToLower() = "true"
        Catch ex As Exception
            Dim CurveIncrement As Double
            If ActiveDocument.IsMetricDrawing Then
                CurveIncrement = 1.5
            Else : CurveIncrement = 5
            End If
            TextBoxCurveIncrement.Text = CurveIncrement
        End Try
        ' Makes sure at least one structure position button is checked, for example on first use
        ' when nothing was saved.
        If Me.RadioButtonShouldAddAtCenter.Checked = False And Me.RadioButtonShouldAddAtInside.Checked = False And Me.RadioButtonShouldAddAtOutside.Checked = False Then
            Me.RadioButtonShouldAddAtCenter.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' CreateSubKey opens the subkey, or creates it if it is absent, so saving works on first use.
    ''' Each key handle is closed by its Using block.
    ''' </summary>
    Private Sub SaveRegistryValue(ByRef RegUser As Microsoft.Win32.RegistryKey, ByVal name As String, ByVal value As String)
        Using SoftwareKey As RegistryKey = RegUser.CreateSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.CreateSubKey("Civil Essentials")
                CompanyKey.SetValue(name, value)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns an empty string when the value is missing. It throws when either subkey is missing,
    ''' which LoadSettings catches.
    ''' </summary>
    Private Function GetRegistryvalue(ByRef RegUser As RegistryKey, ByVal name As String) As String
        Using SoftwareKey As RegistryKey = RegUser.OpenSubKey("Software")
            Using CompanyKey As RegistryKey = SoftwareKey.OpenSubKey("Civil Essentials")
                Return CompanyKey.GetValue(name, "").ToString
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Turns a negative increment positive and writes it back, so -2.5 becomes 2.5. Other values
    ''' are left as typed.
    ''' </summary>
    Private Sub TextBoxCurveIncrement_Validated(sender As Object, e As System.EventArgs) Handles TextBoxCurveIncrement.Validated
        Dim Increment As Double = TextBoxCurveIncrement.Text.ToDouble
        If Increment < 0 Then
            Increment = Math.Abs(Increment)
            TextBoxCurveIncrement.Text = Increment
        End If
    End Sub

    Private Sub frmPipe3DPoly_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Returns before touching the form when the host's parsed version number is below 16.
    ''' </summary>
    Private Sub SelectFromPlan() Handles SelectPipe.SelectFromPlan
        If GetVersionNumberFromString(ceApp.AeccCOMApp.Application.Version) < 16 Then
            MsgBox("Select from plan is temporarily not enabled in Civil 3d 2009. This should be corrected shortly. Please contact Seldador Software for more info.")
            Exit Sub
        End If
        ' The form is hidden so the user can pick in the drawing. DoEvents lets the hide and the
        ' later show be processed around the selection prompt, and the list is rebuilt from the
        ' new selection.
        Me.Hide()
        System.Windows.Forms.Application.DoEvents()
        SelectPipe.ssGetFilter()
        System.Windows.Forms.Application.DoEvents()
        Me.Show()
        ListSelectedPipes()
    End Sub

    ''' <summary>
    ''' The curve increment stays editable only while 3D polyline output is chosen, matching what
    ''' LoadSettings sets.
    ''' </summary>
    Private Sub RadioButton3DPolyline_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3DPolyline.CheckedChanged
        Me.TextBoxCurveIncrement.Enabled = Me.RadioButton3DPolyline.Checked
    End Sub

End Class
