' Plane geometry helpers for AutoCAD and Civil 3D: 2D distances, angles normalised to [0, 2π),
' polar offsets, arc centres from bulges, line intersections and perpendicular feet, plus routines
' that add DBPoints to model space and read 3D polyline vertices. Projection onto a straight
' segment runs from solleRen_GetPerpendicular2D through solleRen_GetInterSection2D, and
' solleRen_IsPointBelongToLine then classifies the foot. Projection onto an arc goes through
' solleRen_GetCenterPointFrom2ptsAndBulge and solleRen_IsAng3BetweenAng1andAng2.
' solleRen_GetAlignmentLengthFrom0toPT combines both to measure distance along an alignment's
' polyline up to the point nearest a given point. The two database helpers each open the active
' document's database in their own transaction.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices


Module qM_GeomUtility
    '----------------------------------------------------------------------------------------------Procedures
    Function solleRen_GetDist2D(pt1 As Point3d, pt2 As Point3d) As Double
        ' Z is ignored, so two points that differ only in height are at distance 0.
        solleRen_GetDist2D = Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2)
    End Function
    Function solleRen_GetDist2D(pt1 As Double(), pt2 As Double()) As Double
        ' Only indices 0 and 1 are read, so any array with at least two elements works.
        solleRen_GetDist2D = Sqrt((pt1(0) - pt2(0)) ^ 2 + (pt1(1) - pt2(1)) ^ 2)
    End Function
    ''' <summary>
    ''' Returns the direction from q_pt1 to q_pt2 in [0, 2π), measured counterclockwise from +X.
    ''' Atan only covers (-π/2, π/2), so the sign of the X difference picks the quadrant. For
    ''' example, (0,0)→(-1,-1) gives Atan(1) = π/4, plus π = 5π/4, and (0,0)→(1,-1) gives -π/4 + 2π
    ''' = 7π/4. Identical points fall into the vertical branch and return 3π/2.
    ''' </summary>
    Function solleRen_GetAngle(q_pt1 As Point3d, q_pt2 As Point3d) As Double
        Dim retVal As Double = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then retVal = PI / 2 Else retVal = 3 * PI / 2
        Else
            retVal = Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then retVal = PI + retVal Else If retVal < 0 Then retVal = 2 * PI + retVal
        End If
        ' A tiny negative Atan result plus 2π can round to exactly 2π, so this folds it back to 0
        ' and keeps the range half-open.
        If retVal = 2 * PI Then retVal = 0
        solleRen_GetAngle = retVal
    End Function
    ''' <summary>
    ''' Unlike solleRen_GetDist2D, this overload reads index 2, so both arrays need three elements
    ''' even though Z plays no part in the angle.
    ''' </summary>
    Function solleRen_GetAngle(q_ptD1 As Double(), q_ptD2 As Double()) As Double
        Dim q_pt1 As Point3d = New Point3d(q_ptD1(0), q_ptD1(1), q_ptD1(2))
        Dim q_pt2 As Point3d = New Point3d(q_ptD2(0), q_ptD2(1), q_ptD2(2))
        Dim retVal As Double = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then retVal = PI / 2 Else retVal = 3 * PI / 2
        Else
            retVal = Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then retVal = PI + retVal Else If retVal < 0 Then retVal = 2 * PI + retVal
        End If
        If retVal = 2 * PI Then retVal = 0
        solleRen_GetAngle = retVal
    End Function
    Function solleRen_Polar(q_pt As Point3d, q_angle As Double, q_dist As Double) As Point3d
        ' Z is copied from q_pt, so the offset is purely horizontal.
        solleRen_Polar = New Point3d(q_pt.X + q_dist * Cos(q_angle), q_pt.Y + q_dist * Sin(q_angle), q_pt.Z)
    End Function
    ''' <summary>
    ''' Returns a new three-element array, so the arrays fed to the array overloads need three
    ''' elements here as well.
    ''' </summary>
    Function solleRen_Polar(q_ptD As Double(), q_angle As Double, q_dist As Double) As Double()
        Dim q_pt As Point3d = New Point3d(q_ptD(0), q_ptD(1), q_ptD(2))
        Dim retVal As Point3d = New Point3d(q_pt.X + q_dist * Cos(q_angle), q_pt.Y + q_dist * Sin(q_angle), q_pt.Z)
        solleRen_Polar = {retVal.X, retVal.Y, retVal.Z}
    End Function
    Function solleRen_GetMidPoint(q_pt1 As Point3d, q_pt2 As Point3d) As Point3d
        ' Unlike solleRen_GetDist2D, this averages Z as well.
        solleRen_GetMidPoint = New Point3d((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2, (q_pt1.Z + q_pt2.Z) / 2)
    End Function
    ''' <summary>
    ''' Flattens the vertices into one list as X, Y, Z triples in the polyline's iteration order, so
    ''' vertex k sits at indices 3k to 3k+2. The transaction only reads and is disposed without
    ''' Commit.
    ''' </summary>
    Function solleRen_GetPolyline3DPoints(q_aaa As Autodesk.AutoCAD.DatabaseServices.Polyline3d) As List(Of Double)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim q_Polyline3D_vertexes As New List(Of Double)
        Using docTr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            For Each vid As Autodesk.AutoCAD.DatabaseServices.ObjectId In q_aaa
                Dim v As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d = DirectCast(docTr.GetObject(vid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d)
                q_Polyline3D_vertexes.Add(v.Position.X)
                q_Polyline3D_vertexes.Add(v.Position.Y)
                q_Polyline3D_vertexes.Add(v.Position.Z)
            Next
        End Using
        solleRen_GetPolyline3DPoints = q_Polyline3D_vertexes
    End Function
    ''' <summary>
    ''' Adds a DBPoint with colour index 2 and commits at once, so each call is its own undoable
    ''' database change.
    ''' </summary>
    Sub solleRen_CreatePoint(q_pt As Point3d)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using docTr As Transaction = db.TransactionManager.StartTransaction
            Dim blkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = docTr.GetObject(db.BlockTableId,
                                OpenMode.ForRead)
            ' Always model space, whatever layout is current, despite the variable name.
            Dim currSpaceBlkTblRcd As BlockTableRecord = docTr.GetObject(blkTbl(BlockTableRecord.ModelSpace),
                                OpenMode.ForWrite)
            Dim dbPoint As DBPoint = New DBPoint(q_pt)
            ' Defaults are applied before ColorIndex so that the explicit colour overrides the
            ' default colour rather than being reset by it.
            dbPoint.SetDatabaseDefaults()
            dbPoint.ColorIndex = 2
            currSpaceBlkTblRcd.AppendEntity(dbPoint)
            ' Registers the entity with the transaction after it is appended, so the Commit on the
            ' next line keeps it.
            docTr.AddNewlyCreatedDBObject(dbPoint, True)
            docTr.Commit()
        End Using
    End Sub
    Sub solleRen_CreatePoint(q_pt As Double())
        ' A two-element array is taken as X, Y with Z = 0; fewer than two elements fail on the
        ' index read.
        If q_pt.Length < 3 Then solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), 0)) Else solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), q_pt(2)))
    End Sub
    Sub solleRen_CreatePoint(q_X As Double, q_Y As Double, q_Z As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, q_Z))
    End Sub
    Sub solleRen_CreatePoint(q_X As Double, q_Y As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, 0))
    End Sub
    ''' <summary>
    ''' Finds the centre of the circle through both points whose arc spans the included angle
    ''' q_BulgeAngle. The centre lies on the perpendicular bisector at (d/2)/Tan(θ/2) from the
    ''' midpoint, to the left of start→finish. For example, (0,0) and (2,0) with θ = π/2 give
    ''' distance 1, so the centre is (1,1) and the radius is √2. A negative θ gives a negative
    ''' distance, which puts the centre on the right. This overload forces Z = 0.
    ''' </summary>
    Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt As Double(), q_FinishPt As Double(), q_BulgeAngle As Double) As Point3d
        Dim q_Pt1 As New Point3d(q_StartPt(0), q_StartPt(1), 0)
        Dim q_Pt2 As New Point3d(q_FinishPt(0), q_FinishPt(1), 0)
        Dim q_Dist As Double = solleRen_GetDist2D(q_StartPt, q_FinishPt)
        Dim q_BaseDist As Double = (q_Dist / 2) / Tan(q_BulgeAngle / 2)
        Dim q_SideDist As Double = (q_Dist / 2) / Sin(q_BulgeAngle / 2)
        Dim q_MasCentralAngle As Double = solleRen_GetAngle(q_Pt1, q_Pt2)
        Dim q_CalcDist As Double = (q_Dist / 2) / Tan(q_BulgeAngle / 2)
        ' Turning the chord direction by +π/2 points left of start→finish, which matches a
        ' counterclockwise arc for positive angles.
        solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides = solleRen_Polar(solleRen_GetMidPoint(q_Pt1, q_Pt2), q_MasCentralAngle + PI / 2, q_CalcDist)
    End Function
    ''' <summary>
    ''' Same construction as the array overload, but the centre takes its Z from the midpoint of the
    ''' inputs instead of 0.
    ''' </summary>
    Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d
        Dim q_Dist As Double = solleRen_GetDist2D(q_StartPt, q_FinishPt)
        Dim q_BaseDist As Double = (q_Dist / 2) / Tan(q_BulgeAngle / 2)
        Dim q_SideDist As Double = (q_Dist / 2) / Sin(q_BulgeAngle / 2)
        Dim q_MasCentralAngle As Double = solleRen_GetAngle(q_StartPt, q_FinishPt)
        Dim q_CalcDist As Double = (q_Dist / 2) / Tan(q_BulgeAngle / 2)
        solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides = solleRen_Polar(solleRen_GetMidPoint(q_StartPt, q_FinishPt), q_MasCentralAngle + PI / 2, q_CalcDist)
    End Function
    Function solleRen_GetCenterPointFrom2ptsAndBulge(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d
        ' The value passed as q_BulgeAngle is treated as a polyline bulge: 4·Atan(bulge) is the
        ' arc's included angle. Bulge 1 gives π, a semicircle with the centre at the chord
        ' midpoint. A negative bulge gives a clockwise arc with its centre to the right.
        solleRen_GetCenterPointFrom2ptsAndBulge = solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt, q_FinishPt, Atan(q_BulgeAngle) * 4)
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through pt1-pt2 and pt3-pt4, always with Z = 0. When q_Flag
    ''' ends False, q_RetVal is left as passed in. A line counts as vertical when its X span is at
    ''' most q_Precision, so with the default of 0 only an exactly vertical line does.
    ''' </summary>
    Sub solleRen_GetInterSection2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_pt4 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0)
        q_Flag = True

        ' Each non-vertical line is held as y = a·x + b; FlagN marks line N as vertical, and then
        ' its a and b stay 0.
        Dim Flag1, Flag2 As Boolean
        Dim a1, a2, b1, b2 As Double

        If Abs(q_pt2.X - q_pt1.X) <= q_Precision Then
            Flag1 = True
        Else
            a1 = (q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X)
            b1 = q_pt1.Y - a1 * q_pt1.X
        End If

        If Abs(q_pt4.X - q_pt3.X) <= q_Precision Then
            Flag2 = True
        Else
            a2 = (q_pt4.Y - q_pt3.Y) / (q_pt4.X - q_pt3.X)
            b2 = q_pt3.Y - a2 * q_pt3.X
        End If

        ' Two vertical lines are treated as having no intersection, even when they coincide.
        If Flag1 And Flag2 Then q_Flag = False

        ' Two non-vertical lines whose slopes differ by at most q_Precision are treated as
        ' parallel.
        If a2.GetType.Name = "Double" And a1.GetType.Name = "Double" And Not (Flag1 Or Flag2) Then If Abs(a2 - a1) <= q_Precision Then q_Flag = False

        If q_Flag = True Then
            q_Flag = True
            If Flag1 Then
                q_RetVal = New Point3d(q_pt2.X, a2 * q_pt2.X + b2, 0)
            ElseIf Flag2 Then
                q_RetVal = New Point3d(q_pt4.X, a1 * q_pt4.X + b1, 0)
            Else
                ' Solves a1·x + b1 = a2·x + b2. For example, y = x and y = -x + 2 give x = (2 -
                ' 0)/(1 + 1) = 1 and y = 1.
                q_RetVal = New Point3d((b2 - b1) / (a1 - a2), a1 * (b2 - b1) / (a1 - a2) + b1, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the foot of the perpendicular from q_pt3 to the infinite line q_pt1–q_pt2. The foot
    ''' can lie beyond either endpoint. q_Flag and q_Precision pass straight through to
    ''' solleRen_GetInterSection2D.
    ''' </summary>
    Sub solleRen_GetPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0)
        Dim q_ang As Double = solleRen_GetAngle(q_pt1, q_pt2) + PI / 2
        ' Any second point along the normal through q_pt3 defines the same line; 10000 only sets
        ' how far away it lies.
        Dim q_far As Point3d = solleRen_Polar(q_pt3, q_ang, 10000)
        solleRen_GetInterSection2D(q_pt1, q_pt2, q_pt3, q_far, q_RetVal, q_Flag, q_Precision)
    End Sub
    ''' <summary>
    ''' q_pt1 must be the minimum corner and q_pt2 the maximum, because the corners are not sorted.
    ''' With box (0,0)-(10,10) and precision 0: (5,5) gives 1, (0,5) gives 2, and (11,5) gives 0.
    ''' </summary>
    Function solleRen_PTinBB(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Integer
        'Returns: Retval = 0 - Point q_pt3 doesn't belong to box q_pt1-q_pt2 ; Retval = 1 - yes ; Retval = 2 - point belongs to the box perimeter.
        solleRen_PTinBB = 0
        If q_pt1.X - q_Precision <= q_pt3.X And q_pt1.Y - q_Precision <= q_pt3.Y And q_pt2.X + q_Precision >= q_pt3.X And q_pt2.Y + q_Precision >= q_pt3.Y Then
            solleRen_PTinBB = 1
            If Abs(q_pt1.X - q_pt3.X) <= q_Precision Or Abs(q_pt1.Y - q_pt3.Y) <= q_Precision Or Abs(q_pt2.X - q_pt3.X) <= q_Precision Or Abs(q_pt2.Y - q_pt3.Y) <= q_Precision Then solleRen_PTinBB = 2
        End If
    End Function
    Sub solleRen_GetObviousPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_State As Integer, Optional q_Precision As Double = 0)
        'Переменная состояния ПЕРЕМЕННОЙ q_State (только на выход)
        '1 - проекция пересекается с линией
        '2 - проекция пересекается с линией в ее поцзиции 1
        '3 - проекция пересекается с линией в ее положении 2
        'Парвильные входные переменные записаны на примере линии слева направо
        'Точка любая(q_pt3). Точка q_pt1 - начальная, q_pt2 - конечная линии
        Dim q_Flag As Boolean
        ' The foot may fall outside the segment. q_State reports that through the codes of
        ' solleRen_IsPointBelongToLine.
        solleRen_GetPerpendicular2D(q_pt1, q_pt2, q_pt3, q_RetVal, q_Flag, q_Precision)
        ' The q_Flag from the intersection is not consulted. If no intersection was found,
        ' q_RetVal keeps the caller's value and that value is what gets classified.
        q_State = solleRen_IsPointBelongToLine(q_pt1, q_pt2, q_RetVal, q_Precision)
    End Sub
    ''' <summary>
    ''' The endpoint tests use q_Precision, but the interior test uses rounding to 6 decimals. A
    ''' point strictly between the ends has a non-negative ratio (pt1 − pt3)/(pt3 − pt2) that is the
    ''' same on X and Y. For example, pt1 (0,0), pt2 (4,2), pt3 (2,1) give 1 on both axes, so the
    ''' result is 1. Point (6,3) gives -3, so the result is 0. A zero difference on one axis
    ''' switches to testing only the other axis.
    ''' </summary>
    Function solleRen_IsPointBelongToLine(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Integer
        'q_QL = 0 - точка q_pt3 не пренадлежит линии q_pt1-q_pt2
        'q_QL = 1 - точка q_pt3 пренадлежит линии q_pt1-q_pt2
        'q_QL = 2 - точка q_pt3 совпадает с точкой q_pt1
        'q_QL = 3 - точка q_pt3 совпадает с точкой q_pt2
        If solleRen_GetDist2D(q_pt1, q_pt3) <= q_Precision Then solleRen_IsPointBelongToLine = 2 _
        Else If solleRen_GetDist2D(q_pt2, q_pt3) <= q_Precision Then solleRen_IsPointBelongToLine = 3 _
        Else If Round(q_pt3.X - q_pt2.X, 6) = 0 And Round((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y), 6) >= 0 Then solleRen_IsPointBelongToLine = 1 _
        Else If Round(q_pt3.Y - q_pt2.Y, 6) = 0 And Round((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X), 6) >= 0 Then solleRen_IsPointBelongToLine = 1 _
        Else If ((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X)) >= 0 And ((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y) >= 0) AndAlso (((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X)) = ((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y)) Or Round(((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X)), 6) = Round(((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y)), 6)) Then solleRen_IsPointBelongToLine = 1 Else solleRen_IsPointBelongToLine = 0

    End Function
    ''' <summary>
    ''' Angles are expected in [0, 2π], as produced by solleRen_GetAngle, and the range runs
    ''' counterclockwise from q_StartAngle to q_FinishAngle. When the start exceeds the finish, the
    ''' range wraps through 0. For example, start 11π/6 and finish π/6 accept π/12 but reject π.
    ''' q_precision only applies to the endpoint matches.
    ''' </summary>
    Function solleRen_IsAng3BetweenAng1andAng2(q_StartAngle As Double, q_FinishAngle As Double, q_angle1 As Double, q_precision As Double) As Integer
        'Returns:
        'Retval = 0 - Angle 3 is not between; 1  - yes; 2 - Angle 3 = angle 1; 3 - Angle 3 = angle 2
        If Abs(q_StartAngle - q_angle1) <= q_precision Then
            solleRen_IsAng3BetweenAng1andAng2 = 2
        Else
            If Abs(q_FinishAngle - q_angle1) <= q_precision Then
                solleRen_IsAng3BetweenAng1andAng2 = 3
            Else
                If q_StartAngle <= q_FinishAngle Then
                    If q_StartAngle <= q_angle1 And q_angle1 <= q_FinishAngle Then solleRen_IsAng3BetweenAng1andAng2 = 1 Else solleRen_IsAng3BetweenAng1andAng2 = 0
                ElseIf q_StartAngle >= q_FinishAngle Then
                    If (q_StartAngle <= q_angle1 And q_angle1 <= 2 * PI) Or (0 <= q_angle1 And q_angle1 <= q_FinishAngle) Then solleRen_IsAng3BetweenAng1andAng2 = 1 Else solleRen_IsAng3BetweenAng1andAng2 = 0
                Else
                    solleRen_IsAng3BetweenAng1andAng2 = 0
                End If
            End If
        End If
    End Function
    Function solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_bulge As Double, Optional q_Precision As Double = 0) As Point3d
        '1: q_pt3 - точка - проекция точки станции
        '2: q_pt1 - начало вектора(а)
        '3: q_pt2 - конец вектора(а)
        '4: q_bulge - bulge вектора(а)
        Dim q_BulgeArcCenterPt As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_pt1, q_pt2, q_bulge)
        ' Every point of the arc's circle is this far from the centre, so pushing q_pt3 out along
        ' its own direction from the centre gives the nearest point on the circle.
        Dim q_BulgeArcradius As Double = solleRen_GetDist2D(q_BulgeArcCenterPt, q_pt1)
        Dim q_angP3 As Double = solleRen_GetAngle(q_BulgeArcCenterPt, q_pt3)
        Dim angP1 As Double = solleRen_GetAngle(q_BulgeArcCenterPt, q_pt1)
        Dim angP2 As Double = solleRen_GetAngle(q_BulgeArcCenterPt, q_pt2)
        ' A negative bulge runs clockwise from q_pt1 to q_pt2. Swapping the angles expresses the
        ' same arc as the counterclockwise range that solleRen_IsAng3BetweenAng1andAng2 expects.
        If q_bulge < 0 Then
            Dim buf As Double = angP1
            angP1 = angP2
            angP2 = buf
        End If
        ' q_Precision is compared with angles here, so it acts as a tolerance in radians, not in
        ' drawing units.
        Dim flag As Integer = solleRen_IsAng3BetweenAng1andAng2(angP1, angP2, q_angP3, q_Precision)
        If q_bulge < 0 Then
            ' Undoes the swap on the codes, so 2 still means q_pt1 and 3 still means q_pt2.
            If flag = 2 Then flag = 3 Else If flag = 3 Then flag = 2
        End If
        ' If the radial projection falls outside the arc's sweep, the nearer endpoint is returned,
        ' and a tie goes to q_pt1.
        If flag = 2 Then solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt1 _
        Else If flag = 3 Then solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt2 _
        Else If flag = 1 Then solleRen_ReturnPerpenToBulgeArchOrClosetStation = solleRen_Polar(q_BulgeArcCenterPt, q_angP3, q_BulgeArcradius) _
        Else If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt1 Else solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt2
    End Function
    Function solleRen_ReturnPerpenToLineOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Point3d
        '1: q_pt3 - точка
        '2: q_pt1 - начало вектора(а)
        '3: q_pt2 - конец вектора(а)
        Dim q_perp As Point3d
        Dim q_flag As Integer
        ' q_flag takes the codes of solleRen_IsPointBelongToLine: 0 means the foot lies outside
        ' the segment.
        solleRen_GetObviousPerpendicular2D(q_pt1, q_pt2, q_pt3, q_perp, q_flag, q_Precision)
        ' A foot beyond the segment is replaced by the nearer endpoint, and a tie goes to q_pt1,
        ' so the result always lies on the segment.
        If q_flag = 2 Then solleRen_ReturnPerpenToLineOrClosetStation = q_pt1 _
        Else If q_flag = 3 Then solleRen_ReturnPerpenToLineOrClosetStation = q_pt2 _
        Else If q_flag = 1 Then solleRen_ReturnPerpenToLineOrClosetStation = q_perp _
        Else If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then solleRen_ReturnPerpenToLineOrClosetStation = q_pt1 Else solleRen_ReturnPerpenToLineOrClosetStation = q_pt2
    End Function
    '---------------------------------------------------------------------------ЛПФАБ
    Function solleRen_GetAngleBy3PtsCCW(q_RayPt1 As Point3d, q_CornerPt As Point3d, q_RayPt2 As Point3d) As Double
        '1: q_RayPt1 - координаты первого(изначального) луча
        '2: q_CornerPt - координаты вершины угла
        '3: q_RayPt2 - координаты конечного луча
        '4: Возвращает угол против часовой стрелки
        Dim ang1 As Double = solleRen_GetAngle(q_CornerPt, q_RayPt1)
        Dim ang2 As Double = solleRen_GetAngle(q_CornerPt, q_RayPt2)
        ' The result is the counterclockwise sweep from ray 1 to ray 2, in [0, 2π). For example,
        ' ang1 = 3π/2 and ang2 = π/2 give 2π − 3π/2 + π/2 = π. Equal directions give 0.
        If ang1 <= ang2 Then solleRen_GetAngleBy3PtsCCW = ang2 - ang1 Else solleRen_GetAngleBy3PtsCCW = 2 * PI - ang1 + ang2
    End Function
    ''' <summary>
    ''' Projects q_pt3 onto every segment of the alignment's polyline and picks the segment whose
    ''' projection is nearest. It returns the length from the polyline's start to that projection:
    ''' the partial length within the chosen segment plus the full lengths of all earlier segments.
    ''' As a side effect it adds a DBPoint at the nearest point.
    ''' </summary>
    Function solleRen_GetAlignmentLengthFrom0toPT(q_Al As Autodesk.AECC.Interop.Land.AeccAlignment, q_pt3 As Point3d, Optional q_prec As Double = 0) As Double
        Dim llAlig As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline = q_Al.GetLWPolyline

        Dim mas As New List(Of Double())
        ' Coordinates is a flat X, Y list, so half its length is the vertex count. For example, 8
        ' values give vertices 0 to 3.
        For i = 0 To llAlig.Coordinates.Length / 2 - 1
            ' The bulge stored at vertex i belongs to the segment from vertex i to vertex i + 1.
            Dim q_edge_main As Double() = {llAlig.Coordinate(i)(0), llAlig.Coordinate(i)(1), llAlig.GetBulge(i)}
            mas.Add(q_edge_main)
        Next

        ' The large start value lets the first segment always win the first comparison. With fewer
        ' than two vertices no segment is scanned, and the result is 0.
        Dim q_distTOpt As Double = 999999999
        Dim q_nearStaGlobal As Point3d
        Dim numSec As Integer
        Dim q_length_sec_glob As Double
        ' Only consecutive vertex pairs form segments, so there are vertex count − 1 of them.
        For i = 0 To mas.Count - 2
            Dim q_edgeStart As New Point3d(mas(i)(0), mas(i)(1), 0)
            Dim q_edgeFinish As New Point3d(mas(i + 1)(0), mas(i + 1)(1), 0)
            Dim q_bulge As Double = mas(i)(2)
            Dim q_length_sec As Double
            Dim q_nearest_pt As Point3d
            ' Bulges within 1e-6 of zero are handled as straight segments.
            If Abs(q_bulge) > 0.000001 Then
                q_nearest_pt = solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_edgeStart, q_edgeFinish, q_pt3, q_bulge, q_prec)
                Dim q_center As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_edgeStart, q_edgeFinish, q_bulge)
                Dim q_radius As Double = solleRen_GetDist2D(q_center, q_edgeStart)
                Dim q_angle As Double
                Dim q_angleP1 As Double
                Dim q_angleP2 As Double
                If q_bulge >= 0 Then
                    ' Arc length from the segment start to the nearest point: the sweep is taken
                    ' counterclockwise for positive bulges, and for negative ones from the nearest
                    ' point back to the start, which equals the clockwise sweep from the start.
                    q_angle = solleRen_GetAngleBy3PtsCCW(q_edgeStart, q_center, q_nearest_pt)
                    q_angleP1 = solleRen_GetAngle(q_center, q_edgeStart)
                    q_angleP2 = solleRen_GetAngle(q_center, q_nearest_pt)
                Else
                    q_angle = solleRen_GetAngleBy3PtsCCW(q_nearest_pt, q_center, q_edgeStart)
                    q_angleP1 = solleRen_GetAngle(q_center, q_nearest_pt)
                    q_angleP2 = solleRen_GetAngle(q_center, q_edgeStart)
                End If
                ' The angle is in radians, so angle × radius is arc length. For example, π/2 on
                ' radius 10 gives about 15.708.
                q_length_sec = q_angle * q_radius
            Else
                q_nearest_pt = solleRen_ReturnPerpenToLineOrClosetStation(q_edgeStart, q_edgeFinish, q_pt3, q_prec)
                q_length_sec = solleRen_GetDist2D(q_edgeStart, q_nearest_pt)
            End If

            ' The strict comparison keeps the earliest segment when two projections are equally
            ' near.
            If q_distTOpt > solleRen_GetDist2D(q_pt3, q_nearest_pt) Then
                q_distTOpt = solleRen_GetDist2D(q_pt3, q_nearest_pt)
                q_nearStaGlobal = q_nearest_pt
                numSec = i
                q_length_sec_glob = q_length_sec
            End If
        Next

        'Отладочная линия - показывает ближиашую точку на профиле, ниже - сумма предыдущих стационарных участков
        solleRen_CreatePoint(q_nearStaGlobal)

        ' For example, earlier segments of lengths 100 and 50, with the nearest point 20 into
        ' segment 2, give 20 + 100 + 50 = 170.
        Dim q_dist_prev_part As Double = q_length_sec_glob
        For q_i = 0 To numSec - 1 Step 1
            Dim q_bulge_prev As Double = mas(q_i)(2)
            Dim q_edgeStart_prev As New Point3d(mas(q_i)(0), mas(q_i)(1), 0)
            Dim q_edgeFinish_prev As New Point3d(mas(q_i + 1)(0), mas(q_i + 1)(1), 0)
            Dim q_length_sec_prev As Double
            If Abs(q_bulge_prev) > 0.000001 Then
                Dim q_center_prev As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_edgeStart_prev, q_edgeFinish_prev, q_bulge_prev)
                Dim q_radius_prev As Double = solleRen_GetDist2D(q_center_prev, q_edgeStart_prev)
                Dim q_angle_prev As Double
                If q_bulge_prev >= 0 Then
                    ' The same sweep rule as above, applied from start to finish, gives each
                    ' earlier segment's full arc length.
                    q_angle_prev = solleRen_GetAngleBy3PtsCCW(q_edgeStart_prev, q_center_prev, q_edgeFinish_prev)
                Else
                    q_angle_prev = solleRen_GetAngleBy3PtsCCW(q_edgeFinish_prev, q_center_prev, q_edgeStart_prev)
                End If
                q_length_sec_prev = q_angle_prev * q_radius_prev
            Else
                q_length_sec_prev = solleRen_GetDist2D(q_edgeStart_prev, q_edgeFinish_prev)
            End If
            q_dist_prev_part += q_length_sec_prev
        Next

        ' mas holds copies of the coordinates, so the polyline is not read again after this point
        ' and can be deleted before the return.
        llAlig.Delete()

        Return q_dist_prev_part
    End Function
End Module
