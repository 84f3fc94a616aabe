' Drives a modeless window that edits the elevations, distances, deltas and grades between up to
' three picked blocks, keeping its text boxes and one shared GradeTool object in step. Text edits
' mark the tool dirty, and pressing Enter or leaving a box records that box's name in WhichField
' and runs RecalcFields. RecalcFields pushes the boxes into the tool and recomputes the dependent
' values according to the checked grade option. Radio buttons set GradeOption and show or hide the
' third block's fields. Pick buttons hide the window while the user selects in the drawing. Text
' comparison makes every string test here case-insensitive, including the WhichField cases.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Internal

Public Class frmGradeToolModeless
    ''' <summary>
    ''' The one tool this form edits, set in the constructor and never replaced; every value shown
    ''' on the form is read from it or written to it.
    ''' </summary>
    Private GradeToolCmd As GradeTool

    ''' <summary>
    ''' Binds the form to the given tool and loads the controls from it; the order matters because
    ''' several of the assignments below raise change handlers that call back into the tool.
    ''' </summary>
    Public Sub New(ByRef grdToolCmd As GradeTool)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GradeToolCmd = grdToolCmd

        ' The grade fields wrap the grade boxes and their labels, and they must exist before the
        ' radio button below is checked, because its handler can reach Grade2_3Field through the
        ' tool.
        GradeToolCmd.CreateGradeFields(txtGrade1_2, lblGrade1_2, lblGrade1_2b, _
                                       txtGrade2_3, lblGrade2_3a, lblGrade2_3b)

        ' Each text assignment here raises TextChanged, so the tool is left marked dirty once the
        ' form is filled.
        UpdateAllControls()
        ' Checking this button raises rbNoBreak_CheckedChanged, which sets GradeOption to "No
        ' Break" and, when the third-block boxes are visible, folds the 2-3 fields away.
        rbNoBreak.Checked = True
        GradeFieldsEnableOrDisable()
        ' CheckedChanged fires only when a value differs, and each handler then writes the same
        ' value back to the tool, so these lines do not alter the tool's settings.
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
    ''' Pushes the current tool values out to the blocks in the drawing; nothing on the form is
    ''' refreshed afterwards.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            grdToolCmd.UpdateBlocks()
        End If
    End Sub

    ''' <summary>
    ''' Remembers the window position and hides the form instead of closing it, so this instance and
    ''' its tool stay alive and can be shown again.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim regMain As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim gradeToolKey As Microsoft.Win32.RegistryKey
        If gradeToolKey Is Nothing Then
            ' CreateSubKey opens the key under the current user hive when it already exists and
            ' creates it otherwise.
            gradeToolKey = regMain.CreateSubKey("Software\Civil Essentials\Grade Tool")
        End If
        If gradeToolKey IsNot Nothing Then
            ' Left and Top are stored as DWORD values named x and y.
            gradeToolKey.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)  'Left
            gradeToolKey.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)    'Top
            gradeToolKey.Close()
        End If
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Hides the form so the user can pick in the drawing view. After a successful pick it restores
    ''' the earlier placement data, reloads every box from the tool and only then redraws the
    ''' blocks. The form is shown again whether or not the pick succeeds.
    ''' </summary>
    Private Sub cmdPick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick1.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            Me.Hide()
            Utils.SetFocusToDwgView()
            If grdToolCmd.PickBlock1 Then
                grdToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                grdToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub
    ''' <summary>
    ''' Same sequence as cmdPick1_Click, using PickBlock2.
    ''' </summary>
    Private Sub cmdPick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick2.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            Me.Hide()
            Utils.SetFocusToDwgView()
            If grdToolCmd.PickBlock2 Then
                grdToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                grdToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub
    ''' <summary>
    ''' Same sequence as cmdPick1_Click, using PickBlock3, the button that is hidden whenever only
    ''' two blocks are in use.
    ''' </summary>
    Private Sub cmdPick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick3.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            Me.Hide()
            Utils.SetFocusToDwgView()
            If grdToolCmd.PickBlock3 Then
                grdToolCmd.RestorePreviousPlaceBlockData()
                UpdateAllControls()
                grdToolCmd.UpdateTheBlocks()
            End If
            Me.Show()
        End If
    End Sub
    ''' <summary>
    ''' Picks a polyline to measure distances along. On success the boxes are reloaded from the
    ''' tool. On failure the linear option is checked instead, and its handler removes the reference
    ''' line.
    ''' </summary>
    Private Sub ButtonPickLineEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPickLineEntity.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            Me.Hide()
            Utils.SetFocusToDwgView()
            If grdToolCmd.PickThePline Then
                UpdateAllControls()
            Else
                rbDistanceLinear.Checked = True
            End If
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Fires both when this button becomes checked and when it loses the check, so the pick button
    ''' and its label follow its state either way. A pick starts only on becoming checked, and its
    ''' result is not used here, so the boxes are not reloaded after it.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceEntity.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            ButtonPickLineEntity.Enabled = rbDistanceEntity.Checked
            Label10.Enabled = rbDistanceEntity.Checked
            If rbDistanceEntity.Checked Then
                Me.Hide()
                Utils.SetFocusToDwgView()
                grdToolCmd.PickThePline()
                Me.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires for the button losing its check, so the Checked test keeps
    ''' RemoveReferenceLine to the moment linear mode is chosen.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceLinear.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbDistanceLinear.Checked Then
            grdToolCmd.RemoveReferenceLine()
        End If
    End Sub
    ''' <summary>
    ''' The options without a third block are first switched to Hold Distance. The rbHoldDistance
    ''' handler then opens the 2-3 fields and runs HoldElevation before Grades is called.
    ''' </summary>
    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
            rbHoldDistance.Checked = True
        End If
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            grdToolCmd.Grades()
        End If
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' FindFile searches the host's support paths for the help file relative to the current
        ' drawing. Any exception from the search or from ShowHelp is caught and discarded, so the
        ' click then has no visible effect.
        Dim dbCurrent As Database = ceDatabase.GetCurDwg()
        Try
            Dim HelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dbCurrent, _
            FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, HelpFile, "grade-tool.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delegates entirely to the tool; the form's boxes are not reloaded here.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing Then
            grdToolCmd.Reset()
        End If
    End Sub

    ''' <summary>
    ''' Fires on both check and uncheck, so it acts only for the button being checked. When the
    ''' third-block boxes are showing, the 1-2 distance box becomes Default_Distance. UpdateValues
    ''' runs before CloseFields2_3 so the tool folds the latest typed values, and
    ''' UpdateCloseFields2_3Controls then mirrors the fold on screen.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDelta.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbHoldDelta.Checked Then
            grdToolCmd.GradeOption = "Hold Delta"
            If txtElev3.Visible Then 'Block 3 is there
                grdToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                grdToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same fold to two blocks as rbHoldDelta_CheckedChanged, under the option name "Hold Grade".
    ''' </summary>
    Private Sub rbHoldGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldGrade.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbHoldGrade.Checked Then
            grdToolCmd.GradeOption = "Hold Grade"
            If txtElev3.Visible Then 'Block 3 is there
                grdToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                grdToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pushes the boxes into the tool before HoldElevation computes from them. OpenExtraFields
    ''' shows the third block's controls, and UpdateControlsHoldElevation then shows the results.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDistance.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbHoldDistance.Checked Then
            grdToolCmd.GradeOption = "Hold Distance"
            UpdateValues()
            OpenExtraFields()
            grdToolCmd.HoldElevation()
            UpdateControlsHoldElevation()
        End If
    End Sub

    ''' <summary>
    ''' Same fold to two blocks as rbHoldDelta_CheckedChanged, under the option name "No Break"; the
    ''' constructor checks this option first.
    ''' </summary>
    Private Sub rbNoBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoBreak.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbNoBreak.Checked Then
            grdToolCmd.GradeOption = "No Break"
            If txtElev3.Visible Then 'Block 3 is there
                grdToolCmd.Default_Distance = txtDist1_2.Text
                UpdateValues()
                grdToolCmd.CloseFields2_3()
                UpdateCloseFields2_3Controls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as rbHoldDistance_CheckedChanged, under the option name "Hold Elevation".
    ''' </summary>
    Private Sub rbHoldElevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked Then
            GradeToolCmd.GradeOption = "Hold Elevation"
            UpdateValues()
            OpenExtraFields()
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()
        End If
    End Sub

    ''' <summary>
    ''' After the tool interpolates, the form writes back both distances with DistanceRounding and
    ''' the deltas and elevations with ElevRounding. Grades are not written to the boxes here, and
    ''' UpdateControlsInterpolate then adjusts visibility and locking.
    ''' </summary>
    Private Sub rbInterpolate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterpolate.CheckedChanged
        Dim grdToolCmd As GradeTool = GradeToolCmd
        If grdToolCmd IsNot Nothing AndAlso rbInterpolate.Checked Then
            grdToolCmd.GradeOption = "Interpolate"
            UpdateValues()
            grdToolCmd.Interpolate()
            txtDist1_2.Text = Math.Round(grdToolCmd.Block_1_2_Distance, grdToolCmd.DistanceRounding).ToString
            txtDist2_3.Text = Math.Round(grdToolCmd.Block_2_3_Distance, grdToolCmd.DistanceRounding).ToString
            txtDelta1_2.Text = Math.Round(grdToolCmd.Block_1_2_Delta, grdToolCmd.ElevRounding).ToString
            txtElev2.Text = Math.Round(grdToolCmd.Block_2.Elevation, grdToolCmd.ElevRounding).ToString
            txtDelta2_3.Text = Math.Round(grdToolCmd.Block_2_3_Delta, grdToolCmd.ElevRounding).ToString
            txtElev3.Text = Math.Round(grdToolCmd.Block_3.Elevation, grdToolCmd.ElevRounding).ToString
            UpdateControlsInterpolate()
        End If
    End Sub

    ''' <summary>
    ''' Shows every control for the second segment and the third block. Distance 2-3 stays read-only
    ''' because it is the remainder of the total run. Distance 1-2 and the Options button are
    ''' available only while block 2 is not fixed.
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
    ''' Copies the seven numeric boxes into the tool. Grades are not copied; RecalcFields reads them
    ''' from the grade fields instead.
    ''' </summary>
    Private Sub UpdateValues()
        With GradeToolCmd
            .Block_1.Elevation = txtElev1.Text
            .Block_1_2_Distance = txtDist1_2.Text
            .Block_1_2_Delta = txtDelta1_2.Text
            .Block_2.Elevation = txtElev2.Text
            .Block_2_3_Distance = txtDist2_3.Text
            .Block_2_3_Delta = txtDelta2_3.Text
            .Block_3.Elevation = txtElev3.Text
        End With
    End Sub
    ''' <summary>
    ''' The Elev3 box takes the text that Elev2 showed before this refresh, because txtElev2 is
    ''' overwritten only afterwards. For example, if Elev2 showed 101.25, Elev3 shows 101.25 even
    ''' when the tool moved block 2.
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
    ''' Matches OpenExtraFields, except that Grade1_2Field visibility is left alone and the 2-3
    ''' grade box is disabled, since interpolation derives that grade rather than taking it.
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
        If GradeToolCmd.Block_2.IsFixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False
    End Sub
    ''' <summary>
    ''' Folds the form back to two blocks. The old end elevation moves into the Elev2 box; for
    ''' example, Elev3 showing 105.00 makes Elev2 show 105.00. The hidden 2-3 boxes are set to "0"
    ''' so RecalcFields' numeric check still passes while they are out of sight.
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
    ''' Reloads all nine boxes from the tool, rounding distances with DistanceRounding and
    ''' elevations, deltas and grades with ElevRounding. Every assignment raises TextChanged and so
    ''' marks the tool dirty.
    ''' </summary>
    Private Sub UpdateAllControls()
        With GradeToolCmd
            txtDist1_2.Text = Math.Round(.Block_1_2_Distance, .DistanceRounding).ToString
            txtDelta1_2.Text = Math.Round(.Block_1_2_Delta, .ElevRounding).ToString
            txtElev1.Text = Math.Round(.Block_1.Elevation, .ElevRounding).ToString
            txtGrade1_2.Text = Math.Round(.Block_1_2_Grade, .ElevRounding).ToString
            txtDist2_3.Text = Math.Round(.Block_2_3_Distance, .DistanceRounding).ToString
            txtDelta2_3.Text = Math.Round(.Block_2_3_Delta, .ElevRounding).ToString
            txtElev2.Text = Math.Round(.Block_2.Elevation, .ElevRounding).ToString
            txtGrade2_3.Text = Math.Round(.Block_2_3_Grade, .ElevRounding).ToString
            txtElev3.Text = Math.Round(.Block_3.Elevation, .ElevRounding).ToString
        End With
    End Sub
    ''' <summary>
    ''' Any change marks the tool dirty, including text the code itself writes, and the next Enter
    ''' or focus loss then recalculates. The handlers below do the same for each numeric box.
    ''' </summary>
    Private Sub txtElev1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev1.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDelta1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade1_2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev2.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDist2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtDelta2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtGrade2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade2_3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    Private Sub txtElev3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev3.TextChanged
        GradeToolCmd.IsDirty = True
    End Sub

    ''' <summary>
    ''' SuppressKeyPress keeps Enter from reaching the box. WhichField must match a Case label in
    ''' RecalcFields, or the recalculation changes nothing.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev1"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Runs after the Enter handler too, but RecalcFields clears IsDirty, so leaving the box
    ''' recalculates again only when the text has changed since.
    ''' </summary>
    Private Sub txtElev1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev1.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtElev1"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Elev2 box; in the Interpolate option this moves block 2 along the run instead
    ''' of changing the grade.
    ''' </summary>
    Private Sub txtElev2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev2"
            RecalcFields()
        End If
    End Sub
    Private Sub txtElev2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtElev2"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Elev3 box; in the Interpolate option this re-derives both grades from the end
    ''' points.
    ''' </summary>
    Private Sub txtElev3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtElev3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Dist1_2 box; in Hold Distance, Hold Elevation and Interpolate the 2-3 distance
    ''' then becomes the remainder of the total run.
    ''' </summary>
    Private Sub txtDist1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub
    Private Sub txtDist1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Dist2_3 box; OpenExtraFields and UpdateControlsInterpolate keep this box
    ''' disabled.
    ''' </summary>
    Private Sub txtDist2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtDist2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Delta1_2 box; block 2's elevation is rebuilt from block 1 plus this delta.
    ''' </summary>
    Private Sub txtDelta1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub
    Private Sub txtDelta1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Delta2_3 box; in the Interpolate option this works backward from block 3 and
    ''' can move block 1.
    ''' </summary>
    Private Sub txtDelta2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtDelta2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Grade1_2 box; the grade text itself is parsed into Block_1_2_Grade.
    ''' </summary>
    Private Sub txtGrade1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub
    Private Sub txtGrade1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub
    ''' <summary>
    ''' Enter in the Grade2_3 box, which is enabled only by OpenExtraFields.
    ''' </summary>
    Private Sub txtGrade2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown
        If GradeToolCmd IsNot Nothing AndAlso e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtGrade2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus
        If GradeToolCmd IsNot Nothing Then
            GradeToolCmd.WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Recalculates the values that depend on the last edited box, named in WhichField, using the
    ''' rules of the checked grade option. It runs only while the tool is dirty and every box holds
    ''' a number. A WhichField that matches no case changes nothing except clearing the dirty flag.
    ''' </summary>
    Private Sub RecalcFields()
        If GradeToolCmd.IsDirty Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' Cleared before the boxes are rewritten, so a failure part way does not leave a
            ' recalculation pending.
            GradeToolCmd.IsDirty = False
            UpdateValues()
            ' Grades are taken from the grade fields rather than the text boxes, so these two
            ' values are whatever the fields currently hold.
            GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Grade1_2Field.Grade
            GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Grade2_3Field.Grade

            ' Two-block options, where only segment 1-2 is in play. A new Elev1 keeps the delta,
            ' so block 2 moves with it: Elev1 changed to 102 with a delta of 1.5 gives an Elev2 of
            ' 103.5.
            If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        ' Grade is a percentage: a delta of 2 over a distance of 50 gives 2 / 50 *
                        ' 100 = 4. A zero distance gives an infinite or NaN grade, because Double
                        ' division does not throw.
                        GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                    Case "txtGrade1_2"
                        ' A grade of 2 over a distance of 30 gives a delta of 0.02 * 30 = 0.6, and
                        ' Elev2 becomes Elev1 + 0.6.
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtElev2"
                        ' A new Elev2 keeps the distance and rederives both the delta and the
                        ' grade.
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                End Select
            End If

            ' Three-block options with a fixed total run. After segment 1-2 changes, the helper
            ' recomputes segment 2-3 from Elev2 and Elev3, so block 3's elevation stays where it
            ' is.
            If rbHoldDistance.Checked = True Or rbHoldElevation.Checked = True Then
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDist1_2"
                        ' The grade is kept and block 2 slides along the run. With a total of 100
                        ' and a new Dist1_2 of 40, Dist2_3 becomes 100 - 40 = 60.
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    Case "txtDelta2_3"
                        ' A new 2-3 delta sets both the 2-3 grade and block 3's elevation; block 2
                        ' stays put.
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

                    Case "txtGrade2_3"
                        GradeToolCmd.Block_2_3_Grade = txtGrade2_3.Text
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        ' The 2-3 grade drives the delta: 3 percent over 60 gives 1.8, added to
                        ' Elev2 to give Elev3.
                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100))
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtElev3"
                        ' A new Elev3 keeps block 2 and the distance and rederives the 2-3 delta
                        ' and grade.
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                End Select
            End If

            ' Interpolation keeps one straight slope from block 1 to block 3 over
            ' Original_Distance. The slope is computed after UpdateValues, so it reflects the
            ' just-typed box. Elev1 100 and Elev3 103 over 150 give (103 - 100) / 150 * 100 = 2.
            If rbInterpolate.Checked Then
                Dim tempSlope As Double = Math.Round((GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_1.Elevation) / GradeToolCmd.Original_Distance * 100, GradeToolCmd.SlopeRounding)
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        ' Both segments take the end-to-end slope, then the values are rebuilt
                        ' forward from block 1, so block 3's elevation is recomputed from the new
                        ' slope.
                        GradeToolCmd.Block_1_2_Grade = tempSlope
                        GradeToolCmd.Block_2_3_Grade = tempSlope
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)

                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtDist1_2"
                        ' Keeps the 1-2 grade, moves block 2 to the new distance and gives segment
                        ' 2-3 the rest of the run, then refits segment 2-3 between Elev2 and
                        ' Elev3.
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        ' The distance is solved from the delta at the kept grade: a delta of 1.2
                        ' at 2 percent gives 1.2 / 0.02 = 60. A zero grade gives an infinite
                        ' distance, and the 2-3 values follow from the remaining run.
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString()
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        'Match the slope from 1-2 to 2-3
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Grade / 100) * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString()

                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString

                        ' A new Elev2 slides block 2 along the run at the kept 1-2 grade instead
                        ' of changing that grade; segment 2-3 then takes the leftover distance and
                        ' elevation.
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString

                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString

                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")

                    Case "txtDelta2_3"
                        ' Works backward from block 3. Elev2 becomes Elev3 minus the new delta,
                        ' Dist2_3 is solved at the kept 2-3 grade, and Dist1_2 takes the
                        ' remainder. Block 1's elevation is then recomputed, so it is the value
                        ' that moves.
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Block_2_3_Delta / (GradeToolCmd.Block_2_3_Grade / 100)

                        txtDist2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_2_3_Distance
                        txtDist1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString
                    Case "txtGrade2_3"
                        MsgBox("Grade 2 3 changed")
                    Case "txtElev3"
                        ' Both grades take the end-to-end slope and the run is rebuilt backward
                        ' from block 3. Elev1 100, new Elev3 106 and a total of 100 give 6
                        ' percent. A Dist2_3 of 40 gives a delta of 2.4 and an Elev2 of 103.6. A
                        ' Dist1_2 of 60 gives a delta of 3.6, bringing Elev1 back to 100 apart
                        ' from slope rounding.
                        GradeToolCmd.Block_1_2_Grade = tempSlope
                        GradeToolCmd.Block_2_3_Grade = tempSlope
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Grade / 100) * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString

                End Select
            End If
            ' Writing the boxes above raised TextChanged and set IsDirty again, so it is cleared
            ' here. Without this, the focus loss that follows an Enter would recalculate a second
            ' time with no new input.
            GradeToolCmd.IsDirty = False
        End If
    End Sub
    ''' <summary>
    ''' Lets the tool compute the 2-3 delta and block 3's elevation, then shows both rounded with
    ''' ElevRounding.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        GradeToolCmd.Recalc_Elev3_using_Elev2_and_Grade_2_3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev3.Text = Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
    End Sub
    ''' <summary>
    ''' Lets the tool refit segment 2-3 between the two elevations and refreshes only the delta box;
    ''' the elevation boxes are inputs here and keep their text.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        GradeToolCmd.Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        txtDelta2_3.Text = Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' The dependent controls are enabled or disabled before the choice is stored on the tool.
    ''' </summary>
    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
        GradeToolCmd.IsLabelGrade = chkLabelGrade.Checked
    End Sub
    ''' <summary>
    ''' Every label option control follows the label check box; disabling them keeps their values,
    ''' which stay on the tool.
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

    ''' <summary>
    ''' Label options go to the tool as soon as they change; no Update click is needed to store
    ''' them.
    ''' </summary>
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

    ''' <summary>
    ''' Parsed on every keystroke, not only on leaving the box, so the tool holds the parse of
    ''' whatever text is currently typed.
    ''' </summary>
    Private Sub txtTextSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextSize.TextChanged
        GradeToolCmd.TextSize = txtTextSize.Text.ToDouble
    End Sub

    ''' <summary>
    ''' Same immediate parsing as the text size box, for the leader length.
    ''' </summary>
    Private Sub txtLeaderLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeaderLength.TextChanged
        GradeToolCmd.LeaderLength = txtLeaderLength.Text.ToDouble
    End Sub

    ''' <summary>
    ''' Same immediate parsing as the text size box, for the leader arrow.
    ''' </summary>
    Private Sub txtLeaderArrow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeaderArrow.TextChanged
        GradeToolCmd.LeaderArrow = txtLeaderArrow.Text.ToDouble
    End Sub

    ''' <summary>
    ''' Fills the point group list once, before the form is first shown. Because closing only hides
    ''' the form, point groups added to the drawing later appear only in a newly created form. The
    ''' "_All Points" group is skipped without regard to case, and the names are sorted with the
    ''' default string comparer.
    ''' </summary>
    Private Sub frmGradeTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim listOfPointGroups As New ArrayList
        Dim cdoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each PointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In cdoc.PointGroups
            If PointGroup.Name <> "_All Points" Then
                listOfPointGroups.Add(PointGroup.Name)
            End If
        Next
        listOfPointGroups.Sort()
        For Each s As String In listOfPointGroups
            cboPointGroup.Items.Add(s)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the options group and changes the form width by the group's width plus 5 pixels each
    ''' way, so repeated toggling returns to the starting width. For example, a 400-pixel form with
    ''' a 200-pixel group becomes 605 pixels and then 400 again.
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
