' Modeless dialog that drives a GradeTool object for up to three drawing blocks. The user edits
' elevations, distances, elevation deltas and percent grades for segment 1-2 and segment 2-3. All
' values live on the shared GradeToolCmd: UpdateValues pushes the text boxes into it, and
' UpdateAllControls and the mode-specific Update helpers pull rounded values back out. The mode
' radio buttons decide which values are held: Hold Delta, Hold Grade and No Break collapse the
' dialog to one segment, while Hold Distance, Hold Elevation and Interpolate show both. Typing
' marks the model dirty, and Enter or leaving a box records which box changed and runs
' RecalcFields for the active mode. Pick buttons hide the dialog while the user selects in the
' drawing, then reload the boxes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Public Class frmGradeToolModeless
    ''' <summary>
    ''' Shared model for the whole dialog. Every handler reads and writes elevations, distances,
    ''' deltas, grades and display options on this object, and most handlers exit at once while it
    ''' is Nothing.
    ''' </summary>
    Private GradeToolCmd As GradeTool
    Public Sub New(ByRef grdToolCmd As GradeTool)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GradeToolCmd = grdToolCmd

        ' Wraps the two grade text boxes and their labels inside GradeToolCmd, which hands them
        ' back as Grade1_2Field and Grade2_3Field. This must run before anything below touches
        ' those field objects, such as the rbNoBreak handler hiding the 2-3 grade field.
        GradeToolCmd.CreateGradeFields(txtGrade1_2, lblGrade1_2, lblGrade1_2b, txtGrade2_3, lblGrade2_3a, lblGrade2_3b)

        ' Fills the text boxes from the model. Each assignment fires a TextChanged handler, so
        ' IsDirty is True when the dialog first appears, and the first Enter or lost focus
        ' recalculates.
        UpdateAllControls()

        ' When this changes the check state it fires rbNoBreak_CheckedChanged, which records the
        ' No Break mode and collapses the 2-3 fields if they are visible. GradeToolCmd is already
        ' assigned, so that handler does not exit early.
        rbNoBreak.Checked = True
        ' Called explicitly because the chkLabelGrade assignment below fires
        ' chkLabelGrade_CheckedChanged only when the check state actually changes.
        GradeFieldsEnableOrDisable()
        ' Each check box and text box assignment here fires its own change handler, which writes
        ' the same value straight back to GradeToolCmd. The text boxes receive the numeric
        ' properties through implicit conversion to String.
        chkLabelGrade.Checked = GradeToolCmd.IsLabelGrade
        chkAppendPct.Checked = GradeToolCmd.ShowPercent
        chkShowDistance.Checked = GradeToolCmd.ShowDistance
        chkShowAtSymbol.Checked = GradeToolCmd.ShowAtSymbol
        chkShowDelta.Checked = GradeToolCmd.ShowDelta
        txtTextSize.Text = GradeToolCmd.TextSize
        txtLeaderLength.Text = GradeToolCmd.LeaderLength
        txtLeaderArrow.Text = GradeToolCmd.LeaderArrow

    End Sub


    ''' <summary>
    ''' Hands the update to GradeToolCmd.UpdateBlocks. Unlike the pick handlers, it does not call
    ''' UpdateValues or RecalcFields first.
    ''' </summary>
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.UpdateBlocks()
    End Sub

    ''' <summary>
    ''' Saves the window position under the current user's registry hive, then hides the form
    ''' instead of closing it. The form instance and its values therefore remain for the next time
    ''' it is shown.
    ''' </summary>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim regKey2 As Microsoft.Win32.RegistryKey

        regKey = Microsoft.Win32.Registry.CurrentUser
        ' CreateSubKey opens the key when it exists and creates it otherwise, returning a writable
        ' key.
        regKey2 = regKey.CreateSubKey("Software\Civil Essentials\Grade Tool")

        If regKey2 IsNot Nothing Then
            ' Left and Top are stored as DWORD values named x and y.
            regKey2.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)
            regKey2.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)
            regKey2.Close()
        End If

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Hides the dialog and gives focus to the drawing view so the user can select in the drawing.
    ''' On a successful pick, the previous placement data is restored, every text box is reloaded
    ''' from the model and the blocks are updated. The dialog reappears either way.
    ''' </summary>
    Private Sub cmdPick1_Click(sender As Object, e As EventArgs) Handles cmdPick1.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView
        If GradeToolCmd.PickBlock1 = True Then
            GradeToolCmd.RestorePreviousPlaceBlockData
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If
        Me.Show()

    End Sub

    ''' <summary>
    ''' Same hide, pick, reload and show sequence as cmdPick1_Click, for the second block.
    ''' </summary>
    Private Sub cmdPick2_Click(sender As Object, e As EventArgs) Handles cmdPick2.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView
        If GradeToolCmd.PickBlock2 = True Then
            GradeToolCmd.RestorePreviousPlaceBlockData
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If
        Me.Show()
    End Sub
    ''' <summary>
    ''' Same hide, pick, reload and show sequence as cmdPick1_Click, for the third block.
    ''' </summary>
    Private Sub cmdPick3_Click(sender As Object, e As EventArgs) Handles cmdPick3.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView
        If GradeToolCmd.PickBlock3 = True Then
            GradeToolCmd.RestorePreviousPlaceBlockData
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If

        Me.Show()

    End Sub

    ''' <summary>
    ''' Hides the dialog while the reference entity is picked. On success the boxes are reloaded
    ''' from the model. On failure the linear-distance option is checked, and its handler removes
    ''' the reference line.
    ''' </summary>
    Private Sub ButtonPickLineEntity_Click(sender As Object, e As EventArgs) Handles ButtonPickLineEntity.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView
        If GradeToolCmd.PickThePline = True Then
            UpdateAllControls()
        Else
            rbDistanceLinear.Checked = True
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' Enables the pick button and its label only while entity distance is chosen. Checking it
    ''' starts a pick at once; unlike ButtonPickLineEntity_Click, the result is not checked and the
    ''' controls are not reloaded.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceEntity.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        ButtonPickLineEntity.Enabled = rbDistanceEntity.Checked
        Label10.Enabled = rbDistanceEntity.Checked
        If rbDistanceEntity.Checked = True Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView
            GradeToolCmd.PickThePline()
            Me.Show
        End If

    End Sub

    ''' <summary>
    ''' Only the checked transition acts: GradeToolCmd discards its reference line.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceLinear.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbDistanceLinear.Checked = True Then
            GradeToolCmd.RemoveReferenceLine()
        End If

    End Sub

    ''' <summary>
    ''' Forces a two-segment mode before GradeToolCmd.Grades runs. Checking Hold Distance fires its
    ''' handler, which opens the 2-3 fields and recalculates through HoldElevation.
    ''' </summary>
    Private Sub cmdGrades_Click(sender As Object, e As EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
            rbHoldDistance.Checked = True
        End If

        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.Grades()

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Looks for the help file on the host application's search path for the current drawing
        ' and opens the grade tool topic. Any exception from the lookup or from Help.ShowHelp is
        ' swallowed, so a missing help file leaves the click with no visible effect.
        Dim db As Database = ceDatabase.GetCurDwg
        Dim HelpFile As String
        Try
            HelpFile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, HelpFile, "grade-tool.htm")
        Catch ex As System.Exception
        End Try

    End Sub

    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        ' Leaves all resetting to GradeToolCmd; the text boxes are not reloaded here.
        GradeToolCmd.Reset()
    End Sub

    ''' <summary>
    ''' Hold Delta, Hold Grade and No Break are single-segment modes. When the 2-3 fields are
    ''' showing, the current 1-2 distance becomes the default distance, the boxes are pushed to the
    ''' model, the model folds segment 2-3 away and the controls collapse to match. UpdateValues
    ''' must come before CloseFields2_3 so the model works from what is on screen.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDelta.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbHoldDelta.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Delta"
            If txtElev3.Visible = True Then
                GradeToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                GradeToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same collapse sequence as rbHoldDelta_CheckedChanged, recording Hold Grade.
    ''' </summary>
    Private Sub rbHoldGrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGrade.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbHoldGrade.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Grade"

            If txtElev3.Visible = True Then
                GradeToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                GradeToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-segment mode: pushes the boxes to the model, shows the 2-3 fields, lets the model
    ''' recompute through HoldElevation and then shows its results.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDistance.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbHoldDistance.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Distance"
            UpdateValues()
            OpenExtraFields()
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()
        End If

    End Sub
    ''' <summary>
    ''' Same collapse sequence as rbHoldDelta_CheckedChanged, recording No Break.
    ''' </summary>
    Private Sub rbNoBreak_CheckedChanged(sender As Object, e As EventArgs) Handles rbNoBreak.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbNoBreak.Checked = True Then
            GradeToolCmd.GradeOption = "No Break"
            If txtElev3.Visible = True Then
                GradeToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                GradeToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as rbHoldDistance_CheckedChanged, recording Hold Elevation. Both modes share
    ''' HoldElevation and one branch of RecalcFields.
    ''' </summary>
    Private Sub rbHoldElevation_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Elevation"
            UpdateValues()
            OpenExtraFields()
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()
        End If
    End Sub

    ''' <summary>
    ''' Pushes the boxes to the model and lets Interpolate recompute, then writes the rounded
    ''' distances, deltas and elevations back. UpdateControlsInterpolate then reveals the 2-3 fields
    ''' with the 2-3 grade locked.
    ''' </summary>
    Private Sub rbInterpolate_CheckedChanged(sender As Object, e As EventArgs) Handles rbInterpolate.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbInterpolate.Checked = True Then
            GradeToolCmd.GradeOption = "Interpolate"
            UpdateValues()
            GradeToolCmd.Interpolate()
            txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
            txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
            txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
            txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
            txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
            txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
            UpdateControlsInterpolate()

        End If
    End Sub

    ''' <summary>
    ''' Reveals the segment 2-3 controls for the two-segment modes. Distance 2-3 stays read-only
    ''' because RecalcFields derives it as Original_Distance minus distance 1-2. When block 2 is
    ''' fixed, distance 1-2 is locked too and the options button is hidden.
    ''' </summary>
    Private Sub OpenExtraFields()
        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        GradeToolCmd.Grade1_2Field.Visible = True
        GradeToolCmd.Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        txtDist2_3.Enabled = False
        If GradeToolCmd.Block_2.IsFixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False

        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True

        End If
        txtGrade2_3.Enabled = True

    End Sub

    ''' <summary>
    ''' Copies every box into the model through implicit String-to-number conversion, including
    ''' boxes that are hidden. RecalcFields checks IsNumeric first; for any caller, text that cannot
    ''' be converted raises InvalidCastException.
    ''' </summary>
    Private Sub UpdateValues()
        GradeToolCmd.Block_1.Elevation = txtElev1.Text
        GradeToolCmd.Block_1_2_Distance = txtDist1_2.Text
        GradeToolCmd.Block_1_2_Delta = txtDelta1_2.Text
        GradeToolCmd.Block_2.Elevation = txtElev2.Text
        GradeToolCmd.Block_2_3_Distance = txtDist2_3.Text
        GradeToolCmd.Block_2_3_Delta = txtDelta2_3.Text
        GradeToolCmd.Block_3.Elevation = txtElev3.Text

    End Sub
    ''' <summary>
    ''' Loads the two-segment boxes after HoldElevation. Elevation 3 copies the elevation 2 text
    ''' before that box is refreshed, so point 3 starts at the elevation 2 value that was on screen,
    ''' for example 100.80. Elevation 2 is then reloaded from the model.
    ''' </summary>
    Private Sub UpdateControlsHoldElevation()
        txtElev3.Text = txtElev2.Text
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding)
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' Works like OpenExtraFields, but the 2-3 grade box is disabled because in Interpolate mode
    ''' that grade follows from the elevations. Grade1_2Field visibility is left as it is.
    ''' </summary>
    Private Sub UpdateControlsInterpolate()
        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        GradeToolCmd.Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
        txtDist2_3.Enabled = False
        If GradeToolCmd.Block_2.IsFixed = True Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False

    End Sub
    ''' <summary>
    ''' Collapses to one segment. The end elevation moves into the elevation 2 box before the 2-3
    ''' boxes are cleared, so with elevation 3 showing 101.5, the box for point 2 becomes 101.5. The
    ''' hidden boxes get "0" rather than empty text so the IsNumeric test in RecalcFields still
    ''' passes while they are hidden.
    ''' </summary>
    Private Sub UpdateCloseFields2_3Controls()
        txtElev2.Text = txtElev3.Text
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        txtElev3.Text = "0"
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        GradeToolCmd.Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False

    End Sub

    ''' <summary>
    ''' Reloads all nine boxes from the model. Distances are rounded to DistanceRounding digits;
    ''' elevations, deltas and grades to ElevRounding digits. With ElevRounding 2, an elevation of
    ''' 100.8456 shows as 100.85.
    ''' </summary>
    Private Sub UpdateAllControls()
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString
        txtGrade1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Grade, GradeToolCmd.ElevRounding).ToString
        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
        txtGrade2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Grade, GradeToolCmd.ElevRounding).ToString
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' Every edit of a value box marks the model dirty, including edits made by code; RecalcFields
    ''' runs only while this flag is set.
    ''' </summary>
    Private Sub txtElev1_TextChanged(sender As Object, e As EventArgs) Handles txtElev1.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist1_2_TextChanged(sender As Object, e As EventArgs) Handles txtDist1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub
    Private Sub txtDelta1_2_TextChanged(sender As Object, e As EventArgs) Handles txtDelta1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade1_2_TextChanged(sender As Object, e As EventArgs) Handles txtGrade1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev2_TextChanged(sender As Object, e As EventArgs) Handles txtElev2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist2_3_TextChanged(sender As Object, e As EventArgs) Handles txtDist2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub
    Private Sub txtDelta2_3_TextChanged(sender As Object, e As EventArgs) Handles txtDelta2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade2_3_TextChanged(sender As Object, e As EventArgs) Handles txtGrade2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev3_TextChanged(sender As Object, e As EventArgs) Handles txtElev3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub
    ''' <summary>
    ''' Enter commits the box. The key press is suppressed so the text box does not also process it,
    ''' the box name is recorded in WhichField for RecalcFields to branch on, and the recalculation
    ''' runs.
    ''' </summary>
    Private Sub txtElev1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev1.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev1"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box commits it as Enter does. After an Enter the dirty flag is already clear, so
    ''' the lost focus that follows does not recalculate a second time.
    ''' </summary>
    Private Sub txtElev1_LostFocus(sender As Object, e As EventArgs) Handles txtElev1.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev1"
        RecalcFields()
    End Sub

    Private Sub txtElev2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev2_LostFocus(sender As Object, e As EventArgs) Handles txtElev2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev2"
        RecalcFields()
    End Sub

    Private Sub txtElev3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev3_LostFocus(sender As Object, e As EventArgs) Handles txtElev3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev3"
        RecalcFields()
    End Sub

    Private Sub txtDist1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDist1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist1_2_LostFocus(sender As Object, e As EventArgs) Handles txtDist1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDist1_2"
        RecalcFields()
    End Sub
    Private Sub txtDist2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDist2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist2_3_LostFocus(sender As Object, e As EventArgs) Handles txtDist2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDist2_3"
        RecalcFields()
    End Sub


    Private Sub txtDelta1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDelta1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta1_2_LostFocus(sender As Object, e As EventArgs) Handles txtDelta1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub


    Private Sub txtDelta2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDelta2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta2_3_LostFocus(sender As Object, e As EventArgs) Handles txtDelta2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub
    Private Sub txtGrade1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrade1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade1_2_LostFocus(sender As Object, e As EventArgs) Handles txtGrade1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub

    Private Sub txtGrade2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrade2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade2_3_LostFocus(sender As Object, e As EventArgs) Handles txtGrade2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub

    ''' <summary>
    ''' Recomputes the values that depend on the box named in WhichField, using rules chosen by the
    ''' active mode, and writes the rounded results into the other boxes. It exits when nothing has
    ''' changed since the last recalculation.
    ''' </summary>
    Private Sub RecalcFields()
        If GradeToolCmd.IsDirty = False Then Exit Sub
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
            AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
            AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
            AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
        ' Cleared before the box writes below, which set it again through TextChanged; the reset
        ' at the end is the one that sticks.
        GradeToolCmd.IsDirty = False
        ' The model now holds the raw numbers as typed. The cases below derive results from these
        ' model values, not from the rounded text.
        UpdateValues()
        ' Grades come from the grade field objects wrapped around the grade boxes, not from
        ' UpdateValues. The grade cases below reread the grade text directly and write any new
        ' grade back into the field object so both stay in step.
        GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Grade1_2Field.Grade
        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Grade2_3Field.Grade
        ' Single-segment modes: only block 1, block 2 and segment 1-2 take part, and distance 1-2
        ' is held.
        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
            Select Case GradeToolCmd.WhichField
                ' A new start elevation carries the unchanged delta along: with delta 0.8,
                ' elevation 1 of 100 moves point 2 to 100.8, and the grade stays as it was.
                Case "txtElev1"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                Case "txtDist1_2"
                    MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                ' A new delta sets elevation 2 and the grade over the held distance: delta 0.5
                ' over 25 gives 0.5 / 25 * 100 = 2 percent.
                Case "txtDelta1_2"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade

                ' A new grade gives the delta over the held distance and then elevation 2: 2
                ' percent over 40 gives 0.8, so elevation 1 of 100 puts point 2 at 100.8.
                Case "txtGrade1_2"
                    GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                ' A new elevation 2 gives the delta from elevation 1 and then the grade: 100.6
                ' against 100 over 30 gives 0.6 / 30 * 100 = 2 percent.
                Case "txtElev2"
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade

            End Select
        End If
        ' Two-segment modes, where Original_Distance is the full run from block 1 to block 3.
        ' Edits on segment 1-2 move point 2. Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3
        ' then rebuilds segment 2-3 so that elevation 3 stays where it is.
        If rbHoldDistance.Checked Or rbHoldElevation.Checked Then
            Select Case GradeToolCmd.WhichField
                ' Point 2 moves with point 1 by the unchanged delta, and segment 2-3 absorbs the
                ' change.
                Case "txtElev1"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                ' A new distance 1-2 keeps grade 1-2 and moves point 2 along it, and distance 2-3
                ' takes the rest of the run. At 2 percent, distance 20 gives delta 0.4 and
                ' elevation 100.4 from 100; with Original_Distance 50, distance 2-3 becomes 30.
                Case "txtDist1_2"
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                    txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                ' A new delta 1-2 sets elevation 2 and grade 1-2 over the held distance, then
                ' segment 2-3 is rebuilt to reach the unchanged elevation 3.
                Case "txtDelta1_2"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                ' Grade 1-2 is reread from its box. Delta, elevation 2 and segment 2-3 then follow
                ' in that order, each step using the value set just before it.
                Case "txtGrade1_2"
                    GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                ' A new elevation 2 yields delta and grade 1-2, then segment 2-3 is rebuilt
                ' against elevation 3.
                Case "txtElev2"
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                Case "txtDist2_3"
                    MsgBox("Distance 2 3 changed")
                ' Edits on segment 2-3 move point 3 and leave point 2. Delta 0.9 over distance 30
                ' gives grade 3 percent, and elevation 2 of 100.6 puts point 3 at 101.5.
                Case "txtDelta2_3"
                    GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                    GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                ' A new grade 2-3 gives the delta over distance 2-3 and then elevation 3: 3
                ' percent over 30 gives 0.9.
                Case "txtGrade2_3"
                    GradeToolCmd.Block_2_3_Grade = txtGrade2_3.Text
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                    txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                ' A new elevation 3 yields delta 2-3 from elevation 2 and then grade 2-3 over
                ' distance 2-3.
                Case "txtElev3"
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                    GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
            End Select
        End If

        ' Interpolate keeps the two segments on one straight grade between the ends wherever the
        ' edited value allows it.
        If rbInterpolate.Checked Then
            Dim grd As Double
            ' The straight grade from elevation 1 to elevation 3 over the whole run, rounded to
            ' SlopeRounding digits. Elevation 1 at 100, elevation 3 at 101.5 and Original_Distance
            ' 50 give (101.5 - 100) / 50 * 100 = 3 percent. It is computed from the model values
            ' just loaded, but only the elevation 1 and elevation 3 cases use it.
            grd = Math.Round((GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_1.Elevation) / GradeToolCmd.Original_Distance * 100, GradeToolCmd.SlopeRounding)
            Select Case GradeToolCmd.WhichField
                ' A new start elevation puts both segments on the straight grade and rebuilds
                ' forward from point 1. With the numbers above, distance 1-2 of 20 gives delta 0.6
                ' and elevation 2 of 100.6; distance 2-3 of 30 gives delta 0.9 and elevation 3 of
                ' 101.5.
                Case "txtElev1"
                    GradeToolCmd.Block_1_2_Grade = grd
                    GradeToolCmd.Block_2_3_Grade = grd
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                    txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                ' Grade 1-2 is held and point 2 slides along it. Distance 2-3 takes the rest of
                ' the run, and segment 2-3 is rebuilt to meet the unchanged elevation 3.
                Case "txtDist1_2"
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                    txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                ' Here the grade is held and the distance is solved from the delta. Delta 0.9 at 3
                ' percent gives 0.9 / 0.03 = 30 for distance 1-2, leaving 20 of a 50 run for
                ' distance 2-3. Its delta and grade then come from elevations 2 and 3.
                Case "txtDelta1_2"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                    txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                    txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                ' A new grade 1-2 is copied to segment 2-3 as well. Both segments are rebuilt
                ' forward from point 1, so elevation 3 moves while the distances stay.
                Case "txtGrade1_2"
                    GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Grade / 100 * GradeToolCmd.Block_2_3_Distance
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                    txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString


                ' A new elevation 2 is held at the current grade 1-2 by solving distance 1-2 from
                ' the new delta. Distance 2-3 takes the rest of the run, and delta 2-3 comes from
                ' elevations 2 and 3.
                Case "txtElev2"
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                    txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                    txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString

                Case "txtDist2_3"
                    MsgBox("Distance 2 3 changed")
                ' Works backward from the held point 3. Elevation 2 drops by delta 2-3 and
                ' distance 2-3 is solved at the current grade 2-3. Distance 1-2 takes the rest of
                ' the run, and point 1 is moved by the delta at grade 1-2. For example, elevation
                ' 3 of 101.5 and delta 0.9 at 3 percent give elevation 2 of 100.6 and distance 30.
                Case "txtDelta2_3"
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Block_2_3_Delta / (GradeToolCmd.Block_2_3_Grade / 100)
                    txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_2_3_Distance
                    txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                    txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString

                Case "txtGrade2_3"
                    MsgBox("Grade 2 3 changed")
                ' A new end elevation puts both segments on the straight grade and rebuilds
                ' backward from point 3. With elevation 1 at 100, elevation 3 at 102, distances 20
                ' and 30 and a run of 50, the grade is 4 percent. Point 2 lands at 102 - 1.2 =
                ' 100.8, and point 1 comes back to 100.8 - 0.8 = 100.
                Case "txtElev3"
                    GradeToolCmd.Block_1_2_Grade = grd
                    GradeToolCmd.Block_2_3_Grade = grd
                    GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Grade / 100 * GradeToolCmd.Block_2_3_Distance
                    txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                    txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                    txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                    GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                    txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString

            End Select
        End If

        ' The box writes above fired TextChanged and set IsDirty again. Clearing it here stops the
        ' next Enter or lost focus from recalculating values that were just derived.
        GradeToolCmd.IsDirty = False
    End Sub
    ''' <summary>
    ''' Lets the model recompute point 3 from elevation 2 and grade 2-3, then shows the new delta
    ''' and elevation 3.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        GradeToolCmd.Recalc_Elev3_using_Elev2_and_Grade_2_3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' Lets the model rebuild segment 2-3 so it reaches the unchanged elevation 3 from the current
    ''' elevation 2, then shows the new delta. The segment 1-2 cases of RecalcFields call this last,
    ''' after point 2 is final.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        GradeToolCmd.Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' The dependent options are enabled or disabled before the model records the new labelling
    ''' choice.
    ''' </summary>
    Private Sub chkLabelGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
        GradeToolCmd.IsLabelGrade = chkLabelGrade.Checked
    End Sub

    ''' <summary>
    ''' The label format options take input only while grade labelling is on; their values are kept
    ''' while they are disabled.
    ''' </summary>
    Private Sub GradeFieldsEnableOrDisable()
        chkAppendPct.Enabled = chkLabelGrade.Checked
        chkShowDistance.Enabled = chkLabelGrade.Checked
        chkShowAtSymbol.Enabled = chkLabelGrade.Checked
        chkShowDelta.Enabled = chkLabelGrade.Checked
        txtLeaderLength.Enabled = chkLabelGrade.Checked
        txtLeaderArrow.Enabled = chkLabelGrade.Checked
        txtTextSize.Enabled = chkLabelGrade.Checked
        lblLeaderLength.Enabled = chkLabelGrade.Checked
        lblLeaderArrow.Enabled = chkLabelGrade.Checked
        lblTextSize.Enabled = chkLabelGrade.Checked
    End Sub

    Private Sub chkAppendPct_CheckedChanged(sender As Object, e As EventArgs) Handles chkAppendPct.CheckedChanged
        GradeToolCmd.ShowPercent = chkAppendPct.Checked
    End Sub

    Private Sub chkShowDistance_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowDistance.CheckedChanged
        GradeToolCmd.ShowDistance = chkShowDistance.Checked
    End Sub

    Private Sub chkShowAtSymbol_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAtSymbol.CheckedChanged
        GradeToolCmd.ShowAtSymbol = chkShowAtSymbol.Checked
    End Sub

    Private Sub chkShowDelta_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowDelta.CheckedChanged
        GradeToolCmd.ShowDelta = chkShowDelta.Checked
    End Sub

    Private Sub txtTextSize_TextChanged(sender As Object, e As EventArgs) Handles txtTextSize.TextChanged
        GradeToolCmd.TextSize = txtTextSize.Text.ToDouble()
    End Sub

    Private Sub txtLeaderLength_TextChanged(sender As Object, e As EventArgs) Handles txtLeaderLength.TextChanged
        GradeToolCmd.LeaderLength = txtLeaderLength.Text.ToDouble()
    End Sub

    Private Sub txtLeaderArrow_TextChanged(sender As Object, e As EventArgs) Handles txtLeaderArrow.TextChanged
        GradeToolCmd.LeaderArrow = txtLeaderArrow.Text.ToDouble()
    End Sub

    ''' <summary>
    ''' Fills the point group list from the active Civil 3D document through its COM object model,
    ''' leaving out the group named _All Points. The names are sorted with the ArrayList default
    ''' comparer before they are added, so the list is in alphabetical order.
    ''' </summary>
    Private Sub frmGradeTool_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim pgNames As New ArrayList
        Dim doc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        For Each pointGroup As AeccPointGroup In doc.PointGroups
            If Not pointGroup.Name = "_All Points" Then
                pgNames.Add(pointGroup.Name)
            End If
        Next

        pgNames.Sort()


        For Each pgn As String In pgNames

            cboPointGroup.Items.Add(pgn)

        Next

    End Sub


    ''' <summary>
    ''' Shows or hides the options group and changes the form width by the group width plus a 5
    ''' pixel gap. The two branches are symmetric, so a form 400 wide with a 200 wide group grows to
    ''' 605 and returns to 400.
    ''' </summary>
    Private Sub cmdOptions_Click(sender As Object, e As EventArgs) Handles cmdOptions.Click

        If gpOptions.Visible = True Then
            gpOptions.Visible = False
            cmdOptions.Text = ">> Options >>"
            Me.Width = Me.Width - gpOptions.Width - 5
        Else
            gpOptions.Visible = True
            cmdOptions.Text = "<< Less <<"
            Me.Width = Me.Width + gpOptions.Width + 5
        End If

    End Sub
End Class
