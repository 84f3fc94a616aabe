Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmInstersectByGrade
    Dim StartStation As Double
    Dim EndStation As Double
    Dim MidStation As Double

    Dim StartElevation As Double
    Dim EndElevation As Double
    Dim MidElevation As Double

    Dim Slope1 As Double
    Dim Slope2 As Double

    'this condition is passed to the custom modal dialog engine
    Dim ExitCondition As String = "cancel"

    'Local Variables used to set precision instead of calling from settings each time
    Dim ElevationPrecision As Integer
    Dim DistancePrecsion As Integer
    Dim SlopePrecision As Integer

    'this boolean variable instructs the sub to pause updating the fields
    'so that the sub will not retrigger itself recalculates fields
    'infinitely
    Dim PauseRecalculate As Boolean

    ''' <summary>
    ''' A checked box means its value is locked and held fixed.
    ''' </summary>
    Private Function CountNumberOfEnabledFields() As Int32
        'count how many fields are enabled

        Dim FieldCount As Int32 = 0
        If chkElevation.Checked = True Then FieldCount = FieldCount + 1
        If chkSlope1.Checked = True Then FieldCount = FieldCount + 1
        If chkSlope2.Checked = True Then FieldCount = FieldCount + 1
        If chkStation.Checked = True Then FieldCount = FieldCount + 1
        Return FieldCount
    End Function

    Private Function CheckValidityOfEnabledFields() As Boolean
        CheckValidityOfEnabledFields = False
        ' Two lines through fixed start and end points leave two unknowns, so exactly two locked
        ' values determine the other two. Any other count leaves OK disabled and nothing
        ' recalculated.
        If CountNumberOfEnabledFields() <> 2 Then

            lblLockFieldsError.Visible = True
            cmdOk.Enabled = False
        Else
            If PauseRecalculate = True Then Return True
            lblLockFieldsError.Visible = False
            cmdOk.Enabled = True
            RecalcGrades()
            Return True
        End If
    End Function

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
    ''' <summary>
    ''' Non-numeric text is not stored and the last numeric value is kept, so partial entries do not
    ''' reset the value or trigger a recalculation; Ok stays disabled until valid text is typed.
    ''' </summary>
    Private Sub txtSlope2_TextChanged(sender As Object, e As EventArgs) Handles txtSlope2.TextChanged
        If IsNumeric(txtSlope2.Text) = True Then
            Slope2 = CDbl(txtSlope2.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If

    End Sub
    Private Sub txtSlope1_TextChanged(sender As Object, e As EventArgs) Handles txtSlope1.TextChanged
        If IsNumeric(txtSlope1.Text) = True Then
            Slope1 = CDbl(txtSlope1.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
    Private Sub txtStationMid_TextChanged(sender As Object, e As EventArgs) Handles txtStationMid.TextChanged
        If IsNumeric(txtStationMid.Text) = True Then
            MidStation = CDbl(txtStationMid.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub
    Private Sub txtElevationMid_TextChanged(sender As Object, e As EventArgs) Handles txtElevationMid.TextChanged
        If IsNumeric(txtElevationMid.Text) = True Then
            MidElevation = CDbl(txtElevationMid.Text)
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If
    End Sub


    ''' <summary>
    ''' Exactly one of the six pairs below matches, because the count check guarantees two locked
    ''' fields. Writing the text boxes fires their TextChanged handlers, which call back here and
    ''' return at once while the flag is set.
    ''' </summary>
    Private Function RecalcGrades() As Boolean
        If CountNumberOfEnabledFields() <> 2 Then Return False
        If PauseRecalculate = True Then Return False
        ' Must be cleared at the end, or every later edit stops recalculating.
        PauseRecalculate = True
        ' Clears the error label and enables OK first, so only a failure found in this pass
        ' disables it again.
        DataIsValid(True)
        'force the data to be valid and see if its invalid

        Dim RiseSlope, RunSlope As Double
        ' RiseSlope and RiseOpp hold absolute elevations, not rises, while RunSlope and RunOpp are
        ' runs measured from StartStation. Every branch below relies on that mix.
        RiseSlope = MidElevation
        RunSlope = MidStation - StartStation
        Dim RiseOpp As Double = EndElevation
        Dim RunOpp As Double = EndStation - StartStation

        ' Slopes are entered in percent, so 2.5 becomes 0.025 here and results are multiplied back
        ' by 100.
        Dim S1 As Double = Slope1 / 100
        Dim S2 As Double = Slope2 / 100
        'first check if we have a valid line.

        If chkSlope1.Checked = True And chkSlope2.Checked = True Then
            'These lines DO NOT EXIST
            If S1 = S2 Then
                ' Equal slopes give parallel lines with no single meeting point.
                DataIsValid(False)
            Else
                ' Solves StartElevation + x*S1 = EndElevation - (RunOpp - x)*S2 for the run x from
                ' the start. With start station 0 at elevation 100, end station 100 at 100, S1
                ' 0.02 and S2 -0.02, x = (100 - 100 + 2) / 0.04 = 50 and the meet elevation is
                ' 101.
                RunSlope = (RiseOpp - StartElevation - RunOpp * S2) / (S1 - S2)
                RiseSlope = StartElevation + (RunSlope * S1)
                MidStation = RunSlope + StartStation
                MidElevation = RiseSlope

                'make sure the output matches the input
                MidStation = Math.Round(MidStation, DistancePrecsion)
                MidElevation = Math.Round(MidElevation, ElevationPrecision)
                txtElevationMid.Text = CStr(MidElevation)
                txtStationMid.Text = CStr(MidStation)
            End If
        End If

        If chkSlope1.Checked = True And chkStation.Checked = True Then

            'Check if both are checked

            RiseSlope = StartElevation + (RunSlope * S1)
            S2 = (RiseOpp - RiseSlope) / (RunOpp - RunSlope)
            MidElevation = RiseSlope
            Slope2 = S2 * 100
            'make sure the outputs match the intput
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtElevationMid.Text = CStr(MidElevation)
            txtSlope2.Text = CStr(Slope2)
        End If

        ' The run here is the elevation change divided by S1, so a zero first slope has no finite
        ' answer.
        If chkSlope1.Checked = True And chkElevation.Checked = True Then

            'Check if both are checked

            RunSlope = (RiseSlope - StartElevation) / S1
            S2 = (RiseOpp - RiseSlope) / (RunOpp - RunSlope)
            'See if slope can be calculated


            If Double.IsInfinity(S2) = True Then
                ' Occurs when the computed mid station equals the end station, leaving a zero run
                ' to the end; the slope is shown as 0 and the result marked invalid.
                S2 = 0
                DataIsValid(False)
            End If

            'handle indefinite slope

            MidStation = RunSlope + StartStation
            Slope2 = S2 * 100
            'make sure the outputs match the intput
            MidStation = Math.Round(MidStation, DistancePrecsion)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtStationMid.Text = CStr(MidStation)
            txtSlope2.Text = CStr(Slope2)
        End If

        ' RunSlope is zero when the mid station equals the start station.
        If chkStation.Checked = True And chkElevation.Checked = True Then
            'Check if both are checked
            S1 = (RiseSlope - StartElevation) / RunSlope
            S2 = (RiseOpp - RiseSlope) / (RunOpp - RunSlope)
            Slope1 = S1 * 100
            Slope2 = S2 * 100
            'make sure the outputs match the intput
            Slope1 = Math.Round(Slope1, SlopePrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtSlope1.Text = CStr(Slope1)
            txtSlope2.Text = CStr(Slope2)
        End If

        If chkStation.Checked = True And chkSlope2.Checked = True Then
            'Check if both are checked
            RiseSlope = RiseOpp - ((RunOpp - RunSlope) * S2)
            S1 = (RiseSlope - StartElevation) / RunSlope
            MidElevation = RiseSlope
            Slope1 = S1 * 100
            'make sure the outputs match the intput
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope1 = Math.Round(Slope1, SlopePrecision)

            txtElevationMid.Text = CStr(MidElevation)
            txtSlope1.Text = CStr(Slope1)
        End If

        If chkElevation.Checked = True And chkSlope2.Checked = True Then
            'Check if both are checked
            RunSlope = RunOpp - ((RiseOpp - RiseSlope) / S2)
            S1 = (RiseSlope - StartElevation) / RunSlope
            Slope1 = S1 * 100
            'make sure the outputs match the intput
            MidStation = RunSlope + StartStation
            Slope1 = Math.Round(Slope1, SlopePrecision)
            MidStation = Math.Round(MidStation, DistancePrecsion)

            txtSlope1.Text = CStr(Slope1)
            txtStationMid.Text = CStr(MidStation)
        End If

        'perform final test to see if number is valid

        '1. is the mid station at or before the start
        '2. is the mid station at or beyond the end station
        If Double.IsNaN(RunSlope) Or RunSlope <= 0 Or RunSlope >= RunOpp Then
            ' The meet point must lie between the start and end stations, and a run that could
            ' not be solved (NaN) is rejected. In the station-locked pairs, and when equal slopes
            ' are locked, RunSlope still comes from the typed mid station.
            DataIsValid(False)
        End If

        PauseRecalculate = False


    End Function

    Private Sub DataIsValid(currentvalidity As Boolean)
        lblDoesNotExist.Visible = Not currentvalidity
        cmdOk.Enabled = currentvalidity
    End Sub
    Public Sub LoadFormData(_FormData As ResultBuffer)
        'lets use the form's result buffer eh?
        'step 1: go through the entire buffer.
        'disable recalculation
        PauseRecalculate = True
        ' The flag set above keeps the text assignments below from recalculating while start and
        ' end values are still unset. Precision must be read first because every loaded value is
        ' rounded with it.
        GetPrecision()


        If _FormData Is Nothing Then
            PauseRecalculate = False
            Exit Sub
        End If

        Dim rb As ResultBuffer
        rb = ceResultBuffer.GetGroup(_FormData, "startstation")
        If rb IsNot Nothing Then
            StartStation = CDbl(rb.AsArray(0).Value)
            StartStation = Math.Round(StartStation, DistancePrecsion)
            lblStationStart.Text = StartStation.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "startelevation")
        If rb IsNot Nothing Then
            StartElevation = CDbl(rb.AsArray(0).Value)
            StartElevation = Math.Round(StartElevation, ElevationPrecision)
            lblElevationStart.Text = StartElevation.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "slope1")
        If rb IsNot Nothing Then
            Slope1 = CDbl(rb.AsArray(0).Value)
            Slope1 = Math.Round(Slope1, SlopePrecision)
            txtSlope1.Text = Slope1.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "midelevation")
        If rb IsNot Nothing Then
            MidElevation = CDbl(rb.AsArray(0).Value)
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            txtElevationMid.Text = MidElevation.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "midstation")
        If rb IsNot Nothing Then
            MidStation = CDbl(rb.AsArray(0).Value)
            MidStation = Math.Round(MidStation, DistancePrecsion)
            txtStationMid.Text = MidStation.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "slope2")
        If rb IsNot Nothing Then
            Slope2 = CDbl(rb.AsArray(0).Value)
            Slope2 = Math.Round(Slope2, SlopePrecision)
            txtSlope2.Text = Slope2.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "endstation")
        If rb IsNot Nothing Then
            EndStation = CDbl(rb.AsArray(0).Value)
            EndStation = Math.Round(EndStation, DistancePrecsion)
            lblStationEnd.Text = EndStation.ToString
        End If

        rb = ceResultBuffer.GetGroup(_FormData, "endelevation")
        If rb IsNot Nothing Then
            EndElevation = CDbl(rb.AsArray(0).Value)
            EndElevation = Math.Round(EndElevation, ElevationPrecision)
            lblElevationEnd.Text = EndElevation.ToString
        End If

        ' Matches the designer's initial locks, where only the two slopes are checked.
        txtStationMid.Enabled = False
        txtElevationMid.Enabled = False

        PauseRecalculate = False
        ' First calculation, once all values are loaded and the flag is cleared.
        CheckValidityOfEnabledFields()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The start and end labels are parsed with CDbl, so each must hold numeric text when this is
    ''' called; the other fields use their last numeric values. The return code is "cancel" unless
    ''' OK was clicked.
    ''' </summary>
    Public Function SaveFormData() As ResultBuffer
        Dim rb As New ResultBuffer
        ceResultBuffer.AddStringToResult(rb, "startstation", CStr(CDbl(lblStationStart.Text)))
        ceResultBuffer.AddDecimalToResult(rb, "startelevation", CDec(CDbl(lblElevationStart.Text)))
        ceResultBuffer.AddDecimalToResult(rb, "slope1", CDec(Slope1))
        ceResultBuffer.AddDecimalToResult(rb, "midelevation", CDec(MidElevation))
        ceResultBuffer.AddDecimalToResult(rb, "midstation", CDec(MidStation))
        ceResultBuffer.AddDecimalToResult(rb, "slope2", CDec(Slope2))
        ceResultBuffer.AddDecimalToResult(rb, "endstation", CDec(CDbl(lblStationEnd.Text)))
        ceResultBuffer.AddDecimalToResult(rb, "endelevation", CDec(CDbl(lblElevationEnd.Text)))
        ceResultBuffer.AddStringToResult(rb, "returncode", ExitCondition)
        Return rb
    End Function

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Only this sets "ok"; Cancel or closing the window any other way leaves "cancel".
        ExitCondition = "ok"
        Close()
    End Sub

    Private Sub GetPrecision()
        ElevationPrecision = CEUtil.ElevationPrecision()
        SlopePrecision = CEUtil.SlopePrecision()
        DistancePrecsion = CEUtil.DistancePrecision()

        'special provision.  On this dialog, slope must be capped at one less than Elevation
        If SlopePrecision >= DistancePrecsion Then
            ' Slope precision ends at the smallest of itself, distance precision minus one and
            ' elevation precision minus one, but not below zero. With slope 4, distance 3 and
            ' elevation 2, it becomes 2 and then 1.
            SlopePrecision = Math.Max(0, DistancePrecsion - 1)
            lblSlopePrecision.Visible = True
        End If
        If SlopePrecision >= ElevationPrecision Then
            SlopePrecision = Math.Max(0, ElevationPrecision - 1)
            lblSlopePrecision.Visible = True
        End If

    End Sub

End Class
