' Drives a modeless grade calculator over a GradeTool command that holds up to three points, the
' two segments between them and the label options. Typed values go into the command through
' UpdateValues, are recomputed in RecalcFields by the checked mode and the box last edited, and
' come back rounded. No Break, Hold Grade and Hold Delta collapse the form to the first segment;
' Hold Distance, Hold Elevation and Interpolate show the second. Every TextChanged sets the shared
' IsDirty flag and RecalcFields clears it, so each edit is recalculated once. Pick buttons hide
' the form while the user selects in the drawing.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Public Class frmGradeToolModeless
    ''' <summary>
    ''' Command object behind the form: every point value, mode string, rounding setting and label
    ''' option is read from and written to it, and most handlers do nothing while it is Nothing.
    ''' </summary>
    Private GradeToolCmd As GradeTool

    ''' <summary>
    ''' Order matters here: the grade fields are handed to the command before UpdateAllControls
    ''' fills the boxes, and the mode and option controls are set last. Each assignment below can
    ''' raise its control's change handler, which writes the same value straight back to
    ''' GradeToolCmd.
    ''' </summary>
    Sub New(ByRef grdToolCmd As GradeTool)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.GradeToolCmd = grdToolCmd
        With GradeToolCmd
            ' The two grade boxes and their labels are passed in so the command can tie its grade
            ' fields to these controls before any value is shown.
            .CreateGradeFields(txtGrade1_2, lblGrade1_2, lblGrade1_2b, txtGrade2_3, lblGrade2_3a, lblGrade2_3b)
        End With
        ' Filling the boxes raises their TextChanged handlers, so the command is left marked dirty
        ' after construction.
        UpdateAllControls()
        ' This raises rbNoBreak_CheckedChanged only if the button was not already checked; that
        ' handler sets the "No Break" mode and collapses the second-segment fields if txtElev3 is
        ' showing.
        rbNoBreak.Checked = True

        ' Called directly because setting chkLabelGrade below raises its handler only when the
        ' checked state actually changes; this call covers the case where it stays the same.
        GradeFieldsEnableOrDisable()
        chkLabelGrade.Checked = GradeToolCmd.IsLabelGrade
        chkAppendPct.Checked = GradeToolCmd.ShowPercent
        chkShowDistance.Checked = GradeToolCmd.ShowDistance
        chkShowAtSymbol.Checked = GradeToolCmd.ShowAtSymbol
        chkShowDelta.Checked = GradeToolCmd.ShowDelta
        txtTextSize.Text = GradeToolCmd.TextSize
        txtLeaderLength.Text = GradeToolCmd.LeaderLength
        txtLeaderArrow.Text = GradeToolCmd.LeaderArrow
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.UpdateBlocks()
        End If
    End Sub

    ''' <summary>
    ''' Saves the form position under the current user's registry key as two DWORD values, x and y,
    ''' then hides the form instead of closing it, so the same instance and its GradeTool survive
    ''' until the form is shown again.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim r As Microsoft.Win32.RegistryKey
        Dim k As Microsoft.Win32.RegistryKey = Nothing
        r = Microsoft.Win32.Registry.CurrentUser
        If (k Is Nothing) Then
            ' CreateSubKey opens the key if it already exists and creates it otherwise, so
            ' repeated closes overwrite the same two values.
            k = r.CreateSubKey("Software\Civil Essentials\Grade Tool")
        End If

        If (Not k Is Nothing) Then
            k.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)
            k.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)
            k.Close()
        End If
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each pick hides the form and moves focus to the drawing view so the selection prompt gets
    ''' the user's input; the form is shown again whether or not the pick succeeded.
    ''' </summary>
    Private Sub cmdPick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick1.Click
        If (Not GradeToolCmd Is Nothing) Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            If (GradeToolCmd.PickBlock1()) Then
                ' Only after a successful pick: earlier placement data is restored in the command,
                ' the boxes are refilled from it, and then the blocks are updated, in that order.
                GradeToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                GradeToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as cmdPick1_Click, for the second point through PickBlock2.
    ''' </summary>
    Private Sub cmdPick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick2.Click
        If (Not GradeToolCmd Is Nothing) Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            If (GradeToolCmd.PickBlock2()) Then
                GradeToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                GradeToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as cmdPick1_Click, for the third point through PickBlock3.
    ''' </summary>
    Private Sub cmdPick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick3.Click
        If (Not GradeToolCmd Is Nothing) Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            If (GradeToolCmd.PickBlock3()) Then
                GradeToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                GradeToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Picks a line entity for distance measurement. On success the boxes are refilled; on failure
    ''' the linear distance button is checked again, which raises rbDistanceLinear_CheckedChanged
    ''' and removes the command's reference line.
    ''' </summary>
    Private Sub ButtonPickLineEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPickLineEntity.Click
        If (Not GradeToolCmd Is Nothing) Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

            If (GradeToolCmd.PickThePline()) Then
                UpdateAllControls()
            Else
                rbDistanceLinear.Checked = True
            End If

            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Checking the entity button enables its pick button and label and starts a pick at once;
    ''' unlike ButtonPickLineEntity_Click, the pick result is not checked here, so a failed pick
    ''' leaves the entity button checked and the boxes unchanged. Unchecking only disables the two
    ''' controls.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceEntity.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            ButtonPickLineEntity.Enabled = rbDistanceEntity.Checked
            Label10.Enabled = rbDistanceEntity.Checked
            If (rbDistanceEntity.Checked) Then
                Me.Hide()
                Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
                GradeToolCmd.PickThePline()
                Me.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the check, not the uncheck, removes the command's reference line.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceLinear.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbDistanceLinear.Checked) Then
                GradeToolCmd.RemoveReferenceLine()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before Grades runs, any of the three first-segment modes is switched to Hold Distance; that
    ''' raises rbHoldDistance_CheckedChanged, which pushes the boxes into the command, shows the
    ''' second segment and calls HoldElevation. With Hold Distance, Hold Elevation or Interpolate
    ''' already checked, Grades runs in that mode.
    ''' </summary>
    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click
        If (rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked) Then
            rbHoldDistance.Checked = True
        End If
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.Grades()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' Looks up the help file through the host application's file search, relative to the
        ' current drawing, and opens the grade-tool topic. Any exception while finding or opening
        ' it is caught and ignored, so the form stays usable.
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            Dim hlpfile As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(cmdHelp, hlpfile, "grade-tool.htm")
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.Reset()
        End If
    End Sub

    ''' <summary>
    ''' The three first-segment mode handlers share one pattern: store the mode string and, only if
    ''' the second segment is currently shown, save the 1-2 distance text as Default_Distance, push
    ''' all boxes into the command, close segment 2-3 there, then collapse the form. UpdateValues
    ''' comes before CloseFields2_3 so the command holds the values on screen when it runs.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDelta.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbHoldDelta.Checked) Then
                GradeToolCmd.GradeOption = "Hold Delta"
                If (txtElev3.Visible) Then
                    GradeToolCmd.Default_Distance = txtDist1_2.Text
                    UpdateValues()
                    GradeToolCmd.CloseFields2_3()
                    UpdateCloseFields2_3Controls()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as rbHoldDelta_CheckedChanged, with the "Hold Grade" mode string.
    ''' </summary>
    Private Sub rbHoldGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldGrade.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbHoldGrade.Checked) Then
                GradeToolCmd.GradeOption = "Hold Grade"
                If (txtElev3.Visible) Then
                    GradeToolCmd.Default_Distance = txtDist1_2.Text
                    UpdateValues()
                    GradeToolCmd.CloseFields2_3()
                    UpdateCloseFields2_3Controls()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the first-segment modes, this runs whether or not the second segment was showing:
    ''' push the boxes into the command, show the segment 2-3 controls, let HoldElevation recompute,
    ''' then rewrite the boxes from the command.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDistance.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbHoldDistance.Checked) Then
                GradeToolCmd.GradeOption = "Hold Distance"
                UpdateValues()
                OpenExtraFields()
                GradeToolCmd.HoldElevation()
                UpdateControlsHoldElevation()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same steps as rbHoldDelta_CheckedChanged, with the "No Break" mode string; the constructor
    ''' checks this button, so this is the starting mode.
    ''' </summary>
    Private Sub rbNoBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoBreak.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbNoBreak.Checked) Then
                GradeToolCmd.GradeOption = "No Break"
                If (txtElev3.Visible) Then
                    GradeToolCmd.Default_Distance = txtDist1_2.Text
                    UpdateValues()
                    GradeToolCmd.CloseFields2_3()
                    UpdateCloseFields2_3Controls()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same sequence as rbHoldDistance_CheckedChanged, both ending in HoldElevation; only
    ''' the stored mode string differs.
    ''' </summary>
    Private Sub rbHoldElevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldElevation.CheckedChanged
        If (rbHoldElevation.Checked) Then
            GradeToolCmd.GradeOption = "Hold Elevation"
            UpdateValues()
            OpenExtraFields()
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()
        End If
    End Sub

    ''' <summary>
    ''' Pushes the boxes into the command, lets Interpolate recompute, and copies the distances,
    ''' deltas and the elevations of points 2 and 3 back; the boxes for point 1 and the grades are
    ''' not rewritten here. UpdateControlsInterpolate then shows the second segment.
    ''' </summary>
    Private Sub rbInterpolate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterpolate.CheckedChanged
        If (Not GradeToolCmd Is Nothing) Then
            If (rbInterpolate.Checked) Then
                GradeToolCmd.GradeOption = "Interpolate"
                UpdateValues()
                GradeToolCmd.Interpolate()
                txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()
                txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
                txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
                UpdateControlsInterpolate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows every second-segment control, including both grade fields. The 2-3 distance box stays
    ''' read-only, since RecalcFields derives that distance as Original_Distance minus the 1-2
    ''' distance; the 1-2 distance box and the options button are available only while Block_2 is
    ''' not fixed.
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
        If (GradeToolCmd.Block_2.IsFixed) Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = True
    End Sub
    ''' <summary>
    ''' Copies the seven elevation, distance and delta boxes into the command, hidden ones included;
    ''' grades are read from the grade fields instead. The assignments convert text to numbers,
    ''' which is why RecalcFields checks IsNumeric on every box before calling this.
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
    ''' The third elevation box takes the second box's old text before that box is rewritten from
    ''' the command, so point 3 starts level with point 2's previous elevation. The remaining boxes
    ''' show the command's values after HoldElevation.
    ''' </summary>
    Private Sub UpdateControlsHoldElevation()
        txtElev3.Text = txtElev2.Text
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding)
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
    End Sub

    ''' <summary>
    ''' Like OpenExtraFields, but it leaves the 1-2 grade field's visibility as it was, fills the
    ''' elevation 3 box, and keeps the 2-3 grade box disabled.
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
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
        txtDist2_3.Enabled = False
        If (GradeToolCmd.Block_2.IsFixed) Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False
    End Sub

    ''' <summary>
    ''' Collapses the form to one segment: the elevation 3 text moves into the elevation 2 box, so
    ''' the end of the former second segment becomes point 2, and the hidden 2-3 boxes are set to
    ''' "0". The 1-2 distance box is locked and the options button hidden. Each text write raises a
    ''' TextChanged handler and marks the command dirty.
    ''' </summary>
    Private Sub UpdateCloseFields2_3Controls()
        txtElev2.Text = txtElev3.Text
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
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
    ''' Refreshes every numeric box from the command. Distances round to DistanceRounding places and
    ''' the rest to ElevRounding places; with ElevRounding 2, an elevation of 101.2367 shows as
    ''' 101.24.
    ''' </summary>
    Private Sub UpdateAllControls()
        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()
        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString()
        txtGrade1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Grade, GradeToolCmd.ElevRounding).ToString()

        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
        txtGrade2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Grade, GradeToolCmd.ElevRounding).ToString()
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
    End Sub
    ''' <summary>
    ''' Every numeric box marks the command dirty on any text change, whether typed or written by
    ''' code; RecalcFields clears the flag again after its own writes.
    ''' </summary>
    Private Sub txtElev1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev1.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDelta1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDelta2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    ''' <summary>
    ''' Enter recalculates at once, and SuppressKeyPress keeps the key from reaching the text box.
    ''' WhichField records which box was edited so RecalcFields knows which value is the input. If
    ''' the box then loses focus, RecalcFields runs again but finds IsDirty false and does nothing.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtElev1"
                RecalcFields()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box recalculates only if something changed since the last recalculation.
    ''' </summary>
    Private Sub txtElev1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev1.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtElev1"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as txtElev1_KeyDown, naming point 2's elevation as the input.
    ''' </summary>
    Private Sub txtElev2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtElev2"
                RecalcFields()
            End If
        End If

    End Sub

    Private Sub txtElev2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtElev2"
            RecalcFields()
        End If

    End Sub

    Private Sub txtElev3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtElev3"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtElev3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as txtElev1_KeyDown, naming the 1-2 distance as the input.
    ''' </summary>
    Private Sub txtDist1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtDist1_2"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtDist1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtDist2_3"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtDist2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtDelta1_2"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtDelta1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtDelta2_3"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtDelta2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtGrade1_2"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtGrade1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown
        If (Not GradeToolCmd Is Nothing) Then
            If (e.KeyCode = Keys.Enter) Then
                e.SuppressKeyPress = True
                GradeToolCmd.WhichField = "txtGrade2_3"
                RecalcFields()
            End If
        End If
    End Sub

    Private Sub txtGrade2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus
        If (Not GradeToolCmd Is Nothing) Then
            GradeToolCmd.WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Recalculates the dependent boxes from the one named in WhichField. Values are pushed into
    ''' the command, the grades read from the grade fields, then one branch group runs according to
    ''' the checked mode; each step updates the command and rewrites the matching box rounded. Those
    ''' writes raise TextChanged and set IsDirty again, which is why the flag is cleared a second
    ''' time at the end.
    ''' </summary>
    Private Sub RecalcFields()
        Dim slopeCalc As Double

        If (GradeToolCmd.IsDirty) Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' Cleared before the writes below; the final reset at the end undoes the IsDirty set
            ' by those writes.
            GradeToolCmd.IsDirty = False
            UpdateValues()

            ' Grades come from the grade fields, not from UpdateValues, which copies only
            ' elevations, distances and deltas.
            GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Grade1_2Field.Grade
            GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Grade2_3Field.Grade

            ' First-segment modes: only points 1 and 2 and the segment between them take part.
            ' With a distance of 50, a delta of 2 gives a grade of 2 / 50 * 100 = 4, and a grade
            ' of 4 gives a delta of 4 / 100 * 50 = 2.
            If (rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked) Then
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        ' Delta and grade are held, so point 2 moves with point 1: elevation 1 of
                        ' 100 with delta 2 puts point 2 at 102.
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                End Select
            End If

            ' Three-point modes: edits to the first segment recompute point 2 and then call
            ' Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3, so point 3's elevation stays
            ' put and segment 2-3 absorbs the change.
            If (rbHoldDistance.Checked Or rbHoldElevation.Checked) Then
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDist1_2"
                        ' Grade 1-2 is held while the distance changes, and segment 2-3 takes the
                        ' remaining length: with Original_Distance 100 and a new 1-2 distance of
                        ' 40 at 5 percent, delta 1-2 becomes 2 and the 2-3 distance becomes 60.
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()

                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    ' Edits to the second segment change only point 3: with a 2-3 distance of 60
                    ' and delta 3, grade 2-3 is 3 / 60 * 100 = 5.
                    Case "txtDelta2_3"
                        GradeToolCmd.Block_2_3_Grade = (GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance) * 100
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
                    Case "txtGrade2_3"
                        GradeToolCmd.Block_2_3_Grade = txtGrade2_3.Text
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
                    ' Point 3's elevation is the input and the 2-3 delta and grade follow from it;
                    ' the elevation 3 box itself is not rewritten.
                    Case "txtElev3"
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        GradeToolCmd.Block_2_3_Grade = (GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance) * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                End Select
            End If


            ' Interpolate keeps the points on one line from point 1 to point 3 over
            ' Original_Distance. slopeCalc is that line's grade rounded to SlopeRounding places:
            ' elevations 100 and 103 over 100 give 3. It is computed for every field but used only
            ' for the two end elevations.
            If (rbInterpolate.Checked) Then
                slopeCalc = Math.Round((GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_1.Elevation) / GradeToolCmd.Original_Distance * 100, GradeToolCmd.SlopeRounding)
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        ' Both segments take the end-to-end slope and elevations are rebuilt
                        ' forward from point 1: with slope 3 and a 1-2 distance of 40, point 2
                        ' sits 1.2 above point 1. Point 3 lands back at its own elevation, apart
                        ' from slope rounding, when the two distances add up to Original_Distance.
                        GradeToolCmd.Block_1_2_Grade = slopeCalc
                        GradeToolCmd.Block_2_3_Grade = slopeCalc
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Grade / 100 * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()
                    Case "txtDist1_2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    ' Grade 1-2 is held and its distance solved from the delta: delta 1.5 at 3
                    ' percent gives 1.5 / 0.03 = 50, leaving 100 - 50 = 50 for segment 2-3, whose
                    ' delta and grade then run from point 2 to the unchanged point 3.
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()

                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2_3_Grade = (GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance) * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    ' Both segments take the typed grade and elevations are rebuilt forward from
                    ' point 1, so point 3 moves rather than staying fixed.
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Grade / 100) * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()

                    ' Point 2's new elevation slides it along the held grade 1-2: the 1-2 distance
                    ' becomes delta / (grade / 100), the 2-3 distance takes the rest of
                    ' Original_Distance, and delta 2-3 runs to the unchanged point 3. Grade 2-3 is
                    ' not recomputed in this case.
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    ' Works backward from point 3: point 2 is placed delta 2-3 below it, the 2-3
                    ' distance is solved at the held grade 2-3, segment 1-2 takes the rest of
                    ' Original_Distance, and point 1 is moved to keep grade 1-2.
                    Case "txtDelta2_3"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Block_2_3_Delta / (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString()
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_2_3_Distance
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString()
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString()

                    Case "txtGrade2_3"
                        MsgBox("Grade 2 3 changed")
                    ' Point 3 is the fixed end: both segments take the end-to-end slope and
                    ' elevations are rebuilt backward, point 2 first and then point 1; with point
                    ' 3 at 103, slope 3 and a 2-3 distance of 60, point 2 sits at 101.2.
                    Case "txtElev3"
                        GradeToolCmd.Block_1_2_Grade = slopeCalc
                        GradeToolCmd.Block_2_3_Grade = slopeCalc
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Grade / 100 * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString()
                End Select
            End If

            ' Clears the dirty flag set by the box writes above, so a following LostFocus does not
            ' recalculate again.
            GradeToolCmd.IsDirty = False
        End If
    End Sub
    ''' <summary>
    ''' Has the command recompute elevation 3, then shows the new delta 2-3 and elevation 3 rounded
    ''' to ElevRounding places.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        GradeToolCmd.Recalc_Elev3_using_Elev2_and_Grade_2_3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString()

    End Sub
    ''' <summary>
    ''' After the command recomputes segment 2-3 from the elevations of points 2 and 3, only the
    ''' delta 2-3 box is refreshed here; the elevation 3 box keeps its text.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        GradeToolCmd.Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()
    End Sub
    ''' <summary>
    ''' Enable state is refreshed first, then the label flag is stored in the command.
    ''' </summary>
    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
        GradeToolCmd.IsLabelGrade = Me.chkLabelGrade.Checked
    End Sub
    ''' <summary>
    ''' Every label option control, boxes and labels alike, follows the label grade check box.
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

    Private Sub chkAppendPct_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAppendPct.CheckedChanged
        GradeToolCmd.ShowPercent = chkAppendPct.Checked
    End Sub

    Private Sub chkShowDistance_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowDistance.CheckedChanged
        GradeToolCmd.ShowDistance = chkShowDistance.Checked
    End Sub

    Private Sub chkShowAtSymbol_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowAtSymbol.CheckedChanged
        GradeToolCmd.ShowAtSymbol = chkShowAtSymbol.Checked
    End Sub

    Private Sub chkShowDelta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowDelta.CheckedChanged
        GradeToolCmd.ShowDelta = chkShowDelta.Checked
    End Sub

    Private Sub txtTextSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTextSize.TextChanged
        GradeToolCmd.TextSize = txtTextSize.Text.ToDouble()
    End Sub

    Private Sub txtLeaderLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeaderLength.TextChanged
        GradeToolCmd.LeaderLength = txtLeaderLength.Text.ToDouble()
    End Sub

    Private Sub txtLeaderArrow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeaderArrow.TextChanged
        GradeToolCmd.LeaderArrow = txtLeaderArrow.Text.ToDouble()
    End Sub


    ''' <summary>
    ''' Fills the point group list when the form first loads; hiding and showing the form does not
    ''' raise Load again, so groups added later are not listed on this instance. "_All Points" is
    ''' left out and the names are sorted with the default comparer before being added.
    ''' </summary>
    Private Sub frmGradeTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arPtGrp As New ArrayList
        ' Point groups come from the COM interface of the active Civil 3D document.
        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim grp As Autodesk.AECC.Interop.Land.AeccPointGroup
        For Each grp In doc.PointGroups()
            'Do something for each Point Group found
            If grp.Name <> "_All Points" Then
                arPtGrp.Add(grp.Name)
            End If
        Next

        arPtGrp.Sort()

        For Each ptgrp As String In arPtGrp
            cboPointGroup.Items.Add(ptgrp)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the options panel and widens or narrows the form by the panel's width plus 5 pixels,
    ''' so a 200-pixel panel changes the width by 205 each way and two clicks return the form to its
    ''' first width.
    ''' </summary>
    Private Sub cmdOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptions.Click
        If (gpOptions.Visible = True) Then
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
