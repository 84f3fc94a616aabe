' Planar geometry helpers for AutoCAD and Civil 3D: distances, directions, polar offsets, line
' intersection, perpendicular feet, arc centres from bulges and angle-range tests, mostly on X and
' Y only. Directions are radians counterclockwise from the positive X axis, kept in [0, 2π) by
' solleRen_GetAngle, and the arc and sweep helpers depend on that range. The chain ends in
' solleRen_GetAlignmentLengthFrom0toPT, which turns an alignment into a lightweight polyline,
' finds the point on its segments nearest a given point through the line and arc projection
' helpers, and adds the full lengths of earlier segments to the partial length within the nearest
' one. Several routines report outcomes as integer codes 0 to 3, so callers must branch on them.
' solleRen_CreatePoint writes a marker point into model space of the active document in its own
' committed transaction.
Option Compare Text

Imports System.Math

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.UI
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports rxClass = Autodesk.AutoCAD.Runtime
Imports acadDB = Autodesk.AutoCAD.DatabaseServices
Imports acadCOM = Autodesk.AutoCAD.Interop
Imports AecCOM = Autodesk.AutoCAD.Interop.Common
Imports aeccCOM = Autodesk.AECC.Interop.UI
Imports aeccDB = Autodesk.AECC.Interop.Land
Imports adsk = Autodesk.AutoCAD


Imports adskGeometry = Autodesk.AutoCAD.Geometry
Imports adskComInterop = Autodesk.AutoCAD.Interop
Imports adskComInteropComon = Autodesk.AutoCAD.Interop.Common
Imports adckDatabaseServices = Autodesk.AutoCAD.DatabaseServices
Imports IntCom = Autodesk.AutoCAD.Interop.Common


Imports adkgeo = Autodesk.AutoCAD.Geometry
Imports acadInterop = Autodesk.AutoCAD.Interop
Imports acadInteropCommon = Autodesk.AutoCAD.Interop.Common


Imports adskColor = Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput

Module qM_GeomUtility
    ''' <summary>
    ''' Plan distance only: Z is ignored, so (0,0,5) to (3,4,0) gives 5.
    ''' </summary>
    Public Function solleRen_GetDist2D(pt1 As Point3d, pt2 As Point3d) As Double
        solleRen_GetDist2D = Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2)
    End Function
    ''' <summary>
    ''' Reads only indexes 0 and 1, so each array needs at least two elements; any Z value is
    ''' ignored.
    ''' </summary>
    Public Function solleRen_GetDist2D(pt1() As Double, pt2() As Double) As Double
        solleRen_GetDist2D = Sqrt((pt1(0) - pt2(0)) ^ 2 + (pt1(1) - pt2(1)) ^ 2)
    End Function


    ''' <summary>
    ''' Direction from q_pt1 to q_pt2, counterclockwise from +X, in [0, 2π). Coincident points fall
    ''' into the vertical branch and return 1.5π.
    ''' </summary>
    Public Function solleRen_GetAngle(q_pt1 As Point3d, q_pt2 As Point3d) As Double
        Dim alpha As Double
        alpha = 0.0#
        ' Equal X is handled apart so the slope below never divides by zero; straight up is 0.5π,
        ' straight down 1.5π.
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                alpha = 0.5 * PI
            Else
                alpha = 1.5 * PI
            End If
        Else
            ' Atan only yields (-π/2, π/2), so the quadrant is repaired next: for (0,0) to (-1,-1)
            ' it gives π/4, plus π is 5π/4; for (0,0) to (1,-1) it gives -π/4, plus 2π is 7π/4.
            alpha = Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then
                alpha = PI + alpha
            ElseIf alpha < 0.0# Then
                alpha = (2 * PI) + alpha
            End If
        End If
        ' Adding 2π to a tiny negative angle can round to exactly 2π; folding it to 0 keeps the
        ' result below 2π.
        If alpha = (2 * PI) Then alpha = 0.0#
        solleRen_GetAngle = alpha
    End Function


    ''' <summary>
    ''' Same computation as the Point3d overload, but it reads index 2 of each array, so both need
    ''' three elements even though Z plays no part.
    ''' </summary>
    Public Function solleRen_GetAngle(q_ptD1 As Double(), q_ptD2 As Double()) As Double
        Dim alpha As Double
        Dim q_pt1 As New Point3d(q_ptD1(0), q_ptD1(1), q_ptD1(2))
        Dim q_pt2 As New Point3d(q_ptD2(0), q_ptD2(1), q_ptD2(2))
        alpha = 0.0#
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                alpha = 0.5 * PI
            Else
                alpha = 1.5 * PI
            End If
        Else
            alpha = Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then
                alpha = PI + alpha
            ElseIf alpha < 0.0# Then
                alpha = (2 * PI) + alpha
            End If
        End If
        If alpha = (2 * PI) Then alpha = 0.0#
        solleRen_GetAngle = alpha
    End Function


    ''' <summary>
    ''' Z is carried over unchanged: (1,1,2) at angle π/2 and distance 3 gives (1,4,2).
    ''' </summary>
    Public Function solleRen_Polar(q_pt As Point3d, q_angle As Double, q_dist As Double) As Point3d
        'Spits a Point Polar from q_pt with q_angle and q_dist 
        solleRen_Polar = New Point3d(q_pt.X + (q_dist * Cos(q_angle)), q_pt.Y + (q_dist * Sin(q_angle)), q_pt.Z)
    End Function

    ''' <summary>
    ''' Both input and result are three-element arrays; the input needs index 2 and the result is a
    ''' new array.
    ''' </summary>
    Public Function solleRen_Polar(q_ptD As Double(), q_angle As Double, q_dist As Double) As Double()
        'Spits a Point Polar from q_pt with q_angle and q_dist 
        Dim q_pt As New Point3d(q_ptD(0), q_ptD(1), q_ptD(2))
        Dim res As Point3d = New Point3d(q_pt.X + (q_dist * Cos(q_angle)), q_pt.Y + (q_dist * Sin(q_angle)), q_pt.Z)
        solleRen_Polar = {res.X, res.Y, res.Z}
    End Function

    ''' <summary>
    ''' Unlike the distance and angle helpers, this averages Z as well.
    ''' </summary>
    Public Function solleRen_GetMidPoint(q_pt1 As Point3d, q_pt2 As Point3d) As Point3d
        solleRen_GetMidPoint = New Point3d((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2, (q_pt1.Z + q_pt2.Z) / 2)
    End Function
    ''' <summary>
    ''' Returns a flat list X, Y, Z per vertex, so its length is three times the vertex count. The
    ''' polyline must belong to the active document's database, because the vertex ids are opened
    ''' through that database's transaction.
    ''' </summary>
    Public Function solleRen_GetPolyline3DPoints(q_aaa As Polyline3d) As List(Of Double)
        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        solleRen_GetPolyline3DPoints = New List(Of Double)

        ' The transaction is only read from and never committed; disposing it ends it.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Enumerating a Polyline3d yields the ObjectIds of its vertices in order.
            For Each id As ObjectId In q_aaa
                Dim itera As PolylineVertex3d = tr.GetObject(id, OpenMode.ForRead)
                solleRen_GetPolyline3DPoints.Add(itera.Position.X)
                solleRen_GetPolyline3DPoints.Add(itera.Position.Y)
                solleRen_GetPolyline3DPoints.Add(itera.Position.Z)
            Next

        End Using
    End Function

    ''' <summary>
    ''' Each call opens, fills and commits its own transaction, so many calls mean many
    ''' transactions.
    ''' </summary>
    Public Sub solleRen_CreatePoint(q_pt As Point3d)
        'Create a Point in Model Space
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim dbP As New DBPoint(q_pt)
            ' Database defaults are applied first so the colour index set next is not overwritten.
            dbP.SetDatabaseDefaults()
            dbP.ColorIndex = 2
            btr.AppendEntity(dbP)
            ' Registers the new point with the transaction so it is kept when the transaction
            ' commits.
            trans.AddNewlyCreatedDBObject(dbP, True)
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' A two-element array is placed at Z = 0; fewer than two elements cannot be read.
    ''' </summary>
    Public Sub solleRen_CreatePoint(q_pt() As Double)
        If q_pt.Length < 3 Then
            solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), 0.0#))
        Else
            solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), q_pt(2)))
        End If
    End Sub
    Public Sub solleRen_CreatePoint(q_X As Double, q_Y As Double, q_Z As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, q_Z))
    End Sub
    Public Sub solleRen_CreatePoint(q_X As Double, q_Y As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, 0.0#))
    End Sub


    ''' <summary>
    ''' The centre lies on the perpendicular bisector of the chord, (chord/2)/tan(angle/2) from the
    ''' midpoint, left of the start-to-finish direction. Start (0,0), finish (2,0), angle π/2:
    ''' offset 1/tan(π/4) = 1, centre (1,1), radius √2. A negative angle gives a negative offset, so
    ''' the centre moves to the right.
    ''' </summary>
    Public Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt As Double(), q_FinishPt As Double(), q_BulgeAngle As Double) As Point3d
        ' This overload flattens both points to Z = 0, so the returned centre also has Z = 0.
        Dim q_StartPtPT3d As New Point3d(q_StartPt(0), q_StartPt(1), 0.0#)
        Dim q_FinishPtPT3d As New Point3d(q_FinishPt(0), q_FinishPt(1), 0.0#)
        Dim q_Dist = solleRen_GetDist2D(q_StartPt, q_FinishPt)

        Dim q_AngleOfStartFinish As Double = solleRen_GetAngle(q_StartPtPT3d, q_FinishPtPT3d)
        ' At an angle of π the tangent is huge and the offset near 0, putting the centre on the
        ' chord midpoint; callers skip near-zero bulges before calling, because tan(0) would be
        ' zero here.
        Dim q_Ltemp As Double = ((q_Dist / 2) / Tan(q_BulgeAngle / 2))
        Dim q_MidPoint As Point3d = solleRen_GetMidPoint(q_StartPtPT3d, q_FinishPtPT3d)

        ' Adding π/2 to the chord direction turns the offset to the left side of travel from start
        ' to finish.
        Return solleRen_Polar(q_MidPoint, q_AngleOfStartFinish + (PI / 2), q_Ltemp)
    End Function


    Public Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d
        Dim q_Dist = solleRen_GetDist2D(q_StartPt, q_FinishPt)

        Dim q_AngleOfStartFinish As Double = solleRen_GetAngle(q_StartPt, q_FinishPt)
        Dim q_Ltemp As Double = ((q_Dist / 2) / Tan(q_BulgeAngle / 2))
        Dim q_MidPoint As Point3d = solleRen_GetMidPoint(q_StartPt, q_FinishPt)

        Return solleRen_Polar(q_MidPoint, q_AngleOfStartFinish + (PI / 2), q_Ltemp)
    End Function

    ''' <summary>
    ''' A bulge is tan(θ/4), so the included angle is 4·Atan(bulge): bulge 1 gives π, a semicircle.
    ''' The parameter holds the bulge value, and its sign carries through to put the centre left for
    ''' positive and right for negative bulges.
    ''' </summary>
    Public Function solleRen_GetCenterPointFrom2ptsAndBulge(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d
        Return solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt, q_FinishPt, Atan(q_BulgeAngle) * 4)
    End Function

    ''' <summary>
    ''' Intersects the infinite lines through q_pt1–q_pt2 and q_pt3–q_pt4 in slope-intercept form
    ''' and returns a point at Z = 0. q_Precision serves both as the X span that counts as vertical
    ''' and as the slope difference that counts as parallel. When q_Flag ends False, q_RetVal is
    ''' left as the caller passed it.
    ''' </summary>
    Public Sub solleRen_GetInterSection2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_pt4 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0.0#)
        q_Flag = True
        Dim k As Double
        Dim b As Double
        Dim q_xSame As Boolean
        Dim q_ySame As Boolean

        ' A line is vertical when its X span is at most q_Precision, so with a tolerance of 0
        ' only an exactly vertical line is.
        If Abs(q_pt2.X - q_pt1.X) <= q_Precision Then
            q_xSame = True
        Else
            k = (q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X)
            b = q_pt1.Y - k * q_pt1.X
        End If

        Dim k1 As Double
        Dim b1 As Double
        If Abs(q_pt4.X - q_pt3.X) <= q_Precision Then
            q_ySame = True
        Else
            k1 = (q_pt4.Y - q_pt3.Y) / (q_pt4.X - q_pt3.X)
            b1 = q_pt3.Y - k1 * q_pt3.X

        End If

        ' Two vertical lines are parallel or identical, so there is no single crossing.
        If (q_xSame And q_ySame) Then
            q_Flag = False
        End If
        If (k1.GetType.Name = "Double") And (k.GetType.Name = "Double") Then
            ' Slopes are compared only when neither line is vertical; k and b stay 0 for a
            ' vertical line.
            If Not (q_xSame Or q_ySame) Then
                If Abs(k1 - k) <= q_Precision Then
                    q_Flag = False
                End If
            End If
        End If

        If q_Flag Then
            q_Flag = True
            If q_xSame Then
                ' First line vertical at x = q_pt2.X: line (2,0)-(2,5) against (0,0)-(4,4) with k1
                ' = 1, b1 = 0 gives (2,2).
                q_RetVal = New Point3d(q_pt2.X, (k1 * q_pt2.X) + b1, 0.0#)
            ElseIf q_ySame Then
                q_RetVal = New Point3d(q_pt4.X, (k * q_pt4.X) + b, 0.0#)
            Else
                ' Solves kx + b = k1x + b1: for y = x and y = -x + 4, x = (4 - 0)/(1 + 1) = 2 and
                ' y = 2.
                q_RetVal = New Point3d((b1 - b) / (k - k1), (k * (b1 - b) / (k - k1)) + b, 0.0#)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Foot of the perpendicular from q_pt3 onto the infinite line q_pt1–q_pt2. The second point is
    ''' 10000 units from q_pt3 at the line direction plus π/2; since the intersection treats both as
    ''' infinite lines, that distance only supplies a second point.
    ''' </summary>
    Public Sub solleRen_GetPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0.0#)
        Dim q_TemAngle As Double
        Dim q_TemPT As Point3d

        q_TemAngle = solleRen_GetAngle(q_pt1, q_pt2) + (PI / 2)
        q_TemPT = solleRen_Polar(q_pt3, q_TemAngle, 10000)
        solleRen_GetInterSection2D(q_pt1, q_pt2, q_pt3, q_TemPT, q_RetVal, q_Flag, q_Precision)
    End Sub


    ''' <summary>
    ''' Treats q_pt1 as the minimum corner and q_pt2 as the maximum corner without sorting them, so
    ''' swapped corners give 0. Returns 0 outside, 1 inside, and 2 when any single coordinate lies
    ''' on a box edge: box (0,0)-(4,4) with (0,2) gives 2.
    ''' </summary>
    Public Function solleRen_PTinBB(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0.0#) As Integer


        'q_pt3 in bounding box q_pt1 and q_pt2
        'RetVal: 1: oke, 0: err, 2: q_pt3 trùng q_pt1 hay q_pt 2
        solleRen_PTinBB = 0

        If q_pt1.X - q_Precision <= q_pt3.X And _
            q_pt1.Y - q_Precision <= q_pt3.Y And _
            q_pt2.X + q_Precision >= q_pt3.X And _
            q_pt2.Y + q_Precision >= q_pt3.Y Then

            solleRen_PTinBB = 1

            If Abs(q_pt1.X - q_pt3.X) <= q_Precision Or _
            Abs(q_pt1.Y - q_pt3.Y) <= q_Precision Or _
            Abs(q_pt2.X - q_pt3.X) <= q_Precision Or _
            Abs(q_pt2.Y - q_pt3.Y) <= q_Precision Then
                solleRen_PTinBB = 2
            End If
        End If

    End Function

    ''' <summary>
    ''' q_State comes from solleRen_IsPointBelongToLine, so 0 means the foot lies off the segment;
    ''' the intersection flag is not consulted.
    ''' </summary>
    Public Sub solleRen_GetObviousPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_State As Integer, Optional q_Precision As Double = 0.0#)
        'Get foot of perpendiculars from q_pt3 to q_pt1 - q_pt2 
        'return q_state: 1: foot is on line q_pt1 - q_pt2
        '2: is q_pt1
        '3: is q_pt2
        Dim q_Flag As Boolean
        solleRen_GetPerpendicular2D(q_pt1, q_pt2, q_pt3, q_RetVal, q_Flag, q_Precision)
        q_State = solleRen_IsPointBelongToLine(q_pt1, q_pt2, q_RetVal, q_Precision)
    End Sub

    ''' <summary>
    ''' Endpoint matches by plan distance are tested first. Otherwise, on each axis r = (p1 -
    ''' p3)/(p3 - p2) is non-negative only when p3 lies between p1 and p2, and equal X and Y ratios
    ''' mean collinear. p1 (0,0), p2 (4,2), p3 (2,1) gives ratios 1 and 1, so 1; p3 (6,3) gives X
    ''' ratio -3, so 0.
    ''' </summary>
    Public Function solleRen_IsPointBelongToLine(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0.0#) As Integer
        'Point 3 is belong to Line(point 1, point 2)
        'return: 1: Yes
        '2: no - q_pt3 = q_pt1
        '3: no - q_pt3 = q_pt2
        '0: q_pt3 <> line(q_pt1 - q_pt2)
        If solleRen_GetDist2D(q_pt1, q_pt3) <= q_Precision Then
            solleRen_IsPointBelongToLine = 2
        ElseIf solleRen_GetDist2D(q_pt2, q_pt3) <= q_Precision Then
            solleRen_IsPointBelongToLine = 3
        ElseIf Round(q_pt3.X - q_pt2.X, 6) = 0.0# And (Round((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y), 6) >= 0.0#) Then
            solleRen_IsPointBelongToLine = 1
        ElseIf Round(q_pt3.Y - q_pt2.Y, 6) = 0.0# And (Round((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X), 6) >= 0.0#) Then
            solleRen_IsPointBelongToLine = 1
        ElseIf ((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X) >= 0.0#) And (((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y)) >= 0.0#) Then
            ' When both ratios are non-negative but differ, nothing is assigned and the function
            ' returns the Integer default 0.
            If ((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X)) = ((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y)) Or Round((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X), 6) = Round((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y), 6) Then solleRen_IsPointBelongToLine = 1
        Else
            solleRen_IsPointBelongToLine = 0
        End If
    End Function

    ''' <summary>
    ''' Tests whether q_angle1 lies in the counterclockwise sweep from q_StartAngle to
    ''' q_FinishAngle, with angles in [0, 2π). Start and finish matches are plain differences, so no
    ''' match is made across the 0/2π seam. q_precision is in radians.
    ''' </summary>
    Public Function solleRen_IsAng3BetweenAng1andAng2(q_StartAngle As Double, q_FinishAngle As Double, q_angle1 As Double, q_precision As Double) As Integer
        'kiem tra so qua goc 1 trùng với goc noi của cung tròng, tại goc 2 trùng với điểm cuối của cung trong
        If Abs(q_StartAngle - q_angle1) <= q_precision Then
            solleRen_IsAng3BetweenAng1andAng2 = 2
        ElseIf Abs(q_FinishAngle - q_angle1) <= q_precision Then
            solleRen_IsAng3BetweenAng1andAng2 = 3
        ElseIf (q_StartAngle <= q_FinishAngle) Then
            If (q_StartAngle <= q_angle1) And (q_angle1 <= q_FinishAngle) Then
                solleRen_IsAng3BetweenAng1andAng2 = 1
            Else
                solleRen_IsAng3BetweenAng1andAng2 = 0
            End If
        ElseIf (q_StartAngle >= q_FinishAngle) AndAlso ((q_StartAngle <= q_angle1) And (q_angle1 <= (2 * PI)) Or (0 <= q_angle1) And (q_angle1 <= q_FinishAngle)) Then
            solleRen_IsAng3BetweenAng1andAng2 = 1
        Else
            solleRen_IsAng3BetweenAng1andAng2 = 0
        End If
    End Function
    ''' <summary>
    ''' Projects q_pt3 radially onto the bulge arc from q_pt1 to q_pt2. If its direction from the
    ''' centre falls outside the arc's sweep, it returns the nearer endpoint instead.
    ''' </summary>
    Public Function solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_bulge As Double, Optional q_Precision As Double = 0.0#) As Point3d
        Dim q_centerPoint As Point3d
        Dim q_radius As Double
        Dim q_angle, q_startAngle, q_endAngle As Double
        Dim q_term As Integer
        'Get center Pointfrom startpoint, finishpoint, bulgeAngle
        q_centerPoint = solleRen_GetCenterPointFrom2ptsAndBulge(q_pt1, q_pt2, q_bulge)
        'Get radius
        q_radius = solleRen_GetDist2D(q_centerPoint, q_pt1)
        'Get angle pt3
        q_angle = solleRen_GetAngle(q_centerPoint, q_pt3)
        q_startAngle = solleRen_GetAngle(q_centerPoint, q_pt1)
        q_endAngle = solleRen_GetAngle(q_centerPoint, q_pt2)
        ' A negative bulge runs clockwise from q_pt1 to q_pt2, so the angles are swapped to
        ' express the same arc as a counterclockwise sweep from q_pt2 to q_pt1.
        If q_bulge < 0.0# Then
            Dim q_m As Double
            q_m = q_startAngle
            q_startAngle = q_endAngle
            q_endAngle = q_m
        End If


        q_term = solleRen_IsAng3BetweenAng1andAng2(q_startAngle, q_endAngle, q_angle, q_Precision)
        ' Undoes the swap on the endpoint codes so 2 still means q_pt1 and 3 still means q_pt2.
        If q_bulge < 0.0# Then
            If q_term = 2 Then
                q_term = 3
            ElseIf q_term = 3 Then
                q_term = 2
            End If
        End If
        If q_term = 2 Then
            solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt1
        ElseIf q_term = 3 Then
            solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt2
        ElseIf q_term = 1 Then
            ' Along the ray from the centre through q_pt3, the point at the radius is the closest
            ' point on the circle.
            solleRen_ReturnPerpenToBulgeArchOrClosetStation = solleRen_Polar(q_centerPoint, q_angle, q_radius)
        Else
            ' Ties go to q_pt1.
            If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then
                solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt1
            Else
                solleRen_ReturnPerpenToBulgeArchOrClosetStation = q_pt2
            End If
        End If

    End Function


    ''' <summary>
    ''' Straight-segment counterpart: the perpendicular foot when it lands on the segment, otherwise
    ''' the nearer endpoint, with ties going to q_pt1.
    ''' </summary>
    Public Function solleRen_ReturnPerpenToLineOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0.0#) As Point3d
        'ge perpendicular from q_pt3 to q_pt1- q_pt2 or closet station q_pt1- q_pt2

        Dim q_RetVal As Point3d
        Dim q_State As Integer
        solleRen_GetObviousPerpendicular2D(q_pt1, q_pt2, q_pt3, q_RetVal, q_State, q_Precision)
        If q_State = 2 Then
            solleRen_ReturnPerpenToLineOrClosetStation = q_pt1
        ElseIf q_State = 3 Then
            solleRen_ReturnPerpenToLineOrClosetStation = q_pt2
        ElseIf q_State = 1 Then
            solleRen_ReturnPerpenToLineOrClosetStation = q_RetVal
        Else
            If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then
                solleRen_ReturnPerpenToLineOrClosetStation = q_pt1
            Else
                solleRen_ReturnPerpenToLineOrClosetStation = q_pt2
            End If
        End If
    End Function
    ''' <summary>
    ''' Counterclockwise sweep at the corner from the ray toward q_RayPt1 to the ray toward
    ''' q_RayPt2, in [0, 2π). Directions π/4 then 3π/4 give π/2; 3π/2 then π/2 give 2π - 3π/2 + π/2
    ''' = π; equal directions give 0.
    ''' </summary>
    Public Function solleRen_GetAngleBy3PtsCCW(q_RayPt1 As Point3d, q_CornerPt As Point3d, q_RayPt2 As Point3d) As Double
        Dim q_RetVal As Double
        Dim q_Angle1, q_Angle2 As Double


        q_Angle1 = solleRen_GetAngle(q_CornerPt, q_RayPt1)
        q_Angle2 = solleRen_GetAngle(q_CornerPt, q_RayPt2)

        If q_Angle1 <= q_Angle2 Then
            q_RetVal = q_Angle2 - q_Angle1
        Else
            q_RetVal = (2 * PI) - q_Angle1 + q_Angle2
        End If
        solleRen_GetAngleBy3PtsCCW = q_RetVal
    End Function


    ''' <summary>
    ''' Length along the alignment's polyline from its first vertex to the point on it nearest
    ''' q_pt3, and it also leaves a marker point there. q_prec passes to helpers that use it both as
    ''' a length and as an angle tolerance.
    ''' </summary>
    Public Function solleRen_GetAlignmentLengthFrom0toPT(q_Al As AeccAlignment, q_pt3 As Point3d, Optional q_prec As Double = 0.0#) As Double
        Dim q_Plw As AcadLWPolyline
        q_Plw = q_Al.GetLwPolyline

        ' Each row holds X, Y and the bulge of the segment that starts at that vertex; the flat
        ' coordinate array has two values per vertex, so half its length is the vertex count.
        Dim q_List3ColArr As New List(Of Double())
        For q_i As Integer = 0 To (CType(q_Plw.Coordinates, Double()).Length / 2) - 1
            Dim q_DoubleArr() As Double = {q_Plw(q_i)(0), _
                                          q_Plw(q_i)(1), _
                                          q_Plw.GetBulge(q_i)}

            q_List3ColArr.Add(q_DoubleArr)
        Next
        Dim q_Result As Double
        Dim q_Rec As Integer
        Dim q_ClosestPT As Point3d

        Dim q_Dval1 As Double = 999999999

        ' Stops at Count - 2 because each pass pairs a vertex with the next, so the last vertex's
        ' bulge is never read and no closing segment is considered.
        For q_i As Integer = 0 To q_List3ColArr.Count - 2

            Dim q_Dist1 As Double
            Dim q_TemppBounges As Double = q_List3ColArr(q_i)(2)

            Dim q_pt1, q_pt2, q_PTres As Point3d
            q_pt1 = New Point3d(q_List3ColArr(q_i)(0), q_List3ColArr(q_i)(1), 0.0#)
            q_pt2 = New Point3d(q_List3ColArr(q_i + 1)(0), q_List3ColArr(q_i + 1)(1), 0.0#)

            ' Bulges of magnitude 1e-6 or less are treated as straight, which also keeps tan(0)
            ' out of the centre computation.
            If Abs(q_TemppBounges) > 0.000001 Then
                q_PTres = solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_pt1, q_pt2, q_pt3, q_TemppBounges, q_prec)
                Dim q_CenPT As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_pt1, q_pt2, q_TemppBounges)

                Dim q_redi As Double = solleRen_GetDist2D(q_CenPT, q_pt1)
                Dim q_Angle As Double

                ' A positive bulge sweeps counterclockwise from q_pt1, so the sweep from q_pt1 to
                ' the foot is measured that way; a negative bulge is measured from the foot back
                ' to q_pt1. Arc length is sweep times radius: radius 10 and sweep π/2 give about
                ' 15.708.
                If q_TemppBounges >= 0.0# Then
                    q_Angle = solleRen_GetAngleBy3PtsCCW(q_pt1, q_CenPT, q_PTres)
                Else
                    q_Angle = solleRen_GetAngleBy3PtsCCW(q_PTres, q_CenPT, q_pt1)
                End If

                q_Dist1 = q_Angle * (q_redi)

            Else
                q_PTres = solleRen_ReturnPerpenToLineOrClosetStation(q_pt1, q_pt2, q_pt3, q_prec)
                q_Dist1 = solleRen_GetDist2D(q_pt1, q_PTres)

            End If
            ' Strict comparison keeps the earlier segment when two are equally near.
            If q_Dval1 > solleRen_GetDist2D(q_pt3, q_PTres) Then
                q_Dval1 = solleRen_GetDist2D(q_pt3, q_PTres)
                q_ClosestPT = q_PTres
                q_Rec = q_i
                q_Result = q_Dist1
            End If
        Next

        ' Every call adds a visible point in model space at the nearest location.
        solleRen_CreatePoint(q_ClosestPT)
        Dim q_Result2 As Double

        q_Result2 = q_Result
        'Get DistTostartbounges
        For q_i As Integer = 0 To q_Rec - 1
            Dim q_Dist2 As Double
            Dim q_TemppBounges As Double = q_List3ColArr(q_i)(2)

            Dim q_CenPT As Point3d
            Dim q_pt1, q_pt2 As Point3d
            q_pt1 = New Point3d(q_List3ColArr(q_i)(0), q_List3ColArr(q_i)(1), 0.0#)
            q_pt2 = New Point3d(q_List3ColArr(q_i + 1)(0), q_List3ColArr(q_i + 1)(1), 0.0#)

            If Abs(q_TemppBounges) > 0.000001 Then
                q_CenPT = solleRen_GetCenterPointFrom2ptsAndBulge(q_pt1, q_pt2, q_TemppBounges)

                Dim q_redi As Double = solleRen_GetDist2D(q_CenPT, q_pt1)

                Dim q_Angle As Double

                If q_TemppBounges >= 0.0# Then
                    ' The same orientation rule as above, applied to the whole arc from q_pt1 to
                    ' q_pt2.
                    q_Angle = solleRen_GetAngleBy3PtsCCW(q_pt1, q_CenPT, q_pt2)
                Else
                    q_Angle = solleRen_GetAngleBy3PtsCCW(q_pt2, q_CenPT, q_pt1)
                End If
                q_Dist2 = q_Angle * q_redi

            Else
                q_Dist2 = solleRen_GetDist2D(q_pt1, q_pt2)
            End If
            q_Result2 += q_Dist2
        Next
        ' The vertex data was copied into q_List3ColArr at the start, so the polyline from
        ' GetLwPolyline can be removed once the sums are done.
        q_Plw.Delete()
        solleRen_GetAlignmentLengthFrom0toPT = q_Result2
    End Function

End Module
