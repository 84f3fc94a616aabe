Module DoubleExtensions

    ''' <summary>
    ''' Compares two doubles within a tolerance of 0.000001.  
    ''' </summary>
    ''' <param name="val1"></param>
    ''' <param name="val2"></param>
    ''' <returns></returns>
    Public Function ApproximatelyEquals(val1 As Double, val2 As Double) As Boolean
        ' The tolerance is absolute and inclusive: values exactly 0.000001 apart count as equal,
        ' whatever their size.
        Return Math.Abs(val1 - val2) <= 0.000001
    End Function

    Public Function RoundToPipeElevation(elevation As Double) As Double
        ' The number of places comes from CEUtil. Midpoints round away from zero, so 2.5 at zero
        ' places gives 3, not 2.
        Return Math.Round(elevation, CivilEssentials.CEUtil.ElevationPrecisionPipe(), MidpointRounding.AwayFromZero)

    End Function

    ''' <summary>
    ''' Wrapper for Math.round to the user-defined pipe slope precision. 
    ''' </summary>
    ''' <param name="pipeSlope"></param>
    ''' <returns></returns>
    Public Function RoundPipeSlope(pipeSlope As Double) As Double
        Return Math.Round(pipeSlope, CivilEssentials.CEUtil.SlopePipePrecision(), MidpointRounding.AwayFromZero)
    End Function


    ''' <summary>
    ''' ToString to the one decimal rounding
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Function ToStringOnePlace(value As Double) As String
        ' The "0.0" format keeps the trailing zero: 2 prints as "2.0", and 0.25 prints as "0.3".
        Return Math.Round(value, 1, MidpointRounding.AwayFromZero).ToString("0.0")
    End Function

    ''' <summary>
    ''' ToString to the two decimal rounding
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Function ToStringTwoPlaces(value As Double) As String
        Return Math.Round(value, 2, MidpointRounding.AwayFromZero).ToString("0.00")
    End Function

    ''' <summary>
    ''' ToString with no trailing zeros. Uses Math.Round to specified number of places.  
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="places">Integer for rounding. Enter '2' to round 0.12999 to '0.13'</param>
    ''' <returns></returns>
    Public Function ToStringRound(value As Double, places As Integer) As String
        ' With places = 2 the format becomes "0.00", so 1.5 prints as "1.50". Math.Round throws
        ' for places below 0 or above 15.
        Dim format As String = "0."
        For i As Integer = 1 To places
            format += "0"
        Next
        Return Math.Round(value, places, MidpointRounding.AwayFromZero).ToString(format)
    End Function

    Public Function ToPipeGrade(dGrade As Double) As String
        Try
            ' Sign style and format come from the active drawing's pipe network settings. Any
            ' failure, such as having no active document, returns an empty string.
            Dim doc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            Dim pipeSettings = doc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork)
            Dim format As Autodesk.Civil.GradeFormatType = pipeSettings.Grade.Format.Value
            Dim precision = pipeSettings.Grade.Precision.Value
            Dim rounding = pipeSettings.Grade.Rounding.Value
            Dim sign = pipeSettings.Grade.Sign.Value

            Dim negSignLeft As String = ""
            Dim negSignRight As String = ""
            Select Case sign
                Case (Autodesk.Civil.SignType.LeadingNegative)
                    ' Leading style also puts "+" before zero and positive grades.
                    If dGrade < 0 Then negSignLeft = "-" Else negSignLeft = "+"
                Case (Autodesk.Civil.SignType.Parentheses)
                    If dGrade < 0 Then negSignLeft = "(" : negSignRight = ")"
                Case (Autodesk.Civil.SignType.Arithmetic)
                    If dGrade < 0 Then negSignLeft = "-"
            End Select
            ' The sign has already been captured above, so only the magnitude is rounded and
            ' printed.
            dGrade = Math.Abs(dGrade)

            Dim tempStr As String = ""
            Select Case format
                Case (Autodesk.Civil.GradeFormatType.Ratio)
                    ' This uses the precision and rounding from the drawing's grade settings. A format
                    ' other than Ratio or Percent leaves tempStr empty, so only the sign text is
                    ' returned.
                    Dim ratio As Double = 1 / dGrade
                    Dim factor As Double = Math.Pow(10, precision)
                    Select Case rounding
                        Case Autodesk.Civil.RoundingType.RoundUp
                            ratio = Math.Ceiling(ratio * factor) / factor
                        Case Autodesk.Civil.RoundingType.Truncate
                            ratio = Math.Truncate(ratio * factor) / factor
                        Case Else
                            ratio = Math.Round(ratio, precision, MidpointRounding.AwayFromZero)
                    End Select
                    tempStr = ToStringRound(ratio, precision) + ":1"
                Case (Autodesk.Civil.GradeFormatType.Percent)
                    ' Example: 0.015 becomes 1.5, which prints as "1.5%".
                    dGrade = dGrade * 100
                    tempStr = RoundPipeSlope(dGrade)
                    tempStr += "%"
            End Select

            Return negSignLeft + tempStr + negSignRight
        Catch
            Return String.Empty
        End Try

    End Function

    Public Function ToDegrees(value As Double) As Double
        ' Example: Math.PI gives 180.
        Return value * (180.0 / Math.PI)
    End Function

    Public Function ToRadians(value As Double) As Double
        Return value * (Math.PI / 180.0)
    End Function

End Module
