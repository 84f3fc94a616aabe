' Extension functions flatten Civil 3D pressure network parts (pipes, fittings and appurtenances)
' into AutoCAD ResultBuffers, passing each key string and value to ceResultBuffer. The pipe
' version first asks IsCurvePipe whether the pipe bows away from its straight plan chord. For a
' curved pipe, GetRadius fits a circular arc through the start, that off-chord point and the end
' to get the radius and lengths; otherwise lengths are straight-line distances. Connected parts
' are opened through their object ids, so the pipe version needs an open transaction. The fitting
' and appurtenance versions only copy names, placement and part data.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Friend Module PressurePipeExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetProperties(pPipe As PressurePipe) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim res As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' Start and end are reduced to plan coordinates, so in the straight case length2d ignores
        ' elevation.
        Dim startPt As New Autodesk.AutoCAD.Geometry.Point2d(pPipe.StartPoint.X, pPipe.StartPoint.Y)
        Dim endPt As New Autodesk.AutoCAD.Geometry.Point2d(pPipe.EndPoint.X, pPipe.EndPoint.Y)

        Dim midPoint As New Autodesk.AutoCAD.Geometry.Point3d
        ' IsCurvePipe sets midPoint through ByRef only when it returns True; for a straight pipe
        ' midPoint stays at the origin and is not used.
        Dim isArc As Boolean = IsCurvePipe(pPipe, midPoint)
        Dim length2d As Double
        Dim Length3d As Double
        Dim radius As Double
        If isArc = True Then
            radius = GetRadius(pPipe, midPoint, length2d, Length3d)
        Else
            ' Straight case: start (0,0) and end (3,4) with start and end elevations 10 and 22
            ' give length2d 5 and Length3d 13, because the 3D points below carry the elevation
            ' difference of 12.
            length2d = startPt.GetDistanceTo(endPt)
            Dim end2 As New Autodesk.AutoCAD.Geometry.Point3d(pPipe.EndPoint.X, pPipe.EndPoint.Y, pPipe.EndElevation)
            Dim start2 As New Autodesk.AutoCAD.Geometry.Point3d(pPipe.StartPoint.X, pPipe.StartPoint.Y, pPipe.StartElevation)

            Length3d = end2.DistanceTo(start2)
        End If

        ceResultBuffer.AddStringToResult(res, "networkname", pPipe.NetworkName)
        ceResultBuffer.AddStringToResult(res, "name", pPipe.Name)
        ceResultBuffer.AddStringToResult(res, "stylename", pPipe.StyleName)
        ceResultBuffer.AddStringToResult(res, "description", pPipe.Description)
        ceResultBuffer.AddDoubleToResult(res, "distance2d", length2d)
        ceResultBuffer.AddDoubleToResult(res, "distance3d", Length3d)

        ceResultBuffer.Add3dPointToResult(res, "startpoint", pPipe.StartPoint)
        ceResultBuffer.Add3dPointToResult(res, "endpoint", pPipe.EndPoint)

        ceResultBuffer.AddDoubleToResult(res, "endelevation", pPipe.EndElevation)
        ceResultBuffer.AddDoubleToResult(res, "startelevation", pPipe.StartElevation)
        ceResultBuffer.AddDoubleToResult(res, "slope", pPipe.Slope)

        ceResultBuffer.AddDoubleToResult(res, "outerdiameter", pPipe.OuterDiameter)
        ceResultBuffer.AddDoubleToResult(res, "innerdiameter", pPipe.InnerDiameter)
        ceResultBuffer.AddDoubleToResult(res, "wallthickness", pPipe.WallThickness)
        ceResultBuffer.AddDoubleToResult(res, "slope", pPipe.Slope)

        ceResultBuffer.AddStringToResult(res, "material", pPipe.Material)
        ceResultBuffer.AddStringToResult(res, "partdescription", pPipe.PartDescription)

        ' A null id means nothing is connected at the start, and no ConnectStart keys are written.
        ' A connected object that is neither a fitting nor a pipe also writes none. GetObject uses
        ' the database's top transaction.
        If pPipe.StartFittingId.IsNull = False Then
            Dim ent As Autodesk.Civil.DatabaseServices.Entity = pPipe.StartFittingId.GetObject(OpenMode.ForRead)
            If TypeOf ent Is PressureFitting Then
                Dim pf As PressureFitting = pPipe.StartFittingId.GetObject(OpenMode.ForRead)
                ceResultBuffer.AddStringToResult(res, "ConnectStartName", pf.Name)
                ceResultBuffer.AddStringToResult(res, "ConnectStartType", "PressureFitting")
            ElseIf TypeOf ent Is PressurePipe Then
                Dim pp As PressurePipe = pPipe.StartFittingId.GetObject(OpenMode.ForRead)
                ceResultBuffer.AddStringToResult(res, "ConnectStartName", pp.Name)
                ceResultBuffer.AddStringToResult(res, "ConnectStartType", "PressurePipe")
            End If
        End If
        ' Same test for the end connection, writing ConnectEnd keys instead.
        If pPipe.EndFittingId.IsNull = False Then
            Dim ent As Autodesk.Civil.DatabaseServices.Entity = pPipe.EndFittingId.GetObject(OpenMode.ForRead)
            If TypeOf ent Is PressureFitting Then
                Dim pf As PressureFitting = pPipe.EndFittingId.GetObject(OpenMode.ForRead)
                ceResultBuffer.AddStringToResult(res, "ConnectEndName", pf.Name)
                ceResultBuffer.AddStringToResult(res, "ConnectEndType", "PressureFitting")
            ElseIf TypeOf ent Is PressurePipe Then
                Dim pp As PressurePipe = pPipe.EndFittingId.GetObject(OpenMode.ForRead)
                ceResultBuffer.AddStringToResult(res, "ConnectEndName", pp.Name)
                ceResultBuffer.AddStringToResult(res, "ConnectEndType", "PressurePipe")
            End If
        End If

        ' isCurve is always written, but radius follows only for curved pipes, so readers must
        ' check isCurve before looking for radius.
        ceResultBuffer.AddBooleanToResult(res, "isCurve", isArc)
        If isArc Then
            ceResultBuffer.AddDoubleToResult(res, "radius", radius)
        End If

        Return res
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function GetProperties(pFitting As PressureFitting) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim res As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer


        ceResultBuffer.AddStringToResult(res, "networkname", pFitting.NetworkName)
        ceResultBuffer.AddStringToResult(res, "name", pFitting.Name)
        ceResultBuffer.AddStringToResult(res, "stylename", pFitting.StyleName)
        ceResultBuffer.AddStringToResult(res, "description", pFitting.Description)

        ceResultBuffer.Add3dPointToResult(res, "position", pFitting.Position)
        ceResultBuffer.Add3dPointToResult(res, "location", pFitting.Location)

        ceResultBuffer.AddStringToResult(res, "material", pFitting.Material)
        ceResultBuffer.AddStringToResult(res, "partdescription", pFitting.PartDescription)

        Return res
    End Function
        <Runtime.CompilerServices.Extension()>
        Public Function GetProperties(pAppurtenance As PressureAppurtenance) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Dim res As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer


            ceResultBuffer.AddStringToResult(res, "networkname", pAppurtenance.NetworkName)
            ceResultBuffer.AddStringToResult(res, "name", pAppurtenance.Name)
            ceResultBuffer.AddStringToResult(res, "stylename", pAppurtenance.StyleName)
            ceResultBuffer.AddStringToResult(res, "description", pAppurtenance.Description)

            ceResultBuffer.Add3dPointToResult(res, "position", pAppurtenance.Position)
            ceResultBuffer.Add3dPointToResult(res, "location", pAppurtenance.Location)
            ceResultBuffer.AddStringToResult(res, "partdescription", pAppurtenance.PartDescription)

            Return res
        End Function

    ''' <summary>
    ''' Builds the plan chord from start to end, turns it into a perpendicular bisector, and
    ''' intersects the pipe with it. A pipe that stays on the chord meets the bisector on the chord;
    ''' a bowed one meets it off the chord. Returns True, with midPt set, at the first intersection
    ''' not approximately on the chord, else False with midPt untouched.
    ''' </summary>
    Function IsCurvePipe(pressPipe As PressurePipe, ByRef midPt As Autodesk.AutoCAD.Geometry.Point3d) As Boolean

        Using ln As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(pressPipe.StartPoint.X, pressPipe.StartPoint.Y, 0), New Autodesk.AutoCAD.Geometry.Point3d(pressPipe.EndPoint.X, pressPipe.EndPoint.Y, 0))

            ' Midpoint of the chord by parameter. The rotation below pivots about it, so the
            ' turned line bisects the chord.
            Dim ptOnLine As Autodesk.AutoCAD.Geometry.Point3d = ln.GetPointAtParameter((ln.StartParam + ln.EndParam) / 2)
            Dim cs As Autodesk.AutoCAD.Geometry.Matrix3d = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument.Editor.CurrentUserCoordinateSystem
            Dim coordSys As Autodesk.AutoCAD.Geometry.CoordinateSystem3d = cs.CoordinateSystem3d

            ' A 90 degree rotation about the current UCS Z axis through the midpoint makes the
            ' line perpendicular to the chord. It reads the active document's editor, so a
            ' document must be current.
            ln.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(Math.PI / 2, coordSys.Zaxis, ptOnLine))

            Dim intersectionPts As New Autodesk.AutoCAD.Geometry.Point3dCollection
            ' ExtendArgument lets the bisector be extended, so it reaches the pipe however far the
            ' pipe bows from the chord.
            pressPipe.IntersectWith(ln, Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendArgument, intersectionPts, Nothing, Nothing)

            For Each pt As Autodesk.AutoCAD.Geometry.Point3d In intersectionPts
                ' A fresh chord is needed because ln has been rotated. A closest point taken
                ' without extension keeps the test within the chord segment.
                Using ln3 As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(pressPipe.StartPoint.X, pressPipe.StartPoint.Y, 0), New Autodesk.AutoCAD.Geometry.Point3d(pressPipe.EndPoint.X, pressPipe.EndPoint.Y, 0))
                    Dim ptInSel As Autodesk.AutoCAD.Geometry.Point3d = ln3.GetClosestPointTo(pt, False)
                    Dim dist As Double = ptInSel.DistanceTo(pt)
                    ' A nonzero distance means the crossing lies off the chord. Example: chord
                    ' (0,0) to (10,0) and an arc through (5,2) give a distance of 2 and return
                    ' True.
                    Dim t = Not dist.ApproximatelyEquals(0)
                    If t Then
                        midPt = pt
                        Return True
                    End If
                End Using
            Next
        End Using

        Return False
    End Function

    ''' <summary>
    ''' midPt must lie on the pipe between its ends, as IsCurvePipe supplies, because three
    ''' collinear points cannot define a circular arc.
    ''' </summary>
    Function GetRadius(pressPipe As PressurePipe, midPt As Autodesk.AutoCAD.Geometry.Point3d, ByRef length2d As Double, ByRef length3d As Double) As Double
        Using arc2d As New Autodesk.AutoCAD.Geometry.CircularArc2d(pressPipe.StartPoint.ToPoint2d, midPt.ToPoint2d, pressPipe.EndPoint.ToPoint2d)
            ' Plan arc length, measured between the arc parameters of the two pipe ends.
            length2d = arc2d.GetLength(arc2d.GetParameterOf(pressPipe.StartPoint.ToPoint2d), arc2d.GetParameterOf(pressPipe.EndPoint.ToPoint2d))
            ' The Z change is treated as spread evenly along the arc. Example: arc length 30 and a
            ' rise of 4 give sqrt(900 + 16), about 30.27.
            length3d = Math.Sqrt(Math.Pow(length2d, 2) + Math.Pow(pressPipe.EndPoint.Z - pressPipe.StartPoint.Z, 2))
            ' Radius of the circle through start, midPt and end.
            Return arc2d.Radius
        End Using
    End Function

End Module
