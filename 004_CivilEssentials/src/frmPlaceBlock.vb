' Edits a grade run of up to three points (elevation, distance, rise and grade for segments 1–2
' and 2–3) and trades every value with the caller through a ResultBuffer. SetInitialValues fills
' the controls from the buffer. Each command button records a request in ReturnMethod and hides
' the form, and getInitialValues then packs the controls, together with that request as
' "ReturnCode", into a buffer with the same keys, so the caller can act and load the form again.
' Pressing Enter in, or leaving, one of the nine number boxes runs RecalcFields; the checked radio
' button decides which quantities stay fixed and which are derived. Original_Distance,
' Default_Distance, Default_Grade and Block_2_Location_fixed are shared by the layout routines
' Interpolate, HoldElevation and CloseFields2_3. Option Compare Text makes every string comparison
' here case-insensitive, including the option names, WhichField and the point group filter.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmPlaceBlock
    ''' <summary>
    ''' Holds the request the caller reads back as "ReturnCode". Each button sets it just before
    ''' hiding the form, and it stays "EXIT" when nothing more was asked for.
    ''' </summary>
    Dim ReturnMethod As String
    ''' <summary>
    ''' Set by the TextChanged handlers of the nine number boxes and cleared by RecalcFields, so
    ''' leaving a box that was not edited recalculates nothing.
    ''' </summary>
    Private IsDirty As Boolean
    ''' <summary>
    ''' Name of the box whose value was just committed. RecalcFields selects its branch by this
    ''' name.
    ''' </summary>
    Dim WhichField As String
    ''' <summary>
    ''' Length of the whole run from point 1 to point 3, taken as the sum of both segment distances
    ''' at load. Segment 2–3 is always derived as this total minus Dist1_2, so the run length stays
    ''' fixed while point 2 moves.
    ''' </summary>
    Dim Original_Distance As Double
    ''' <summary>
    ''' Distance from point 1 at which point 2 is placed when a one-segment layout is reopened. It
    ''' falls back to 10 when the buffer gives zero or less, and CloseFields2_3 overwrites it with
    ''' the current distance 1–2.
    ''' </summary>
    Dim Default_Distance As Double
    ''' <summary>
    ''' Stored point 1 to point 3 distance. CloseFields2_3 adopts it as the run length when it
    ''' releases a fixed point 2.
    ''' </summary>
    Dim Distance_1_3 As Double
    ''' <summary>
    ''' Grade for segment 1–2 used when HoldElevation rebuilds point 2. It is 0 when the buffer has
    ''' no entry, and CloseFields2_3 refreshes it.
    ''' </summary>
    Dim Default_Grade As Double
    ''' <summary>
    ''' Couples the grade box with its labels and keeps the unrounded grade behind the rounded text.
    ''' It is created in SetInitialValues, so it is Nothing until that has run.
    ''' </summary>
    Dim Grade1_2Field As GradeClass
    Dim Grade2_3Field As GradeClass
    ''' <summary>
    ''' When True, distance 1–2 is not editable and the options button is hidden in the three-point
    ''' layouts.
    ''' </summary>
    Dim Block_2_Location_fixed As Boolean
    Dim SelectedPointGroup As String
    ''' <summary>
    ''' Decimal places for elevations, slopes and distances. These start values are replaced in
    ''' SetInitialValues.
    ''' </summary>
    Private ElevRounding As Integer = 3
    Private SlopeRounding As Integer = 4
    Private DistanceRounding As Integer = 3
    ''' <summary>
    ''' Must run before the user works with the form, since it creates the grade fields and sets the
    ''' precisions and the run length that every recalculation uses.
    ''' </summary>
    Public Sub SetInitialValues(ByVal MyResBuff As ResultBuffer)
        ReturnMethod = "EXIT"
        SlopeRounding = CEUtil.SlopePrecision()
        ' Elevation and distance precision are kept at least one place finer than the slope
        ' precision. Example: slope precision 2 and elevation precision 2 give ElevRounding = 3.
        ElevRounding = Math.Max(CEUtil.ElevationPrecision(), SlopeRounding + 1)
        DistanceRounding = Math.Max(CEUtil.DistancePrecision(), SlopeRounding + 1)
        ' A precision stored in the buffer overrides the drawing-based value, including the
        ' one-place minimum set above. A missing or empty entry keeps the computed value.
        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)
        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)
        ' The grade fields capture SlopeRounding now, so it is built after the buffer is read.
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
        Dim tempRes As ResultBuffer
        ' Only a T or nil entry changes this. Any other entry, or none, leaves it False.
        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)

        ' The group name goes straight into the combo box text, even when frmPlaceBlock_Load has
        ' not yet listed that name.
        tempRes = ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")
        If tempRes IsNot Nothing Then
            SelectedPointGroup = CStr(tempRes.AsArray(0).Value)
            cboPointGroup.Text = SelectedPointGroup
        End If
        ' Each box shows a numeric entry rounded to the given places, or a non-empty text entry
        ' unchanged, and "0" when neither applies.
        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        ' A missing grade entry reads as 0.
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)

        ' The leader and text-size values are rounded to 3 places here and read again further down
        ' at DistanceRounding.
        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, 3)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, 3)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, 3)

        ' Only a T entry is applied. A nil or missing entry leaves the check box as designed.
        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)


        ' Setting Checked raises that button's CheckedChanged handler below. Depending on the
        ' option, the handler can recompute the boxes or collapse the layout to one segment. Text
        ' matching none of the six names selects nothing.
        tempRes = ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")
        If tempRes Is Nothing = False Then
            If tempRes.AsArray(0).Value <> "" Then
                Select Case CStr(tempRes.AsArray(0).Value)
                    Case "Hold Grade"
                        rbHoldGrade.Checked = True
                    Case "Hold Delta"
                        rbHoldDelta.Checked = True
                    Case "Hold Distance"
                        rbHoldDistance.Checked = True
                    Case "Interpolate"
                        rbInterpolate.Checked = True
                    Case "No Break"
                        rbNoBreak.Checked = True
                    Case "Hold Elevation"
                        rbHoldElevation.Checked = True
                End Select
            End If
        End If

        ' Checking either distance button raises its handler, which sets a reference-line request
        ' and hides the form.
        tempRes = ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")
        If tempRes Is Nothing = False Then
            If CBool(tempRes.AsArray(0).Value) Then
                rbDistanceEntity.Checked = True
                Button6.Enabled = True
            Else
                rbDistanceLinear.Checked = True
            End If
            ' Restoring the stored choice is no user action, so the form still returns EXIT.
            ReturnMethod = "EXIT"
        End If

        ' "BLOCK", in any case, hides the leader and text-size inputs, and any other value shows
        ' them. Without the entry, their visibility is left as it was.
        tempRes = ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        If tempRes Is Nothing = False Then
            If tempRes.AsArray(0).Value.ToString.ToUpper = "BLOCK" Then
                txtLeaderLength.Visible = False
                txtLeaderArrow.Visible = False
                txtTextSize.Visible = False
                lblTextSize.Visible = False
                lblLeaderArrow.Visible = False
                lblLeaderLength.Visible = False
            Else
                txtLeaderLength.Visible = True
                txtLeaderArrow.Visible = True
                txtTextSize.Visible = True
                lblTextSize.Visible = True
                lblLeaderArrow.Visible = True
                lblLeaderLength.Visible = True
            End If
        End If

        ' The radio-button handlers run above can rewrite these boxes. Reading the buffer again
        ' here puts the stored values back.
        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)

        ' These replace the 3-place values from the first pass with values rounded to
        ' DistanceRounding.
        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, DistanceRounding)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, DistanceRounding)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, DistanceRounding)

        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        ' CheckedChanged fires only when the state actually changes, so the label-related inputs
        ' are synchronised here explicitly.
        GradeFieldsEnableOrDisable()
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' Both boxes hold at least "0" after SetControlText. Example: 12.5 and 7.5 give a run of
        ' 20.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)

        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")

        If Default_Distance <= 0 Then
            Default_Distance = 10
        End If
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")
    End Sub
    ''' <summary>
    ''' Only the first value of the named group is read. Int16 and Double entries are converted, and
    ''' non-empty text is parsed with CDbl. A missing entry, empty text or any other type yields 0.
    ''' </summary>
    Public Function GetResBuffReal(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String) As Double
        Dim TempRes As ResultBuffer
        TempRes = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If TempRes Is Nothing = False Then
            If TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Int16 Or TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Double Then
                If Not IsNumeric(TempRes.AsArray(0).Value) Then
                    Return 0
                End If
                Return CDbl(TempRes.AsArray(0).Value)
            ElseIf TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then 'String value
                If TempRes.AsArray(0).Value <> "" Then  'String is not empty
                    Return CDbl(TempRes.AsArray(0).Value)
                End If
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Accepts only Int16 entries and non-empty text. A Double entry such as 3.0 therefore yields
    ''' DefaultValue, as does a missing entry.
    ''' </summary>
    Public Function GetResBuffInteger(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Integer) As Integer
        Dim TempRes As ResultBuffer
        TempRes = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If TempRes Is Nothing = False Then
            If TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Int16 Then
                If Not IsNumeric(TempRes.AsArray(0).Value) Then
                    Return DefaultValue
                End If
                Return CInt(TempRes.AsArray(0).Value)
            ElseIf TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then 'String value
                If TempRes.AsArray(0).Value <> "" Then  'String is not empty
                    Return CInt(TempRes.AsArray(0).Value)
                End If
            End If
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' A T entry gives True and a nil entry gives False. Anything else, or no entry, gives
    ''' DefaultValue.
    ''' </summary>
    Public Function GetResBuffBoolean(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Boolean) As Boolean
        Dim TempRes As ResultBuffer
        TempRes = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If TempRes Is Nothing = False Then
            If TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.T_atom Then
                Return True
            ElseIf TempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Nil Then
                Return False
            End If
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' Example: a Double of 101.23456 with precision 3 becomes "101.235". A text entry is copied
    ''' without rounding. A box left empty is set to "0".
    ''' </summary>
    Public Sub SetControlText(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox, ByVal RoundPrecision As Integer)
        Dim tempRes As ResultBuffer
        tempRes = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If tempRes Is Nothing = False Then
            If tempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Int16 Or tempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Double Then
                Mycontrol.Text = Math.Round(tempRes.AsArray(0).Value, RoundPrecision).ToString
            End If
            If tempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then 'String value
                If tempRes.AsArray(0).Value <> "" Then  'String is not empty
                    Mycontrol.Text = CStr(tempRes.AsArray(0).Value)
                End If
            End If
        End If
        If Mycontrol.Text = "" Then
            Mycontrol.Text = "0"
        End If
    End Sub
    ''' <summary>
    ''' Assigns the check box only when the entry is a T atom.
    ''' </summary>
    Public Sub SetCheckBox(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)
        Dim tempRes As ResultBuffer
        tempRes = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If tempRes Is Nothing = False Then
            If tempRes.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.T_atom Then
                Mycontrol.Checked = CBool(tempRes.AsArray(0).Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes back under the same keys SetInitialValues reads, so the result can be passed in again
    ''' the next time the form is shown. Grades come from the grade fields, so an unrounded grade
    ''' survives the round trip when its box was not edited.
    ''' </summary>
    Public Function getInitialValues() As ResultBuffer
        Dim MyResBuff As New ResultBuffer
        GetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_1_2_Grade", CDec(Grade1_2Field.Grade))
        GetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2)
        GetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2)

        GetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_2_3_Grade", CDec(Grade2_3Field.Grade))
        GetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3)
        GetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3)

        GetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3)

        GetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength)
        GetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow)
        GetControlText(MyResBuff, "GT:TextSize", txtTextSize)

        GetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        GetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        GetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        GetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        GetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' Each checked button overwrites the variable, so the last one in this order decides.
        Dim GradeOption As String
        If rbHoldGrade.Checked = True Then GradeOption = "Hold Grade"
        If rbHoldDelta.Checked = True Then GradeOption = "Hold Delta"
        If rbHoldDistance.Checked = True Then GradeOption = "Hold Distance"
        If rbInterpolate.Checked = True Then GradeOption = "Interpolate"
        If rbNoBreak.Checked = True Then GradeOption = "No Break"
        If rbHoldElevation.Checked = True Then GradeOption = "Hold Elevation"
        ceResultBuffer.AddStringToResult(MyResBuff, "GT:GradeOption", GradeOption)

        If rbDistanceEntity.Checked Then
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", True)
        Else
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", False)
        End If

        ' Carries the request recorded by the button that hid the form.
        ceResultBuffer.AddStringToResult(MyResBuff, "ReturnCode", ReturnMethod)
        ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:Block_2_Location_fixed", Block_2_Location_fixed)

        ' The combo text is stored into the field before it is returned.
        SelectedPointGroup = cboPointGroup.Text
        ceResultBuffer.AddStringToResult(MyResBuff, "SelectedPointGroup", SelectedPointGroup)

        Return MyResBuff
    End Function
    ''' <summary>
    ''' Box text is converted to Double and then to Decimal before it is added to the buffer.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox)
        ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CDec(CDbl(Mycontrol.Text)))
    End Sub
    Public Sub GetCheckBox(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)
        ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, Mycontrol.Checked)
    End Sub

    ''' <summary>
    ''' Hiding rather than closing keeps the form and its controls alive, so getInitialValues can
    ''' read them afterwards.
    ''' </summary>
    Private Sub cmdUpdate_Click(sender As System.Object, e As EventArgs) Handles cmdUpdate.Click
        ReturnMethod = "UPDATEBLOCKS"
        Me.Hide()
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ReturnMethod = "EXIT"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' PICK1, PICK2 and PICK3 ask the caller to pick the matching point; the form is then refilled
    ''' through SetInitialValues.
    ''' </summary>
    Private Sub cmdPick1_Click(sender As Object, e As EventArgs) Handles cmdPick1.Click
        ReturnMethod = "PICK1"
        Me.Hide()
    End Sub
    Private Sub cmdPick2_Click(sender As Object, e As EventArgs) Handles cmdPick2.Click
        ReturnMethod = "PICK2"
        Me.Hide()
    End Sub
    Private Sub cmdPick3_Click(sender As Object, e As EventArgs) Handles cmdPick3.Click
        ReturnMethod = "PICK3"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' SetInitialValues enables this button when the stored isPL value is True.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ReturnMethod = "PICKREFERENCELINE"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Switching between the two distance buttons raises both handlers. The button being cleared
    ''' sees Checked False and does nothing, so only the newly chosen one sets a request.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceEntity.CheckedChanged
        If rbDistanceEntity.Checked Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Choosing straight-line distance asks the caller to drop the reference line.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceLinear.CheckedChanged
        If rbDistanceLinear.Checked Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' The single-segment options are first switched to Hold Distance. Its handler opens the
    ''' three-point layout through HoldElevation before the GRADES request is sent.
    ''' </summary>
    Private Sub cmdGrades_Click(sender As Object, e As EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
            rbHoldDistance.Checked = True
        End If
        ReturnMethod = "GRADES"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Looks for the help file through the host's file search for the current drawing and opens the
    ''' grade-tool topic. Any exception is caught and ignored, so the form stays as it was.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim CurDwg As Database = ceDatabase.GetCurDwg
        Try
            Dim HelpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", CurDwg, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, HelpFilePath, "grade-tool.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        ReturnMethod = "RESET"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Hold Delta, Hold Grade and No Break use one segment. The visible point 3 box marks the
    ''' three-point layout, so the collapse runs only from that layout.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDelta.CheckedChanged
        If rbHoldDelta.Checked = True Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
    End Sub
    Private Sub rbHoldGrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGrade.CheckedChanged
        If rbHoldGrade.Checked = True Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hold Distance and Hold Elevation share the same layout routine.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDistance.CheckedChanged
        If rbHoldDistance.Checked = True Then
            HoldElevation()
        End If
    End Sub
    Private Sub rbNoBreak_CheckedChanged(sender As Object, e As EventArgs) Handles rbNoBreak.CheckedChanged
        If rbNoBreak.Checked = True Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
    End Sub
    Private Sub rbHoldElevation_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked = True Then
            HoldElevation()
        End If
    End Sub
    Private Sub rbInterpolate_CheckedChanged(sender As Object, e As EventArgs) Handles rbInterpolate.CheckedChanged
        If rbInterpolate.Checked = True Then
            Interpolate()
        End If
    End Sub
    ''' <summary>
    ''' Opens the three-point layout and sets both grades to the average slope of the whole run,
    ''' then rebuilds the rises and elevations. Example: Elev1 100, end elevation 101, run 20 and
    ''' Default_Distance 10 give 5 %, Dist1_2 10, Delta1_2 0.5, Elev2 100.5, Dist2_3 10 and Elev3
    ''' 101.
    ''' </summary>
    Private Sub Interpolate()
        Dim Elev1, Elev2, Elev3, Dist1_2, Dist2_3, Grade1_2, Grade2_3, Delta1_2, Delta2_3, AverageGrade As Double
        '
        'User clicked on Interpolate
        '
        Elev1 = txtElev1.Text
        ' Box text converts to Double implicitly on these assignments.
        Dist1_2 = txtDist1_2.Text
        Delta1_2 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Dist2_3 = txtDist2_3.Text
        Delta2_3 = txtDelta2_3.Text
        Elev3 = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade
        Grade2_3 = Grade2_3Field.Grade

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        ' The local Elev3 was already read, so this copy only changes what is shown until the
        ' final elevation is written below.
        txtElev3.Text = txtElev2.Text
        ' Distance 2–3 and grade 2–3 are locked because both follow from distance 1–2 and the
        ' shared average grade.
        txtDist2_3.Enabled = False
        If Block_2_Location_fixed = True Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False

        ' After CloseFields2_3, distance 1–2 equals the whole run. Point 2 is then placed at
        ' Default_Distance, for example 10 of a 20 run.
        If Dist1_2 = Original_Distance Then
            Dist1_2 = Default_Distance
        End If

        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        Dist2_3 = Original_Distance - Dist1_2
        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString

        ' A zero point 3 elevation is the collapsed-layout marker. The end elevation then sits in
        ' the point 2 box, which was read into Elev2.
        If Elev3 = 0 Then
            Elev3 = Elev2
        End If

        ' The grade is rounded before the rises are derived, so the recomputed end elevation can
        ' differ slightly. Example: 100 to 100.1 over 30 gives 0.3333 % at 4 places, so Elev3
        ' becomes 100.09999, shown as 100.1.
        AverageGrade = Math.Round(((Elev3 - Elev1) / Original_Distance) * 100, SlopeRounding)
        Grade1_2 = AverageGrade
        Grade2_3 = AverageGrade
        Grade1_2Field.Grade = Grade1_2
        Grade2_3Field.Grade = Grade2_3

        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString

        Elev2 = Elev1 + Delta1_2
        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString

        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

    End Sub
    ''' <summary>
    ''' Opens the three-point layout with grade 2–3 editable. Only when it is reopened from the
    ''' collapsed layout (point 3 elevation 0) is point 2 placed at Default_Distance on
    ''' Default_Grade. Grade 2–3 is then chosen so the run still ends at the old end elevation.
    ''' Otherwise only visibility and enabled states change.
    ''' </summary>
    Private Sub HoldElevation()
        Dim Elev1, Elev2, Elev3, Dist1_2, Dist2_3, Grade1_2, Grade2_3, Delta1_2, Delta2_3 As Double
        '
        'User clicked on Hold Elevation
        '
        Elev1 = txtElev1.Text
        Dist1_2 = txtDist1_2.Text
        Delta1_2 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Dist2_3 = txtDist2_3.Text
        Delta2_3 = txtDelta2_3.Text
        Elev3 = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade
        Grade2_3 = Grade2_3Field.Grade

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade1_2Field.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        txtDist2_3.Enabled = False
        If Block_2_Location_fixed = True Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = True

        ' Example: Elev1 100, old end 101 in the point 2 box, run 20, Default_Distance 10 and
        ' Default_Grade 2 give Delta1_2 0.2, Elev2 100.2, Dist2_3 10, Delta2_3 0.8 and Grade2_3 8
        ' %.
        If Elev3 = 0 Then
            Dim Temp_Elev3 As Double
            ' Keeps the end elevation read from the point 2 box before Elev2 is replaced by the
            ' new point 2.
            Temp_Elev3 = Elev2
            txtElev3.Text = txtElev2.Text

            Dist1_2 = Default_Distance
            txtDist1_2.Text = CStr(Math.Round(Dist1_2, DistanceRounding))

            Grade1_2 = Default_Grade
            Grade1_2Field.Grade = Grade1_2

            Delta1_2 = Dist1_2 * (Grade1_2 / 100)
            txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString

            Elev2 = Elev1 + Delta1_2
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

            Dist2_3 = Original_Distance - Dist1_2
            txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString

            Delta2_3 = Temp_Elev3 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString

            Grade2_3 = (Delta2_3 / Dist2_3) * 100
            Grade2_3Field.Grade = Grade2_3
        End If
    End Sub
    ''' <summary>
    ''' Collapses to one segment from point 1 to the end point. The current distance and grade 1–2
    ''' become the defaults for reopening. The end elevation moves into the point 2 box, the segment
    ''' spans the whole run with its grade taken from the rise, and segment 2–3 is zeroed and
    ''' hidden.
    ''' </summary>
    Private Sub CloseFields2_3()
        Dim Elev1, Elev2, Elev3 As Double
        Dim Dist1_2, Dist2_3, Grade1_2, Grade2_3, Delta2_3, Delta1_2 As Double
        ' Captured before the boxes are overwritten, so HoldElevation can later restore point 2 to
        ' the same position.
        Default_Distance = txtDist1_2.Text
        Default_Grade = Grade1_2Field.Grade

        Elev1 = txtElev1.Text
        Dist1_2 = txtDist1_2.Text
        Delta1_2 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Dist2_3 = txtDist2_3.Text
        Delta2_3 = txtDelta2_3.Text
        Elev3 = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade
        Grade2_3 = Grade2_3Field.Grade

        ' A fixed point 2 is released, and the stored 1 to 3 distance becomes the run length.
        If Block_2_Location_fixed = True Then
            Block_2_Location_fixed = False
            Original_Distance = Distance_1_3
        End If

        txtElev2.Text = txtElev3.Text

        ' Example: Elev1 100, Elev3 101 and a run of 20 give Delta1_2 1 and Grade1_2 5 %.
        Dist1_2 = Original_Distance
        Delta1_2 = Elev3 - Elev1
        Grade1_2 = (Delta1_2 / Dist1_2) * 100
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
        Grade1_2Field.Grade = Grade1_2

        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        Grade2_3Field.Grade = 0
        ' The "0" here is the marker that Interpolate and HoldElevation test to detect that they
        ' are reopening from this layout.
        txtElev3.Text = "0"

        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        ' Distance 1–2 is locked because it now equals the whole run.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False
    End Sub
    ''' <summary>
    ''' Every text change, whether typed or written by code, marks the values as edited.
    ''' </summary>
    Private Sub txtElev1_TextChanged(ByVal senderObject As Object, _
                               ByVal e As System.EventArgs) _
                               Handles txtElev1.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDist1_2_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtDist1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDelta1_2_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtDelta1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtGrade1_2_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtGrade1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtElev2_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtElev2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDist2_3_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtDist2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDelta2_3_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtDelta2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtGrade2_3_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtGrade2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtElev3_TextChanged(ByVal senderObject As Object, _
                              ByVal e As System.EventArgs) _
                              Handles txtElev3.TextChanged
        IsDirty = True
    End Sub
    ''' <summary>
    ''' Enter commits the box the same way as leaving it, and suppressing the key also stops the
    ''' form from treating it as a default-button press.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal senderObject As Object, _
                             ByVal e As System.Windows.Forms.KeyEventArgs) _
                             Handles txtElev1.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtElev1"
            RecalcFields()
        End If

    End Sub
    ''' <summary>
    ''' Leaving the box commits it. When no edit is pending, RecalcFields returns at once, so
    ''' tabbing through unchanged boxes changes nothing.
    ''' </summary>
    Private Sub txtElev1_LostFocus(ByVal senderObject As Object, _
                           ByVal e As System.EventArgs) _
                           Handles txtElev1.LostFocus
        WhichField = "txtElev1"
        RecalcFields()
    End Sub
    Private Sub txtElev2_KeyDown(ByVal senderObject As Object, _
                          ByVal e As System.Windows.Forms.KeyEventArgs) _
                          Handles txtElev2.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtElev2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtElev2_LostFocus(ByVal senderObject As Object, _
                        ByVal e As System.EventArgs) _
                        Handles txtElev2.LostFocus
        WhichField = "txtElev2"
        RecalcFields()
    End Sub
    Private Sub txtElev3_KeyDown(ByVal senderObject As Object, _
                          ByVal e As System.Windows.Forms.KeyEventArgs) _
                          Handles txtElev3.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtElev3"
            RecalcFields()
        End If

    End Sub
    Private Sub txtElev3_LostFocus(ByVal senderObject As Object, _
                        ByVal e As System.EventArgs) _
                        Handles txtElev3.LostFocus
        WhichField = "txtElev3"
        RecalcFields()
    End Sub
    ''' <summary>
    ''' Distance 1–2 takes part in every mode, so its commit is routed like the other boxes.
    ''' </summary>
    Private Sub txtDist1_2_KeyDown(ByVal senderObject As Object, _
                             ByVal e As System.Windows.Forms.KeyEventArgs) _
                             Handles txtDist1_2.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtDist1_2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDist1_2_LostFocus(ByVal senderObject As Object, _
                           ByVal e As System.EventArgs) _
                           Handles txtDist1_2.LostFocus
        WhichField = "txtDist1_2"
        RecalcFields()
    End Sub
    Private Sub txtDist2_3_KeyDown(ByVal senderObject As Object, _
                          ByVal e As System.Windows.Forms.KeyEventArgs) _
                          Handles txtDist2_3.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtDist2_3"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDist2_3_LostFocus(ByVal senderObject As Object, _
                           ByVal e As System.EventArgs) _
                           Handles txtDist2_3.LostFocus
        WhichField = "txtDist2_3"
        RecalcFields()
    End Sub


    Private Sub txtDelta1_2_KeyDown(ByVal senderObject As Object, _
                           ByVal e As System.Windows.Forms.KeyEventArgs) _
                           Handles txtDelta1_2.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtDelta1_2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDelta1_2_LostFocus(ByVal senderObject As Object, _
                       ByVal e As System.EventArgs) _
                       Handles txtDelta1_2.LostFocus
        WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub

    Private Sub txtDelta2_3_KeyDown(ByVal senderObject As Object, _
                       ByVal e As System.Windows.Forms.KeyEventArgs) _
                       Handles txtDelta2_3.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtDelta2_3"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDelta2_3_LostFocus(ByVal senderObject As Object, _
                          ByVal e As System.EventArgs) _
                          Handles txtDelta2_3.LostFocus
        WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub

    ''' <summary>
    ''' Committing the grade box recomputes from the typed grade.
    ''' </summary>
    Private Sub txtGrade1_2_KeyDown(ByVal senderObject As Object, _
                       ByVal e As System.Windows.Forms.KeyEventArgs) _
                       Handles txtGrade1_2.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtGrade1_2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtGrade1_2_LostFocus(ByVal senderObject As Object, _
                      ByVal e As System.EventArgs) _
                      Handles txtGrade1_2.LostFocus
        WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub
    Private Sub txtGrade2_3_KeyDown(ByVal senderObject As Object, _
                      ByVal e As System.Windows.Forms.KeyEventArgs) _
                      Handles txtGrade2_3.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Stop the system sound that a normal textbox generates
            e.SuppressKeyPress = True
            WhichField = "txtGrade2_3"
            RecalcFields()
        End If

    End Sub
    Private Sub txtGrade2_3_LostFocus(ByVal senderObject As Object, _
                     ByVal e As System.EventArgs) _
                     Handles txtGrade2_3.LostFocus
        WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub
    ''' <summary>
    ''' Recomputes the values that depend on the box named in WhichField. Hold Grade, No Break and
    ''' Hold Delta update only segment 1–2. Hold Distance and Hold Elevation keep the point 3
    ''' elevation and re-derive segment 2–3. Interpolate keeps the run length and works with the
    ''' average grade. Each result is written back rounded.
    ''' </summary>
    Private Sub RecalcFields()
        Dim Elev1, Elev2, Elev3, Dist1_2, Dist2_3, Grade1_2, Grade2_3, Delta1_2, Delta2_3, AverageGrade As Double

        If IsDirty Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' Reset IsDirty
            IsDirty = False
        Else
            ' Without an edit since the last run, nothing is recalculated.
            Return
        End If
        Elev1 = txtElev1.Text
        Dist1_2 = txtDist1_2.Text
        Delta1_2 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Dist2_3 = txtDist2_3.Text
        Delta2_3 = txtDelta2_3.Text
        Elev3 = txtElev3.Text
        ' The grade fields return the unrounded grade while their box still shows the value they
        ' wrote.
        Grade1_2 = Grade1_2Field.Grade
        Grade2_3 = Grade2_3Field.Grade

        If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
            Select Case WhichField
                Case "txtElev1"
                    ' The rise is kept and point 2 moves with point 1. Example: Elev1 changed from
                    ' 100 to 101 with Delta1_2 0.5 gives Elev2 101.5.
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                Case "txtDist1_2"
                    MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                Case "txtDelta1_2"
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Grade1_2 = Delta1_2 / Dist1_2 * 100
                    Grade1_2Field.Grade = Grade1_2
                Case "txtGrade1_2"
                    ' Writing the typed value into the grade field makes it the stored
                    ' full-precision grade.
                    Grade1_2 = txtGrade1_2.Text
                    Grade1_2Field.Grade = Grade1_2
                    Delta1_2 = Grade1_2 / 100 * Dist1_2
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                Case "txtElev2"
                    ' The grade follows the new rise. Example: Elev1 100, Elev2 101 and Dist1_2 20
                    ' give 5 %.
                    Delta1_2 = Elev2 - Elev1
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Grade1_2 = Delta1_2 / Dist1_2 * 100
                    Grade1_2Field.Grade = Grade1_2
            End Select
        End If

        ' In these modes the point 3 elevation stays put, and segment 2–3 absorbs every change to
        ' point 2. Example: Elev2 moved to 100.6 with Elev3 101 and Dist2_3 10 gives Delta2_3 0.4
        ' and a grade of 4 %.
        If rbHoldDistance.Checked = True Or rbHoldElevation.Checked = True Then
            Select Case WhichField
                Case "txtElev1"
                    'Hold Distance
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtDist1_2"
                    Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    ' Point 2 slides along the fixed run. Example: a run of 20 with Dist1_2 12
                    ' gives Dist2_3 8.
                    Dist2_3 = Original_Distance - Dist1_2
                    txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtDelta1_2"
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Grade1_2 = Delta1_2 / Dist1_2 * 100
                    Grade1_2Field.Grade = Grade1_2
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtGrade1_2"
                    Grade1_2 = txtGrade1_2.Text
                    Grade1_2Field.Grade = Grade1_2
                    Delta1_2 = Grade1_2 / 100 * Dist1_2
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtElev2"
                    Delta1_2 = Elev2 - Elev1
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Grade1_2 = Delta1_2 / Dist1_2 * 100
                    Grade1_2Field.Grade = Grade1_2
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtDist2_3"
                    MsgBox("Distance 2 3 changed")
                Case "txtDelta2_3"
                    ' A typed rise for segment 2–3 moves point 3, and its grade follows.
                    Grade2_3 = (Delta2_3 / Dist2_3) * 100
                    Elev3 = Elev2 + Delta2_3
                    Grade2_3Field.Grade = Grade2_3
                    txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                Case "txtGrade2_3"
                    Grade2_3 = txtGrade2_3.Text
                    Grade2_3Field.Grade = Grade2_3
                    Delta2_3 = Dist2_3 * (Grade2_3 / 100)
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Elev3 = Elev2 + Delta2_3
                    txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                Case "txtElev3"
                    ' A typed point 3 elevation moves only segment 2–3, and point 2 stays where it
                    ' is.
                    Delta2_3 = Elev3 - Elev2
                    Grade2_3 = (Delta2_3 / Dist2_3) * 100
                    Grade2_3Field.Grade = Grade2_3
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
            End Select
        End If
        If rbInterpolate.Checked = True Then
            ' The average grade is computed from the values in the boxes before the edited value
            ' is applied.
            AverageGrade = Math.Round(((Elev3 - Elev1) / Original_Distance) * 100, SlopeRounding)
            Select Case WhichField
                ' Both grades are reset to the new average, and points 2 and 3 are rebuilt from
                ' point 1.
                Case "txtElev1"
                    Grade1_2 = AverageGrade
                    Grade2_3 = AverageGrade
                    Grade1_2Field.Grade = Grade1_2
                    Grade2_3Field.Grade = Grade2_3
                    Delta1_2 = Grade1_2 / 100 * Dist1_2
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Delta2_3 = Dist2_3 * (Grade2_3 / 100)
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Elev3 = Elev2 + Delta2_3
                    txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                Case "txtDist1_2"
                    Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Dist2_3 = Original_Distance - Dist1_2
                    txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                    Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                Case "txtDelta1_2"
                    'Recalc Distance 1 2 using Delta 1 2 and Grade 1 2   and then recalc Dist 2, 3 Delta 2,3 and Grade 2,3
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    ' The grade is kept and point 2 slides to reach the typed rise. Example:
                    ' Delta1_2 0.6 at 5 % gives Dist1_2 12; with a run of 20, Dist2_3 is 8 and
                    ' segment 2–3 takes the remaining rise to Elev3.
                    Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                    txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                    Dist2_3 = Original_Distance - Dist1_2
                    txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                    Delta2_3 = Elev3 - Elev2
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Grade2_3 = Delta2_3 / Dist2_3 * 100
                    Grade2_3Field.Grade = Grade2_3
                Case "txtGrade1_2"
                    Grade1_2 = txtGrade1_2.Text
                    Grade1_2Field.Grade = Grade1_2
                    Delta1_2 = Grade1_2 / 100 * Dist1_2
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev2 = Elev1 + Delta1_2
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    ' The typed grade is copied to segment 2–3, so the whole run stays on one
                    ' grade and point 3 moves.
                    Grade2_3 = Grade1_2
                    Grade2_3Field.Grade = Grade2_3
                    Delta2_3 = Grade2_3 / 100 * Dist2_3
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Elev3 = Elev2 + Delta2_3
                    txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                Case "txtElev2"
                    Delta1_2 = Elev2 - Elev1
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    ' Point 2 is moved along the unchanged grade 1–2 to the typed elevation, and
                    ' segment 2–3 takes whatever rise is left to Elev3.
                    Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                    txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                    Dist2_3 = Original_Distance - Dist1_2
                    txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                    Delta2_3 = Elev3 - Elev2
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                Case "txtDist2_3"
                    MsgBox("Distance 2 3 changed")
                Case "txtDelta2_3"
                    ' Point 3 is held, so this works backwards: point 2, then both distances, then
                    ' point 1 are recomputed from the typed rise.
                    Elev2 = Elev3 - Delta2_3
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Dist2_3 = Delta2_3 / (Grade2_3 / 100)
                    txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                    Dist1_2 = Original_Distance - Dist2_3
                    txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                    Delta1_2 = Grade1_2 / 100 * Dist1_2
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev1 = Elev2 - Delta1_2
                    txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                Case "txtGrade2_3"
                    MsgBox("Grade 2 3 changed")
                Case "txtElev3"
                    ' With the new average the run is rebuilt backwards from point 3. Example:
                    ' Elev1 100, Elev3 102, run 20 and Dist2_3 10 give 10 %, Elev2 101, and Elev1
                    ' again 100.
                    Grade1_2 = AverageGrade
                    Grade2_3 = AverageGrade
                    Grade1_2Field.Grade = Grade1_2
                    Grade2_3Field.Grade = Grade2_3
                    Delta2_3 = Grade2_3 / 100 * Dist2_3
                    txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Elev2 = Elev3 - Delta2_3
                    txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                    txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                    Elev1 = Elev2 - Delta1_2
                    txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
            End Select
        End If
        ' The writes above raise TextChanged and set IsDirty again. Clearing it here keeps those
        ' writes from counting as user edits.
        IsDirty = False
    End Sub
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(ByVal Elev2 As Double, ByVal Grade2_3 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3 As Double
        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
    End Sub
    ''' <summary>
    ''' Keeps the point 3 elevation fixed and derives rise and grade 2–3 from the given point 2.
    ''' Example: Elev2 100.2, Elev3 101 and Dist2_3 10 give 0.8 and 8 %.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(ByVal Elev2 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3, Grade2_3 As Double
        Delta2_3 = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Grade2_3 = (Delta2_3 / Dist2_3) * 100
        Grade2_3Field.Grade = Grade2_3
    End Sub
    Private Sub chkLabelGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
    End Sub
    ''' <summary>
    ''' The display options and leader inputs are usable only while grade labelling is on.
    ''' </summary>
    Private Sub GradeFieldsEnableOrDisable()
        If chkLabelGrade.Checked = True Then
            chkAppendPct.Enabled = True
            chkShowDistance.Enabled = True
            chkShowAtSymbol.Enabled = True
            chkShowDelta.Enabled = True
            txtLeaderLength.Enabled = True
            txtLeaderArrow.Enabled = True
            txtTextSize.Enabled = True
            lblLeaderLength.Enabled = True
            lblLeaderArrow.Enabled = True
            lblTextSize.Enabled = True
        Else
            chkAppendPct.Enabled = False
            chkShowDistance.Enabled = False
            chkShowAtSymbol.Enabled = False
            chkShowDelta.Enabled = False
            txtLeaderLength.Enabled = False
            txtLeaderArrow.Enabled = False
            txtTextSize.Enabled = False
            lblLeaderLength.Enabled = False
            lblLeaderArrow.Enabled = False
            lblTextSize.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Wraps a grade box and two labels. It stores the unrounded grade while the box shows it
    ''' rounded to the slope precision, and the labels show the unrounded value only when rounding
    ''' hides digits.
    ''' </summary>
    Private Class GradeClass
        Private myTextBox As TextBox
        Private myLabelBox As Label
        Private myLabelBoxb As Label
        Private _Grade As Double
        ''' <summary>
        ''' Text the setter last wrote. The getter compares the box against it to tell a typed edit
        ''' from its own output.
        ''' </summary>
        Private _LastDisplayed As String = ""
        Private _SlopeRounding
        Public Sub New(ByVal txtbox As TextBox, ByVal lblbox As Label, ByVal lblboxb As Label, ByVal SlopeRounding As Integer)
            myTextBox = txtbox
            myLabelBox = lblbox
            myLabelBoxb = lblboxb
            _SlopeRounding = SlopeRounding
        End Sub
        ''' <summary>
        ''' Returns the stored grade while the box still shows what the setter wrote, and otherwise
        ''' parses the typed text. Example: set to 2.123456 at 4 places, the box shows "2.1235" and
        ''' reading gives 2.123456; after typing 2.5, reading gives 2.5.
        ''' </summary>
        Public Property Grade() As Double
            Get
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Return _Grade
                Else
                    Return CDbl(myTextBox.Text)
                End If
            End Get
            Set(ByVal value As Double)
                _Grade = value
                myLabelBox.Text = _Grade.ToString
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString
                _LastDisplayed = myTextBox.Text
                ' Example at 4 places: 2.5 hides both labels, while 2.123456 shows them with the
                ' full value.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = True
                    myLabelBoxb.Visible = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Reports visible when either the box or the first label is shown.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                If myTextBox.Visible Or myLabelBox.Visible Then
                    Return True
                End If
                Return False
            End Get
            Set(value As Boolean)
                ' The labels follow the requested state only when rounding changed the grade, so
                ' they never appear for a grade that is exact at the slope precision.
                myTextBox.Visible = value
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = value
                    myLabelBoxb.Visible = value
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Shows or hides the options panel and widens or narrows the form by the panel's width, so
    ''' both directions cancel out.
    ''' </summary>
    Private Sub cmdOptions_Click(sender As Object, e As EventArgs) Handles cmdOptions.Click
        If gpOptions.Visible Then
            gpOptions.Visible = False
            cmdOptions.Text = ">> Options >>"
            Me.Width -= gpOptions.Width
        Else
            gpOptions.Visible = True
            cmdOptions.Text = "<< Less <<"
            Me.Width += gpOptions.Width
        End If
    End Sub

    ''' <summary>
    ''' Lists the point groups of the active Civil 3D document, sorted, and leaves out "_All Points"
    ''' in any letter case.
    ''' </summary>
    Private Sub frmPlaceBlock_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myCollection As New ArrayList
        Dim myDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each myPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In myDoc.PointGroups
            If myPointGroup.Name <> "_All Points" Then
                myCollection.Add(myPointGroup.Name)
            End If
        Next
        myCollection.Sort()
        For Each myPointGroup As String In myCollection
            cboPointGroup.Items.Add(myPointGroup)
        Next
    End Sub
End Class
