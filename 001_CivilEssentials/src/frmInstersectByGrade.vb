Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmInstersectByGrade
    ''' <summary>
    ''' Start and end values are shown only in labels; the two mid values and the two slopes are the
    ''' four editable quantities, and exactly two of them must be locked by their check boxes so
    ''' that RecalcGrades can solve the other two.
    ''' </summary>
    Private StartStation As Double
    Private EndStation As Double
    Private MidStation As Double
    Private StartElevation As Double
    Private EndElevation As Double
    Private MidElevation As Double
    ''' <summary>
    ''' Grades are held in percent, as typed; RecalcGrades divides them by 100 before solving and
    ''' multiplies the results back by 100.
    ''' </summary>
    Private Slope1 As Double
    Private Slope2 As Double
    ''' <summary>
    ''' Stays "cancel" unless Ok is clicked, so closing the form any other way reports cancel in
    ''' SaveFormData.
    ''' </summary>
    Private ExitCondition As String = "cancel"
    ''' <summary>
    ''' Decimal places used with Math.Round, read and adjusted by GetPrecision before any value is
    ''' loaded.
    ''' </summary>
    Private ElevationPrecision As Integer
    Private DistancePrecsion As Integer
    Private SlopePrecision As Integer
    ''' <summary>
    ''' While True, recalculation is skipped, so text written into boxes by LoadFormData or
    ''' RecalcGrades does not start a nested recalculation through the TextChanged handlers.
    ''' </summary>
    Private PauseRecalculate As Boolean

#Region "Slope Check Validity"
    ''' <summary>
    ''' Counts the locked inputs; RecalcGrades needs exactly two to pick one of its six pair cases.
    ''' </summary>
    Private Function CountNumberOfEnabledFields() As Integer
        Dim intEnabledFieldCount As Integer = 0
        If chkElevation.Checked = True Then intEnabledFieldCount += 1
        If chkSlope1.Checked = True Then intEnabledFieldCount += 1
        If chkSlope2.Checked = True Then intEnabledFieldCount += 1
        If chkStation.Checked = True Then intEnabledFieldCount += 1
        Return intEnabledFieldCount
    End Function
    ''' <summary>
    ''' With any count other than two the lock error is shown and Ok disabled; with two, the error
    ''' is cleared, Ok is enabled and the unlocked pair is solved.
    ''' </summary>
    Private Function CheckValidityOfEnabledFields() As Boolean
        If CountNumberOfEnabledFields() <> 2 Then
            lblLockFieldsError.Visible = True
            cmdOk.Enabled = False
            Return False

        End If
        ' Returns before touching the label or Ok, so a TextChanged event raised while
        ' RecalcGrades or LoadFormData writes a box leaves the form state to that caller.
        If PauseRecalculate = True Then Return True
        lblLockFieldsError.Visible = False
        cmdOk.Enabled = True
        RecalcGrades()
        Return True
    End Function
    ''' <summary>
    ''' Checking a box locks that value as an input and makes its text box editable; each of the
    ''' four handlers then revalidates, which recalculates when two boxes are locked.
    ''' </summary>
    Private Sub chkSlope1_CheckedChanged(sender As Object, e As EventArgs) Handles chkSlope1.CheckedChanged
        txtSlope1.Enabled = chkSlope1.Checked
        CheckValidityOfEnabledFields()
    End Sub
    Private Sub chkStation_CheckedChanged(sender As Object, e As EventArgs) Handles chkStation.CheckedChanged
        txtStationMid.Enabled = chkStation.Checked
        CheckValidityOfEnabledFields()
    End Sub
    Private Sub chkElevation_CheckedChanged(sender As Object, e As EventArgs) Handles chkElevation.CheckedChanged
        txtElevationMid.Enabled = chkElevation.Checked
        CheckValidityOfEnabledFields()
    End Sub
    Private Sub chkSlope2_CheckedChanged(sender As Object, e As EventArgs) Handles chkSlope2.CheckedChanged
        txtSlope2.Enabled = chkSlope2.Checked
        CheckValidityOfEnabledFields()
    End Sub
#End Region
#Region "Value Changes"
    Private Sub txtSlope2_TextChanged(sender As Object, e As EventArgs) Handles txtSlope2.TextChanged
        ' Non-numeric or partly typed text is not stored, keeping the last good value and skipping
        ' recalculation; Ok stays disabled until valid text is typed.
        If IsNumeric(txtSlope2.Text) Then
            Slope2 = CDbl(txtSlope2.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
    Private Sub txtSlope1_TextChanged(sender As Object, e As EventArgs) Handles txtSlope1.TextChanged
        If IsNumeric(txtSlope1.Text) Then
            Slope1 = CDbl(txtSlope1.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
    Private Sub txtStationMid_TextChanged(sender As Object, e As EventArgs) Handles txtStationMid.TextChanged
        If IsNumeric(txtStationMid.Text) Then
            ' Stored as an absolute station; RecalcGrades subtracts StartStation to work in its
            ' local frame.
            MidStation = CDbl(txtStationMid.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
    Private Sub txtElevationMid_TextChanged(sender As Object, e As EventArgs) Handles txtElevationMid.TextChanged
        If IsNumeric(txtElevationMid.Text) Then
            MidElevation = CDbl(txtElevationMid.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
#End Region
#Region "CalcGrade"
    ''' <summary>
    ''' Solves the two unlocked values from the locked pair and writes them back to the fields and
    ''' text boxes; only one of the six pair blocks below can match, since exactly two boxes are
    ''' checked.
    ''' </summary>
    Private Function RecalcGrades() As Boolean
        If CountNumberOfEnabledFields() <> 2 Then Return False
        If PauseRecalculate = True Then Return False
        ' Set before any text box is written, because each write raises TextChanged and would
        ' otherwise re-enter this method through CheckValidityOfEnabledFields.
        PauseRecalculate = True
        ' Assumes success, so Ok is enabled and the no-intersection label hidden unless a case
        ' below or the final range check rejects the result.
        DataIsValid(True)
        ' Local frame puts the start station at 0, so this start elevation is the first grade's
        ' intercept; elevations are left unshifted.
        Dim StartStationLocal As Double = StartElevation
        Dim MidStationLocal As Double = MidStation - StartStation
        Dim MidElevationLocal As Double = MidElevation
        Dim EndStationLocal As Double = EndStation - StartStation
        Dim EndElevationLocal As Double = EndElevation 'End elevation is the same in both local and regional
        Dim Slope1Local As Double = Slope1 / 100
        Dim Slope2Local As Double = Slope2 / 100

        ' Equating the first grade line, elevation = start + x·s1, with the second, elevation =
        ' end − (L − x)·s2, gives x. Example: start 100/50, end 300/52, grades 2% and −1%: x = (52
        ' − 50 + 200·0.01) / 0.03 = 133.33, elevation 52.67, station 233.33.
        If chkSlope1.Checked = True And chkSlope2.Checked = True Then
            ' Equal grades are parallel, so no single intersection exists; MidStationLocal keeps
            ' the current typed station for the range check.
            If Slope1Local = Slope2Local Then
                'no solution
                DataIsValid(False)

            Else
                'solve for station and elevation.
                'Derived equation from two point-slope equations
                MidStationLocal = (EndElevationLocal - StartStationLocal - EndStationLocal * Slope2Local) / (Slope1Local - Slope2Local)
                MidElevationLocal = StartStationLocal + MidStationLocal * Slope1Local
                MidStation = MidStationLocal + StartStation
                MidElevation = MidElevationLocal
                ' Rounding happens after converting back to absolute stations. The rounded values
                ' written to the boxes are stored again by their TextChanged handlers.
                MidStation = Math.Round(MidStation, DistancePrecsion)
                MidElevation = Math.Round(MidElevation, ElevationPrecision)
                txtElevationMid.Text = MidElevation
                txtStationMid.Text = MidStation
            End If
        End If
        ' Example: start 100/50, end 300/51, station 200 locked with 2%: x = 100, elevation 50 +
        ' 100·0.02 = 52, second grade (51 − 52) / 100 = −1%.
        If chkSlope1.Checked = True And chkStation.Checked = True Then
            'calc elevation and slope2
            MidElevationLocal = StartStationLocal + MidStationLocal * Slope1Local
            ' A station equal to the end station divides by zero here, but the final range check
            ' rejects that station anyway.
            Slope2Local = (EndElevationLocal - MidElevationLocal) / (EndStationLocal - MidStationLocal)
            MidElevation = MidElevationLocal 'replace MidElevation from localization
            Slope2 = Slope2Local * 100
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)
            txtElevationMid.Text = MidElevation
            txtSlope2.Text = Slope2
        End If
        ' Station comes from the first grade alone. Example: start elevation 50, locked mid 52,
        ' 2%: x = 2 / 0.02 = 100; with end 51 at local 200, second grade is (51 − 52) / 100 = −1%.
        If chkSlope1.Checked = True And chkElevation.Checked = True Then
            'need to calculate station and slope 2
            MidStationLocal = (MidElevationLocal - StartStationLocal) / Slope1Local
            Slope2Local = (EndElevationLocal - MidElevationLocal) / (EndStationLocal - MidStationLocal)
            ' An infinite second grade, from a station landing exactly on the end station with
            ' rise remaining, is written to the box as 0 and the result is marked invalid.
            If Double.IsInfinity(Slope2Local) = True Then
                Slope2Local = 0
                DataIsValid(False)
            End If
            MidStation = MidStationLocal + StartStation 'replace MidStation Variable with calculated variable
            Slope2 = Slope2Local * 100
            MidStation = Math.Round(MidStation, DistancePrecsion)
            Slope2 = Math.Round(Slope2, SlopePrecision)
            txtStationMid.Text = MidStation
            txtSlope2.Text = Slope2
        End If
        ' Both grades follow directly from the three points. Example: start 50 at 0, mid 53 at
        ' 100, end 51 at 200 gives 3% and −2%; a mid station of 0 is rejected by the range check.
        If chkStation.Checked = True And chkElevation.Checked = True Then
            Slope1Local = (MidElevationLocal - StartStationLocal) / MidStationLocal
            Slope2Local = (EndElevationLocal - MidElevationLocal) / (EndStationLocal - MidStationLocal)
            Slope1 = Slope1Local * 100
            Slope2 = Slope2Local * 100
            Slope1 = Math.Round(Slope1, SlopePrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)
            txtSlope1.Text = Slope1
            txtSlope2.Text = Slope2
        End If
        ' Works backward from the end point along the second grade. Example: end 51 at local 200,
        ' station 100, −1%: elevation 51 − 100·(−0.01) = 52, first grade (52 − 50) / 100 = 2%.
        If chkStation.Checked = True And chkSlope2.Checked = True Then
            'need to calculate elevation and slope 1
            MidElevationLocal = EndElevationLocal - (EndStationLocal - MidStationLocal) * Slope2Local
            Slope1Local = (MidElevationLocal - StartStationLocal) / MidStationLocal
            MidElevation = MidElevationLocal 'replace MidElevation from localization
            Slope1 = Slope1Local * 100
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope1 = Math.Round(Slope1, SlopePrecision)
            txtElevationMid.Text = MidElevation
            txtSlope1.Text = Slope1
        End If
        ' Example: end 51 at local 200, mid 52, −1%: x = 200 − (51 − 52) / (−0.01) = 100, giving
        ' station 200 and first grade 2 / 100 = 2%.
        If chkElevation.Checked = True And chkSlope2.Checked = True Then
            'need to calculate station and slope1
            MidStationLocal = EndStationLocal - (EndElevationLocal - MidElevationLocal) / Slope2Local
            Slope1Local = (MidElevationLocal - StartStationLocal) / (MidStationLocal)
            Slope1 = Slope1Local * 100
            MidStation = MidStationLocal + StartStation 'replace Midstation value from localization
            Slope1 = Math.Round(Slope1, SlopePrecision)
            MidStation = Math.Round(MidStation, DistancePrecsion)
            txtSlope1.Text = Slope1
            txtStationMid.Text = MidStation
        End If
        ' Whichever pair was locked, the intersection must lie strictly between the start and end
        ' stations (local 0 to EndStationLocal), so both grades have run, or the result is rejected.
        ' A station that could not be solved (NaN, from a zero slope with no rise) is rejected too.
        If Double.IsNaN(MidStationLocal) Or MidStationLocal <= 0 Or MidStationLocal >= EndStationLocal Then
            'invald calculation based on start and end station
            DataIsValid(False)
        End If
        ' Released only after all box writes, so the next user edit recalculates normally.
        PauseRecalculate = False
    End Function
#End Region
    ''' <summary>
    ''' Drives the no-intersection label and Ok together; the lock-count error label is handled
    ''' separately by CheckValidityOfEnabledFields.
    ''' </summary>
    Private Sub DataIsValid(currentvalidity As Boolean)
        lblDoesNotExist.Visible = Not currentvalidity
        cmdOk.Enabled = currentvalidity
    End Sub
    ''' <summary>
    ''' Fills the fields and controls from a keyed ResultBuffer; recalculation is paused until all
    ''' values are present, so no case is solved against a still-zero end station.
    ''' </summary>
    Public Sub LoadFormData(_FormData As ResultBuffer)
        PauseRecalculate = True
        ' Must run before loading, since every loaded value is rounded to these precisions.
        GetPrecision()
        If _FormData IsNot Nothing Then
            Dim ThisResultGroup As ResultBuffer
            ' Each key is read through ceResultBuffer.GetGroup and only its first TypedValue is
            ' used; a missing key leaves the field and control unchanged.
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "startstation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                StartStation = CDbl(ResultArray(0).Value)
                StartStation = Math.Round(StartStation, DistancePrecsion)
                lblStationStart.Text = StartStation.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "startelevation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                StartElevation = Math.Round(CDbl(ResultArray(0).Value), ElevationPrecision)
                lblElevationStart.Text = StartElevation.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "slope1")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                Slope1 = CDbl(ResultArray(0).Value)
                Slope1 = Math.Round(Slope1, SlopePrecision)
                txtSlope1.Text = Slope1.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "midelevation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                MidElevation = CDbl(ResultArray(0).Value)
                MidElevation = Math.Round(MidElevation, ElevationPrecision)
                txtElevationMid.Text = MidElevation.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "midstation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                MidStation = CDbl(ResultArray(0).Value)
                MidStation = Math.Round(MidStation, DistancePrecsion)
                txtStationMid.Text = MidStation.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "slope2")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                Slope2 = CDbl(ResultArray(0).Value)
                Slope2 = Math.Round(Slope2, SlopePrecision)
                txtSlope2.Text = Slope2.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "endstation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                EndStation = CDbl(ResultArray(0).Value)
                EndStation = Math.Round(EndStation, DistancePrecsion)
                lblStationEnd.Text = EndStation.ToString
            End If
            ThisResultGroup = ceResultBuffer.GetGroup(_FormData, "endelevation")
            If ThisResultGroup IsNot Nothing Then
                Dim ResultArray() As TypedValue = ThisResultGroup.AsArray
                EndElevation = CDbl(ResultArray(0).Value)
                EndElevation = Math.Round(EndElevation, ElevationPrecision)
                lblElevationEnd.Text = EndElevation.ToString
            End If
            ' Mid station and elevation boxes start disabled whatever their check boxes show;
            ' toggling a check box sets its box's enabled state again.
            txtStationMid.Enabled = False
            txtElevationMid.Enabled = False
            PauseRecalculate = False
            ' Unpaused first, so this validation can run the recalculation once with the fully
            ' loaded values.
            CheckValidityOfEnabledFields()

        End If
        ' Also covers a Nothing buffer, where no validation or recalculation runs.
        PauseRecalculate = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' CDbl on the label contents throws if any of them is empty or not numeric. The four input
    ''' values are the last numeric ones, so a partly typed entry is not read.
    ''' </summary>
    Public Function SaveFormData() As ResultBuffer
        Dim rbSaveData As New ResultBuffer
        ceResultBuffer.AddStringToResult(rbSaveData, "startstation", CDbl(lblStationStart.Text))
        ceResultBuffer.AddDecimalToResult(rbSaveData, "startelevation", CDbl(lblElevationStart.Text))
        ceResultBuffer.AddDecimalToResult(rbSaveData, "slope1", Slope1)
        ceResultBuffer.AddDecimalToResult(rbSaveData, "midelevation", MidElevation)
        ceResultBuffer.AddDecimalToResult(rbSaveData, "midstation", MidStation)
        ceResultBuffer.AddDecimalToResult(rbSaveData, "slope2", Slope2)
        ceResultBuffer.AddDecimalToResult(rbSaveData, "endstation", CDbl(lblStationEnd.Text))
        ceResultBuffer.AddDecimalToResult(rbSaveData, "endelevation", CDbl(lblElevationEnd.Text))
        ' Written under the same key names LoadFormData reads, plus the exit code.
        ceResultBuffer.AddStringToResult(rbSaveData, "returncode", ExitCondition)

        Return rbSaveData
    End Function

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Set before closing so the caller's later SaveFormData reports "ok".
        ExitCondition = "ok"
        Me.Close()
    End Sub
    ''' <summary>
    ''' Slope precision is kept below both distance and elevation precision, but not below zero.
    ''' Example: distance 2, elevation 3, slope 4 gives slope 1, and the warning label is shown.
    ''' </summary>
    Private Sub GetPrecision()
        ElevationPrecision = CEUtil.ElevationPrecision
        SlopePrecision = CEUtil.SlopePrecision
        DistancePrecsion = CEUtil.DistancePrecision

        ' Distance is checked first; the elevation check below can lower the value further.
        If SlopePrecision >= DistancePrecsion Then
            SlopePrecision = Math.Max(0, DistancePrecsion - 1)
            lblSlopePrecision.Visible = True
        End If
        ' Example: distance 4, elevation 2, slope 3 passes the first check and is lowered here to
        ' 1.
        If SlopePrecision >= ElevationPrecision Then
            SlopePrecision = Math.Max(0, ElevationPrecision - 1)
            lblSlopePrecision.Visible = True

        End If

    End Sub
End Class
