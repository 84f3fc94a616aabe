' Drives a modeless AutoCAD dialog that edits the elevations, distances, deltas and grades between
' up to three picked blocks, and the options for labelling the grade. Every value lives on one
' shared GradeTool object: the form copies text box contents into it (UpdateValues), asks it to
' pick, recompute or update blocks, and then writes the rounded results back into the boxes. The
' radio buttons pick the grade option, and the option decides whether the second segment's fields
' are shown and how an edited field spreads to the others. Typing sets GradeTool.IsDirty, and an
' Enter key or a lost focus then runs RecalcFields for the field named in WhichField. The form is
' hidden, not closed, when the user picks in the drawing and when Close is clicked, so the same
' instance and its GradeTool are reused.
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.Collections
Imports System.Math
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports CivilEssentials.StringExtensions

''' <summary>
''' Modeless grade-tool window; it keeps no numeric state of its own beyond the text in its
''' controls, so the GradeTool object is the single source of truth between events.
''' </summary>
Public Class frmGradeToolModeless
    ''' <summary>
    ''' Shared command object. Every handler reads and writes block elevations, distances, deltas,
    ''' grades and label options through it, and most handlers return early when it is Nothing.
    ''' </summary>
    Private GradeToolCmd As GradeTool

    ''' <summary>
    ''' Binds the form to an existing GradeTool and fills every control from it; nothing here
    ''' creates or picks blocks.
    ''' </summary>
    Public Sub New(ByRef grdToolCmd As GradeTool)

        ' This call is required by the designer.
        InitializeComponent()

        GradeToolCmd = grdToolCmd
        ' Hands the two grade text boxes and their labels to the GradeTool so it can build
        ' Grade1_2Field and Grade2_3Field. This must run before any handler that touches those
        ' fields, such as OpenExtraFields or RecalcFields.
        GradeToolCmd.CreateGradeFields(Me.txtGrade1_2, Me.lblGrade1_2, Me.lblGrade1_2b, Me.txtGrade2_3, Me.lblGrade2_3a, Me.lblGrade2_3b)
        ' Fills the boxes from the tool's current values. Each write also fires a TextChanged
        ' handler, so IsDirty is True once the constructor ends.
        UpdateAllControls()
        ' Checking No Break fires rbNoBreak_CheckedChanged at once. Because GradeToolCmd is
        ' already assigned, the handler sets GradeOption and, if the third-block fields are
        ' visible, collapses the second segment.
        rbNoBreak.Checked = True
        GradeFieldsEnableOrDisable()
        ' Setting each check box fires its CheckedChanged handler, which writes the same value
        ' straight back to the tool; the label-option controls are then enabled to match
        ' chkLabelGrade.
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
    ''' Pushes the current values onto the blocks in the drawing; the text boxes are not reread
    ''' here, so any pending edit is only included if RecalcFields has already run.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.UpdateBlocks()
    End Sub

    ''' <summary>
    ''' Saves the window position under HKEY_CURRENT_USER and hides the form. CreateSubKey opens the
    ''' key or creates it, so the first close also sets up the key.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'Store  the form left and top.
        Dim CU As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim CESettings As Microsoft.Win32.RegistryKey
        CESettings = CU.CreateSubKey("Software\Civil Essentials\Grade Tool")
        If Not CESettings Is Nothing Then
            ' Left and Top are stored as DWORD values named x and y, overwriting whatever an
            ' earlier close saved.
            CESettings.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)
            CESettings.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)
            CESettings.Close()
        End If

        ' Hiding keeps the form object, its controls and its GradeTool alive, so showing it again
        ' restores the same state.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Lets the user pick the first block in the drawing. Pick2 and Pick3 below follow the same
    ''' hide, pick, refresh and show sequence for the other two blocks.
    ''' </summary>
    Private Sub cmdPick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick1.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        ' The modeless form is hidden during the pick so the drawing is not covered, and the focus
        ' is moved to the drawing view so the editor prompt gets the user's input.
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        If GradeToolCmd.PickBlock1 = True Then
            ' After a successful pick the tool restores its previous placement data, the boxes are
            ' refreshed from the new block values, and only then are the blocks in the drawing
            ' updated.
            GradeToolCmd.RestorePreviousPlaceBlockData()
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If
        ' The form is shown again whether the pick succeeded or was cancelled.
        Me.Show()
    End Sub

    Private Sub cmdPick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick2.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        If GradeToolCmd.PickBlock2 = True Then
            GradeToolCmd.RestorePreviousPlaceBlockData()
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If
        Me.Show()
    End Sub

    Private Sub cmdPick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick3.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        If GradeToolCmd.PickBlock3 = True Then
            GradeToolCmd.RestorePreviousPlaceBlockData()
            UpdateAllControls()
            GradeToolCmd.UpdateTheBlocks()
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' Picks a polyline or other entity to measure distances along, hiding the form while the user
    ''' selects in the drawing.
    ''' </summary>
    Private Sub ButtonPickLineEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPickLineEntity.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        Me.Hide()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        ' On success the boxes are refreshed from the distances the tool now measures along the
        ' entity.
        If GradeToolCmd.PickThePline = True Then
            UpdateAllControls()
        Else
            ' On a failed or cancelled pick the form falls back to linear distance; checking that
            ' radio fires rbDistanceLinear_CheckedChanged, which removes the reference line.
            rbDistanceLinear.Checked = True
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the radio is checked and when it is unchecked, so the pick
    ''' button and its label follow the new state in both cases.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceEntity.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        ButtonPickLineEntity.Enabled = rbDistanceEntity.Checked
        Label10.Enabled = rbDistanceEntity.Checked

        ' Choosing entity distance starts a pick straight away; the result of PickThePline is not
        ' examined in this handler.
        If rbDistanceEntity.Checked = True Then
            Me.Hide()
            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
            GradeToolCmd.PickThePline()
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Switching to straight-line distance drops any reference entity held by the tool; the
    ''' unchecked event does nothing.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceLinear.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbDistanceLinear.Checked = True Then GradeToolCmd.RemoveReferenceLine()
    End Sub

    ''' <summary>
    ''' Forces Hold Distance when one of the single-segment options is active. Checking that radio
    ''' fires rbHoldDistance_CheckedChanged, which opens the second-segment fields before Grades
    ''' runs.
    ''' </summary>
    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click
        ' This switch happens before the Nothing check, so the radio changes even when no
        ' GradeTool is bound.
        If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then rbHoldDistance.Checked = True
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.Grades()
    End Sub

    ''' <summary>
    ''' Opens the grade-tool topic of the product help file. The file is located with AutoCAD's file
    ''' search for the current drawing.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim helpPath As String
        Dim db As Database
        db = ceDatabase.GetCurDwg()

        Try
            ' FindFile searches AutoCAD's support paths. Any exception from the lookup or from
            ' ShowHelp is swallowed, so a missing help file gives the user no message.
            helpPath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)

            Help.ShowHelp(cmdHelp, helpPath, "grade-tool.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delegates resetting to the tool; the boxes are not refreshed here.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.Reset()
    End Sub

    ''' <summary>
    ''' Hold Delta is a single-segment option. If the third-block fields are still showing, the form
    ''' collapses back to two blocks.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDelta.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbHoldDelta.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Delta"

            ' txtElev3.Visible is used as the marker that the two-segment layout is open.
            If txtElev3.Visible = True Then
                ' The distance now shown between blocks 1 and 2 becomes the default distance; the
                ' text is converted implicitly when assigned.
                GradeToolCmd.Default_Distance = txtDist1_2.Text
                ' Current box values are copied into the tool before CloseFields2_3 so the tool
                ' merges segments from what the user sees, not from stale values.
                UpdateValues()
                GradeToolCmd.CloseFields2_3()
                ' Mirrors the merged result into the boxes and hides the segment 2-3 controls.
                UpdateCloseFields2_3Controls()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Same collapse sequence as Hold Delta, with the Hold Grade option stored first.
    ''' </summary>
    Private Sub rbHoldGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldGrade.CheckedChanged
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
    ''' Hold Distance opens the second segment. The boxes are stored first, then the extra fields
    ''' are shown, then the tool recomputes and the boxes are refreshed from its result.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDistance.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbHoldDistance.Checked = True Then

            GradeToolCmd.GradeOption = "Hold Distance"
            ' UpdateValues must run before HoldElevation so the tool starts from the values on
            ' screen.
            UpdateValues()
            OpenExtraFields()
            ' The same HoldElevation routine serves both Hold Distance and Hold Elevation; the two
            ' options differ only in the GradeOption string.
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()

        End If
    End Sub

    ''' <summary>
    ''' No Break collapses to a single segment in the same way as Hold Grade and Hold Delta.
    ''' </summary>
    Private Sub rbNoBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoBreak.CheckedChanged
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
    ''' Hold Elevation runs the same sequence as Hold Distance: store the boxes, open the extra
    ''' fields, recompute in the tool, and refresh the boxes.
    ''' </summary>
    Private Sub rbHoldElevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldElevation.CheckedChanged

        If rbHoldElevation.Checked = True Then
            GradeToolCmd.GradeOption = "Hold Elevation"
            UpdateValues()
            OpenExtraFields()
            GradeToolCmd.HoldElevation()
            UpdateControlsHoldElevation()

        End If

    End Sub

    ''' <summary>
    ''' Interpolate spreads a straight grade from block 1 to block 3 across the middle block.
    ''' </summary>
    Private Sub rbInterpolate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterpolate.CheckedChanged
        If GradeToolCmd Is Nothing Then Exit Sub
        If rbInterpolate.Checked = True Then

            GradeToolCmd.GradeOption = "Interpolate"
            UpdateValues()
            ' The tool computes the interpolated distances, deltas and elevations. The boxes are
            ' then filled from its values, distances rounded with DistanceRounding and elevations
            ' and deltas with ElevRounding.
            GradeToolCmd.Interpolate()
            txtDist1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
            txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
            txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
            txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
            txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
            txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

            ' Shows the segment 2-3 controls and locks the second grade, since in this mode it
            ' follows the first.
            UpdateControlsInterpolate()

        End If
    End Sub

    ''' <summary>
    ''' Shows every field of the second segment for the two-segment options. The 2-3 distance stays
    ''' read-only because the two distances are tied to the tool's Original_Distance.
    ''' </summary>
    Private Sub OpenExtraFields()
        txtDist2_3.Visible = True
        lblDist2_3.Visible = True

        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True

        ' Both grade fields are made visible through the field objects the tool built in
        ' CreateGradeFields.
        GradeToolCmd.Grade1_2Field.Visible = True
        GradeToolCmd.Grade2_3Field.Visible = True


        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        txtDist2_3.Enabled = False
        ' A fixed middle block cannot move, so the 1-2 distance is locked and the Options button
        ' is hidden; otherwise both are made available.
        If GradeToolCmd.Block_2.IsFixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        ' In the hold options the second grade can be typed; UpdateControlsInterpolate disables it
        ' instead.
        txtGrade2_3.Enabled = True
    End Sub
    ''' <summary>
    ''' Copies every numeric box into the tool. CDbl throws on text that is not a number, so callers
    ''' either run this on values the code has just written or, as RecalcFields does, check
    ''' IsNumeric first.
    ''' </summary>
    Private Sub UpdateValues()

        ' Hidden segment 2-3 boxes are also read, which is why UpdateCloseFields2_3Controls leaves
        ' them holding "0" instead of empty text.
        GradeToolCmd.Block_1.Elevation = CDbl(txtElev1.Text)
        GradeToolCmd.Block_1_2_Distance = CDbl(txtDist1_2.Text)
        GradeToolCmd.Block_1_2_Delta = CDbl(txtDelta1_2.Text)
        GradeToolCmd.Block_2.Elevation = CDbl(txtElev2.Text)
        GradeToolCmd.Block_2_3_Distance = CDbl(txtDist2_3.Text)
        GradeToolCmd.Block_2_3_Delta = CDbl(txtDelta2_3.Text)
        GradeToolCmd.Block_3.Elevation = CDbl(txtElev3.Text)

    End Sub

    ''' <summary>
    ''' Refreshes the boxes after HoldElevation has run in the tool.
    ''' </summary>
    Private Sub UpdateControlsHoldElevation()

        ' Block 3 takes the elevation displayed for block 2 before that box is rewritten from the
        ' tool on the lines below, so the order of these two lines matters.
        txtElev3.Text = txtElev2.Text
        txtDist1_2.Text = Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding)
        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
        ' Distances are rounded with DistanceRounding; elevations and deltas use ElevRounding.
        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString


    End Sub

    ''' <summary>
    ''' Shows the segment 2-3 controls for Interpolate. Grade1_2Field's visibility is left as it is,
    ''' and unlike OpenExtraFields the second grade box is disabled.
    ''' </summary>
    Private Sub UpdateControlsInterpolate()

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True

        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        ' Only the second grade field is made visible here.
        GradeToolCmd.Grade2_3Field.Visible = True

        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        ' Block 3 shows the end elevation the interpolation kept.
        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

        ' Same rule as OpenExtraFields: the 2-3 distance is never edited directly, and a fixed
        ' block 2 also locks the 1-2 distance.
        txtDist2_3.Enabled = False
        If GradeToolCmd.Block_2.IsFixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        ' In Interpolate the 2-3 grade is derived from the end elevations and is not typed by the
        ' user.
        txtGrade2_3.Enabled = False

    End Sub

    ''' <summary>
    ''' Refreshes the boxes after the tool has merged the two segments into one and hides every
    ''' segment 2-3 control.
    ''' </summary>
    Private Sub UpdateCloseFields2_3Controls()

        ' The middle block takes block 3's elevation before txtElev3 is cleared, so the merged
        ' segment ends at the old end point.
        txtElev2.Text = txtElev3.Text

        txtDist1_2.Text = Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString

        ' Hidden boxes are set to "0" instead of being cleared so the IsNumeric check in
        ' RecalcFields and the CDbl calls in UpdateValues still succeed while they are hidden.
        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        txtElev3.Text = "0"

        ' Each label and box of the second segment is hidden, along with its grade field and the
        ' third pick button.
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False

        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        GradeToolCmd.Grade2_3Field.Visible = False

        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False

        ' With only one segment, the 1-2 distance is read-only and the Options button is hidden.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False

    End Sub
    ''' <summary>
    ''' Writes every tool value into its box. Grades are rounded with ElevRounding, like the
    ''' elevations and deltas.
    ''' </summary>
    Private Sub UpdateAllControls()

        txtDist1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev1.Text = System.Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString
        ' Round here comes from the System.Math import and gives the same result as the fully
        ' qualified calls.
        txtGrade1_2.Text = Round(GradeToolCmd.Block_1_2_Grade, GradeToolCmd.ElevRounding).ToString


        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
        txtGrade2_3.Text = Round(GradeToolCmd.Block_2_3_Grade, GradeToolCmd.ElevRounding).ToString
        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

    End Sub

    ''' <summary>
    ''' Each numeric box marks the tool dirty on any text change, whether typed or written by code;
    ''' RecalcFields only does work while IsDirty is True.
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
    ''' Enter in a box recomputes from that box at once. Each numeric box has the same KeyDown and
    ''' LostFocus pair, which differ only in the field name stored in WhichField.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key press keeps the Enter key from reaching the text box after it
            ' has been handled.
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev1"
            RecalcFields()

        End If

    End Sub

    ''' <summary>
    ''' Leaving the box also recomputes. After an Enter the dirty flag is already cleared, so the
    ''' LostFocus that follows does nothing unless the text changed again.
    ''' </summary>
    Private Sub txtElev1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev1.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev1"
        RecalcFields()
    End Sub

    Private Sub txtElev2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev2"
        RecalcFields()
    End Sub

    Private Sub txtElev3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtElev3"
        RecalcFields()
    End Sub

    Private Sub txtDist1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDist1_2"
        RecalcFields()
    End Sub

    Private Sub txtDist2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDist2_3"
        RecalcFields()
    End Sub


    Private Sub txtDelta1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub

    Private Sub txtDelta2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub

    Private Sub txtGrade1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub

    Private Sub txtGrade2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown
        If GradeToolCmd Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            GradeToolCmd.WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtGrade2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus
        If GradeToolCmd Is Nothing Then Exit Sub
        GradeToolCmd.WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub

    ''' <summary>
    ''' Recomputes the related values after one field is edited. WhichField names the edited box,
    ''' and the checked radio button decides which values stay fixed and which are derived.
    ''' </summary>
    Private Sub RecalcFields()
        ' When any box is not numeric the routine returns with IsDirty still True, so the next
        ' Enter or lost focus tries again.
        If GradeToolCmd.IsDirty Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' Cleared before the recalculation. The box writes below fire TextChanged and set the
            ' flag again, which is why it is cleared once more at the end.
            GradeToolCmd.IsDirty = False

            ' The box values are loaded into the tool first, so every case below works from the
            ' numbers on screen.
            UpdateValues()
            ' The working grades are taken from the grade field objects, not from the text boxes;
            ' the grade cases below read the text directly instead.
            GradeToolCmd.Block_1_2_Grade = GradeToolCmd.Grade1_2Field.Grade
            GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Grade2_3Field.Grade

            ' Single-segment options: only block 1, block 2 and the 1-2 values are related. Grade
            ' is delta over distance times 100, so a delta of 1.5 over 50 gives 3.
            If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
                Select Case GradeToolCmd.WhichField
                    Case "txtElev1"
                        ' A new block 1 elevation moves block 2 by the unchanged delta: 100 plus
                        ' 1.5 gives 101.5.
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString


                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")

                    ' A typed delta moves block 2 and sets the grade. With a zero distance the
                    ' Double division yields infinity or NaN rather than an exception.
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade

                    ' A typed grade sets the delta over the current distance, for example 2
                    ' percent over 50 gives 1, and then block 2's elevation.
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        ' The text is converted implicitly to Double on the line above; the grade
                        ' is divided by 100 because it is held as a percentage.
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta

                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                    ' A typed block 2 elevation keeps the distance and derives the delta and
                    ' grade: 101.5 minus 100 over 50 gives 3 percent.
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade

                End Select
            End If

            ' Two-segment hold options: the 1-2 values are handled as above, and each case then
            ' brings the 2-3 values into line with the block 3 elevation.
            If rbHoldDistance.Checked = True Or rbHoldElevation.Checked = True Then
                Select Case GradeToolCmd.WhichField
                    ' The end elevation stays put, so moving block 1 and block 2 changes the
                    ' second segment's delta and grade.
                    Case "txtElev1"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        ' Hands the 2-3 recomputation to the tool and updates only the 2-3 delta
                        ' box.
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    ' A new 1-2 distance keeps grade 1-2 and the total length. With
                    ' Original_Distance 100 and a new distance of 40 at 2 percent, the delta is
                    ' 0.8 and distance 2-3 becomes 60.
                    Case "txtDist1_2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        ' The two segment distances always add up to the tool's Original_Distance.
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    ' A typed 1-2 delta moves block 2, sets grade 1-2 from the current distance,
                    ' then adjusts segment 2-3 to end at the unchanged block 3.
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade

                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()


                    ' A typed 1-2 grade fixes the delta and block 2's elevation; segment 2-3 then
                    ' absorbs the change so block 3 stays where it is.
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    ' A typed block 2 elevation sets the 1-2 delta and grade and then adjusts
                    ' segment 2-3 to reach block 3.
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Grade = (GradeToolCmd.Block_1_2_Delta / GradeToolCmd.Block_1_2_Distance) * 100
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    Case "txtDist2_3"


                        MsgBox("Distance 2 3 changed")
                    ' A typed 2-3 delta sets grade 2-3 over the current 2-3 distance and moves
                    ' block 3 from block 2.
                    Case "txtDelta2_3"
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
                    ' A typed 2-3 grade sets the 2-3 delta, for example 1.5 percent over 60 gives
                    ' 0.9, and block 3's elevation.
                    Case "txtGrade2_3"

                        GradeToolCmd.Block_2_3_Grade = txtGrade2_3.Text
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

                    ' A typed block 3 elevation keeps block 2 fixed and derives the 2-3 delta and
                    ' grade.
                    Case "txtElev3"
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                End Select
            End If

            ' Interpolate keeps one straight grade from block 1 to block 3 across
            ' Original_Distance, and block 2 sits on that line.
            If rbInterpolate.Checked Then

                Dim elevationDiff As Double, grade As Double
                ' The overall grade comes from the end elevations as they stand after
                ' UpdateValues. With 100 and 102 over 80, the difference is 2 and the grade is 2.5
                ' percent.
                elevationDiff = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_1.Elevation
                ' The grade is rounded to SlopeRounding places before any case uses it.
                grade = Math.Round((elevationDiff / GradeToolCmd.Original_Distance) * 100, GradeToolCmd.SlopeRounding)

                Select Case GradeToolCmd.WhichField
                    ' A new start elevation sets both grades to the overall grade and rebuilds
                    ' forward: with 2.5 percent and distance 1-2 of 30, delta 0.75 puts block 2 at
                    ' 100.75, and 50 more gives delta 1.25 and block 3 at 102.
                    Case "txtElev1"
                        GradeToolCmd.Block_1_2_Grade = grade
                        GradeToolCmd.Block_2_3_Grade = grade
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_2_3_Distance * (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

                    ' A new 1-2 distance moves block 2 along grade 1-2, makes distance 2-3 the
                    ' rest of Original_Distance, and lets the tool recompute segment 2-3 up to
                    ' block 3.
                    Case "txtDist1_2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

                    ' A typed 1-2 delta keeps grade 1-2 and derives the distance: 1 at 2.5 percent
                    ' gives 40. A zero grade makes the divisor zero, which gives infinity or NaN
                    ' for Double.
                    Case "txtDelta1_2"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString
                        ' The distance is solved from the grade, so block 2 slides along the line;
                        ' distance 2-3 and its delta then follow from the fixed block 3.
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString

                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_2_3_Delta / GradeToolCmd.Block_2_3_Distance * 100
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                    ' A typed 1-2 grade is applied to both segments, so blocks 2 and 3 are rebuilt
                    ' forward from block 1.
                    Case "txtGrade1_2"
                        GradeToolCmd.Block_1_2_Grade = txtGrade1_2.Text
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_1.Elevation + GradeToolCmd.Block_1_2_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        ' Copying the grade keeps the single straight line that Interpolate
                        ' maintains.
                        GradeToolCmd.Block_2_3_Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade
                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Grade / 100) * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_3.Elevation = GradeToolCmd.Block_2.Elevation + GradeToolCmd.Block_2_3_Delta
                        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString

                    ' A typed block 2 elevation keeps grade 1-2 and solves the distance at which
                    ' that elevation is reached, then splits the rest of Original_Distance into
                    ' segment 2-3.
                    Case "txtElev2"
                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1.Elevation
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Block_1_2_Delta / (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDist1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_1_2_Distance
                        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_2_3_Delta = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2.Elevation
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString


                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")

                    ' A typed 2-3 delta works backward from the fixed block 3. With block 3 at
                    ' 102, a delta of 1 and 2.5 percent, block 2 is 101 at distance 2-3 of 40;
                    ' with Original_Distance 80, distance 1-2 is 40, its delta is 1.0 and block 1
                    ' is 100.
                    Case "txtDelta2_3"
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        ' Distance 2-3 is solved from the delta and grade, and distance 1-2 takes
                        ' the remainder of Original_Distance.
                        GradeToolCmd.Block_2_3_Distance = GradeToolCmd.Block_2_3_Delta / (GradeToolCmd.Block_2_3_Grade / 100)
                        txtDist2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Distance, GradeToolCmd.DistanceRounding).ToString
                        GradeToolCmd.Block_1_2_Distance = GradeToolCmd.Original_Distance - GradeToolCmd.Block_2_3_Distance
                        txtDist1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Distance, GradeToolCmd.DistanceRounding).ToString

                        GradeToolCmd.Block_1_2_Delta = (GradeToolCmd.Block_1_2_Grade / 100) * GradeToolCmd.Block_1_2_Distance
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = System.Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString

                    Case "txtGrade2_3"
                        MsgBox("Grade 2 3 changed")

                    ' A new end elevation sets both grades to the overall grade and rebuilds
                    ' backward from block 3 through block 2 to block 1, keeping both distances.
                    Case "txtElev3"
                        GradeToolCmd.Block_1_2_Grade = grade
                        GradeToolCmd.Block_2_3_Grade = grade
                        GradeToolCmd.Grade1_2Field.Grade = GradeToolCmd.Block_1_2_Grade
                        GradeToolCmd.Grade2_3Field.Grade = GradeToolCmd.Block_2_3_Grade

                        GradeToolCmd.Block_2_3_Delta = (GradeToolCmd.Block_2_3_Grade / 100) * GradeToolCmd.Block_2_3_Distance
                        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
                        ' Block 2 is placed below block 3 by the 2-3 delta, and block 1 below
                        ' block 2 by the 1-2 delta.
                        GradeToolCmd.Block_2.Elevation = GradeToolCmd.Block_3.Elevation - GradeToolCmd.Block_2_3_Delta
                        txtElev2.Text = System.Math.Round(GradeToolCmd.Block_2.Elevation, GradeToolCmd.ElevRounding).ToString

                        GradeToolCmd.Block_1_2_Delta = GradeToolCmd.Block_1_2_Distance * (GradeToolCmd.Block_1_2_Grade / 100)
                        txtDelta1_2.Text = System.Math.Round(GradeToolCmd.Block_1_2_Delta, GradeToolCmd.ElevRounding).ToString
                        GradeToolCmd.Block_1.Elevation = GradeToolCmd.Block_2.Elevation - GradeToolCmd.Block_1_2_Delta
                        txtElev1.Text = System.Math.Round(GradeToolCmd.Block_1.Elevation, GradeToolCmd.ElevRounding).ToString
                End Select
            End If

            ' Clears the flag that the box writes above set again through TextChanged, so the next
            ' LostFocus does not recompute a second time.
            GradeToolCmd.IsDirty = False
        End If

    End Sub

    ''' <summary>
    ''' Lets the tool derive block 3 from block 2 and grade 2-3, then shows the resulting delta and
    ''' elevation.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        ' puts the recalc in the generic code
        GradeToolCmd.Recalc_Elev3_using_Elev2_and_Grade_2_3()
        ' interface stuff 
        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
        txtElev3.Text = System.Math.Round(GradeToolCmd.Block_3.Elevation, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' Lets the tool derive grade 2-3 and delta 2-3 from the two elevations; only the delta box is
    ''' rewritten, and block 3 keeps its entered elevation.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        GradeToolCmd.Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()

        txtDelta2_3.Text = System.Math.Round(GradeToolCmd.Block_2_3_Delta, GradeToolCmd.ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' The dependent label controls are enabled or disabled first, and then the label option is
    ''' stored on the tool.
    ''' </summary>
    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
        GradeToolCmd.IsLabelGrade = chkLabelGrade.Checked
    End Sub

    ''' <summary>
    ''' Every label formatting control is enabled only while grade labelling is switched on.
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
    ''' Each label check box writes its state straight to the tool on every change, including the
    ''' change made by the constructor.
    ''' </summary>
    Private Sub chkAppendPct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppendPct.CheckedChanged
        GradeToolCmd.ShowPercent = chkAppendPct.Checked
    End Sub

    Private Sub chkShowDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDistance.CheckedChanged
        GradeToolCmd.ShowDistance = chkShowDistance.Checked
    End Sub

    Private Sub chkShowAtSymbol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAtSymbol.CheckedChanged
        GradeToolCmd.ShowAtSymbol = chkShowAtSymbol.Checked
    End Sub

    Private Sub chkShowDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDelta.CheckedChanged
        GradeToolCmd.ShowDelta = chkShowDelta.Checked
    End Sub

    Private Sub txtTextSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTextSize.TextChanged
        GradeToolCmd.TextSize = txtTextSize.Text.ToDouble()
    End Sub

    Private Sub txtLeaderLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLeaderLength.TextChanged
        GradeToolCmd.LeaderLength = txtLeaderLength.Text.ToDouble()
    End Sub

    Private Sub txtLeaderArrow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLeaderArrow.TextChanged
        GradeToolCmd.LeaderArrow = txtLeaderArrow.Text.ToDouble()
    End Sub

    ''' <summary>
    ''' Fills the point group list from the active Civil 3D document through the COM application
    ''' held by ceApp.
    ''' </summary>
    Private Sub frmGradeTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pointGroupNames As New ArrayList
        Dim aDocEssen As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim pntGroup As Autodesk.AECC.Interop.Land.AeccPointGroup

        For Each pntGroup In aDocEssen.PointGroups
            ' The built-in "_All Points" group is left out of the list.
            If pntGroup.Name <> "_All Points" Then
                pointGroupNames.Add(pntGroup.Name)
            End If
        Next
        ' ArrayList.Sort uses the default string comparison, so the names appear in alphabetical
        ' order.
        pointGroupNames.Sort()
        Dim str As String
        For Each str In pointGroupNames
            cboPointGroup.Items.Add(str)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the options group and resizes the form to make room for it, and the button caption
    ''' shows which way the next click goes.
    ''' </summary>
    Private Sub cmdOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptions.Click
        If gpOptions.Visible = True Then
            gpOptions.Visible = False
            cmdOptions.Text = ">> Options >>"
            ' Shrinking by the group width plus 5 undoes the matching growth, so a group 200 wide
            ' adds 205 and then removes 205, and repeated toggles return to the starting width.
            Me.Width = Me.Width - gpOptions.Width - 5
        Else
            gpOptions.Visible = True
            cmdOptions.Text = "<< Less <<"
            Me.Width = Me.Width + gpOptions.Width + 5
        End If

    End Sub

End Class
