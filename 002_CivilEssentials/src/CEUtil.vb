Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class CEUtil

#Region "Properties"
    ''' <summary>
    ''' Dictionary name for saving Civil Essential extension. Will create if not exist
    ''' </summary>
    Private Shared dictCEName As String = "CivilEssential"

    ''' <summary>
    ''' Dictionary Key to retrive profile vertical exaggeration saved to drawing
    ''' </summary>
    Private Shared dictProfileVertEx As String = "CE_ProfileVertEx"

    ''' <summary>
    ''' Dictionary key to retrive Drawing Scale
    ''' </summary>
    Private Shared dictDrawingScale As String = "CE_DrawingScale"

    ''' <summary>
    ''' Vertical Exaggeration of Profile View. Read from drawing dictionary
    ''' </summary>
    Public Shared Property ProfileVertEx As Double
        Get
            Dim b As Boolean = True
            '1# Read dictionary
            Dim rb As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictProfileVertEx)
            '2# Check if empty
            Dim values() As TypedValue = Nothing
            If rb Is Nothing Then
                b = False
            Else
                values = rb.AsArray
                If values.Length = 0 Then b = False
            End If
            '3# Return
            If b Then
                ' The first TypedValue of the stored entry is the value. -1 tells callers that
                ' nothing has been saved in this drawing.
                Return CType(values(0).Value, Double)
            Else
                Return -1
            End If
        End Get

        Set(value As Double)
            ' Writes to the same dictionary and key that the getter reads.
            Util.Write_To_Dictionary(dictCEName, dictProfileVertEx, "double", value)
        End Set
    End Property

    ''' <summary>
    ''' Drawing scale is kept in the same named dictionary as ProfileVertEx. The getter returns -1
    ''' when no entry or an empty entry exists.
    ''' </summary>
    Public Shared Property DrawingScale As Double
        Get
            Dim b As Boolean = True
            '1# Read dictionary
            Dim rb As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictDrawingScale)
            '2# Check if empty
            Dim values() As TypedValue = Nothing
            If rb Is Nothing Then
                b = False
            Else
                values = rb.AsArray
                If values.Length = 0 Then b = False
            End If
            '3# Return
            If b Then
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
    ''' This value is shared by all open drawings and is never taken from the drawing's unit
    ''' settings. AddPlus uses it for both decimal places and zero padding.
    ''' </summary>
    Private Shared _DecPlace As Integer = 2
    ''' <summary>
    ''' example = 00 for "##+##"
    ''' default = 2. Only used on station, like "00+000.00". Not updated automatically to Drawing Unit Setting
    ''' </summary>
    Public Shared Property DecPlace As Integer
        Get
            Return _DecPlace
        End Get
        Set(value As Integer)
            _DecPlace = value
        End Set
    End Property

    ''' <summary>
    ''' Check and return Elevation Precision from Civil Ambient Settings
    ''' Notice: not the same as Elevation precision in Property Settings
    ''' </summary>
    Public Shared Function ElevationPrecision() As Integer
        Static elevPrecision As Integer
        ' This is read again on every call from the active document, so switching drawings is
        ' reflected.
        Dim thisDoc As UiLand.IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        elevPrecision = thisDoc.Settings.GeneralSettings.AmbientSettings.ElevationSettings.Precision.Value
        Return elevPrecision
    End Function
    ''' <summary>
    ''' Check and return Elevation Precision from Civil Ambient Settings
    ''' """Pipe""" verion
    ''' </summary>
    Public Shared Function ElevationPrecisionPipe() As Integer
        Static pipeElevPrecision As Integer
        ' PipeDoc is fetched only while it is unset, so later calls read the document that was
        ' active on the first call.
        If PipeDoc Is Nothing Then
            PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        End If
        Dim pipeSettings As Pipe.AeccPipeSettingsRoot = PipeDoc.Settings
        pipeElevPrecision = pipeSettings.PipeSettings.AmbientSettings.ElevationSettings.Precision.Value
        Return pipeElevPrecision
    End Function
    ''' <summary>
    ''' Check and return Distance Unit (e.g. ", ', ", m , ftin ect.) from Civil Ambient Settings
    ''' </summary>
    Public Shared Function DistanceUnits() As String
        ' The unit string is worked out again on every call from the active document, so switching
        ' drawings is reflected. A unit other than the five handled here leaves it empty.
        Dim unitString As String = ""
        If unitString = "" Then
            Dim thisDoc As UiLand.IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
            If thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitFoot Then
                unitString = ChrW(39)
            ElseIf thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitMeter Then
                unitString = "m"
            ElseIf thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitYard Then
                unitString = "yd"
            ElseIf thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitCentimeter Then
                unitString = "cm"
            ElseIf thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitInch Then
                unitString = "in."
            End If
        End If
        Return unitString
    End Function
    ''' <summary>
    ''' Check and return Distance Precision from Civil Ambient Settings
    ''' </summary>
    Public Shared Function DistancePrecision() As Integer
        Static distPrecision As Integer
        Dim thisDoc As UiLand.IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        distPrecision = thisDoc.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Precision.Value
        Return distPrecision
    End Function
    ''' <summary>
    ''' Check and return Slope Precision from Civil Ambient Settings
    ''' </summary>
    Public Shared Function SlopePrecision() As Integer
        Static slopePrec As Integer
        Dim thisDoc As UiLand.IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        slopePrec = thisDoc.Settings.GeneralSettings.AmbientSettings.GradeSlopeSettings.Precision.Value
        Return slopePrec
    End Function
    ''' <summary>
    ''' Check and return Slope Precision from Civil Ambient Settings
    ''' """Pipe""" version
    ''' </summary>
    Public Shared Function SlopePipePrecision() As Integer
        Static pipeSlopePrecision As Integer
        ' This reads the pipe network settings through the Civil .NET API rather than the COM
        ' ambient settings used above.
        Dim thisDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        pipeSlopePrecision = thisDoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork)().GradeSlope.Precision.Value
        Return pipeSlopePrecision
    End Function
#End Region

#Region "Text Formatting Utility"

    ''' <summary>
    ''' Add Plus to station number to return "xx+xxx.##"
    ''' </summary>
    Public Shared Function AddPlus(ByVal sta As Double) As String
        'Double may contain value like: 0.009999999776482582, Convert.ToString() returns 0.01
        'So convert to string as following:
        Dim stastr As String = Converter.DistanceToString(sta, DistanceUnitFormat.Decimal, DecPlace)
        Return AddPlus(stastr)
    End Function
    ''' <summary>
    ''' This overload behaves like the Double overload, formatting with DecPlace decimals before the
    ''' plus is added.
    ''' </summary>
    Public Shared Function AddPlus(ByVal sta As Integer) As String
        Dim stastr As String = Converter.DistanceToString(sta, DistanceUnitFormat.Decimal, DecPlace)
        Return AddPlus(stastr)
    End Function
    ''' <summary>
    ''' Add "0"s if missing terminal 0 of sta is .0
    ''' </summary>
    Public Shared Function AddPlus(ByVal sta As String) As String
        If sta Is Nothing Then Throw New ArgumentException("CEUtil.AddPlus.sta")

        ' A bare leading point gets a zero, so ".5" becomes "0.5". sta must not be empty, because
        ' Substring(0, 1) throws on an empty string.
        If sta.Substring(0, 1) = "." Then sta = String.Format("0{0}", sta)
        Dim sptsta As String() = sta.Split(CChar("."))
        If sptsta.Length = 1 Then
            sta = sptsta(0)
        Else
            ' Exactly "0" after the point is widened to DecPlace zeros, so "12.0" becomes "12.00"
            ' with the default of 2. Any other fraction is kept as written, and text after a
            ' second point is dropped.
            If sptsta(1) = "0" Then
                sta = String.Format("{0}.{1}", sptsta(0), New String("0"c, _DecPlace))
            Else
                sta = String.Format("{0}.{1}", sptsta(0), sptsta(1))
            End If
        End If
        ' Only the whole-number digits are counted, so the plus is placed relative to the decimal
        ' point.
        Dim charsInFrontOfPlus As Integer = sptsta(0).Length
        ' When the database's USERR3 is 0, the count gains one, so the plus sits two digits before
        ' the point instead of three. "45" gives "0+45" when USERR3 is 0 and "0+045" otherwise.
        ' "1234.5" gives "12+34.5" and "1+234.5" respectively.
        If HostApplicationServices.WorkingDatabase.Userr3 = 0 Then charsInFrontOfPlus += 1
        If charsInFrontOfPlus <= 3 Then
            sta = String.Format("0+{0}{1}", New String("0"c, 3 - charsInFrontOfPlus), sta)
        Else
            sta = String.Format("{0}+{1}", sta.Substring(0, charsInFrontOfPlus - 3), sta.Substring(charsInFrontOfPlus - 3))
        End If
        Return sta
    End Function
#End Region

#Region "Drawing Utility"
    ''' <summary>
    ''' Draw a simple 3dPolyline
    ''' </summary>
    ''' <remarks>
    ''' Adapted from: http://stackoverflow.com/questions/1922005/autocad-how-to-create-a-polyline
    ''' </remarks>
    Public Shared Function Draw_Polyline(ByVal p3dc As Point3dCollection) As ObjectId
        ' Nothing or an empty collection throws before any transaction starts.
        If p3dc = Nothing OrElse p3dc.Count = 0 Then Throw New ArgumentException("CEUtil.Draw_Polyline.p3dc")

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Dim id As ObjectId = ObjectId.Null
        ' Using disposes the transaction on every path. Disposing an uncommitted transaction rolls
        ' it back, so exceptions other than AutoCAD's leave the drawing unchanged as they
        ' propagate.
        Using trans
            Try
                Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForWrite, False), BlockTable)
                ' The target is always model space, whichever layout is current.
                Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False), BlockTableRecord)
                Dim polyline As New Polyline3d(Poly3dType.SimplePoly, p3dc, False)
                polyline.SetDatabaseDefaults()
                id = btr.AppendEntity(polyline)
                ' This must follow AppendEntity so that the transaction closes the new entity when
                ' it commits.
                trans.AddNewlyCreatedDBObject(polyline, True)
                trans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD error nothing is added, the error goes to ddebug and ObjectId.Null
                ' is returned, so callers should check IsNull.
                trans.Abort()
                ddebug(1, "CEUtil.Draw_Polyline", ex)
            End Try
        End Using
        Return id
    End Function


    ''' <summary>
    ''' Build an MText at a specific Point3d in model space.
    ''' </summary>
    Public Shared Function Draw_MText(ByVal pt As Point3d, ByVal textString As String) As ObjectId
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Dim id As ObjectId = ObjectId.Null
        Using trans
            Try
                Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForWrite, False), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False), BlockTableRecord)
                Dim mtext As MText = New MText()
                mtext.SetDatabaseDefaults()
                mtext.Location = pt
                mtext.Contents = textString
                ' The height is fixed at 1.0 drawing units and is not scaled by DrawingScale.
                mtext.TextHeight = 1.0
                id = btr.AppendEntity(mtext)
                trans.AddNewlyCreatedDBObject(mtext, True)
                trans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                trans.Abort()
                ddebug(1, "CEUtil.Draw_MText", ex)
            End Try
        End Using
        Return id
    End Function
#End Region

#Region "Coordinate"
    Public Shared Function Distance2D(ByVal p1 As Land.IAeccPoint3d,
                                         ByVal p2 As Land.IAeccPoint3d) As Double
        ' This is plan distance only, and Z is ignored. Points (0,0,5) and (3,4,0) are 5 apart.
        Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function
    Public Shared Function Distance2D(ByVal p1 As Land.IAeccPoint3d,
                                         ByVal p2 As Point3d) As Double
        Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function

    ''' <summary>
    ''' Given angle in radian. Return Formatted Direciton according to settings
    ''' </summary>
    ''' <remarks>Adaptet from AeccDocument.cpp file</remarks>
    Public Shared Function FormatDirection(
    ByVal dRadAng As Double,
    Optional ByVal angUnit As Land.AeccAngleUnitType = Land.AeccAngleUnitType.aeccAngleUnitDegree, '0
    Optional ByVal angPrec As Integer = 6, ' externally set
    Optional ByVal angRounding As Land.AeccRoundingType = Land.AeccRoundingType.aeccRoundingNormal, '0
    Optional ByVal angFormat As Land.AeccFormatType = Land.AeccFormatType.aeccFormatDegreeMinuteSecond, '2
    Optional ByVal angDirection As Land.AeccDirectionType = Land.AeccDirectionType.aeccDirectionShortName, '0
    Optional ByVal angCap As Land.AeccCapitalizationType = Land.AeccCapitalizationType.aeccCapitalizationUpperCase, '1
    Optional ByVal angSign As Land.AeccSignType = Land.AeccSignType.aeccSignNegative, ' externally set
    Optional ByVal angMeasType As Land.AeccMeasurementType = Land.AeccMeasurementType.aeccMeasurementBearings, '0
    Optional ByVal angBearQuand As Land.AeccBearingQuadrantType = Land.AeccBearingQuadrantType.aeccBearingQuadrantNorthEast '0
    ) As String '0
        ' Normalises the input to the range 0 to 2π, measured counterclockwise from east, so the
        ' bearing branches below cover every finite angle. With the defaults, 30 degrees (π/6)
        ' prints as N60°00'00.00"E.
        dRadAng = AdjustAngle2PI(dRadAng)      'remove any redundancy
        ' From here on dRadAng holds degrees, not radians.
        dRadAng = dRadAng * 180 / Math.PI

        Dim pcNS As String = ""       'char pointer to the char for north or south
        Dim pcEW As String = ""       'char pointer to the char for east or west
        Dim cNorth As String = ""    'north char
        Dim cSouth As String = ""    'south char
        Dim cEast As String = ""     'east char
        Dim cWest As String = ""     'west char
        ' The spaced direction styles already carry their own spaces, so the final concatenation
        ' adds none.
        getDirectionName(angDirection, angCap, cNorth, cSouth, cEast, cWest)

        ' the original angle should be regular standard
        ' convert it according to different measurement type
        Select Case angMeasType
            Case Land.AeccMeasurementType.aeccMeasurementBearings

                ' angle is from 0 to 360
                If dRadAng >= 0 And dRadAng <= 90 Then
                    dRadAng = 90 - dRadAng
                    pcNS = cNorth
                    pcEW = cEast

                ElseIf dRadAng > 90 And dRadAng <= 180 Then
                    dRadAng = dRadAng - 90
                    pcNS = cNorth
                    pcEW = cWest

                ElseIf dRadAng > 180 And dRadAng < 270 Then

                    dRadAng = 270 - dRadAng
                    pcNS = cSouth
                    pcEW = cWest

                ElseIf dRadAng >= 270 And dRadAng <= 360 Then

                    dRadAng = dRadAng - 270
                    pcNS = cSouth
                    pcEW = cEast

                Else
                    ' Only NaN input reaches this branch, because AdjustAngle2PI keeps finite
                    ' angles within 0 to 360 here.
                    System.Diagnostics.Debug.Assert(False, "dRadAng should be in range 0~360")
                End If

            Case Land.AeccMeasurementType.aeccMeasurementNorthAzimuth

                ' This is an azimuth measured clockwise from north. East (0) gives 90 and north
                ' (90) gives 360, which wraps to 0, so results lie in [0, 360).
                dRadAng = 450 - dRadAng
                If dRadAng >= 360 Then dRadAng = dRadAng - 360
                pcNS = "N "

            Case Land.AeccMeasurementType.aeccMeasurementSouthAzimuth

                ' This is an azimuth measured clockwise from south. West (180) gives 90, and south
                ' (270) gives 0, which is turned into 360, so results lie in (0, 360].
                dRadAng = 270 - dRadAng
                If dRadAng <= 0 Then dRadAng = dRadAng + 360
                pcNS = "S "

        End Select

        Dim sBuf As String = "" 'string for the number only.
        ' convert the angle to different angle units
        Select Case angUnit
            Case Land.AeccAngleUnitType.aeccAngleUnitDegree

                ' Only degrees honour angFormat. Grads and radians below are always printed as
                ' decimals.
                If angFormat = Land.AeccFormatType.aeccFormatDecimal Then
                    sBuf = RoundVal(dRadAng, angPrec, angRounding)
                Else
                    sBuf = formatDMS(dRadAng, angPrec, angRounding, angFormat)
                End If

                Select Case angFormat
                    Case Land.AeccFormatType.aeccFormatDecimal
                        pcEW = pcEW


                    Case Land.AeccFormatType.aeccFormatDecimalDegreeMinuteSecond
                        pcEW = pcEW

                End Select

                Exit Select

            Case Land.AeccAngleUnitType.aeccAngleUnitGrad
                ' The conversion works from the reduced degree value, so bearings and azimuths
                ' apply in grads too. 90 degrees becomes 100 grads.
                dRadAng = dRadAng * 400 / 360

                sBuf = RoundVal(dRadAng, angPrec, angRounding)
                pcEW = pcEW

            Case Land.AeccAngleUnitType.aeccAngleUnitRadian
                ' 90 degrees becomes π/2, which prints as 1.570796 at precision 6.
                dRadAng = dRadAng * Math.PI / 180

                sBuf = RoundVal(dRadAng, angPrec, angRounding)
                pcEW = pcEW


        End Select

        ' assemble the string
        Return pcNS & sBuf & pcEW

    End Function


    '
    '/****************************************************************************\
    '*
    '*  FUNCTION: formatDMS
    '*  INPUTS:   value          - the value to be formatted
    '*            prec           - the precision
    '*            rounding       - the rounding method
    '*            formatType     - the DMS format type
    '*
    '*  RESULTS:  the formatted string
    '*
    '*  PURPOSE:  format the value into d-00'00" or d.00000 or ddd-00'00.00"
    '*            or d-00 00' 00.00 or dms or ddms depending on the formatType 
    '*            passed in. If the value is not big enough to satisfy the
    '*            format requirement, return ""
    '*
    '\****************************************************************************/
    Private Shared Function formatDMS(ByVal value As Double,
                                         ByVal prec As Integer,
                                         ByVal rounding As Land.AeccRoundingType,
                                         ByVal formatType As Land.AeccFormatType
    ) As String
        Dim str As String = ""
        Dim ptString As String = ""
        Dim minString As String = ""
        Dim secString As String = ""
        ' get the differnt format strings
        Select Case formatType
            Case Land.AeccFormatType.aeccFormatDecimalDegreeMinuteSecond
                ptString = "."
                Exit Select
            Case Land.AeccFormatType.aeccFormatDegreeMinuteSecond
                ptString = Chr(176)
                minString = "'"
                secString = """"
                Exit Select
            Case Land.AeccFormatType.aeccFormatDegreeMinuteSecondSpaced
                ptString = Chr(176) & " "
                minString = "' "
                secString = """"
                Exit Select
        End Select

        ' if this is the DMS type, convert the value to DMS format
        ' assemble the string

        Dim dg As String = ""
        Dim mn As String = ""
        Dim sc As String = ""
        ' Only the parts that formatDMSStrings fills are appended, so a low precision drops
        ' seconds or minutes together with their marks.
        formatDMSStrings(value, prec, rounding, dg, mn, sc)

        If dg <> "" Then str &= dg & ptString
        If mn <> "" Then str &= mn & minString
        If sc <> "" Then str &= sc & secString

        Return str
    End Function

    '/****************************************************************************\
    '*
    '*  FUNCTION: formatDMSStrings
    '*  INPUTS:   dVal             - the value to be formatted
    '*                               (angle value in degrees)
    '*            prec             - the precision (12 - 12345.6789 dd00.00)
    '*            rounding         - the rounding method
    '*            degString        - (output) The string representing degrees
    '*            minString        - (output) The string representing minutes
    '*            secString        - (output) The string representing seconds
    '*
    '*  RESULTS:  void
    '*
    '*  PURPOSE:  Format the angle into separate degrees, minutes, and seconds
    '*            according to the precision and rounding methods.
    '*            This method will not set units on the strings.
    '*
    '\****************************************************************************/
    Private Shared Sub formatDMSStrings(ByVal angelInDegree As Double,
                                        ByVal prec As Integer,
                                        ByVal rounding As Land.AeccRoundingType,
                                        ByRef degString As String,
                                        ByRef minString As String,
                                        ByRef secString As String)

        Dim remainingPrec As Integer = 0
        ' convert the roundingFactor
        Dim roundingFactor As Integer = calcDMSRoundingFactor(prec, remainingPrec)

        ' Rounding happens in those units. At precision 6, 12.5 degrees becomes 45000.00 seconds
        ' before it is split.
        Dim converted As Double = RoundDouble(angelInDegree * roundingFactor, remainingPrec, rounding)

        ' This keeps the fractional seconds. It is zero whenever remainingPrec is 0, because
        ' converted is then a whole number.
        Dim remainder As Object = converted - Math.Floor(converted)
        ' if our precision is 8 there is overflow unless we handle it
        prec = prec - remainingPrec
        Debug.Assert(prec <= 4)
        ' Odd precisions counted tens of minutes or tens of seconds. Multiplying by 10 turns them
        ' into minutes or seconds and makes prec even, so prec / 2 below is exact. At precision 1,
        ' 12.5 degrees gives 75, then 750 minutes, which prints as 12°30'.
        If prec = 1 Or prec = 3 Then
            prec += 1
            converted *= 10.0
        End If

        'adjust prec to be the number 60(min) /60(sec)  subdivisions as a value of 1-4
        Dim DMS(0 To 2) As Double
        DMS(0) = Double.NaN : DMS(1) = Double.NaN : DMS(2) = Double.NaN
        Dim firstPass As Double = converted
        ' 4 digits -> don't calc degrees, assemble minutes and seconds
        ' 3 digits -> don't calc degrees, assemble minutes and seconds
        ' 2 digits -> don't calculate degrees or minutes
        ' 1 digit  -> calculate degrees, minutes, and seconds

        Dim Dec As Integer = CInt(prec / 2)
        ' Dec is 0, 1 or 2, giving degrees only, degrees and minutes, or all three. Slots the loop
        ' does not reach stay NaN and produce no string. 45000 seconds splits as 12 x 3600, then
        ' 30 x 60, then 0.
        For i As Integer = 0 To Dec
            Dim DecPwr As Integer = CInt(60 ^ (Dec - i))
            'Per Dec 1,2,3 for a total of 0 thru 2 index of DMS
            'For dec= 1 i = 0:1:2 * DecPwr = 60^(1-0):60^(1-1):60^(1-2)
            '             = 60^(1):60^(0):60(-1) = 60:1:.1666 =minutes:Degrees :ignored
            DMS(i) = Math.Floor(firstPass / DecPwr)
            firstPass -= DMS(i) * DecPwr
        Next

        If Not Double.IsNaN(DMS(0)) Then degString = DMS(0).ToString("0")
        If Not Double.IsNaN(DMS(1)) Then minString = DMS(1).ToString("00")
        If Not Double.IsNaN(DMS(2)) Then
            ' add more 0's to the rounding factor so
            ' it will have the correct number of decimal places
            Dim sDP As String = ""
            For i As Integer = 1 To remainingPrec
                sDP &= "0"
            Next
            ' Whole seconds plus the fraction kept aside earlier, printed with remainingPrec
            ' decimals. 5.25 seconds at precision 6 prints as 05.25.
            Dim dblVal As Double = DMS(2) + remainder
            secString = dblVal.ToString("00." & sDP)
        End If
    End Sub

    '
    '/****************************************************************************\
    '*
    '*  FUNCTION: calcDMSRoundingFactor
    '*  INPUTS:   prec              - the precision
    '*            remainingPrec     - (output) the remaining precision
    '*
    '*  RESULTS:  the rounding factor
    '*
    '*  PURPOSE:  calculate the rouding factor; if prec value is more than 4,
    '*            set the rounding fator according to the remainingPrec
    '*
    '\****************************************************************************/

    Private Shared Function calcDMSRoundingFactor(ByVal prec As Integer, ByRef remainingPrec As Integer) As Integer
        Debug.Assert(prec >= 0 And prec <= 8)

        ' These are units per degree: 1 degree, 6 tens of minutes, 60 minutes, 360 tens of seconds
        ' and 3600 seconds. Any precision beyond 4 becomes decimal places on the seconds.
        Dim factor As Integer() = New Integer() {1, 6, 60, 360, 3600}

        Dim roundingFactor As Integer = 1

        If prec <= 4 Then
            remainingPrec = 0
            roundingFactor = factor(prec)

        Else
            remainingPrec = prec - 4
            roundingFactor = factor(4)
        End If

        Return roundingFactor
    End Function

    ''' <summary>
    ''' This function takes an angle in raw radians, and adjusts it so that it is between 0 and 2PI
    ''' </summary>
    ''' <param name="rawAngle"></param>
    ''' <returns>A modified angle that is between 0 and 2 PI</returns>
    Public Shared Function AdjustAngle2PI(ByVal rawAngle As Double) As Double
        ' Angles within 1e-8 below 2π are wrapped as well, so 2π minus 1e-9 lands near 0 and is
        ' then snapped to exactly 0. Finite input always ends in [0, 2π).
        While rawAngle >= (2 * Math.PI) Or ((2 * Math.PI) - rawAngle) <= 0.00000001
            rawAngle -= (2 * Math.PI)
        End While
        ' Negatives within 1e-8 of zero are left for the snap below instead of being wrapped to
        ' nearly 2π. -π/2 becomes 3π/2.
        While rawAngle < 0 And (0 - rawAngle) > 0.00000001
            rawAngle += (2 * Math.PI)
        End While
        If Math.Abs(0 - rawAngle) <= 0.00000001 Then
            rawAngle = 0.0
        End If
        Return rawAngle
    End Function

    '
    '/****************************************************************************\
    ';* FUNCTION: RoundVal
    ';* INPUTS:   value     - the value to be rounded
    ';*           prec      - the precision
    ';*           roundTyp  - the round type. Default is aeccRoundingNormal
    ';*
    ';* RESULTS:  the rounded string. 
    ';*
    ';* PURPOSE:  round the value to the specific prec based on the rounding  
    ';*           type 
    ';*
    ';\****************************************************************************/

    Public Shared Function RoundVal(ByVal value As Double,
                                    ByVal prec As Integer,
                                    Optional ByVal roundType As Land.AeccRoundingType =
                                        Land.AeccRoundingType.aeccRoundingNormal
                                    ) As String
        ' get the rounded value;

        Dim rvalue As Double = RoundDouble(value, prec, roundType)

        ' assign to the string
        Dim strformat As String = "N" & prec.ToString

        ' The "N" format adds the current culture's group separators, so 1234.5 at prec 2 prints
        ' as 1,234.50 under an English culture.
        Return rvalue.ToString(strformat)
    End Function

    '
    '/****************************************************************************\
    ';* FUNCTION: RoundDouble
    '*  INPUTS:   value     - the value to be rounded
    '*            prec      - the precision
    '*            roundType - the round type. Default is aeccRoundingNormal
    '*
    '*  RESULTS:  the rounded value
    '*
    '*  PURPOSE:  round the value to the specific prec based on the rounding 
    '*            type 
    '*
    '\****************************************************************************/

    ''' <summary>
    ''' Round value to precision prec
    ''' </summary>
    ''' <param name="prec">Between 0~8</param>
    Public Shared Function RoundDouble(ByVal value As Double,
        ByVal prec As Integer,
        Optional ByVal roundType As Land.AeccRoundingType =
            Land.AeccRoundingType.aeccRoundingNormal) As Double
        Debug.Assert(prec >= 0 And prec <= 8)

        ' roundPrec = 1 * 10^prec and MAX = 99999999

        Dim roundPrec As Double = 1 * (10 ^ prec)
        Dim roundVal As Double = value * roundPrec

        Dim tmpAbs As Double = 0
        Dim tmpSign As Double = 0
        tmpAbs = Math.Abs(roundVal)
        tmpSign = Math.Sign(roundVal)

        ' Any other roundType returns the value without rounding.
        Select Case roundType
            Case Land.AeccRoundingType.aeccRoundingNormal

                ' Halves round away from zero on the magnitude. At prec 1, 1.25 gives 1.3 and
                ' -1.25 gives -1.3.
                roundVal = tmpSign * Math.Floor(tmpAbs + 0.5)

            Case Land.AeccRoundingType.aeccRoundingUp

                ' Up rounds the magnitude away from zero. At prec 1, -1.21 gives -1.3.
                roundVal = tmpSign * Math.Ceiling(tmpAbs)

            Case Land.AeccRoundingType.aeccRoundingTruncate

                ' Truncate drops digits toward zero. At prec 1, -1.29 gives -1.2.
                roundVal = tmpSign * Math.Floor(tmpAbs)

        End Select

        Return roundVal / roundPrec

    End Function

    '
    '/****************************************************************************\
    ';* FUNCTION: getDirectionName
    ';*
    ';* INPUTS:   angDirection  - the direction type
    ';*           angCap        - the captilization type
    ';*           sNorth        - north char
    ';*           sSouth        - south char
    ';*           sEast         - east char
    ';*           sWest         - west char
    ';*
    ';* RESULTS:  void 
    ';*
    ';* PURPOSE:  get the direction characters based on different direction and 
    ';*           captilization types
    ';*
    ';\****************************************************************************/
    '
    Private Shared Sub getDirectionName(ByVal angDirection As Land.AeccDirectionType,
                                           ByVal angCap As Land.AeccCapitalizationType,
                                           ByRef sNorth As String, ByRef sSouth As String, ByRef sEast As String, ByRef sWest As String)
        Dim lNorth As String = "north"
        Dim lNorthUp As String = "NORTH"
        Dim lNorth2 As String = "North"
        Dim lWest As String = "west"
        Dim lWestUp As String = "WEST"
        Dim lWest2 As String = "West"
        Dim lSouth As String = "south"
        Dim lSouthUp As String = "SOUTH"
        Dim lSouth2 As String = "South"
        Dim lEast As String = "east"
        Dim lEastUp As String = "EAST"
        Dim lEast2 As String = "East"
        Dim sNorth1 As String = "n"
        Dim sNorth1_2 As String = "N"
        Dim sWest1 As String = "w"
        Dim sWest1_2 As String = "W"
        Dim sSouth1 As String = "s"
        Dim sSouth1_2 As String = "S"
        Dim sEast1 As String = "e"
        Dim sEast1_2 As String = "E"

        ' switch through the cases of direction and caps
        Dim angCap_2 As Land.AeccCapitalizationType

        ' long
        Select Case angDirection


            Case Land.AeccDirectionType.aeccDirectionLongName
                Select Case angCap

                    ' lower
                    Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
                        sNorth = lNorth
                        sWest = lWest
                        sSouth = lSouth
                        sEast = lEast

                        ' caps
                        Exit Select
                    Case Land.AeccCapitalizationType.aeccCapitalizationTitleCaps
                        sNorth = lNorth2
                        sWest = lWest2
                        sSouth = lSouth2
                        sEast = lEast2

                        ' upper
                        Exit Select
                    ' Upper case and any other capitalisation value fall through to this branch.
                    Case Else
                        sNorth = lNorthUp
                        sWest = lWestUp
                        sSouth = lSouthUp
                        sEast = lEastUp
                        Exit Select
                End Select
                Exit Select


            ' short
            Case Land.AeccDirectionType.aeccDirectionShortName

                angCap_2 = angCap
                ' Short names have no title case, so anything other than lower case gives
                ' capitals.
                Select Case angCap_2


                    ' lower
                    Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
                        sNorth = sNorth1
                        sWest = sWest1
                        sSouth = sSouth1
                        sEast = sEast1

                        ' captialize
                        Exit Select
                    Case Else
                        sNorth = sNorth1_2
                        sWest = sWest1_2
                        sSouth = sSouth1_2
                        sEast = sEast1_2
                        Exit Select
                End Select
                Exit Select


            ' long spaced
            Case Land.AeccDirectionType.aeccDirectionLongNameSpaced

                Select Case angCap

                    ' lower
                    Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
                        ' The space goes after N/S and before E/W, so the assembled text reads
                        ' "north 30... east".
                        sNorth = lNorth + " "
                        sWest = " " + lWest
                        sSouth = lSouth + " "
                        sEast = " " + lEast

                        ' captial
                        Exit Select
                    Case Land.AeccCapitalizationType.aeccCapitalizationTitleCaps
                        sNorth = lNorth2 + " "
                        sWest = " " + lWest2
                        sSouth = lSouth2 + " "
                        sEast = " " + lEast2

                        ' upper
                        Exit Select
                    Case Else
                        sNorth = lNorthUp + " "
                        sWest = " " + lWestUp
                        sSouth = lSouthUp + " "
                        sEast = " " + lEastUp
                        Exit Select
                End Select
                Exit Select
            ' Any other direction type is treated as short spaced, for example "N 60°00'00.00" E".
            Case Else

                ' short spaced
                angCap_2 = angCap
                Select Case angCap_2


                    ' lower
                    Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
                        sNorth = sNorth1 + " "
                        sWest = " " + sWest1
                        sSouth = sSouth1 + " "
                        sEast = " " + sEast1

                        ' caps
                        Exit Select
                    Case Else
                        sNorth = sNorth1_2 + " "
                        sWest = " " + sWest1_2
                        sSouth = sSouth1_2 + " "
                        sEast = " " + sEast1_2
                        Exit Select
                End Select
                Exit Select
        End Select

    End Sub
#End Region

End Class
