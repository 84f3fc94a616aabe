' Sets the elevation at a given percentage of plan length on three kinds of linear object: a Civil
' 3D feature line and profile through the COM interop API, and an AutoCAD Polyline3d through a
' database transaction. Each class wraps one object in its public Entity field and has the same
' two members. GetSignificantVertices maps percent of length to vertex elevation.
' UpdateStationElevation takes a percent, an elevation and a tolerance given as a percent of
' length. It reuses a vertex whose station is within that tolerance of the target, and otherwise
' creates a new vertex there.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Module qM_UpdatedItems

	Class UpdateOffsetFeatureLine
		Public Entity As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
		Public Sub New(_FeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
			Me.Entity = _FeatureLine
		End Sub
		''' <summary>
		''' Stores the COM object exposed by AcadObject, so a DBObject is accepted here through its
		''' COM wrapper.
		''' </summary>
		Public Sub New(_FeatureLine As Autodesk.AutoCAD.DatabaseServices.DBObject)
			Me.Entity = _FeatureLine.AcadObject
		End Sub
		Public ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
			Get
				Dim vertexsS As New SortedList(Of Double, Double) 'PercentOfLength,ElevationOfSignificantVertex
				vertexsS.Clear()
				' GetPoints with the PI and elevation flags returns a flat array of x, y, z
				' triples, which the loop reads three at a time.
				Dim tmpRes() As Double = Entity.GetPoints(Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
				Dim totLength As Double = Entity.Length2D
				For i As Integer = 0 To tmpRes.Length - 1 Step 3
					Dim tmpPt = {tmpRes(i), tmpRes(i + 1), tmpRes(i + 2)}
					Dim curElev As Double = tmpRes(i + 2)
					' The key is the 2D distance to the point as a percent of Length2D, so a point
					' 50 along a 200-long line gives 25; a repeated key keeps the first elevation.
					If vertexsS.ContainsKey(Entity.Get2dDistanceAtPoint(tmpPt) / totLength * 100) = False Then
						vertexsS.Add(Entity.Get2dDistanceAtPoint(tmpPt) / totLength * 100, curElev)
					End If
				Next
				Return vertexsS
			End Get
		End Property
		Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
			Dim i, partIndex As Integer
			Dim elevArray() As Double = Entity.GetPoints(Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
			Dim allLength As Double = Entity.Length2D
			' Each entry holds the coordinate triple, the elevation and the bulge at indexes 0, 1
			' and 2; later code reads index 2, the bulge, into oldElev.
			Dim pointsInfo As New ArrayList
			pointsInfo.Clear()
			For i = 0 To elevArray.Length - 1 Step 3
				Dim pointInfo As New ArrayList
				pointInfo.Add({elevArray(i), elevArray(i + 1), elevArray(i + 2)}) 'point coordinate
				pointInfo.Add(elevArray(i + 2))
				pointInfo.Add(Entity.GetBulgeAtPoint({elevArray(i), elevArray(i + 1), elevArray(i + 2)}))	 'point bulge
				pointsInfo.Add(New ArrayList(pointInfo))
			Next
			Dim oldElev As Double
			' Elevations are zeroed on a copy and applied before any vertex is inserted; elevArray
			' keeps the originals, which are restored near the end.
			Dim eliminateArray() As Double = elevArray.Clone
			For i = 2 To eliminateArray.Length - 1 Step 3
				eliminateArray(i) = 0
			Next
			Entity.SetPointsElevation(eliminateArray)
			Entity.Update()
			'get the new station
			Dim allElev As Double = allLength * (q_PerD) * 0.01
			' allElev is the target 2D station, so 30 percent of 200 gives 60. The loop walks from
			' the second point to the first one at or past that station, stopping at the last
			' point, so at least two points are needed. Points at 0, 50 and 80 give p0 at 50 and
			' p1 at 80.
			partIndex = 1
			Dim p0, p1 As Double()
			p0 = pointsInfo(partIndex)(0)
			Do Until Entity.Get2dDistanceAtPoint(p0) >= allElev Or partIndex >= pointsInfo.Count - 1
				partIndex += 1
				p0 = pointsInfo(partIndex)(0)
			Loop
			p0 = pointsInfo(partIndex - 1)(0)
			oldElev = pointsInfo(partIndex - 1)(2)
			p1 = pointsInfo(partIndex)(0)
			' The tolerance is a percent of 2D length, so 1 percent of 200 is 2.
			Dim ToleranceRad As Double = q_ToleranceForNewStation * 0.01 * allLength
			Dim diffWhetherInTolerance As Double = Math.Abs(Entity.Get2dDistanceAtPoint(p0) - allElev)
			Dim theTan As Double = 0
			Dim theNewPISegment As Double = 0
			Dim theNewPIInsert As Boolean = False
			Dim newVertex() As Double
			' In the example the target is 10 from p0 and 20 from p1, both above 2, so a new PI is
			' created.
			If diffWhetherInTolerance < ToleranceRad Then
				'Already a PI
				newVertex = p0.Clone
			ElseIf Math.Abs(Entity.Get2dDistanceAtPoint(p1) - allElev) < ToleranceRad Then
				'Already a PI
				newVertex = p1.Clone
			Else
				'Create new PI
				Dim p0_3d As New Point3d(p0(0), p0(1), 0)
				Dim p1_3d As New Point3d(p1(0), p1(1), 0)
				' oldElev holds p0's bulge, so zero means a straight segment; solleRen_Polar is
				' given p0, the p0-to-p1 angle and the distance past p0's station, and theTan
				' stays 0.
				If oldElev = 0 Then
					Dim tmpPt As Point3d = solleRen_Polar(p0_3d, solleRen_GetAngle(p0_3d, p1_3d), diffWhetherInTolerance)
					newVertex = {tmpPt.X, tmpPt.Y, 0}
					solleRen_CreatePoint(newVertex)
					theNewPIInsert = True
				Else
					' A bulge is the tangent of a quarter of the arc's included angle, so 4*Atan
					' recovers that angle. arc1 and arc2 split it in the ratio of the distances
					' before and after the target. With bulge 0.5 the angle is about 1.855 rad,
					' and a 10 of 30 split gives arc1 about 0.618 and arc2 about 1.236.
					Dim ang1 As Double = Math.Atan(oldElev) * 4
					Dim arc1 As Double = (diffWhetherInTolerance * ang1) / Entity.Get2dDistanceBetweenPoints(p0, p1)
					Dim arc2 As Double = ((Entity.Get2dDistanceBetweenPoints(p0, p1) - diffWhetherInTolerance) * ang1) / Entity.Get2dDistanceBetweenPoints(p0, p1)
					Dim chordLen As Object = solleRen_GetDist2D(p0, p1)
					Dim A1 As Object = chordLen / 2 / Math.Tan(ang1 / 2)
					Dim dd As Object = chordLen / 2 / Math.Sin(ang1 / 2)
					' Each sub-arc's bulge is the tangent of a quarter of its angle; theTan is
					' later set at p0 and theNewPISegment at the new vertex.
					theTan = Math.Tan(arc1 / 4)
					theNewPISegment = Math.Tan(arc2 / 4)
					Dim theAngleOfSegment As Double = solleRen_GetAngle(p0_3d, p1_3d)
					' Half the chord over the tangent of half the included angle is the distance
					' from the chord midpoint to the arc centre; theMidpoint is that centre,
					' offset at right angles to the chord.
					Dim len As Object = chordLen / 2 / Math.Tan(ang1 / 2)
					Dim theMidpoint As Point3d = solleRen_Polar(solleRen_GetMidPoint(p0_3d, p1_3d), theAngleOfSegment + Math.PI / 2, len)
					' Turning by arc1 from p0's direction about the centre, at the radius to p0,
					' gives the point on the arc at the target's share.
					Dim dirAng As Double = solleRen_GetAngle(theMidpoint, p0_3d) + arc1
					Dim newVertex3d As Point3d = solleRen_Polar(theMidpoint, dirAng, theMidpoint.DistanceTo(p0_3d))
					theNewPIInsert = True
					newVertex = {newVertex3d.X, newVertex3d.Y, 0}
				End If
			End If
			' Only a created PI is inserted; a reused p0 or p1 goes straight to the elevation
			' step.
			If theNewPIInsert Then
				Entity.InsertFeaturePoint(newVertex, Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
				' theTan converts to Boolean, so the straight case, where it is 0, skips setting
				' bulges.
				If theTan Then
					Entity.SetBulgeAtPoint(p0, theTan)
					Entity.SetBulgeAtPoint(newVertex, theNewPISegment)
				End If
				Entity.Update()
			End If
			' The saved elevations cover only the original points, so the new or reused vertex
			' then gets q_Elev on its own.
			Entity.SetPointsElevation(elevArray)
			Entity.SetPointElevation({newVertex(0), newVertex(1), q_Elev})
		End Sub
	End Class

	Class UpdateOffsetProfile
		Public Entity As Autodesk.AECC.Interop.Land.AeccProfile
		Public Sub New(_Profile As Autodesk.AECC.Interop.Land.AeccProfile)
			Me.Entity = _Profile
		End Sub
		Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.DBObject)
			Me.Entity = _Profile.AcadObject
		End Sub
		Public ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
			Get
				Dim vertexsS As New SortedList(Of Double, Double) 'PercentOfLength,ElevationOfSignificantVertex
				' Keys are PVI stations measured from StartingStation as a percent of the station
				' range: start 1000, end 1400 and a PVI at 1100 give 25.
				Dim totLength As Double = Entity.EndingStation - Entity.StartingStation
				vertexsS.Clear()
				For Each tmpPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI In Entity.PVIs
					Dim curElev As Double = tmpPVI.Elevation
					Dim perD As Double = (tmpPVI.Station - Entity.StartingStation) / totLength * 100
					If vertexsS.ContainsKey(perD) = False Then
						vertexsS.Add(perD, curElev)
					End If
				Next
				Return vertexsS
			End Get
		End Property
		Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
			Dim allLength As Double = Entity.EndingStation - Entity.StartingStation
			Dim ToleranceRad As Double = q_ToleranceForNewStation * 0.01 * allLength
			' allElev is the target station: 50 percent of 1000 to 1400 gives 1200.
			Dim allElev As Double = Entity.StartingStation + allLength * q_PerD * 0.01
			Dim allStation As Double = allElev
			Dim theExisted As Boolean = True
			Dim existStation As Autodesk.AECC.Interop.Land.AeccProfilePVI = Nothing
			' Every PVI is checked without an early exit, so when several are within tolerance the
			' last one in PVIs is used; theExisted stays True only when none is. With a tolerance
			' of 1 percent of 400, i.e. 4, a target of 1201 matches a PVI at 1200.
			For Each curPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI In Entity.PVIs
				Dim DifferStation As Double = Math.Abs(curPVI.Station - allElev)
				If DifferStation <= ToleranceRad Then
					allStation = curPVI.Station
					existStation = curPVI
					theExisted = False
				End If
			Next

			' With no match a tangent PVI is added at the target station; a match changes only
			' that PVI's elevation and keeps its station.
			If theExisted Then
				Entity.PVIs.Add(allStation, q_Elev, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
			Else
				existStation.Elevation = q_Elev
			End If
			Entity.Update()
		End Sub
	End Class

	Class UpdateOffsetLine3dPoly
		Public Entity As Autodesk.AutoCAD.DatabaseServices.Polyline3d
		Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.Polyline3d)
			Me.Entity = _Profile
		End Sub
		Public Sub New(_Profile As Autodesk.AutoCAD.DatabaseServices.DBObject)
			' The assignment converts at run time, so a DBObject that is not a Polyline3d raises
			' an invalid cast.
			Me.Entity = _Profile
		End Sub
		Public ReadOnly Property GetSignificantVertices() As SortedList(Of Double, Double)
			Get
				Dim vertexsS As New SortedList(Of Double, Double) 'PercentOfLength,ElevationOfSignificantVertex
				' The returned values are read as flat x, y, z triples; totLength sums the plan
				' distances between consecutive vertices and ignores z.
				Dim polyVertices As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
				Dim totLength As Double = 0
				For tmpI As Integer = 0 To polyVertices.Count - 4 Step 3
					totLength += solleRen_GetDist2D({polyVertices(tmpI), polyVertices(tmpI + 1)}, {polyVertices(tmpI + 3), polyVertices(tmpI + 4)})
				Next
				vertexsS.Clear()
				' The first vertex is station 0; each later key is the running plan distance to a
				' segment's end, paired with that end vertex's z at tmpI + 5.
				vertexsS.Add(0, polyVertices(2)) 'For the first vertex
				Dim leStation As Double = 0
				For tmpI As Integer = 0 To polyVertices.Count - 4 Step 3
					leStation += solleRen_GetDist2D({polyVertices(tmpI), polyVertices(tmpI + 1)}, {polyVertices(tmpI + 3), polyVertices(tmpI + 4)})
					' Two consecutive vertices sharing a plan position repeat a key; the first
					' elevation is kept.
					Dim perD As Double = leStation / totLength * 100
					If vertexsS.ContainsKey(perD) = False Then
						vertexsS.Add(perD, polyVertices(tmpI + 5))
					End If
				Next

				Return vertexsS
			End Get
		End Property
		Public Sub UpdateStationElevation(q_PerD As Double, q_Elev As Double, q_ToleranceForNewStation As Double)
			Dim doAdd As Boolean = True
			Dim polyVertices As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
			Dim totLength As Double = 0
			Dim tmpI As Integer
			For tmpI = 0 To polyVertices.Count - 4 Step 3
				totLength += solleRen_GetDist2D({polyVertices(tmpI), polyVertices(tmpI + 1)}, {polyVertices(tmpI + 3), polyVertices(tmpI + 4)})
			Next
			' allElev starts as the target plan distance and shrinks by each passed segment. With
			' segments 40 and 60 at 50 percent it is 50, then 10 on the second segment; a 2
			' percent tolerance gives 2, so a new vertex is inserted there.
			Dim allElev As Double = totLength * q_PerD * 0.01
			Dim fixedTolerance As Double = q_ToleranceForNewStation * 0.01 * totLength
			Dim prevVertex As PolylineVertex3d = Nothing
			Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
			Using trans As Transaction = db.TransactionManager.StartTransaction
				Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
				Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

				Dim v As PolylineVertex3d
				For Each obj As Object In Entity
					Dim Id As ObjectId = CType(obj, ObjectId)
					v = DirectCast(trans.GetObject(Id, OpenMode.ForWrite), PolylineVertex3d)
					' doAdd turns False once the target segment is found, so at most one vertex is
					' moved or inserted, and a target beyond the total length changes nothing. Z
					' is zeroed on both ends so distances are in plan.
					If prevVertex IsNot Nothing And doAdd Then
						Dim prevPoint() As Double = {prevVertex.Position.X, prevVertex.Position.Y, 0}
						Dim actPoint() As Double = {v.Position.X, v.Position.Y, 0}
						If solleRen_GetDist2D(prevPoint, actPoint) >= allElev Then
							doAdd = False
							Dim newVertex() As Double = solleRen_Polar(prevPoint, solleRen_GetAngle(prevPoint, actPoint), allElev)
							Dim newVertexTBA() As Double = {newVertex(0), newVertex(1), q_Elev}
							' A target within tolerance of either end moves that vertex onto the
							' target point and sets its z to q_Elev instead of adding a vertex. At
							' 0 percent the target coincides with the first vertex, which is
							' therefore moved.
							If solleRen_GetDist2D(prevPoint, newVertexTBA) <= fixedTolerance Then
								'Distance is less than the tolerance
								prevVertex.Position = New Point3d(newVertexTBA(0), newVertexTBA(1), q_Elev)
							ElseIf solleRen_GetDist2D(newVertexTBA, actPoint) <= fixedTolerance Then
								'Distance is less than the tolerance
								v.Position = New Point3d(newVertexTBA(0), newVertexTBA(1), q_Elev)
							Else
								' The polyline is reopened for write in this transaction and the
								' vertex is inserted anchored on prevVertex;
								' AddNewlyCreatedDBObject hands it to the transaction so the
								' Commit keeps it.
								Dim xline As Polyline3d = (DirectCast(trans.GetObject(Entity.ObjectId, OpenMode.ForWrite), Polyline3d))
								Dim newV As New PolylineVertex3d(New Point3d(newVertexTBA(0), newVertexTBA(1), q_Elev))
								xline.InsertVertexAt(prevVertex.ObjectId, newV)
								trans.AddNewlyCreatedDBObject(newV, True)
							End If
						End If
						' While searching, this shifts the remaining target so it is measured from
						' the next vertex.
						allElev -= solleRen_GetDist2D(prevPoint, actPoint)

					End If
					prevVertex = v
				Next
				trans.Commit()
			End Using
		End Sub
	End Class
End Module
