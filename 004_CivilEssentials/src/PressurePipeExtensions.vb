' Adds extension functions that turn Civil 3D pressure network parts into ResultBuffers, passing
' each value to the AddStringToResult, AddDoubleToResult, Add3dPointToResult or AddBooleanToResult
' helpers under a lowercase key. For a pipe, GetProperties first calls IsCurvePipe, which finds
' where the pipe crosses the perpendicular bisector of its chord. When that point lies off the
' chord, GetRadius fits an arc through the start, that point and the end to get the radius and the
' lengths along the arc. IsPointAtEnds and IsPartIdAtEnds test whether a point or an ObjectId sits
' at either end of a pipe.
Imports System.Runtime.CompilerServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module PressurePipeExtensions
	''' <summary>
	''' Extends PressurePipes to get their properties
	''' </summary>
	''' <param name="pPipe">The pressure pipe</param>
	''' <returns>A resultbuffer, with the info</returns>
	<Extension()>
	Public Function GetProperties(pPipe As PressurePipe) As ResultBuffer
		Dim rbPipeInfo As New ResultBuffer
		' Start and end are flattened to XY, so the straight-pipe 2D length ignores elevation.
		Dim p2dPipeStart As New Point2d(pPipe.StartPoint.X, pPipe.StartPoint.Y)
		Dim p2dPipeEnd As New Point2d(pPipe.EndPoint.X, pPipe.EndPoint.Y)
		Dim p3dMid As New Point3d
		' IsCurvePipe writes p3dMid only when it returns True; for a straight pipe p3dMid keeps
		' its default and is not read.
		Dim isCurved As Boolean = IsCurvePipe(pPipe, p3dMid)
		Dim length2d As Double
		Dim length3d As Double
		Dim radius = 0.0

		If isCurved = True Then
			' GetRadius fills length2d and length3d through ByRef, so the Else branch is skipped
			' for curved pipes.
			radius = GetRadius(pPipe, p3dMid, length2d, length3d)
		Else
			length2d = p2dPipeStart.GetDistanceTo(p2dPipeEnd)
			' In the straight case, Z comes from StartElevation and EndElevation. For example,
			' (0,0) to (3,4) with elevations 10 and 22 gives 2D 5 and 3D 13.
			Dim ptPipeEnd As New Point3d(pPipe.EndPoint.X, pPipe.EndPoint.Y, pPipe.EndElevation)
			Dim ptPipeStart As New Point3d(pPipe.StartPoint.X, pPipe.StartPoint.Y, pPipe.StartElevation)
			Length3d = ptPipeEnd.DistanceTo(ptPipeStart)
		End If

		' Entries are appended in the order of these calls, so the buffer's layout follows this
		' sequence.
		AddStringToResult(rbPipeInfo, "networkname", pPipe.NetworkName)
		AddStringToResult(rbPipeInfo, "name", pPipe.Name)
		AddStringToResult(rbPipeInfo, "stylename", pPipe.StyleName)
		AddStringToResult(rbPipeInfo, "description", pPipe.Description)
		AddDoubleToResult(rbPipeInfo, "distance2d", Length2d)
		AddDoubleToResult(rbPipeInfo, "distance3d", Length3d)
		Add3dPointToResult(rbPipeInfo, "startpoint", pPipe.StartPoint)
		Add3dPointToResult(rbPipeInfo, "endpoint", pPipe.EndPoint)
		AddDoubleToResult(rbPipeInfo, "endelevation", pPipe.EndElevation)
		AddDoubleToResult(rbPipeInfo, "startelevation", pPipe.StartElevation)
		AddDoubleToResult(rbPipeInfo, "slope", pPipe.Slope)
		AddDoubleToResult(rbPipeInfo, "outerdiameter", pPipe.OuterDiameter)
		AddDoubleToResult(rbPipeInfo, "innerdiameter", pPipe.InnerDiameter)
		AddDoubleToResult(rbPipeInfo, "wallthickness", pPipe.WallThickness)
		AddDoubleToResult(rbPipeInfo, "slope", pPipe.Slope)
		AddStringToResult(rbPipeInfo, "material", pPipe.Material)
		AddStringToResult(rbPipeInfo, "partdescription", pPipe.PartDescription)
		' The connected part is named only when it is a PressureFitting or a PressurePipe; an
		' unconnected end or any other part type adds no ConnectStart entries. ObjectId.GetObject
		' needs a transaction already open by the caller.
		If pPipe.StartPartId.IsNull = False Then
			Dim entEnd As Autodesk.Civil.DatabaseServices.Entity = pPipe.StartPartId.GetObject(OpenMode.ForRead)
			If TypeOf (entEnd) Is PressureFitting Then
				Dim pressFitStart As PressureFitting = pPipe.StartPartId.GetObject(OpenMode.ForRead)
				AddStringToResult(rbPipeInfo, "ConnectStartName", pressFitStart.Name())
				AddStringToResult(rbPipeInfo, "ConnectStartType", "PressureFitting")
			ElseIf TypeOf (entEnd) Is PressurePipe Then
				Dim pressPipeStart As PressurePipe = pPipe.StartPartId.GetObject(OpenMode.ForRead)
				AddStringToResult(rbPipeInfo, "ConnectStartName", pressPipeStart.Name())
				AddStringToResult(rbPipeInfo, "ConnectStartType", "PressurePipe")
			End If
		End If

		' Mirrors the start-part block for the end connection, writing the ConnectEnd keys.
		If pPipe.EndPartId.IsNull = False Then

			Dim entEnd As Autodesk.Civil.DatabaseServices.Entity = pPipe.EndPartId.GetObject(OpenMode.ForRead)
			If TypeOf (entEnd) Is PressureFitting Then
				Dim pressFitEnd As PressureFitting = pPipe.EndPartId.GetObject(OpenMode.ForRead)
				AddStringToResult(rbPipeInfo, "ConnectEndName", pressFitEnd.Name())
				AddStringToResult(rbPipeInfo, "ConnectEndType", "PressureFitting")
			ElseIf TypeOf (entEnd) Is PressurePipe Then
				Dim pressPipeEnd As PressurePipe = pPipe.EndPartId.GetObject(OpenMode.ForRead)
				AddStringToResult(rbPipeInfo, "ConnectEndName", pressPipeEnd.Name())
				AddStringToResult(rbPipeInfo, "ConnectEndType", "PressurePipe")
			End If
		End If
		AddBooleanToResult(rbPipeInfo, "isCurve", isCurved)
		' The radius key is written only for curved pipes, so a buffer for a straight pipe has
		' isCurve false and no radius.
		If isCurved = True Then
			AddDoubleToResult(rbPipeInfo, "radius", radius)
		End If

		Return rbPipeInfo
	End Function

	''' <summary>
	''' Extends PressureFittings to get their properties
	''' </summary>
	''' <param name="pFitting">The pressure fitting</param>
	''' <returns>A resultbuffer, with the info</returns>
	<Extension()>
	Public Function GetProperties(pFitting As PressureFitting) As ResultBuffer
		Dim rbFittingInfo As New ResultBuffer
		AddStringToResult(rbFittingInfo, "networkname", pFitting.NetworkName)
		AddStringToResult(rbFittingInfo, "name", pFitting.Name)
		AddStringToResult(rbFittingInfo, "stylename", pFitting.StyleName)
		AddStringToResult(rbFittingInfo, "description", pFitting.Description)
		Add3dPointToResult(rbFittingInfo, "position", pFitting.Position)
		Add3dPointToResult(rbFittingInfo, "location", pFitting.Location)
		' Fittings report a material. The appurtenance version below writes the same keys except
		' material.
		AddStringToResult(rbFittingInfo, "material", pFitting.Material)
		AddStringToResult(rbFittingInfo, "partdescription", pFitting.PartDescription)

		Return rbFittingInfo
	End Function


	''' <summary>
	''' Extends PressureAppurtenances to get their properties
	''' </summary>
	''' <param name="pAppurtenance">The pressure appurtenance</param>
	''' <returns>A resultbuffer, with the info</returns>
	<Extension()>
	Public Function GetProperties(pAppurtenance As PressureAppurtenance) As ResultBuffer
		Dim rbAppurtenanceInfo As New ResultBuffer
		AddStringToResult(rbAppurtenanceInfo, "networkname", pAppurtenance.NetworkName)
		AddStringToResult(rbAppurtenanceInfo, "name", pAppurtenance.Name)
		AddStringToResult(rbAppurtenanceInfo, "stylename", pAppurtenance.StyleName)
		AddStringToResult(rbAppurtenanceInfo, "description", pAppurtenance.Description)
		Add3dPointToResult(rbAppurtenanceInfo, "position", pAppurtenance.Position)
		Add3dPointToResult(rbAppurtenanceInfo, "location", pAppurtenance.Location)
		AddStringToResult(rbAppurtenanceInfo, "partdescription", pAppurtenance.PartDescription)
		Return rbAppurtenanceInfo
	End Function

	<Extension()>
	Public Function IsCurvePipe(pressPipe As PressurePipe, ByRef midPt As Point3d) As Boolean
		' Chord from start to end, flattened to Z = 0.
		Dim LocLine As Line = New Line(New Point3d(pressPipe.StartPoint.X, pressPipe.StartPoint.Y, 0), New Point3d(pressPipe.EndPoint.X, pressPipe.EndPoint.Y, 0))
		Try
            ' Averaging the start and end parameters gives the chord's midpoint.
            Dim mPoint As Point3d = LocLine.GetPointAtParameter((LocLine.StartParam + LocLine.EndParam) / 2)
            Dim CurrentUCS = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument.Editor.CurrentUserCoordinateSystem
            Dim Coords3d = CurrentUCS.CoordinateSystem3d
            ' Rotating the chord 90 degrees about its own midpoint turns it into the perpendicular
            ' bisector, which crosses an arc pipe at the arc's middle.
            LocLine.TransformBy(Matrix3d.Rotation(Math.PI / 2.0, Coords3d.Zaxis, mPoint))                'Rotate the Line by 90 degree anticlockwise direction about the Zaxis  
            Dim CollectionOfIntersectionPts As Point3dCollection = New Point3dCollection
			' ExtendArgument lets the bisector reach the pipe even when the arc bulges farther
			' than half the chord length.
			pressPipe.IntersectWith(LocLine, Intersect.ExtendArgument, CollectionOfIntersectionPts, IntPtr.Zero, IntPtr.Zero)
            For Each ptLocOfIntersection As Point3d In CollectionOfIntersectionPts                           'loop for all the intersection points
                Using curvedSeg As Line = New Line(New Point3d(pressPipe.StartPoint.X, pressPipe.StartPoint.Y, 0), New Point3d(pressPipe.EndPoint.X, pressPipe.EndPoint.Y, 0))
                    ' A hit off the chord means the pipe bows away from it. For a pipe from (0,0)
                    ' to (10,0) bulging through (5,2), the hit (5,2) is 2 from the chord, so the
                    ' pipe counts as curved. A straight pipe hits at (5,0), which is 0 from the
                    ' chord.
                    If curvedSeg.GetClosestPointTo(ptLocOfIntersection, False).DistanceTo(ptLocOfIntersection).ApproximatelyEquals(0) = False Then
                        midPt = ptLocOfIntersection
                        Return True
                    End If
                End Using
			Next
		Finally
			' Disposal sits in Finally so the early Return inside the loop still releases the
			' temporary line.
			LocLine.Dispose()
		End Try
		' Reached when no intersection lies off the chord; midPt is left unchanged.
		Return False
	End Function

	Public Function GetRadius(pressPipe As PressurePipe, midPt As Point3d, ByRef length2d As Double, ByRef length3d As Double) As Double
		' A three-point arc through start, midPt and end, all projected to 2D.
		Using cir As New CircularArc2d(pressPipe.StartPoint.ToPoint2d, midPt.ToPoint2d, pressPipe.EndPoint.ToPoint2d)
			' The arc length between the parameters of start and end is the curved pipe's plan
			' length.
			length2d = cir.GetLength(cir.GetParameterOf(pressPipe.StartPoint.ToPoint2d), cir.GetParameterOf(pressPipe.EndPoint.ToPoint2d))
			' Treats the rise as spread evenly along the arc. For a half circle of radius 5 (arc
			' length about 15.71) with a Z rise of 3, length3d is about 15.99.
			length3d = Math.Sqrt((length2d ^ 2) + (pressPipe.EndPoint.Z - pressPipe.StartPoint.Z) ^ 2)
			Return cir.Radius
		End Using
	End Function

	''' <summary>
	''' Tests the point to see if it matches either the start or end starting coordinates of the pressure pipe. 
	''' <para>This could be used, for example, by a user-chosen pressure pipe point, then call the part connected to that end of the pipe.</para>
	''' </summary>
	Public Function IsPointAtEnds(pressPipe As PressurePipe, testPt As Point3d) As Boolean
		' Only X and Y are compared, so a point matching an end in plan counts at any Z.
		If testPt.X.ApproximatelyEquals(pressPipe.EndPoint.X) And testPt.Y.ApproximatelyEquals(pressPipe.EndPoint.Y) Then
			Return True
		ElseIf testPt.X.ApproximatelyEquals(pressPipe.StartPoint.X) And testPt.Y.ApproximatelyEquals(pressPipe.StartPoint.Y) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Tests the ObjectId to see if it matches the Start or End of the pressure pipe. 
	''' <para>This could be used, for example, by a user-chosen pressure pipe point, then call the part connected to that end of the pipe.</para>
	''' </summary>
	Public Function IsPartIdAtEnds(pressPipe As PressurePipe, testPartId As ObjectId) As Boolean
		' Checking for null first stops a null test id from matching an end with no connected
		' part, whose part id would also be null.
		If testPartId.IsNull = True Then
			Return False
		ElseIf pressPipe.StartPartId = testPartId Then
			Return True
		ElseIf pressPipe.EndPartId = testPartId Then
			Return True
		Else
			Return False
		End If
	End Function

End Module
