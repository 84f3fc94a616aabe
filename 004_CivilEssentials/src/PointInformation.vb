' Holds a point's elevation, description and location, and picks the first usable elevation from a
' list of named profile elevations.
Imports Autodesk.AutoCAD.Geometry

Public Class PointInformation
	Public Property Elevation As Double
	Public Property Description As String
	Public Property Location As Point3d
	''' <summary>
	''' Returns 0.0 when the list is empty or every elevation is NaN; for example, values NaN then
	''' 12.5 give 12.5.
	''' </summary>
	Public Shared Function GetFirstElevation(profElevInfos As List(Of Tuple(Of String, Double))) As Double
		Dim firstElevation As Double = 0.0
		If profElevInfos.Any Then
			For Each elev In profElevInfos
				If Not Double.IsNaN(elev.Item2) Then
					firstElevation = elev.Item2
					Exit For
				End If
			Next
		End If
		Return firstElevation
	End Function
End Class
