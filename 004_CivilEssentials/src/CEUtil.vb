' Collects shared helpers for Civil 3D commands. They cover two settings stored in a named drawing
' dictionary, precision and unit lookups from the active document, station text with a plus sign,
' 3D polyline and MText creation in model space, plan distances and direction text.
' FormatDirection drives a chain of helpers: AdjustAngle2PI normalises the angle and
' getDirectionName picks the quadrant words. Then formatDMS with formatDMSStrings and
' calcDMSRoundingFactor, or RoundVal with RoundDouble, builds the number. DecPlace is process-wide
' state read by every AddPlus overload, and Option Compare Text makes the string equality tests
' here case-insensitive.
Option Compare Text

Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices

Public Class CEUtil
	''' <summary>
	''' Name of the drawing dictionary that holds both persisted settings; the next two fields are
	''' the entry keys inside it.
	''' </summary>
	Private Shared dictCEName As String = "CivilEssential"
	Private Shared dictProfileVertEx As String = "CE_ProfileVertEx"
	Private Shared dictDrawingScale As String = "CE_DrawingScale"
	''' <summary>
	''' Decimal places used by AddPlus, starting at 2; unlike the two dictionary-backed properties
	''' it lives only in memory.
	''' </summary>
	Private Shared _DecPlace As Integer = 2

	''' <summary>
	''' Reads the first stored value as a Double. -1.0 means the entry is missing or holds no
	''' values, so callers must treat negatives as unset. The setter stores the value tagged as a
	''' double.
	''' </summary>
	Public Shared Property ProfileVertEx As Double
		Get
			Dim flag As Boolean = True
			Dim resultBuffer As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictProfileVertEx)
			Dim array As TypedValue() = Nothing
			If resultBuffer Is Nothing Then
				flag = False
			Else
				array = resultBuffer.AsArray()
				If array.Length = 0 Then
					flag = False
				End If
			End If

			If flag Then
				Return CDbl(array(0).Value)
			End If

			Return -1.0
		End Get

		Set(value As Double)
			Util.Write_To_Dictionary(dictCEName, dictProfileVertEx, "double", value)
		End Set
	End Property


	''' <summary>
	''' Same storage pattern as ProfileVertEx under its own key, returning -1.0 when nothing is
	''' stored.
	''' </summary>
	Public Shared Property DrawingScale As Double
		Get
			Dim flag As Boolean = True
			Dim resultBuffer As ResultBuffer = Util.Read_From_Dictionary(dictCEName, dictDrawingScale)
			Dim array As TypedValue() = Nothing
			If resultBuffer Is Nothing Then
				flag = False
			Else
				array = resultBuffer.AsArray()
				If array.Length = 0 Then
					flag = False
				End If
			End If

			If flag Then
				Return CDbl(array(0).Value)
			End If

			Return -1.0
		End Get

		Set(value As Double)
			Util.Write_To_Dictionary(dictCEName, dictDrawingScale, "double", value)
		End Set
	End Property

	Public Shared Property DecPlace As Integer
		Get
			Return _DecPlace
		End Get

		Set(value As Integer)
			_DecPlace = value
		End Set
	End Property

	Public Shared Function ElevationPrecision() As Integer
		' The Static local is overwritten on every call, so nothing is cached and the precision
		' comes from the document active at call time.
		Static num As Integer
		num = DirectCast(ceApp.AeccCOMApp.ActiveDocument, UiLand.IAeccDocument).Settings.GeneralSettings.AmbientSettings.ElevationSettings.Precision.Value
		Return num
	End Function

	Public Shared Function ElevationPrecisionPipe() As Integer
		Static num As Integer
		' The pipe document is fetched only while the shared field is empty; once set, it is
		' reused on later calls instead of being re-read from the active document.
		If qM_PickAndConvert.PipeDoc Is Nothing Then
			qM_PickAndConvert.PipeDoc = DirectCast(ceApp.PipeCOMApp.ActiveDocument, UiPipe.IAeccPipeDocument)
		End If

		num = DirectCast(qM_PickAndConvert.PipeDoc.Settings, Pipe.AeccPipeSettingsRoot).PipeSettings.AmbientSettings.ElevationSettings.Precision.Value
		Return num
	End Function

	''' <summary>
	''' The suffix is read again on every call from the active document, so unit changes and
	''' other documents are seen. An unrecognised unit leaves it empty.
	''' </summary>
	Public Shared Function DistanceUnits() As String
		Dim text As String = ""

		If text = "" Then
			Dim aeccDocument As UiLand.IAeccDocument = DirectCast(ceApp.AeccCOMApp.ActiveDocument, UiLand.IAeccDocument)
			If aeccDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitFoot Then
				text = "'"
			ElseIf aeccDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitMeter Then
				text = "m"
			ElseIf aeccDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitYard Then
				text = "yd"
			ElseIf aeccDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitCentimeter Then
				text = "cm"
			ElseIf aeccDocument.Settings.GeneralSettings.AmbientSettings.DistanceSettings.Unit.Value = Land.AeccCoordinateUnitType.aeccCoordinateUnitInch Then
				text = "in."
			End If
		End If

		Return text
	End Function

	Public Shared Function DistancePrecision() As Integer
		Static num As Integer
		num = DirectCast(ceApp.AeccCOMApp.ActiveDocument, UiLand.IAeccDocument).Settings.GeneralSettings.AmbientSettings.DistanceSettings.Precision.Value
		Return num
	End Function

	Public Shared Function SlopePrecision() As Integer
		Static num As Integer
		num = DirectCast(ceApp.AeccCOMApp.ActiveDocument, UiLand.IAeccDocument).Settings.GeneralSettings.AmbientSettings.GradeSlopeSettings.Precision.Value
		Return num
	End Function

	Public Shared Function SlopePipePrecision() As Integer
		Static num As Integer
		' Unlike the other precision lookups, this one reads the pipe network settings through the
		' managed Civil API rather than the COM document.
		num = CivilApplication.ActiveDocument.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork).GradeSlope.Precision.Value
		Return num
	End Function

	''' <summary>
	''' Formats the station with DecPlace decimals through the AutoCAD converter, then hands the
	''' text to the string overload to insert the plus sign.
	''' </summary>
	Public Shared Function AddPlus(ByVal sta As Double) As String
		Return AddPlus(Converter.DistanceToString(sta, DistanceUnitFormat.Decimal, DecPlace))
	End Function

	Public Shared Function AddPlus(ByVal sta As Integer) As String
		Return AddPlus(Converter.DistanceToString(sta, DistanceUnitFormat.Decimal, DecPlace))
	End Function

	''' <summary>
	''' Turns plain station text into plus notation. With Userr3 of the working database nonzero,
	''' 1234.56 becomes 1+234.56 and 45.5 becomes 0+045.5. With Userr3 equal to zero the plus moves
	''' one digit right, so 1234.56 becomes 12+34.56 and 45.5 becomes 0+45.5.
	''' </summary>
	Public Shared Function AddPlus(ByVal sta As String) As String
		If sta Is Nothing Then
			Throw New ArgumentException("CEUtil.AddPlus.sta")
		End If

		' A bare leading point gets a zero so the integer part is never empty, e.g. .5 becomes
		' 0.5.
		If sta.Substring(0, 1) = "." Then
			sta = $"0{sta}"
		End If

		' Only the first two pieces are kept when rebuilding. A fraction of exactly 0 is widened
		' to DecPlace zeros, e.g. 12.0 with DecPlace 2 becomes 12.00.
		Dim array As String() = sta.Split("."c)
		If array.Length = 1 Then
			sta = array(0)
		Else
			If array(1) = "0" Then
				sta = $"{array(0)}.{New String("0"c, _DecPlace)}"
			Else
				sta = $"{array(0)}.{array(1)}"
			End If
		End If

		' num is the plus position counted from the left; it comes from the integer part only, so
		' the decimals never shift it.
		Dim num As Integer = array(0).Length
		If HostApplicationServices.WorkingDatabase.Userr3 = 0.0 Then
			num += 1
		End If

		' Short integer parts are padded with zeros after 0+ so three integer characters follow
		' the plus, or two when Userr3 is zero.
		If num > 3 Then
			sta = $"{sta.Substring(0, num - 3)}+{sta.Substring(num - 3)}"
		Else
			sta = $"0+{New String("0"c, 3 - num)}{sta}"
		End If

		Return sta
	End Function

	''' <summary>
	''' Adds an open simple 3D polyline through the points to model space, whichever space is
	''' current. On an AutoCAD runtime error the transaction is aborted, the error logged and
	''' ObjectId.Null returned; other exception types propagate.
	''' </summary>
	Public Shared Function Draw_Polyline(ByVal p3dc As Point3dCollection) As ObjectId
		If p3dc Is Nothing OrElse p3dc.Count = 0 Then
			Throw New ArgumentException("CEUtil.Draw_Polyline.p3dc")
		End If

		Dim workingDatabase As Database = HostApplicationServices.WorkingDatabase
		Dim transactionManager As TransactionManager = workingDatabase.TransactionManager
		Using transaction As Transaction = transactionManager.StartTransaction()
			Dim result As ObjectId = ObjectId.Null
			Try

				Dim obj As BlockTable = DirectCast(transaction.GetObject(workingDatabase.BlockTableId, OpenMode.ForWrite), BlockTable)
				Dim obj2 As BlockTableRecord = DirectCast(transaction.GetObject(obj(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
				Dim newObject As New Polyline3d(Poly3dType.SimplePoly, p3dc, False)
				newObject.SetDatabaseDefaults()
				result = obj2.AppendEntity(newObject)
				transaction.AddNewlyCreatedDBObject(newObject, True)
				transaction.Commit()
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				transaction.Abort()
				DebugProc.ddebug(1, "CEUtil.Draw_Polyline", ex)
			End Try

			Return result
		End Using
	End Function

	''' <summary>
	''' Adds MText at pt to model space, with the height forced to 1.0 after SetDatabaseDefaults.
	''' Errors are handled as in Draw_Polyline, returning ObjectId.Null.
	''' </summary>
	Public Shared Function Draw_MText(ByVal pt As Point3d, ByVal textString As String) As ObjectId
		Dim workingDatabase As Database = HostApplicationServices.WorkingDatabase
		Dim transactionManager As TransactionManager = workingDatabase.TransactionManager
		Using transaction As Transaction = transactionManager.StartTransaction()
			Dim result As ObjectId = ObjectId.Null
			Try

				Dim obj As BlockTable = DirectCast(transaction.GetObject(workingDatabase.BlockTableId, OpenMode.ForWrite), BlockTable)
				Dim obj2 As BlockTableRecord = DirectCast(transaction.GetObject(obj(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
				Dim mText As New MText()
				mText.SetDatabaseDefaults()
				mText.Location = pt
				mText.Contents = textString
				mText.TextHeight = 1.0
				result = obj2.AppendEntity(mText)
				transaction.AddNewlyCreatedDBObject(mText, True)
				transaction.Commit()
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				transaction.Abort()
				DebugProc.ddebug(1, "CEUtil.Draw_MText", ex)
			End Try

			Return result
		End Using
	End Function

	''' <summary>
	''' Plan distance: Z is ignored, so two points stacked vertically give 0.
	''' </summary>
	Public Shared Function Distance2D(ByVal p1 As Land.IAeccPoint3d, ByVal p2 As Land.IAeccPoint3d) As Double
		Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
	End Function

	''' <summary>
	''' Same plan distance, taken between a COM point and a managed Point3d.
	''' </summary>
	Public Shared Function Distance2D(ByVal p1 As Land.IAeccPoint3d, ByVal p2 As Point3d) As Double
		Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
	End Function

	''' <summary>
	''' Builds direction text from an angle in radians measured counterclockwise from the positive X
	''' axis, as the quadrant arithmetic shows. For bearings the result is the N or S word, the
	''' number, then the E or W word; azimuths get an N or S prefix with a space and no suffix. With
	''' the defaults, 30 degrees gives N60°00'00.00"E.
	''' </summary>
	Public Shared Function FormatDirection(ByVal dRadAng As Double, Optional ByVal angUnit As Land.AeccAngleUnitType = Land.AeccAngleUnitType.aeccAngleUnitDegree, Optional ByVal angPrec As Integer = 6, Optional ByVal angRounding As Land.AeccRoundingType = Land.AeccRoundingType.aeccRoundingNormal, Optional ByVal angFormat As Land.AeccFormatType = Land.AeccFormatType.aeccFormatDegreeMinuteSecond, Optional ByVal angDirection As Land.AeccDirectionType = Land.AeccDirectionType.aeccDirectionShortName, Optional ByVal angCap As Land.AeccCapitalizationType = Land.AeccCapitalizationType.aeccCapitalizationUpperCase, Optional ByVal angSign As Land.AeccSignType = Land.AeccSignType.aeccSignNegative, Optional ByVal angMeasType As Land.AeccMeasurementType = Land.AeccMeasurementType.aeccMeasurementBearings, Optional ByVal angBearQuand As Land.AeccBearingQuadrantType = Land.AeccBearingQuadrantType.aeccBearingQuadrantNorthEast) As String
		Dim result As String
		Dim text As String = ""
		Dim text2 As String = ""
		Dim sNorth As String = ""
		Dim sSouth As String = ""
		Dim sEast As String = ""
		Dim sWest As String = ""
		' Normalising first keeps the degree value between 0 and just under 360, which the
		' quadrant tests rely on.
		dRadAng = CEUtil.AdjustAngle2PI(dRadAng)
		dRadAng = dRadAng * 180.0 / Math.PI
		getDirectionName(angDirection, angCap, sNorth, sSouth, sEast, sWest)
		Select Case angMeasType
			Case Land.AeccMeasurementType.aeccMeasurementBearings
				' Quadrants: up to 90 gives N(90-a)E, up to 180 gives N(a-90)W, below 270 gives
				' S(270-a)W, and from 270 gives S(a-270)E. Examples: 135 gives N45W, 200 gives
				' S70W, 300 gives S30E.
				If dRadAng >= 0.0 And dRadAng <= 90.0 Then
					dRadAng = 90.0 - dRadAng
					text = sNorth
					text2 = sEast
				ElseIf dRadAng > 90.0 And dRadAng <= 180.0 Then
					dRadAng -= 90.0
					text = sNorth
					text2 = sWest
				ElseIf dRadAng > 180.0 And dRadAng < 270.0 Then
					dRadAng = 270.0 - dRadAng
					text = sSouth
					text2 = sWest
				ElseIf dRadAng >= 270.0 And dRadAng <= 360.0 Then
					dRadAng -= 270.0
					text = sSouth
					text2 = sEast
				End If
			Case Land.AeccMeasurementType.aeccMeasurementNorthAzimuth
				' Turns the angle into clockwise-from-north: 0 (east) becomes 90, and 90 (north)
				' gives 360, which wraps to 0.
				dRadAng = 450.0 - dRadAng
				If dRadAng >= 360.0 Then
					dRadAng -= 360.0
				End If

				text = "N "
			Case Land.AeccMeasurementType.aeccMeasurementSouthAzimuth
				' Clockwise from south: 90 (north) gives 180, and 270 (south) gives 0, which the
				' test lifts to 360.
				dRadAng = 270.0 - dRadAng
				If dRadAng <= 0.0 Then
					dRadAng += 360.0
				End If

				text = "S "
		End Select

		Dim text3 As String = ""
		Select Case angUnit
			Case Land.AeccAngleUnitType.aeccAngleUnitDegree
				' Any non-decimal format goes to the DMS builder; formats it does not recognise
				' get no separators between the parts.
				If angFormat <> Land.AeccFormatType.aeccFormatDecimal Then
					text3 = formatDMS(dRadAng, angPrec, angRounding, angFormat)
				Else
					text3 = RoundVal(dRadAng, angPrec, angRounding)
				End If

				Select Case angFormat
					Case Land.AeccFormatType.aeccFormatDecimal
						text2 = text2
					Case Land.AeccFormatType.aeccFormatDecimalDegreeMinuteSecond
						text2 = text2
				End Select
			Case Land.AeccAngleUnitType.aeccAngleUnitGrad
				' Grads and radians are converted after quadrant reduction, so a bearing shows the
				' reduced angle in the new unit.
				dRadAng = dRadAng * 400.0 / 360.0
				text3 = RoundVal(dRadAng, angPrec, angRounding)
				text2 = text2
			Case Land.AeccAngleUnitType.aeccAngleUnitRadian
				dRadAng = dRadAng * Math.PI / 180.0
				text3 = RoundVal(dRadAng, angPrec, angRounding)
				text2 = text2
		End Select

		result = text & text3 & text2
		Return result
	End Function

	''' <summary>
	''' Picks separator strings for the format and joins only the parts formatDMSStrings filled in,
	''' so a low precision drops minutes and seconds entirely. The decimal DMS form puts a point
	''' after the degrees and runs minutes and seconds together.
	''' </summary>
	Private Shared Function formatDMS(ByVal value As Double, ByVal prec As Integer, ByVal rounding As Land.AeccRoundingType, ByVal formatType As Land.AeccFormatType) As String
		Dim text As String = ""
		Dim degSym As String = ""
		Dim text2 As String = ""
		Dim text3 As String = ""
		Select Case formatType
			Case Land.AeccFormatType.aeccFormatDecimalDegreeMinuteSecond
				degSym = "."
			Case Land.AeccFormatType.aeccFormatDegreeMinuteSecond
				degSym = Chr(176)
				text2 = "'"
				text3 = """"
			Case Land.AeccFormatType.aeccFormatDegreeMinuteSecondSpaced
				degSym = Chr(176) & " "
				text2 = "' "
				text3 = """"
		End Select

		Dim degString As String = ""
		Dim minString As String = ""
		Dim secString As String = ""
		formatDMSStrings(value, prec, rounding, degString, minString, secString)
		If degString <> "" Then
			text = text & degString & degSym
		End If

		If minString <> "" Then
			text = text & minString & text2
		End If

		If secString <> "" Then
			text = text & secString & text3
		End If

		Return text
	End Function

	''' <summary>
	''' Splits degrees at prec digits: 0 gives degrees only, 1 or 2 add minutes, 3 or 4 add seconds,
	''' and each digit beyond 4 is a decimal of seconds. Rounding is applied to the total count of
	''' the finest unit before splitting, so carries propagate. For example, 59.99999 at precision 4
	''' rounds to 216000 seconds and prints 60, 00, 00.
	''' </summary>
	Private Shared Sub formatDMSStrings(ByVal angelInDegree As Double, ByVal prec As Integer, ByVal rounding As Land.AeccRoundingType, ByRef degString As String, ByRef minString As String, ByRef secString As String)
		Dim remainingPrec As Integer = 0
		Dim num As Integer = calcDMSRoundingFactor(prec, remainingPrec)
		Dim num2 As Double = RoundDouble(angelInDegree * num, remainingPrec, rounding)
		' Keeps the rounded fraction, which the floor divisions below discard, so it can be added
		' back onto the seconds; it is nonzero only when prec exceeds 4.
		Dim num3 As Object = num2 - Math.Floor(num2)
		prec -= remainingPrec
		' Odd precisions count tens of minutes or tens of seconds; scaling by 10 turns them into
		' whole units so the split below sees an even precision. E.g. 60.5 at precision 1 is 363
		' ten-minute steps, which becomes 3630 minutes.
		If prec = 1 Or prec = 3 Then
			prec += 1
			num2 *= 10.0
		End If

		Dim array As Double() = New Double(2) {Double.NaN, Double.NaN, Double.NaN}
		Dim num4 As Double = num2
		' Halving the even precision gives the last slot filled: 0 for degrees, 1 for minutes, 2
		' for seconds. Slots past it stay NaN, and their strings keep what the caller passed in.
		Dim num5 As Integer = CInt(prec / 2)
		For i As Integer = 0 To num5
			' Divisors are 60 raised to the levels still below the slot, so units are peeled off
			' largest first; 217800 seconds gives 60, then 30, then 0.
			Dim num6 As Integer = CInt(60.0 ^ (num5 - i))
			array(i) = Math.Floor(num4 / num6)
			num4 -= array(i) * num6
		Next

		If Not Double.IsNaN(array(0)) Then
			degString = array(0).ToString("0")
		End If

		If Not Double.IsNaN(array(1)) Then
			minString = array(1).ToString("00")
		End If

		If Not Double.IsNaN(array(2)) Then
			Dim text As String = ""
			For j As Integer = 1 To remainingPrec
				text &= "0"
			Next

			' Seconds get one fixed decimal for each precision digit beyond 4, e.g. two at
			' precision 6.
			Dim num7 As Double = CDbl(array(2) + num3)
			secString = num7.ToString("00." & text)
		End If
	End Sub

	''' <summary>
	''' Returns how many finest steps fit in one degree: 1, 6 (ten-minute steps), 60, 360
	''' (ten-second steps) or 3600 for precisions 0 to 4. Above 4 it stays at seconds and reports
	''' the extra digits in remainingPrec.
	''' </summary>
	Private Shared Function calcDMSRoundingFactor(ByVal prec As Integer, ByRef remainingPrec As Integer) As Integer
		Dim result As Integer
		Dim array As Integer() = New Integer(4) {1, 6, 60, 360, 3600}
		Dim num As Integer = 1
		If prec <= 4 Then
			remainingPrec = 0
			num = array(prec)
		Else
			remainingPrec = prec - 4
			num = array(4)
		End If

		result = num
		Return result
	End Function

	''' <summary>
	''' Wraps an angle in radians into the range from 0 to below 2π, snapping values within 1e-8 of
	''' 0 or of 2π to 0. Example: -π/2 becomes 3π/2, and 2π minus 1e-9 becomes 0.
	''' </summary>
	Public Shared Function AdjustAngle2PI(ByVal rawAngle As Double) As Double
		While rawAngle >= Math.PI * 2.0 Or Math.PI * 2.0 - rawAngle <= 1.0E-08
			rawAngle -= Math.PI * 2.0
		End While

		While rawAngle < 0.0 And 0.0 - rawAngle > 1.0E-08
			rawAngle += Math.PI * 2.0
		End While

		If Math.Abs(0.0 - rawAngle) <= 1.0E-08 Then
			rawAngle = 0.0
		End If

		Dim result As Double = rawAngle
		Return result
	End Function

	''' <summary>
	''' Rounds with RoundDouble, then applies the N standard format. That format pads to prec
	''' decimals and inserts the current culture's group separators, e.g. 1234.5 at precision 2
	''' prints 1,234.50 under an English culture.
	''' </summary>
	Public Shared Function RoundVal(ByVal value As Double, ByVal prec As Integer, Optional ByVal roundType As Land.AeccRoundingType = Land.AeccRoundingType.aeccRoundingNormal) As String
		Dim result As String
		Dim num As Double = RoundDouble(value, prec, roundType)
		Dim format As String = "N" & prec.ToString()
		result = num.ToString(format)
		Return result
	End Function

	''' <summary>
	''' Rounds the magnitude and restores the sign, so each mode is symmetric about zero. Normal
	''' rounds halves away from zero (-2.5 to -3 at precision 0), up moves away from zero (-2.1 to
	''' -3), and truncate moves toward zero. Any other rounding type returns the value unrounded.
	''' </summary>
	Public Shared Function RoundDouble(ByVal value As Double, ByVal prec As Integer, Optional ByVal roundType As Land.AeccRoundingType = Land.AeccRoundingType.aeccRoundingNormal) As Double
		Dim num As Double = 1.0 * 10.0 ^ prec
		Dim num2 As Double = value * num
		Dim num3 As Double = 0.0
		Dim num4 As Double = 0.0
		num3 = Math.Abs(num2)
		num4 = Math.Sign(num2)
		Select Case roundType
			Case Land.AeccRoundingType.aeccRoundingNormal
				num2 = num4 * Math.Floor(num3 + 0.5)
			Case Land.AeccRoundingType.aeccRoundingUp
				num2 = num4 * Math.Ceiling(num3)
			Case Land.AeccRoundingType.aeccRoundingTruncate
				num2 = num4 * Math.Floor(num3)
		End Select
		Return num2 / num
	End Function

	''' <summary>
	''' Supplies the four quadrant words for the chosen style, with short names falling back to
	''' upper case when title caps is asked for. Spaced styles put a space after north and south and
	''' before east and west, so a bearing reads like N 45°00'00" E.
	''' </summary>
	Private Shared Sub getDirectionName(ByVal angDirection As Land.AeccDirectionType, ByVal angCap As Land.AeccCapitalizationType, ByRef sNorth As String, ByRef sSouth As String, ByRef sEast As String, ByRef sWest As String)
		Dim text As String = "north"
		Dim text2 As String = "NORTH"
		Dim text3 As String = "North"
		Dim text4 As String = "west"
		Dim text5 As String = "WEST"
		Dim text6 As String = "West"
		Dim text7 As String = "south"
		Dim text8 As String = "SOUTH"
		Dim text9 As String = "South"
		Dim text10 As String = "east"
		Dim text11 As String = "EAST"
		Dim text12 As String = "East"
		Dim text13 As String = "n"
		Dim text14 As String = "N"
		Dim text15 As String = "w"
		Dim text16 As String = "W"
		Dim text17 As String = "s"
		Dim text18 As String = "S"
		Dim text19 As String = "e"
		Dim text20 As String = "E"
		Select Case angDirection
			Case Land.AeccDirectionType.aeccDirectionLongName
				Select Case angCap
					Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
						sNorth = text
						sWest = text4
						sSouth = text7
						sEast = text10
					Case Land.AeccCapitalizationType.aeccCapitalizationTitleCaps
						sNorth = text3
						sWest = text6
						sSouth = text9
						sEast = text12
					Case Else
						sNorth = text2
						sWest = text5
						sSouth = text8
						sEast = text11
				End Select
			Case Land.AeccDirectionType.aeccDirectionShortName
				Select Case angCap
					Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
						sNorth = text13
						sWest = text15
						sSouth = text17
						sEast = text19
					Case Else
						sNorth = text14
						sWest = text16
						sSouth = text18
						sEast = text20
				End Select
			Case Land.AeccDirectionType.aeccDirectionLongNameSpaced
				Select Case angCap
					Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
						sNorth = $"{text} "
						sWest = $" {text4}"
						sSouth = $"{text7} "
						sEast = $" {text10}"
					Case Land.AeccCapitalizationType.aeccCapitalizationTitleCaps
						sNorth = text3 & " "
						sWest = " " & text6
						sSouth = text9 & " "
						sEast = " " & text12
					Case Else
						sNorth = $"{text2} "
						sWest = $" {text5}"
						sSouth = $"{text8} "
						sEast = $" {text11}"
				End Select
			Case Else
				Select Case angCap
					Case Land.AeccCapitalizationType.aeccCapitalizationLowerCase
						sNorth = $"{text13} "
						sWest = $" {text15}"
						sSouth = $"{text17} "
						sEast = $" {text19}"
					Case Else
						sNorth = $"{text14} "
						sWest = $" {text16}"
						sSouth = $"{text18} "
						sEast = $" {text20}"
				End Select
		End Select
	End Sub
End Class
