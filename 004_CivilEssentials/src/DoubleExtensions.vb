' Adds numeric helpers on Double: tolerance comparison, rounding and fixed-place formatting,
' degree conversion, and a pipe grade string built from the active Civil document's pipe network
' grade settings. All rounding goes through Math.Round with MidpointRounding.AwayFromZero, so
' 0.125 at two places gives 0.13 and -0.125 gives -0.13.
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Settings
Module DoubleExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ApproximatelyEquals(ByVal val1 As Double, ByVal val2 As Double) As Boolean
        ' Absolute tolerance, so 1.0000005 and 1.0 compare equal whatever their magnitude.
        Dim tol As Double = 0.000001
        Return (Math.Abs(val1 - val2) <= tol)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundToPipeElevation(ByVal elevation As Double) As Double
        ' The number of digits comes from CEUtil.ElevationPrecisionPipe, which is evaluated on
        ' each call.
        Return Math.Round(elevation, CEUtil.ElevationPrecisionPipe, MidpointRounding.AwayFromZero)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RoundPipeSlope(ByVal pipeSlope As Double) As Double
        Return Math.Round(pipeSlope, CEUtil.SlopePipePrecision, MidpointRounding.AwayFromZero)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringOnePlace(ByVal value As Double) As String
        ' Rounds before formatting and keeps the trailing zero, so 2 gives "2.0".
        Return Math.Round(value, 1, MidpointRounding.AwayFromZero).ToString("0.0")
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringTwoPlaces(ByVal value As Double) As String
        Return Math.Round(value, 2, MidpointRounding.AwayFromZero).ToString("0.00")
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringRound(ByVal value As Double, ByVal places As Integer) As String
        ' The pattern gains one zero per place, so places 3 gives "0.000" and 2.0 formats as
        ' "2.000".
        Dim formatString As String = "0."
        For i As Integer = 1 To places
            formatString += "0"
        Next
        Return Math.Round(value, places, MidpointRounding.AwayFromZero).ToString(formatString)
    End Function

#Region "Civil 3d Dialect Number Rounding Extensions"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPipeGrade(ByVal dGrade As Double) As String
        Try
            Dim oSetting As SettingsPipeNetwork = CivilApplication.ActiveDocument.Settings.GetSettings(Of SettingsPipeNetwork)
            Dim format As GradeFormatType = oSetting.Grade.Format.Value 'Kinds of grade numbers (Percent, Ratio)
            Dim precision = oSetting.Grade.Precision.Value
            Dim rounding = oSetting.Grade.Rounding.Value
            Dim sign As SignType = oSetting.Grade.Sign.Value 'Positive (+1.234), Negative (-1.234), Parens (1.234)
            Dim preString As String = ""
            Dim postString As String = ""

            ' Positive-parens wraps negatives in parentheses with no minus sign, plus-negative
            ' prefixes "+" or "-" with zero counted as positive, negative-parens prefixes "-" to
            ' negatives only, and any other setting adds no sign.
            Select Case sign
                Case SignType.SignPositiveParens
                    If dGrade < 0.0 Then
                        preString = "("
                        postString = ")"
                    End If
                Case SignType.SignPlusNegative
                    If dGrade < 0.0 Then
                        preString = "-"
                    Else
                        preString = "+"
                    End If
                Case SignType.SignNegativeParens
                    If dGrade < 0.0 Then
                        preString = "-"
                    End If
            End Select

            ' From here on only the magnitude is formatted, so the sign comes solely from the
            ' prefix and suffix set above.
            dGrade = Math.Abs(dGrade)

            Dim mainString As String = ""
            Select Case format
                Case GradeFormatType.Percent
                    dGrade *= 100
                    ' Percent uses the pipe slope precision rather than the grade setting's
                    ' precision or rounding; for example, -0.015 becomes 1.5 before it is rounded.
                    mainString = RoundPipeSlope(dGrade)
                    mainString += "%"
                Case GradeFormatType.Ratio
                    ' Ratio shows the run for a rise of 1 to the grade's precision and rounding, so
                    ' 0.02 gives "50.00:1"; any other format leaves the number out.
                    Dim factor As Double = Math.Pow(10, precision)
                    Dim run As Double = 1 / dGrade
                    ' Any other rounding value leaves the run unrounded here, and ToStringRound
                    ' then rounds it away from zero.
                    If rounding = RoundingType.RoundUp Then run = Math.Ceiling(run * factor) / factor
                    If rounding = RoundingType.Truncate Then run = Math.Truncate(run * factor) / factor
                    mainString = ToStringRound(run, precision) & ":1"
            End Select

            Return preString & mainString & postString
        Catch
            Return String.Empty
        End Try
    End Function
#End Region
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDegrees(ByVal value As Double) As Double
        ' Multiplies by 180/π, so π radians gives 180.
        Return (value * (180 / System.Math.PI))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToRadians(ByVal value As Double) As Double
        Return (value * (Math.PI / 180))
    End Function

End Module
