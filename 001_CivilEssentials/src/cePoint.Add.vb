Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Partial Public Class cePoint

	''' <summary>
	''' Adds one point at x, y with its elevation and raw description, the given label style and
	''' point style (each created when missing), and puts its number into the point group's
	''' numbers, adding the group when missing. Returns the new point's number, or -9999 when the
	''' point cannot be added.
	''' </summary>
	Public Shared Function Add_by_X_Y(x As Double, y As Double, pointGroupName As String, PointLabelStyleName As String, PointStyleName As String, Elevation As Double, Description As String) As Long
		Try
			Dim doc As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)
			If PointLabelStyleName.ToUpper = "PTNO" Or PointLabelStyleName.ToUpper = "PTNOR" Then
				PointLabelStyleName = PointLabelStyleName.ToUpper
				ceLabelStyle.IsPointLabelStylePtNoExisted(PointLabelStyleName)
			ElseIf PointLabelStyleName.Length > 0 Then
				Try
					Dim existing As AeccLabelStyle = doc.PointLabelStyles.Item(PointLabelStyleName)
				Catch ex As Exception
					doc.PointLabelStyles.Add(PointLabelStyleName)
					Util.Print_To_Command_Line($"Point label style {PointLabelStyleName} not found so created with default value.")
				End Try
			End If

			If PointStyleName.Length > 0 Then
				Dim PointStyleToUse As AeccPointStyle = Nothing
				For i As Integer = 0 To doc.PointStyles.Count - 1
					If doc.PointStyles.Item(i).Name.ToUpper = PointStyleName.ToUpper Then PointStyleToUse = doc.PointStyles.Item(i)
				Next i
				If PointStyleToUse Is Nothing Then
					PointStyleToUse = doc.PointStyles.Add(PointStyleName)
					PointStyleToUse.MarkerType = AeccMarkerDisplayType.aeccUseCustomMarker
				End If
			End If

			Dim thisPointGroup As AeccPointGroup = cePointGroup.IsExisted(pointGroupName)
			If thisPointGroup Is Nothing And pointGroupName <> "" Then thisPointGroup = doc.PointGroups.Add(pointGroupName)

			Dim coord(2) As Double
			coord(0) = x
			coord(1) = y
			Dim newPoint As AeccPoint = doc.Points.Add(coord)
			If PointLabelStyleName <> "" Then newPoint.LabelStyle = PointLabelStyleName
			newPoint.Elevation = Elevation
			newPoint.RawDescription = Description
			If PointStyleName <> "" Then newPoint.Style = PointStyleName

			If thisPointGroup IsNot Nothing Then
				Dim CurrentPointRange As String = thisPointGroup.QueryBuilder.IncludeNumbers
				If String.IsNullOrEmpty(CurrentPointRange) Then
					thisPointGroup.QueryBuilder.IncludeNumbers = newPoint.Number.ToString
				Else
					thisPointGroup.QueryBuilder.IncludeNumbers = AddPointNumberToRange(CurrentPointRange, newPoint.Number)
				End If
			End If
			Return newPoint.Number
		Catch ex As Exception
			DebugProc.ddebug(1, "cePoint.Add_by_X_Y", ex)
			Return -9999
		End Try
	End Function

End Class
