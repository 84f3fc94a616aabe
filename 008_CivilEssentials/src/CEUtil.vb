' Shared helpers for an AutoCAD Civil add-in. They store two drawing-level numbers in a named
' dictionary through Util, read display precisions and the distance unit from the active
' document's ambient settings, and format values as text. Station text goes through AddPlus: the
' numeric overloads render a decimal string with DecPlace places and pass it to the string
' overload. Angles in radians go through FormatDirection, which normalizes them with
' AdjustAngle2PI, takes direction words from getDirectionName and reshapes the angle for bearing,
' azimuth or grid. It then formats the angle with formatDMS and formatDMSStrings or with RoundVal,
' both of which rest on RoundDouble. ElevationPrecisionPipe shares a stored pipe document with
' qM_PickAndConvert.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Settings
Imports System.Math

Public Class CEUtil
    ''' <summary>
    ''' Dictionary and entry names under which ProfileVertEx and DrawingScale are read and written
    ''' through Util; renaming them would orphan values already saved in drawings.
    ''' </summary>
    Private Shared dictCEName As String = "CivilEssential"
    Private Shared dictProfileVertEx As String = "CE_ProfileVertEx"
    Private Shared dictDrawingScale As String = "CE_DrawingScale"
    ' for reading value from Dictionary.
    Public Shared Property ProfileVertEx As Double
        Get
            ' Returns -1 when the entry is missing or holds no values; otherwise the first stored
            ' value is cast to Double. Callers can therefore treat a negative result as "not set".
            Dim success As Boolean = True
            Dim result As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictProfileVertEx)
            Dim values() As TypedValue = Nothing
            If result Is Nothing Then
                success = False
            Else
                values = result.AsArray()
                If values.Length = 0 Then
                    success = False
                End If
            End If

            If success Then
                Return CType(values(0).Value, Double)
            Else
                Return -1
            End If
        End Get
        Set(value As Double)
            ' The value is written under the same dictionary and entry that the getter reads, with
            ' the "double" type tag passed to Util.
            Util.Write_To_Dictionary(dictCEName, dictProfileVertEx, "double", value)
        End Set
    End Property
    ' for reading value from Dictionary.
    Public Shared Property DrawingScale As Double
        Get
            ' Same read pattern as ProfileVertEx: a missing or empty entry yields -1, otherwise
            ' the first value is returned as Double.
            Dim success As Boolean = True
            Dim result As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictDrawingScale)
            Dim values() As TypedValue = Nothing
            If result Is Nothing Then
                success = False
            Else
                values = result.AsArray()
                If values.Length = 0 Then
                    success = False
                End If
            End If

            If success Then
                Return CType(values(0).Value, Double)
            Else
                Return -1
            End If
        End Get
        Set(value As Double)
            Util.Write_To_Dictionary(dictCEName, dictDrawingScale, "double", value)
        End Set
    End Property


    ''' <summary>
    ''' Number of decimal places the numeric AddPlus overloads pass to DistanceToString; the string
    ''' overload also uses it to widen a bare ".0" fraction.
    ''' </summary>
    Public Shared Property DecPlace As Integer = 2

    Public Shared Function ElevationPrecision() As Integer
        ' Reads the precision from the land COM document's general ambient elevation settings.
        Return (ceApp.AeccCOMApp.ActiveDocument.Settings.GeneralSettings.AmbientSettings.ElevationSettings.Precision.Value)
    End Function
    Public Shared Function ElevationPrecisionPipe() As Integer
        ' The pipe document is fetched from the pipe COM application only while
        ' qM_PickAndConvert.PipeDoc is Nothing. Once it is set, that stored document is reused, so
        ' the precision comes from whichever document it holds.
        If qM_PickAndConvert.PipeDoc Is Nothing Then
            qM_PickAndConvert.PipeDoc = CType(ceApp.PipeCOMApp.ActiveDocument, IAeccPipeDocument)
        End If
        Return (qM_PickAndConvert.PipeDoc.Settings.PipeSettings.AmbientSettings.ElevationSettings.Precision.Value)
    End Function

    Public Shared Function DistanceUnits() As String
        'always call fresh instead of saving on IAeccSettingsRoot to minimize error
        'm, ft , ft and fractional inches, in
        Dim strDistanceUnits As String = ""
        ' Each call reads the active land document's ambient distance unit and maps it to a
        ' suffix: feet to an apostrophe, metric to m, yard to yd, centimeter to cm, inch to in.
        If strDistanceUnits = "" Then
            Dim objLandDoc As IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
            If (objLandDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aeccUnitFeet) Then
                strDistanceUnits = "'"
            ElseIf (objLandDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aeccUnitMetric) Then
                strDistanceUnits = "m"
            ElseIf (objLandDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aeccUnitYard) Then
                strDistanceUnits = "yd"
            ElseIf (objLandDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aeccUnitCentimeter) Then
                strDistanceUnits = "cm"
            ElseIf (objLandDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aeccUnitInch) Then
                strDistanceUnits = "in."
            End If
        End If
        ' A unit other than these five leaves the field empty.
        Return strDistanceUnits
    End Function
    Public Shared Function DistancePrecision() As Integer
        Return (ceApp.AeccCOMApp.ActiveDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Precision.Value)
    End Function
    Public Shared Function SlopePrecision() As Integer
        Return (ceApp.AeccCOMApp.ActiveDocument.Settings.GeneralSettings.AmbientSettings.GradeSlopeSettings.Precision.Value)
    End Function

    Public Shared Function SlopePipePrecision() As Integer
        ' Uses the managed Civil settings API rather than COM, reading the grade/slope precision
        ' from the pipe network settings.
        Return CivilApplication.ActiveDocument.Settings.GetSettings(Of SettingsPipeNetwork)().GradeSlope.Precision.Value
    End Function

    Public Shared Function ElevationPrecision(pipeDoc As IAeccPipeDocument) As Integer
#If (C3Dver) >= 24 Then
        Return (pipeDoc.Settings.PipeSettings.AmbientSettings.ElevationSettings.Precision.Value)
#Else
        Return (pipeDoc.Settings.AmbientSettings.ElevationSettings.Precision.Value)
#End If
    End Function

    Public Shared Function SlopePrecision(pipeDoc As IAeccPipeDocument) As Integer
#If (C3Dver) >= 24 Then
        Return (pipeDoc.Settings.PipeSettings.AmbientSettings.GradeSlopeSettings.Precision.Value)
#Else
        Return (pipeDoc.Settings.AmbientSettings.GradeSlopeSettings.Precision.Value)
#End If
    End Function

    Public Overloads Shared Function AddPlus(ByVal sta As Double) As String
        ' The station is first turned into a decimal string with DecPlace places; the string
        ' overload then inserts the plus sign.
        Return AddPlus(Autodesk.AutoCAD.Runtime.Converter.DistanceToString(sta, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace))
    End Function

    Public Overloads Shared Function AddPlus(ByVal sta As Integer) As String
        Return AddPlus(Autodesk.AutoCAD.Runtime.Converter.DistanceToString(sta, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace))
    End Function

    Public Overloads Shared Function AddPlus(ByVal sta As String) As String
        'sta  could be Autodesk.AutoCAD.Runtime.Converter.DistanceToString(450.00, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace)
        'but could also be values such as 450.0000
        If sta Is Nothing Then Throw New ArgumentException("CEUtil.AddPlus.sta")
        ' A leading dot gets a zero prefix, so ".5" becomes "0.5" and the integer part is never
        ' empty.
        If sta.Substring(0, 1) = "." Then sta = $"0{sta}"
        Dim stavals As String() = sta.Split(".")
        If stavals.Length = 1 Then sta = stavals(0)
        'Get number before the "."
        If stavals.Length > 1 Then
            ' Only a fraction that is exactly "0" is widened to DecPlace zeros: "450.0" becomes
            ' "450.00" with the default 2. Other fractions such as "0000" are kept as given.
            If stavals(1) = "0" Then
                sta = $"{stavals(0)}.{New String("0", CEUtil.DecPlace)}"
            Else
                sta = $"{stavals(0)}.{stavals(1)}"
            End If
        End If

        Dim lenStr As Integer = stavals(0).Length
        ' When the drawing's Userr3 value is zero, the integer length is counted one higher, so
        ' the plus lands two digits before the decimal point instead of three. For "1234.56",
        ' lenStr is 4; with Userr3 at 0 it becomes 5 and the result is "12+34.56", otherwise
        ' "1+234.56".
        If (HostApplicationServices.WorkingDatabase.Userr3 = 0) Then
            lenStr += 1
        End If
        If lenStr > 3 Then
            sta = $"{sta.Substring(0, lenStr - 3)}+{sta.Substring(lenStr - 3)}"
        Else
            ' Short integer parts get a "0+" prefix, padded with zeros to three places. "45.50"
            ' gives "0+045.50" when Userr3 is nonzero (lenStr 2), and "0+45.50" when it is zero
            ' (lenStr 3, no padding).
            sta = $"0+{ New String("0", 3 - lenStr)}{sta}"
        End If
        Return sta
    End Function

    Public Shared Function Distance2D(ByVal p1 As IAeccPoint3d, ByVal p2 As IAeccPoint3d) As Double
        ' Plan distance: Z is ignored, so points differing only in elevation return 0.
        Distance2D = Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function

    Public Shared Function Distance2D(ByVal p1 As IAeccPoint3d, ByVal p2 As Point3d) As Double
        Distance2D = Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function

    Public Shared Function FormatDirection(dRadAng As Double, Optional ByVal angUnit As AeccAngleUnitType = AeccAngleUnitType.aeccDegrees,
                                Optional ByVal angPrec As Integer = 6,
                                Optional ByVal angRounding As AeccRoundingType = AeccRoundingType.aeccRoundNearest,
                                Optional ByVal angFormat As AeccFormatType = AeccFormatType.aeccDegreeMinuteSeconds_Marked,
                                Optional ByVal angDirection As AeccDirectionType = AeccDirectionType.aeccDirectionAbbr,
                                Optional ByVal angCap As AeccCapitalizationType = AeccCapitalizationType.aeccAllCaps,
                                Optional ByVal angSign As AeccSignType = AeccSignType.aeccSignPositive,
                                Optional ByVal angMeasType As AeccMeasurementType = AeccMeasurementType.aeccBearing,
                                Optional ByVal angBearQuand As AeccBearingQuadrantType = AeccBearingQuadrantType.aeccUseCardinalDirection) As String

        ' The angle is brought into the range from 0 to just under 2π and then converted to
        ' degrees, so every quadrant test below works in 0–360.
        dRadAng = AdjustAngle2PI(dRadAng)
        dRadAng = dRadAng * 180 / PI

        Dim sAng, sUnit, sResult As String
        Dim sDirection, sNorth, sSouth, sEast, sWest As String

        sDirection = ""
        sUnit = ""
        sNorth = ""
        sSouth = ""
        sEast = ""
        sWest = ""

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Get the directional terms for the current format style
        getDirectionName(angDirection, angCap, sNorth, sSouth, sEast, sWest)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Adjust the angle measurement and directional term to match the
        'selected measurement style
        Select Case angMeasType

            'Bearing
            Case AeccMeasurementType.aeccBearing
                ' The input is a counterclockwise angle from east. Each quadrant measures from
                ' north or south toward east or west: 30° gives N 60 E, 120° gives N 30 W, 200°
                ' gives S 70 W and 300° gives S 30 E. With the defaults, 120° prints as
                ' "N30°00'00.00"W".
                If (dRadAng >= 0 And dRadAng <= 90) Then
                    'NE quadrant
                    dRadAng = 90 - dRadAng
                    sDirection = sNorth
                    sUnit = sEast
                ElseIf (dRadAng > 90 And dRadAng <= 180) Then
                    dRadAng = dRadAng - 90
                    sDirection = sNorth
                    sUnit = sWest
                ElseIf (dRadAng > 180 And dRadAng < 270) Then
                    dRadAng = 270 - dRadAng
                    sDirection = sSouth
                    sUnit = sWest
                ElseIf (dRadAng >= 270 And dRadAng <= 360) Then
                    dRadAng = dRadAng - 270
                    sDirection = sSouth
                    sUnit = sEast
                End If

            'Azimuth
            Case AeccMeasurementType.aeccAzimuth
                ' Converts to a clockwise angle from north: 0° (east) becomes 450, then 90, and
                ' 90° (north) becomes 360, then 0. The prefix is the fixed "N ", not the styled
                ' direction word.
                dRadAng = 450 - dRadAng
                If (dRadAng >= 360) Then
                    dRadAng = dRadAng - 360
                End If
                sDirection = "N "

            'Grid
            Case AeccMeasurementType.aeccGridAngle
                ' Grid angles are measured from south: 90° becomes 180 and 300° becomes -30, then
                ' 330. Because the test is <= 0, exactly 270° gives 360 rather than 0.
                dRadAng = 270 - dRadAng
                If (dRadAng <= 0) Then
                    dRadAng = dRadAng + 360
                End If
                sDirection = "S "

        End Select


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Format angle as Decimal degrees, degree_minutes_seconds, radians, or gons
        sAng = ""
        Select Case angUnit
            Case AeccAngleUnitType.aeccDegrees
                'degrees and minutes and seconds

                If (angFormat <> AeccFormatType.aeccDecimal) Then
                    sAng = formatDMS(dRadAng, angPrec, angRounding, angFormat)
                Else
                    'decimal degrees
                    sAng = RoundVal(dRadAng, angPrec, angRounding)
                End If

                Select Case angFormat
                    Case AeccFormatType.aeccDecimal
                        sUnit = sUnit
                    Case AeccFormatType.aeccDegreeMinuteSeconds
                        sUnit = sUnit
                End Select
            Case AeccAngleUnitType.aeccGons
                ' The reshaped degree value is converted to the requested unit just before
                ' rounding, so 90 degrees becomes 100 gons and then π/2 radians in the branch
                ' below.
                dRadAng = dRadAng * 400 / 360
                sAng = RoundVal(dRadAng, angPrec, angRounding)
                sUnit = sUnit
            Case AeccAngleUnitType.aeccRadians
                dRadAng = dRadAng * PI / 180
                sAng = RoundVal(dRadAng, angPrec, angRounding)
                sUnit = sUnit
        End Select

        ' sUnit carries the east/west term only for bearings. Azimuth and grid results end with
        ' the angle, such as "N 90°00'00.00"".
        sResult = sDirection & sAng & sUnit
        Return sResult

    End Function

    Private Shared Function formatDMS(ByVal value As Double, ByVal prec As Integer, ByVal rounding As AeccRoundingType,
         ByVal formatType As AeccFormatType) As String

        Dim sStr As String = ""
        Dim sDeg As String = ""
        Dim sMin As String = ""
        Dim sSec As String = ""

        ' Plain DMS puts a dot after the degrees and nothing after minutes or seconds, giving
        ' D.MMSS. Marked uses the degree sign, an apostrophe and a double quote; spaced adds
        ' spaces after the first two marks. Parts that formatDMSStrings leaves empty are skipped
        ' along with their symbol.
        Select Case formatType
            Case AeccFormatType.aeccDegreeMinuteSeconds
                sDeg = "."
            Case AeccFormatType.aeccDegreeMinuteSeconds_Marked
                sDeg = Chr(176)
                sMin = "'"
                sSec = Chr(34)
            Case AeccFormatType.aeccDegreeMinuteSeconds_Spaced
                sDeg = Chr(176) & " "
                sMin = "' "
                sSec = Chr(34)
        End Select

        Dim degStr As String = ""
        Dim minStr As String = ""
        Dim secStr As String = ""

        'call the formatting function
        formatDMSStrings(value, prec, rounding, degStr, minStr, secStr)

        'combine the formatted text with the symbols
        If (degStr <> "") Then sStr = sStr & degStr & sDeg
        If (minStr <> "") Then sStr = sStr & minStr & sMin
        If (secStr <> "") Then sStr = sStr & secStr & sSec

        Return sStr

    End Function

    '**************************************************************
    '*Function to format an angle in (D.MSS) where D = degree part, M=minute *
    '*  angelInDegree class double is degrees       *
    '*  prec class long is precision in numbers after decimal    *
    '**************************************************************
    Private Shared Sub formatDMSStrings(ByVal angelInDegree As Double, ByVal prec As Integer,
                        ByVal rounding As AeccRoundingType, ByRef degString As String, ByRef minString As String, ByRef secString As String)

        ' need to compute how many precision after decimal is used for
        ' seconds
        Dim loRoundingPlace As Integer = 0
        ' The angle is scaled to the smallest unit the precision keeps and rounded there. Any
        ' digits beyond seconds stay as decimal places, so rounding happens once, before the angle
        ' is split.
        Dim loAngleRoundFactor As Integer = calcDMSRoundingFactor(prec, loRoundingPlace)
        Dim angleToRound As Double = RoundDouble(angelInDegree * loAngleRoundFactor, loRoundingPlace, rounding)

        ' This value is nonzero only when loRoundingPlace is above 0. It is the rounded decimal
        ' part of the seconds, set aside because the loop below floors every part; it is added
        ' back to the seconds afterwards.
        Dim secFraction = angleToRound - Math.Floor(angleToRound)

        ' prec now counts only whole-unit digits, 0 to 4. Odd counts mean tens of minutes or tens
        ' of seconds, and multiplying by 10 turns them into minutes or seconds with an even prec.
        ' For example, 12.5° at prec 1 is 75 tens of minutes, which becomes 750 minutes and prints
        ' as 12 and 30.
        prec -= loRoundingPlace
        'adjust the angleRemaining by number of decimal points because there is one digit less places after dec point that didnt go into the roundedangle
        If prec = 1 Or prec = 3 Then
            prec += 1
            angleToRound *= 10
        End If
        Dim angleRemaining As Double = angleToRound
        Dim formattedAngleDigits = New Double() {Double.NaN, Double.NaN, Double.NaN}
        '/* round off the rest of the values 
        '    // v is unitless degrees - rounded 
        '    // rem is rounded remainder for seconds precision 
        Dim lastDigit As Integer = CInt(prec / 2)
        ' lastDigit is 0, 1 or 2 for prec 0, 2 or 4, so the loop peels off degrees, then minutes,
        ' then seconds, dividing by 60 raised to the places still left. Unfilled slots stay NaN,
        ' and their strings are left as passed in. Example: 45045 seconds (12.5125° at prec 4)
        ' gives 12 degrees with 1845 left, then 30 minutes with 45 seconds left.
        For i As Integer = 0 To lastDigit
            Dim denominator As Integer = CInt(Math.Pow(60, lastDigit - i))
            formattedAngleDigits(i) = Math.Floor(angleRemaining / denominator)
            angleRemaining = angleRemaining - (formattedAngleDigits(i) * denominator)
        Next

        If Not Double.IsNaN(formattedAngleDigits(0)) Then degString = formattedAngleDigits(0).ToString("0")
        If Not Double.IsNaN(formattedAngleDigits(1)) Then minString = formattedAngleDigits(1).ToString("00")
        If Not Double.IsNaN(formattedAngleDigits(2)) Then
            ' The seconds pattern gets loRoundingPlace decimal zeros, so at angPrec 6 the seconds
            ' of 12.5125° print as "45.00".
            Dim increasingDecimalStr As String = ""
            For i = 1 To loRoundingPlace
                increasingDecimalStr = increasingDecimalStr + "0"
            Next
            Dim secondAndFraction As Double = formattedAngleDigits(2) + secFraction
            secString = secondAndFraction.ToString("00." & increasingDecimalStr)
        End If
    End Sub

    '/*--------------------------------------------------------------------
    ' * Get the precision that can be used in a rounding function.
    ' * Needs to calculate factor if rounding precision not a multiple of 10
    ' * return factor based on the precision
    ' */
    Private Shared Function calcDMSRoundingFactor(ByVal prec As Integer, ByRef remainingPrec As Integer) As Integer
        ' The factors turn degrees into the smallest unit kept: 0 gives degrees (×1), 1 tens of
        ' minutes (×6), 2 minutes (×60), 3 tens of seconds (×360) and 4 seconds (×3600). Above 4
        ' the factor stays at seconds, and the extra digits are returned in remainingPrec as
        ' decimal places of seconds, so 6 gives 3600 and 2.
        Dim faceFactors = New Integer() {1, 6, 60, 360, 3600}
        Dim faceFactor = 1

        If prec <= 4 Then
            remainingPrec = 0
            faceFactor = faceFactors(prec)
        Else
            remainingPrec = prec - 4
            faceFactor = faceFactors(4)
        End If
        calcDMSRoundingFactor = faceFactor
    End Function

    Public Shared Function AdjustAngle2PI(rawAngle As Double) As Double
        '    'Radian Constants
        Const R360 As Double = 2 * PI              ' Full arc
        Const RErr2PI As Double = 0.00000001       '  Angular tolerance in radians

        ' This loop also subtracts when the angle lies within 1e-8 below 2π, so a near-full turn
        ' becomes a tiny negative that the final check snaps to 0. The next loop adds 2π to
        ' clearly negative input, so -π/2 becomes 3π/2.
        While (rawAngle >= R360 Or (R360 - rawAngle) <= RErr2PI)
            rawAngle -= R360
        End While
        'rawAngle modded to be from zero to 360 degrees

        While (rawAngle < 0 And (0 - rawAngle) > RErr2PI)
            rawAngle += R360

        End While
        'if slightly negative then make 0 degrees
        If Abs(0 - rawAngle) <= RErr2PI Then rawAngle = 0

        Return rawAngle
    End Function
    Public Shared Function RoundVal(ByVal value As Double,
                                    ByVal prec As Integer,
                                    Optional ByVal roundType As AeccRoundingType = AeccRoundingType.aeccRoundNearest) As String
        ' The value is rounded with RoundDouble and printed with the "N" format for prec places.
        ' That format adds culture-dependent group separators, so 1234.567 at prec 2 gives
        ' "1,234.57" under an English culture.
        Dim unitlessTempAngle As Double = RoundDouble(value, prec, roundType)
        Dim formatString = "N" & prec.ToString
        Return unitlessTempAngle.ToString(formatString)
    End Function
    '/*---------------------------------------------------------------
    ' * conversion function to round a value.        
    '---------------------------------------------------------------*/
    Public Shared Function RoundDouble(ByVal value As Double, ByVal prec As Integer,
                                Optional ByVal RoundType As AeccRoundingType = AeccRoundingType.aeccRoundNearest) _
                            As Double

        ' The value is scaled by 10^prec, the magnitude is rounded, and the sign is applied again.
        ' Nearest therefore rounds halves away from zero (2.5 → 3, -2.5 → -3), up moves away from
        ' zero (-2.1 → -3) and down moves toward zero (-2.9 → -2).
        Dim decadurMultiplier As Double = 1.0 * Math.Pow(10, prec)
        Dim toRound As Double = value * decadurMultiplier
        Dim toAbsRound As Double = 0.0
        Dim toSignRound As Double = 0.0

        toAbsRound = Math.Abs(toRound)
        toSignRound = Math.Sign(toRound)
        ' For any other rounding type, no branch runs and the scaled value is divided back
        ' unchanged, so the input returns unrounded.
        Select Case RoundType
            Case AeccRoundingType.aeccRoundNearest
                toRound = toSignRound * Math.Floor(toAbsRound + 0.5)
                Exit Select
            Case AeccRoundingType.aeccRoundUp
                toRound = toSignRound * Math.Ceiling(toAbsRound)
                Exit Select
            Case AeccRoundingType.aeccRoundDown
                toRound = toSignRound * Math.Floor(toAbsRound)
                Exit Select
        End Select
        RoundDouble = toRound / decadurMultiplier
        Return RoundDouble
    End Function

    Private Shared Sub getDirectionName(ByVal angDirection As AeccDirectionType,
                                        ByVal angCap As AeccCapitalizationType,
                                        ByRef sNorth As String,
                                        ByRef sSouth As String,
                                        ByRef sEast As String,
                                        ByRef sWest As String)

        Dim allsNorth As String = "north"
        Dim allsNorthCaps As String = "NORTH"
        Dim allsNorth2 As String = "North"
        Dim allsWest As String = "west"
        Dim allsWestCaps As String = "WEST"
        Dim allsWest2 As String = "West"
        Dim allsSouth As String = "south"
        Dim allsSouthCaps As String = "SOUTH"
        Dim allsSouth2 As String = "South"
        Dim allsEast As String = "east"
        Dim allsEastCaps As String = "EAST"
        Dim allsEast2 As String = "East"

        Dim sNorthAbbr As String = "n"
        Dim sNorthAbbr2 As String = "N"
        Dim sWestAbbr As String = "w"
        Dim sWestAbbr2 As String = "W"
        Dim sSouthAbbr As String = "s"
        Dim sSouthAbbr2 As String = "S"
        Dim sEastAbbr As String = "e"
        Dim sEastAbbr2 As String = "E"

        ' Full style spells out the words. Abbreviated style uses single letters, lowercase only
        ' for no-caps, with initial-cap falling to uppercase. Spaced style and any other type add
        ' a space after north/south and before east/west, as in "N 30°00'00.00" W"; full and
        ' abbreviated add no spaces.
        Select Case angDirection

            Case AeccDirectionType.aeccDirectionFull
                Select Case angCap
                    Case AeccCapitalizationType.aeccNoCaps
                        sNorth = allsNorth
                        sWest = allsWest
                        sSouth = allsSouth
                        sEast = allsEast
                    Case AeccCapitalizationType.aeccInitialCap
                        sNorth = allsNorth2
                        sWest = allsWest2
                        sSouth = allsSouth2
                        sEast = allsEast2
                    Case Else
                        sNorth = allsNorthCaps
                        sWest = allsWestCaps
                        sSouth = allsSouthCaps
                        sEast = allsEastCaps
                End Select

            Case AeccDirectionType.aeccDirectionAbbr
                Select Case angCap
                    Case AeccCapitalizationType.aeccNoCaps
                        sNorth = sNorthAbbr
                        sWest = sWestAbbr
                        sSouth = sSouthAbbr
                        sEast = sEastAbbr
                    Case Else
                        sNorth = sNorthAbbr2
                        sWest = sWestAbbr2
                        sSouth = sSouthAbbr2
                        sEast = sEastAbbr2
                End Select

            Case AeccDirectionType.aeccDirectionSpaced
                Select Case angCap
                    Case AeccCapitalizationType.aeccNoCaps
                        sNorth = allsNorth & " "
                        sWest = " " & allsWest
                        sSouth = allsSouth & " "
                        sEast = " " & allsEast
                    Case AeccCapitalizationType.aeccInitialCap
                        sNorth = allsNorth2 & " "
                        sWest = " " & allsWest2
                        sSouth = allsSouth2 & " "
                        sEast = " " & allsEast2
                    Case Else
                        sNorth = allsNorthCaps & " "
                        sWest = " " & allsWestCaps
                        sSouth = allsSouthCaps & " "
                        sEast = " " & allsEastCaps
                End Select

            Case Else
                Select Case angCap
                    Case AeccCapitalizationType.aeccNoCaps
                        sNorth = sNorthAbbr & " "
                        sWest = " " & sWestAbbr
                        sSouth = sSouthAbbr & " "
                        sEast = " " & sEastAbbr
                    Case Else
                        sNorth = sNorthAbbr2 & " "
                        sWest = " " & sWestAbbr2
                        sSouth = sSouthAbbr2 & " "
                        sEast = " " & sEastAbbr2
                End Select

        End Select

    End Sub
End Class
