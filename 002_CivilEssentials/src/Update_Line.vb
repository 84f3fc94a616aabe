' Wraps a 3D polyline with a start and end station and unpacks its vertices into a list of
' three-element x, y, z arrays, whose count ElevPointCount reports.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math

Friend Class Update_Line

	Private _3dpoly As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
	Private _Featureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
	Private _ItemType As String = "3dpoly"
	Private _StartStation As Double
	Private _EndStation As Double

	Private _ElevPoints As New ArrayList
	Private _OrigElevPoints As ArrayList

	Sub New(UpdateLine As Acad3DPolyline, StartStation As Double, EndStation As Double)
		_StartStation = StartStation
		_EndStation = EndStation
		_3dpoly = UpdateLine

		' Each read of Coordinates returns the whole array, so it is read once.
		Dim coords As Object = _3dpoly.Coordinates
		' Nine values give UBound 8 and i = 0, 3, 6, so three points are added.
		For i As Integer = 0 To UBound(coords) Step 3
			Dim MyPoint As Double()
			MyPoint = New Double() {coords(i), coords(i + 1), coords(i + 2)}
			_ElevPoints.Add(MyPoint)

		Next
	End Sub


	ReadOnly Property ElevPointCount As Integer
		Get
			Return _ElevPoints.Count
		End Get
	End Property

End Class
