' Solves for the point where two straight grades meet between a fixed start point and end point,
' each given as a station and an elevation. The caller passes saved values to LoadFormData, which
' fills the fields and labels. It reads the result back with SaveFormData, whose returncode tells
' whether OK was pressed. The user locks exactly two of the four unknowns (mid station, mid
' elevation, first slope, second slope) with check boxes, and every check box or text change goes
' through CheckValidityOfEnabledFields to RecalcGrades, which computes the other two and writes
' them into their text boxes. The PauseRecalculate flag keeps those writes, and the loading of
' data, from starting another recalculation.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms
Public Class frmInstersectByGrade
    ''' <summary>
    ''' Start and end stations and elevations are the fixed end points, set only in LoadFormData and
    ''' shown in labels; the mid values and the two slopes are what the user edits or the form
    ''' computes.
    ''' </summary>
    Private StartStation As Double
    Private EndStation As Double
    Private MidStation As Double
    Private StartElevation As Double
    Private EndElevation As Double
    Private MidElevation As Double
    ''' <summary>
    ''' Slopes are in percent; RecalcGrades divides them by 100 to get rise over run.
    ''' </summary>
    Private Slope1 As Double
    Private Slope2 As Double
    ''' <summary>
    ''' Decimal places used to round each kind of value, filled by GetPrecision before any value is
    ''' loaded.
    ''' </summary>
    Private ElevationPrecision As Integer
    Private DistancePrecsion As Integer
    Private SlopePrecision As Integer
    ''' <summary>
    ''' Set while loading, or while RecalcGrades writes computed values back into text boxes; their
    ''' TextChanged handlers still store the value but skip the recalculation, so one change cannot
    ''' set off a chain of recalculations.
    ''' </summary>
    Private PauseRecalculate As Boolean

    ''' <summary>
    ''' Counts the locked inputs: the geometry has four unknowns tied by two equations, so exactly
    ''' two locked values fix the other two.
    ''' </summary>
    Private Function CountNumberOfEnabledFields() As Integer

        Dim enablecount As Integer = 0
        If chkElevation.Checked Then enablecount = enablecount + 1
        If chkSlope1.Checked Then enablecount = enablecount + 1
        If chkSlope2.Checked Then enablecount = enablecount + 1
        If chkStation.Checked Then enablecount = enablecount + 1

        Return enablecount

    End Function

    Private Function CheckValidityOfEnabledFields() As Boolean

        ' With any count other than two, the lock warning is shown, OK is disabled and nothing is
        ' recalculated.
        If Not CountNumberOfEnabledFields() = 2 Then
            lblLockFieldsError.Visible = True
            cmdOk.Enabled = False
            Return False
        Else
            ' While paused it reports success but leaves the labels, the OK button and the
            ' computed values untouched.
            If PauseRecalculate Then Return True
            lblLockFieldsError.Visible = False
            cmdOk.Enabled = True
            RecalcGrades()
            Return True
        End If


    End Function

    Private Sub chkSlope1_CheckedChanged(sender As Object, e As EventArgs) Handles chkSlope1.CheckedChanged

        ' The text box is editable only while its value is locked, so a computed value cannot be
        ' typed over.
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

    Private Sub txtSlope2_TextChanged(sender As Object, e As EventArgs) Handles txtSlope2.TextChanged

        ' Text that is not numeric is not stored, so the field keeps its last numeric value, and
        ' OK stays disabled until valid text is typed.
        If IsNumeric(txtSlope2.Text) Then
            ' The text is converted to Double implicitly, after IsNumeric has already accepted it.
            Slope2 = txtSlope2.Text
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If

    End Sub

    Private Sub txtSlope1_TextChanged(sender As Object, e As EventArgs) Handles txtSlope1.TextChanged

        If IsNumeric(txtSlope1.Text) Then
            Slope1 = txtSlope1.Text
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If

    End Sub

    Private Sub txtStationMid_TextChanged(sender As Object, e As EventArgs) Handles txtStationMid.TextChanged

        If IsNumeric(txtStationMid.Text) Then
            MidStation = txtStationMid.Text
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If

    End Sub

    Private Sub txtElevationMid_TextChanged(sender As Object, e As EventArgs) Handles txtElevationMid.TextChanged

        If IsNumeric(txtElevationMid.Text) Then
            MidElevation = txtElevationMid.Text
            CheckValidityOfEnabledFields()
        Else
            DataIsValid(False)
        End If

    End Sub

    ''' <summary>
    ''' Works in stations relative to the start, so the start point sits at 0 and the end at Sta2,
    ''' and results are shifted back by StartStation. Each of the six pairs of locked values has its
    ''' own block below, and because exactly two boxes are checked, only one block runs.
    ''' </summary>
    Private Function RecalcGrades() As Boolean

        If Not CountNumberOfEnabledFields() = 2 Then Return False
        If PauseRecalculate Then Return False


        ' Set before writing to the text boxes so their TextChanged handlers only store values; it
        ' is cleared at the end.
        PauseRecalculate = True
        ' The data is assumed valid first, and any check below may turn that off.
        DataIsValid(True)

        Dim Ele1 As Double = StartElevation
        Dim StaMid As Double = MidStation - StartStation
        Dim EleMid As Double = MidElevation
        Dim Sta2 As Double = EndStation - StartStation
        Dim Ele2 As Double = EndElevation
        Dim Grade1 As Double = Slope1 / 100
        Dim Grade2 As Double = Slope2 / 100

        'create a functionality for each valid combination of input variables
        'any parameter which is calculated by this method needs to be written back to the suitable variable and post values to the controls


        'C1 & C2
        If chkSlope1.Checked And chkSlope2.Checked Then


            ' Equal grades are parallel and never meet, and the formula below would divide by
            ' zero.
            If Grade1 = Grade2 Then
                DataIsValid(False)
            Else

                ' The lines meet where Ele1 + x*Grade1 = Ele2 - (Sta2 - x)*Grade2, solved here for
                ' x. Example: start 1000 at elevation 100, end 1200 at 102, slopes 2 and -1
                ' percent: StaMid = (102 - 100 + 2) / 0.03 = 133.333, EleMid = 102.667, MidStation
                ' = 1133.333.
                StaMid = (Ele2 - Ele1 - Sta2 * Grade2) / (Grade1 - Grade2)
                EleMid = Ele1 + StaMid * Grade1

                MidStation = StaMid + StartStation
                MidElevation = EleMid
                MidStation = Math.Round(MidStation, DistancePrecsion)
                MidElevation = Math.Round(MidElevation, ElevationPrecision)

                ' Writing the rounded values fires TextChanged, which stores them again but does
                ' not recalculate because the flag is set.
                txtElevationMid.Text = MidElevation
                txtStationMid.Text = MidStation

            End If

        End If

        'C1 & C3
        If chkSlope1.Checked And chkStation.Checked Then

            ' StaMid here is the user's locked mid station, relative to the start.
            EleMid = Ele1 + StaMid * Grade1
            ' The second grade runs from the mid point to the end point; if the mid station equals
            ' the end station, the range check at the end marks the data invalid.
            Grade2 = (Ele2 - EleMid) / (Sta2 - StaMid)

            MidElevation = EleMid
            Slope2 = Grade2 * 100

            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtElevationMid.Text = MidElevation
            txtSlope2.Text = Slope2

        End If

        'C1 & C4
        If chkSlope1.Checked And chkElevation.Checked Then

            ' The mid station follows from how far the first grade must run to climb from Ele1 to
            ' the locked mid elevation. Example: Ele1 100, EleMid 103, slope 2 percent gives
            ' StaMid = 3 / 0.02 = 150.
            StaMid = (EleMid - Ele1) / Grade1
            Grade2 = (Ele2 - EleMid) / (Sta2 - StaMid)

            ' An infinite second grade means the mid station landed exactly on the end station, so
            ' the grade is shown as 0 and the data is marked invalid.
            If Double.IsInfinity(Grade2) Then
                Grade2 = 0
                DataIsValid(False)
            End If

            MidStation = StaMid + StartStation
            Slope2 = Grade2 * 100

            MidStation = Math.Round(MidStation, DistancePrecsion)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtStationMid.Text = MidStation
            txtSlope2.Text = Slope2

        End If

        'C2 & C3
        If chkStation.Checked And chkElevation.Checked Then

            ' Both grades come straight from the locked mid point, one to each end point.
            Grade1 = (EleMid - Ele1) / StaMid
            Grade2 = (Ele2 - EleMid) / (Sta2 - StaMid)
            Slope1 = Grade1 * 100
            Slope2 = Grade2 * 100

            Slope1 = Math.Round(Slope1, SlopePrecision)
            Slope2 = Math.Round(Slope2, SlopePrecision)

            txtSlope1.Text = Slope1
            txtSlope2.Text = Slope2

        End If

        'C2 & C4
        If chkStation.Checked And chkSlope2.Checked Then

            ' Works back from the end point along the second grade to the locked mid station.
            EleMid = Ele2 - (Sta2 - StaMid) * Grade2
            Grade1 = (EleMid - Ele1) / StaMid

            MidElevation = EleMid
            Slope1 = Grade1 * 100

            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            Slope1 = Math.Round(Slope1, SlopePrecision)

            txtElevationMid.Text = MidElevation
            txtSlope1.Text = Slope1

        End If

        'C3 & C4
        If chkElevation.Checked And chkSlope2.Checked Then

            ' The distance back from the end that the second grade needs to reach the locked mid
            ' elevation is taken off Sta2. Example: Sta2 200, Ele2 102, EleMid 103, slope -1
            ' percent: StaMid = 200 - (-1 / -0.01) = 100, then Grade1 = 3 / 100 = 3 percent.
            StaMid = Sta2 - (Ele2 - EleMid) / Grade2
            Grade1 = (EleMid - Ele1) / StaMid

            Slope1 = Grade1 * 100
            MidStation = StaMid + StartStation

            Slope1 = Math.Round(Slope1, SlopePrecision)
            MidStation = Math.Round(MidStation, DistancePrecsion)

            txtSlope1.Text = Slope1
            txtStationMid.Text = MidStation

        End If

        ' The intersection must lie strictly between the start and end stations, so both grades
        ' have run, and a station that could not be solved (NaN) is rejected. Otherwise the warning
        ' is shown and OK is disabled.
        If Double.IsNaN(StaMid) Or StaMid <= 0 Or StaMid >= Sta2 Then
            DataIsValid(False)
        End If

        ' Cleared only here, so every later edit recalculates again.
        PauseRecalculate = False

    End Function

    Private Sub DataIsValid(ByVal currentvalidity As Boolean)
        'if input data is invalid the isdoesnotexist label is shown and ok button is disabled
        lblDoesNotExist.Visible = Not currentvalidity
        cmdOk.Enabled = currentvalidity
    End Sub

    ''' <summary>
    ''' PauseRecalculate is set first so each text box filled below stores its value without
    ''' recalculating from a half-loaded form. With no data, only the precisions are read and the
    ''' fields stay as they are.
    ''' </summary>
    Public Sub LoadFormData(ByVal _FormData As ResultBuffer)

        PauseRecalculate = True
        ' Precisions must be known before the loaded values are rounded below.
        GetPrecision()
        If _FormData Is Nothing Then
            PauseRecalculate = False
            Exit Sub
        End If


        'its time to populate the text fields.  This makes our life a little easier for storing information and makes it less tempting to do 
        'all sorts of string calculations to save the data.

        Dim controlValue As ResultBuffer

        ' Each group is optional, and a missing one leaves its field and label as they were. Only
        ' the first value of each group is read.
        controlValue = ceResultBuffer.GetGroup(_FormData, "startstation")
        If Not controlValue Is Nothing Then
            StartStation = controlValue.AsArray(0).Value
            StartStation = Math.Round(StartStation, DistancePrecsion)
            lblStationStart.Text = StartStation.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "startelevation")
        If Not controlValue Is Nothing Then
            StartElevation = Math.Round(CDbl(controlValue.AsArray(0).Value), ElevationPrecision)
            lblElevationStart.Text = StartElevation.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "slope1")
        If Not controlValue Is Nothing Then
            Slope1 = controlValue.AsArray(0).Value
            Slope1 = Math.Round(Slope1, SlopePrecision)
            txtSlope1.Text = Slope1.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "midelevation")
        If Not controlValue Is Nothing Then
            MidElevation = controlValue.AsArray(0).Value
            MidElevation = Math.Round(MidElevation, ElevationPrecision)
            txtElevationMid.Text = MidElevation.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "midstation")
        If Not controlValue Is Nothing Then
            MidStation = controlValue.AsArray(0).Value
            MidStation = Math.Round(MidStation, DistancePrecsion)
            txtStationMid.Text = MidStation.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "slope2")
        If Not controlValue Is Nothing Then
            Slope2 = controlValue.AsArray(0).Value
            Slope2 = Math.Round(Slope2, SlopePrecision)
            txtSlope2.Text = Slope2.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "endstation")
        If Not controlValue Is Nothing Then
            EndStation = controlValue.AsArray(0).Value
            EndStation = Math.Round(EndStation, DistancePrecsion)
            lblStationEnd.Text = EndStation.ToString
        End If

        controlValue = ceResultBuffer.GetGroup(_FormData, "endelevation")
        If Not controlValue Is Nothing Then
            EndElevation = controlValue.AsArray(0).Value
            EndElevation = Math.Round(EndElevation, ElevationPrecision)
            lblElevationEnd.Text = EndElevation.ToString
        End If

        'default lockbehavior of form
        txtStationMid.Enabled = False
        txtElevationMid.Enabled = False


        ' Recalculation is allowed again and runs once, now that every loaded value is in place;
        ' the lock warning appears unless exactly two boxes are checked.
        PauseRecalculate = False
        CheckValidityOfEnabledFields()

    End Sub

    ''' <summary>
    ''' Stays "cancel" unless OK is pressed, so closing the form any other way reports a cancel
    ''' through SaveFormData.
    ''' </summary>
    Dim ExitCondition As String = "cancel"
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Endpoint values are read back from their labels with CDbl, so LoadFormData must have filled
    ''' them before this is called.
    ''' </summary>
    Public Function SaveFormData() As ResultBuffer

        'Submit the data given as a return, so it can be saved to the ecs object data.
        Dim formdata As New ResultBuffer
        ceResultBuffer.AddStringToResult(formdata, "startstation", CDbl(lblStationStart.Text))
        ceResultBuffer.AddDecimalToResult(formdata, "startelevation", CDbl(lblElevationStart.Text))
        ' The four input values are the last numeric ones, so a partly typed entry is not read.
        ceResultBuffer.AddDecimalToResult(formdata, "slope1", Slope1)

        ceResultBuffer.AddDecimalToResult(formdata, "midelevation", MidElevation)
        ceResultBuffer.AddDecimalToResult(formdata, "midstation", MidStation)

        ceResultBuffer.AddDecimalToResult(formdata, "slope2", Slope2)
        ceResultBuffer.AddDecimalToResult(formdata, "endstation", CDbl(lblStationEnd.Text))
        ceResultBuffer.AddDecimalToResult(formdata, "endelevation", CDbl(lblElevationEnd.Text))

        ceResultBuffer.AddStringToResult(formdata, "returncode", ExitCondition)

        Return formdata


    End Function

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ExitCondition = "ok"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the project precisions from CEUtil; every rounding in the form uses these three
    ''' values.
    ''' </summary>
    Private Sub GetPrecision()
        ElevationPrecision = CEUtil.ElevationPrecision
        SlopePrecision = CEUtil.SlopePrecision
        DistancePrecsion = CEUtil.DistancePrecision

        ' Slope precision is kept at least one digit below both distance and elevation precision,
        ' but not below zero.
        ' Example: distance 3, elevation 2, slope 4 first becomes 2, then 1, and the notice is
        ' shown.
        If SlopePrecision >= DistancePrecsion Then
            SlopePrecision = Math.Max(0, DistancePrecsion - 1)
            lblSlopePrecision.Visible = True
        End If

        If SlopePrecision >= ElevationPrecision Then
            SlopePrecision = Math.Max(0, ElevationPrecision - 1)
            lblSlopePrecision.Visible = True
        End If


    End Sub


End Class
