' Wraps a Civil 3D COM point so it can be placed by station and offset along an alignment and
' sorted by station. It also adds batches of COGO points to the active drawing. An instance comes
' from an AeccPoint or from a point-number lookup. loc_sta_os must run before a station sort,
' because it fills station, offset, elevation and description, and CompareTo reads the shared
' SortOrder. The Add_Multiple_by_X_Y overloads resolve or create the label style, find or create
' the point group, add each point, then fold every new number into the group's include-numbers
' string through AddPointNumberToRange and write it back once.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Geometry

Partial Public Class cePoint
	Inherits Object
	Implements IComparable

	Private _Name As String : Public ReadOnly Property Name As String
		Get
			Return _Name
		End Get
	End Property
	Private _COMPoint As AeccPoint : Public ReadOnly Property COMPoint As AeccPoint
		Get
			Return _COMPoint
		End Get
	End Property
	Private _station As Double : Public ReadOnly Property station As Double
		Get
			Return _station
		End Get
	End Property
	Private _offset As Double : Public ReadOnly Property offset As Double
		Get
			Return _offset
		End Get
	End Property
	Private _elevation As Double : Public ReadOnly Property elevation As Double
		Get
			Return _elevation
		End Get
	End Property
	Private _description As String : Public ReadOnly Property description As String
		Get
			Return _description
		End Get
	End Property
	Private _pt As Point3d
	''' <summary>
	''' Shared by every call of the Add_Multiple_by_X_Y overloads; once set, the point-group failure
	''' message box is not shown again.
	''' </summary>
	Private Shared WarningMessageDisplayed As Boolean

	Public Enum SortOrderType
		StationASC
		StationDESC
	End Enum
	''' <summary>
	''' Read by CompareTo on every comparison, so it must be set before a sort and applies to all
	''' instances at once.
	''' </summary>
	Private Shared _SortOrder As SortOrderType : Public Shared Property SortOrder As SortOrderType
		Get
			Return _SortOrder
		End Get
		Set(ByVal value As SortOrderType)
			_SortOrder = value
		End Set
	End Property

	''' <summary>
	''' Keeps only the COM point and its name; station, offset, elevation and description stay at
	''' zero or Nothing until loc_sta_os runs.
	''' </summary>
	Public Sub New(ByVal myPoint As AeccPoint)
		_COMPoint = myPoint
		_Name = _COMPoint.Name

	End Sub
	''' <summary>
	''' Get the cePoint from point number
	''' </summary>
	''' <param name="myPointNo"> Point Number To Find</param>
	''' <remarks>Find may fail because of lock on point</remarks>
	Public Sub New(ByVal myPointNo As Integer)
		' Looks the number up in the active document's point collection; a failed Find is logged
		' through DebugProc and the caught exception is thrown again to the caller.
		Try
			Dim myPoints As AeccPoints = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument).Points
			_COMPoint = myPoints.Find(myPointNo)
			_Name = _COMPoint.Name
		Catch COMException As Autodesk.AutoCAD.Runtime.Exception
			DebugProc.ddebug(1, "cePoint")

			Throw COMException

		End Try
	End Sub
	''' <summary>
	''' Projects the point's easting and northing onto the alignment; StationOffset writes its
	''' results straight into _station and _offset through its by-reference arguments. Elevation and
	''' full description are cached here too, so the read-only properties and CompareTo reflect the
	''' point as of the last call.
	''' </summary>
	Public Sub loc_sta_os(ByVal myAlignment As AeccAlignment)

		myAlignment.StationOffset(_COMPoint.Easting, _COMPoint.Northing, _station, _offset)
		_pt = New Point3d(_COMPoint.Easting, _COMPoint.Northing, _COMPoint.Elevation)
		_elevation = _COMPoint.Elevation
		_description = _COMPoint.FullDescription
	End Sub
	''' <summary>
	''' Orders by the cached station according to the shared SortOrder; obj must be a cePoint.
	''' Example: stations 100 and 200 give -1 under StationASC and 1 under StationDESC, because the
	''' descending case swaps the operands rather than negating the result.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
		Select Case cePoint.SortOrder
			Case cePoint.SortOrderType.StationASC
				Dim cePt2 As cePoint = obj
				Dim sta2 As Double = cePt2.station
				Return _station.CompareTo(sta2)

			Case cePoint.SortOrderType.StationDESC
				Dim cePt2 As cePoint = obj
				Dim sta2 As Double = cePt2.station
				Return sta2.CompareTo(_station)
			Case Else
				' Reached only if SortOrder holds a value outside the two enum members, for
				' example one cast from an integer.
				Throw New ArgumentException("cePoint.CompareTo._SortOrder")
		End Select
	End Function
	'---------------Add Points-----------------------------------------------------------------------------------------
	''' <summary>
	''' Add point with empty style and Civil Essentials point label style 
	''' Note: point group will be created if it does not exist
	''' </summary>
	''' <param name="x"> The Easting coordinates</param>
	''' <param name="y"> The Northting coordinates</param>
	''' <param name="pointGroupName"> The point group to add the point to</param>
	''' <param name="PointLabelStyleName"> The point label style to use</param>
	''' <returns> Adds a point with empty style and Civil Essentials point label style </returns>
	Public Shared Function Add_by_X_Y(x As Double, y As Double, pointGroupName As String, PointLabelStyleName As String, Elevation As Double, Description As String) As Long
		' An empty group name falls back to the default group, and the call forwards with the
		' CivilEssentials point style name.
		If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"
		Return Add_by_X_Y(x, y, pointGroupName, PointLabelStyleName, "CivilEssentials", Elevation, Description)
	End Function
	''' <summary>
	''' Inserts a point number into a comma-separated include-numbers string of single numbers,
	''' start-end ranges, or &gt;n and &lt;n bounds, kept in ascending order. Elements are copied in
	''' order into newValuesArray. The new number is found already covered, merged into a
	''' neighbouring element, inserted before the first element that starts above it, or appended at
	''' the end. Example: adding 6 to "1-5,8" widens the first range and returns "1-6,8".
	''' </summary>
	Public Shared Function AddPointNumberToRange(ListofExistingRanges As String, NewPointNumber As Long) As String

		Dim ValuesArray() As String
		Dim newValuesArray() As String
		Dim ArrayPointer As Long = 0
		Dim rangeStartNumber As Long
		Dim rangeEndNumber As Long
		Dim nextRangeStartNumber As Long
		Dim nextRangeEndNumber As Long
		Dim NewPointAdded As Boolean = False
		' Binary split on commas; surrounding spaces are trimmed per element below.
		ValuesArray = Split(ListofExistingRanges, ",", , CompareMethod.Binary)

		For Counter As Integer = 0 To UBound(ValuesArray)
			Dim MergedNextArrayIfNeeded As Boolean = False
			' Once NewPointAdded is set, every later element is copied unchanged.
			If Not NewPointAdded Then
				Dim ListElement As String
				ListElement = ValuesArray(Counter)
				ListElement = Trim(ListElement)
				' A lone number is treated as a one-point range, and a neighbour on either side
				' turns it into a two-number range. Example: adding 7 to "1-5,8" rewrites "8" as
				' "7-8", giving "1-5,7-8".
				If IsNumeric(ListElement) Then
					rangeStartNumber = ListElement
					rangeEndNumber = ListElement
					If (NewPointNumber = CLng(ListElement)) Then
						NewPointAdded = True
					Else
						If rangeStartNumber = (NewPointNumber - 1) Then
							ValuesArray(Counter) = rangeStartNumber & "-" & NewPointNumber
							MergedNextArrayIfNeeded = True
							NewPointAdded = True
						ElseIf rangeStartNumber = (NewPointNumber + 1) Then
							rangeStartNumber = NewPointNumber
							ValuesArray(Counter) = NewPointNumber & "-" & rangeEndNumber
							MergedNextArrayIfNeeded = True
							NewPointAdded = True
						End If
					End If
				End If
				' Open bounds only mark the number as covered and are never rewritten;
				' rangeStartNumber takes the bound value for the insertion test below.
				If ListElement.Contains(">") Then
					rangeStartNumber = ListElement.Substring(1)
					If NewPointNumber > rangeStartNumber Then NewPointAdded = True
				End If
				If ListElement.Contains("<") Then
					rangeStartNumber = ListElement.Substring(1)
					If NewPointNumber < rangeStartNumber Then NewPointAdded = True
				End If
				' A range covers its span inclusively. A number just below the start or just after
				' the end widens the range in place, and only widening the end asks for a merge
				' with the next element.
				If ListElement.Contains("-") Then
					Dim SplitArray() As String = Split(ValuesArray(Counter), "-", , CompareMethod.Binary)
					rangeStartNumber = SplitArray(0)
					rangeEndNumber = SplitArray(1)
					If (NewPointNumber >= rangeStartNumber And NewPointNumber <= rangeEndNumber) Then
						'already exists
						NewPointAdded = True
					End If
					If NewPointNumber = (rangeStartNumber - 1) Then
						rangeStartNumber = NewPointNumber
						ValuesArray(Counter) = rangeStartNumber & "-" & rangeEndNumber
						NewPointAdded = True
					End If
					If NewPointNumber = rangeEndNumber + 1 Then
						rangeEndNumber = NewPointNumber
						ValuesArray(Counter) = rangeStartNumber & "-" & rangeEndNumber
						NewPointAdded = True
						MergedNextArrayIfNeeded = True
					End If
				End If
				' The number lies in a gap before this element, so it is written out ahead of the
				' element, which the shared append step below then copies. Example: adding 3 to
				' "5,9" yields "3,5,9".
				If Not NewPointAdded And NewPointNumber < rangeStartNumber Then
					ReDim Preserve newValuesArray(ArrayPointer)
					newValuesArray(ArrayPointer) = NewPointNumber
					ArrayPointer += 1
					NewPointAdded = True
				End If
				' Open bounds are never merged. If the next element starts no later than one past
				' the widened end, both slots get the combined range and Counter advances, so the
				' combined range is appended once and the next element is skipped. Example: adding
				' 6 to "1-5,7-9" gives "1-9".
				If MergedNextArrayIfNeeded AndAlso Counter < UBound(ValuesArray) AndAlso Not ValuesArray(Counter + 1).Contains(">") AndAlso Not ValuesArray(Counter + 1).Contains("<") Then
					'See if we can merge the next element
					Dim SplitArray() As String = Split(ValuesArray(Counter + 1), "-", , CompareMethod.Binary)
					If UBound(SplitArray) = 0 Then
						nextRangeStartNumber = SplitArray(0)
						nextRangeEndNumber = SplitArray(0)
					Else
						nextRangeStartNumber = SplitArray(0)
						nextRangeEndNumber = SplitArray(1)
					End If
					If nextRangeStartNumber <= (rangeEndNumber + 1) Then
						ValuesArray(Counter) = rangeStartNumber & "-" & nextRangeEndNumber
						Counter += 1
						ValuesArray(Counter) = rangeStartNumber & "-" & nextRangeEndNumber
					End If
				End If
			End If
			' Each element, modified or not, is appended here; ReDim Preserve grows the output by
			' one slot each time.
			ReDim Preserve newValuesArray(ArrayPointer)
			newValuesArray(ArrayPointer) = ValuesArray(Counter)
			ArrayPointer += 1
		Next Counter
		' No element covered, touched or followed the number, so it is above everything listed;
		' for example, 9 added to "1-5" gives "1-5,9".
		If Not NewPointAdded Then
			'new Range was at end
			ReDim Preserve newValuesArray(ArrayPointer)
			newValuesArray(ArrayPointer) = NewPointNumber
			ArrayPointer += 1
			NewPointAdded = True
		End If
		Return Join(newValuesArray, ",")

	End Function
	' add multiple points at once where the labels will be calculated on the fly
	Public Shared Overloads Function Add_Multiple_by_X_Y(pointGroupName As String, pointLabelStyleName As String, ThePoints() As Point3d) As Long
		Dim currStyle As String
		Dim PointLabelStyleToUse As AeccLabelStyle
		Dim PointStyleToUse As AeccPointStyle
		Dim myPointGroups As AeccPointGroups
		Dim thisPointGroup As AeccPointGroup
		Dim myPoints As AeccPoints
		Dim newPoint As AeccPoint
		Dim CurrentPointRange As String

		If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"

		' Case is normalised so a name such as ptno passes the PTNO and PTNOR checks below and is
		' applied under that spelling.
		If pointLabelStyleName.ToUpper = "PTNO" Then pointLabelStyleName = "PTNO"
		If pointLabelStyleName.ToUpper = "PTNOR" Then pointLabelStyleName = "PTNOR"
		Dim doc As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)
		' An empty name reads the first label style, and PTNO or PTNOR goes through ceLabelStyle.
		' Any other name is looked up; when that lookup throws, the style is created with default
		' settings and reported on the command line.
		If pointLabelStyleName.Length = 0 Then
			'get first style
			PointLabelStyleToUse = doc.PointLabelStyles.Item(0)
		ElseIf pointLabelStyleName = "PTNO" Or pointLabelStyleName = "PTNOR" Then
			'check if exists
			ceLabelStyle.IsPointLabelStylePtNoExisted(pointLabelStyleName)
		Else
			Try
				PointLabelStyleToUse = doc.PointLabelStyles.Item(pointLabelStyleName)
			Catch ex As Exception
				doc.PointLabelStyles.Add(pointLabelStyleName)

				Util.Print_To_Command_Line($"Point label style {pointLabelStyleName} not found so created with default value.")

			End Try
		End If

		currStyle = "CivilEssentials"
		If currStyle.Length = 0 Then
			'get first style
			PointStyleToUse = doc.PointStyles.Item(0)
		Else
			Try
				' Point styles are scanned by index with a case-insensitive name match, and the
				' last match wins. A failing lookup is swallowed, so the style is created below
				' instead.
				For i As Integer = 0 To doc.PointStyles.Count - 1
					Dim PointStyleToTry As AeccPointStyle
					PointStyleToTry = doc.PointStyles.Item(i)
					If PointStyleToTry.Name.ToUpper = currStyle.ToUpper Then PointStyleToUse = PointStyleToTry
				Next i
			Catch Exception As Autodesk.AutoCAD.Runtime.Exception
			End Try
			If PointStyleToUse Is Nothing Then
				PointStyleToUse = doc.PointStyles.Add(currStyle)
				' A newly created point style is set to use a custom marker.
				PointStyleToUse.MarkerType = AeccMarkerDisplayType.aeccUseCustomMarker
			End If
		End If
		myPointGroups = doc.PointGroups
		' An existing group is reused, or else one is added. If adding fails, the points are still
		' created but left out of any group.
		thisPointGroup = cePointGroup.IsExisted(pointGroupName)
		If thisPointGroup Is Nothing And pointGroupName <> "" Then
			Try
				thisPointGroup = myPointGroups.Add(pointGroupName)
			Catch
				'we have a problem because point group probably has a lock on it, If user tries NOT to override the lock, then display a message.
				If WarningMessageDisplayed = False Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
				WarningMessageDisplayed = True
			End Try
		End If
		myPoints = doc.Points
		' The group's current include-numbers string is read once, extended in memory per point,
		' and written back after the loop in a single assignment.
		If Not thisPointGroup Is Nothing Then CurrentPointRange = thisPointGroup.QueryBuilder.IncludeNumbers
		'Add new points
		Dim coord(2) As Double
		For i As Integer = 0 To UBound(ThePoints)
			coord(0) = ThePoints(i).x
			coord(1) = ThePoints(i).y
			' coord is reused for every point; only easting and northing are set, and the
			' elevation is assigned afterwards from Z.
			newPoint = myPoints.Add(coord)
			If Not pointLabelStyleName = "" Then newPoint.LabelStyle = pointLabelStyleName
			newPoint.Elevation = ThePoints(i).z
			newPoint.RawDescription = ""
			If Not currStyle = "" Then newPoint.Style = currStyle
			' With no existing numbers (no group, or an empty query), the first point seeds the
			' string instead of being merged into an empty list.
			If String.IsNullOrEmpty(CurrentPointRange) Then
				CurrentPointRange = newPoint.Number.ToString
			Else
				CurrentPointRange = AddPointNumberToRange(CurrentPointRange, newPoint.Number)
			End If
		Next i
		If Not thisPointGroup Is Nothing Then thisPointGroup.QueryBuilder.IncludeNumbers = CurrentPointRange
		doc = Nothing
		myPointGroups = Nothing
		Return newPoint.Number


	End Function
	' add multiple points at once where the labels will be calculated on the fly
	Public Shared Overloads Function Add_Multiple_by_X_Y(pointGroupName As String, pointStyleName As String, ThePoints() As Point3d, Description() As String) As Long
		Dim myPointGroups As AeccPointGroups
		Dim thisPointGroup As AeccPointGroup
		Dim myPoints As AeccPoints
		Dim newPoint As AeccPoint
		Dim CurrentPointRange As String

		If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"
		If pointStyleName.ToUpper = "PTNO" Then pointStyleName = "PTNO"
		If pointStyleName.ToUpper = "PTNOR" Then pointStyleName = "PTNOR"
		Dim adoc As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)

		' newS only forces the lookup; a missing named style throws, and the Catch then creates
		' it.
		If pointStyleName.Length = 0 Then
			'get first style
			Dim newS As AeccLabelStyle = adoc.PointLabelStyles.Item(0)
		ElseIf pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
			'check if exists
			ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)
		Else
			Try
				Dim newS As AeccLabelStyle = adoc.PointLabelStyles.Item(pointStyleName)
			Catch ex As Exception
				adoc.PointLabelStyles.Add(pointStyleName)

				Util.Print_To_Command_Line($"Point label style {pointStyleName} not found so created with default value.")
			End Try
		End If


		myPointGroups = adoc.PointGroups
		thisPointGroup = cePointGroup.IsExisted(pointGroupName)
		If thisPointGroup Is Nothing And pointGroupName <> "" Then
			Try
				thisPointGroup = myPointGroups.Add(pointGroupName)
			Catch
				'we have a problem because point group probably has a lock on it, If user tries NOT to override the lock, then display a message.
				If WarningMessageDisplayed = False Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
				WarningMessageDisplayed = True
			End Try
		End If
		myPoints = adoc.Points
		If Not thisPointGroup Is Nothing Then CurrentPointRange = thisPointGroup.QueryBuilder.IncludeNumbers

		'Add new points
		Dim coord(2) As Double

		' Points are created in array order, so the returned number belongs to the last element of
		' ThePoints.
		For i As Integer = 0 To UBound(ThePoints)
			coord(0) = ThePoints(i).X
			coord(1) = ThePoints(i).Y
			newPoint = myPoints.Add(coord)
			If Not pointStyleName = "" Then newPoint.LabelStyle = pointStyleName
			newPoint.Elevation = ThePoints(i).Z
			newPoint.RawDescription = Description(i)
			If String.IsNullOrEmpty(CurrentPointRange) Then
				CurrentPointRange = newPoint.Number.ToString
			Else
				CurrentPointRange = AddPointNumberToRange(CurrentPointRange, newPoint.Number)
			End If
		Next i
		If Not thisPointGroup Is Nothing Then
			thisPointGroup.QueryBuilder.IncludeNumbers = CurrentPointRange
		End If
		adoc = Nothing
		myPointGroups = Nothing
		Return newPoint.Number


	End Function
	' add multiple points at once where the labels will be calculated on the fly
	Public Shared Overloads Function Add_Multiple_by_X_Y(pointGroupName As String, pointStyleName As String, Description As String, ThePoints() As Point3d) As Long
		Dim myPointGroups As AeccPointGroups
		Dim thisPointGroup As AeccPointGroup
		Dim myPoints As AeccPoints
		Dim newPoint As AeccPoint
		Dim CurrentPointRange As String

		If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"
		If pointStyleName.ToUpper = "PTNO" Then pointStyleName = "PTNO"
		If pointStyleName.ToUpper = "PTNOR" Then pointStyleName = "PTNOR"
		Dim adoc As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)

		If pointStyleName.Length = 0 Then
			'get first style
			Dim newS As AeccLabelStyle = adoc.PointLabelStyles.Item(0)
		ElseIf pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
			'check if exists
			ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)
		Else
			Try
				Dim newS As AeccLabelStyle = adoc.PointLabelStyles.Item(pointStyleName)
			Catch ex As Exception
				adoc.PointLabelStyles.Add(pointStyleName)
				Util.Print_To_Command_Line($"Point label style {pointStyleName} not found so created with default value.")
			End Try
		End If

		myPointGroups = adoc.PointGroups
		thisPointGroup = cePointGroup.IsExisted(pointGroupName)
		If thisPointGroup Is Nothing And pointGroupName <> "" Then
			Try
				thisPointGroup = myPointGroups.Add(pointGroupName)
			Catch
				'we have a problem because point group probably has a lock on it, If user tries NOT to override the lock, then display a message.
				If WarningMessageDisplayed = False Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
				WarningMessageDisplayed = True
			End Try
		End If
		myPoints = adoc.Points
		If Not thisPointGroup Is Nothing Then CurrentPointRange = thisPointGroup.QueryBuilder.IncludeNumbers

		'Add new points
		Dim coord(2) As Double

		For i As Integer = 0 To UBound(ThePoints)
			coord(0) = ThePoints(i).X
			coord(1) = ThePoints(i).Y
			newPoint = myPoints.Add(coord)
			If Not pointStyleName = "" Then newPoint.LabelStyle = pointStyleName
			newPoint.Elevation = ThePoints(i).Z
			newPoint.RawDescription = Description
			If String.IsNullOrEmpty(CurrentPointRange) Then
				CurrentPointRange = newPoint.Number.ToString
			Else
				CurrentPointRange = AddPointNumberToRange(CurrentPointRange, newPoint.Number)
			End If
		Next i
		If Not thisPointGroup Is Nothing Then
			thisPointGroup.QueryBuilder.IncludeNumbers = CurrentPointRange
		End If

		adoc = Nothing
		myPointGroups = Nothing
		Return newPoint.Number


	End Function
End Class
