' Plane-geometry helpers for AutoCAD Point3d values and Double arrays: XY distance, direction
' angle, polar offset, midpoint, line intersection, perpendicular foot, arc centre from a chord
' and a bulge, and tests for where a point lies on a segment or an angle lies in a span. These
' helpers build up to solleRen_GetAlignmentLengthFrom0toPT. It projects a point onto every segment
' of an alignment's polyline, picks the closest projection and sums the segment lengths up to it.
' Angles are radians counterclockwise from +X. The drawing-touching routines each open their own
' transaction on the active document's database.
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry

Module qM_GeomUtility
    ''' <summary>
    ''' Only X and Y are used. For example, (0,0,5) and (3,4,0) give 5.
    ''' </summary>
    Public Function solleRen_GetDist2D(pt1 As Point3d, pt2 As Point3d) As Double
        solleRen_GetDist2D = Math.Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2)
    End Function
    ''' <summary>
    ''' Reads only indices 0 and 1, so each array needs at least two elements; any further elements
    ''' are ignored.
    ''' </summary>
    Public Function solleRen_GetDist2D(pt1() As Double, pt2() As Double) As Double
        solleRen_GetDist2D = Math.Sqrt((pt1(0) - pt2(0)) ^ 2 + (pt1(1) - pt2(1)) ^ 2)
    End Function
    ''' <summary>
    ''' Returns the direction from pt1 to pt2 in [0, 2π). Equal X is handled separately so Atan
    ''' never divides by zero. Coincident points fall into that branch with Y not less, giving 3π/2.
    ''' </summary>
    Public Function solleRen_GetAngle(q_pt1 As Point3d, q_pt2 As Point3d) As Double

        Dim q_RetVal As Double = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_RetVal = Math.PI / 2
            Else
                q_RetVal = Math.PI * 3 / 2
            End If
        Else
            ' Atan only yields (-π/2, π/2), so the quadrant is fixed below. If pt2 is left of pt1,
            ' π is added (quadrants II and III); otherwise a negative result (quadrant IV) is
            ' shifted up by 2π. For example, (0,0) to (-1,-1) gives π/4 + π = 5π/4.
            q_RetVal = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then
                q_RetVal = Math.PI + q_RetVal
            Else
                If q_RetVal < 0 Then q_RetVal = Math.PI * 2 + q_RetVal
            End If
        End If

        ' Keeps the range half-open if the sum above lands exactly on 2π.
        If q_RetVal = Math.PI * 2 Then q_RetVal = 0

        Return q_RetVal

    End Function

    ''' <summary>
    ''' Same logic as the Point3d overload, but index 2 is read while building the points, so both
    ''' arrays need three elements.
    ''' </summary>
    Public Function solleRen_GetAngle(q_ptD1() As Double, q_ptD2() As Double) As Double

        Dim q_pt1 As New Point3d(q_ptD1(0), q_ptD1(1), q_ptD1(2))
        Dim q_pt2 As New Point3d(q_ptD2(0), q_ptD2(1), q_ptD2(2))

        Dim q_RetVal As Double = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_RetVal = Math.PI / 2
            Else
                q_RetVal = Math.PI * 3 / 2
            End If
        Else
            q_RetVal = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then
                q_RetVal = Math.PI + q_RetVal
            Else
                If q_RetVal < 0 Then q_RetVal = Math.PI * 2 + q_RetVal
            End If
        End If

        If q_RetVal = Math.PI * 2 Then q_RetVal = 0

        Return q_RetVal

    End Function
    ''' <summary>
    ''' Offsets in the XY plane and keeps Z. For example, (1,1,2) at angle π/2 and distance 3 gives
    ''' about (1,4,2); Cos(π/2) is not exactly zero, so X picks up a tiny residue.
    ''' </summary>
    Public Function solleRen_Polar(q_pt As Point3d, q_angle As Double, q_dist As Double) As Point3d

        Dim q_RetVal As Point3d = New Point3d(q_pt.X + q_dist * Math.Cos(q_angle), q_pt.Y + q_dist * Math.Sin(q_angle), q_pt.Z)

        Return q_RetVal

    End Function
    ''' <summary>
    ''' The input array needs three elements; a new three-element array is returned.
    ''' </summary>
    Public Function solleRen_Polar(q_ptD() As Double, q_angle As Double, q_dist As Double) As Double()

        Dim q_pt As Point3d = New Point3d(q_ptD(0), q_ptD(1), q_ptD(2))
        Dim q_RetVal As Point3d = New Point3d(q_pt.X + q_dist * Math.Cos(q_angle), q_pt.Y + q_dist * Math.Sin(q_angle), q_pt.Z)

        Return {q_RetVal.X, q_RetVal.Y, q_RetVal.Z}

    End Function
    ''' <summary>
    ''' Unlike the distance and angle helpers, this averages Z as well.
    ''' </summary>
    Public Function solleRen_GetMidPoint(q_pt1 As Point3d, q_pt2 As Point3d) As Point3d

        Dim q_RetVal As Point3d = New Point3d((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2, (q_pt1.Z + q_pt2.Z) / 2)

        Return q_RetVal
    End Function
    ''' <summary>
    ''' Returns the vertex positions flattened as X,Y,Z triples, so vertex i occupies indices 3i to
    ''' 3i+2. Enumerating a Polyline3d yields the ObjectIds of its vertices, which are opened
    ''' read-only.
    ''' </summary>
    Public Function solleRen_GetPolyline3DPoints(q_aaa As DatabaseServices.Polyline3d) As List(Of Double)
        Dim qLocalDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim qLocalDatabase As Autodesk.AutoCAD.DatabaseServices.Database = qLocalDocument.Database
        Dim qReturnList As New List(Of Double)
        ' The transaction is never committed; disposing it aborts it, which leaves the drawing
        ' unchanged since nothing here is written.
        Using qTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = qLocalDatabase.TransactionManager.StartTransaction()
            For Each q_objX As DatabaseServices.ObjectId In q_aaa
                Dim q_tmp As DatabaseServices.PolylineVertex3d = qTransaction.GetObject(q_objX, DatabaseServices.OpenMode.ForRead)
                qReturnList.Add(q_tmp.Position.X)
                qReturnList.Add(q_tmp.Position.Y)
                qReturnList.Add(q_tmp.Position.Z)
            Next
        End Using
        Return qReturnList
    End Function

    ''' <summary>
    ''' Every call commits its own transaction, adding one DBPoint with colour index 2 to model
    ''' space of the active document.
    ''' </summary>
    Public Sub solleRen_CreatePoint(q_pt As Point3d)
        Dim qLocalDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim qLocalDatabase As Autodesk.AutoCAD.DatabaseServices.Database = qLocalDocument.Database
        Using qTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = qLocalDatabase.TransactionManager.StartTransaction()
            Dim qBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable = qTransaction.GetObject(qLocalDatabase.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' Model space is opened ForWrite because AppendEntity modifies it.
            Dim qBlockTableRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = qTransaction.GetObject(qBlockTable(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim qNewDBPoint As New Autodesk.AutoCAD.DatabaseServices.DBPoint(q_pt)
            qNewDBPoint.SetDatabaseDefaults()
            qNewDBPoint.ColorIndex = 2
            qBlockTableRecord.AppendEntity(qNewDBPoint)
            ' Must follow AppendEntity, so the new entity is committed along with the transaction.
            qTransaction.AddNewlyCreatedDBObject(qNewDBPoint, True)
            qTransaction.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' With fewer than three elements Z becomes 0; with fewer than two elements, indexing throws.
    ''' </summary>
    Public Sub solleRen_CreatePoint(q_pt() As Double)

        If q_pt.Length < 3 Then
            solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), 0))
        Else
            solleRen_CreatePoint(New Point3d(q_pt(0), q_pt(1), q_pt(2)))
        End If

    End Sub
    Public Sub solleRen_CreatePoint(q_X As Double, q_Y As Double, q_Z As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, q_Z))
    End Sub
    Public Sub solleRen_CreatePoint(q_X As Double, q_Y As Double)
        solleRen_CreatePoint(New Point3d(q_X, q_Y, 0))
    End Sub
    ''' <summary>
    ''' Returns the point on the chord's perpendicular bisector at h = (c/2)/tan(θ/2) from the
    ''' midpoint, on the left of start→finish. That is where the centre of an arc of included angle
    ''' θ lies. For example, (0,0)→(2,0) with θ = π/2 gives h = 1, so the centre is (1,1). Only h
    ''' feeds the result, and Z is always 0 because the points are rebuilt with Z 0.
    ''' </summary>
    Public Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt() As Double, q_FinishPt() As Double, q_BulgeAngle As Double) As Point3d

        Dim q_pt1 As New Point3d(q_StartPt(0), q_StartPt(1), 0)
        Dim q_pt2 As New Point3d(q_FinishPt(0), q_FinishPt(1), 0)

        Dim q_ChordDistance As Object = solleRen_GetDist2D(q_StartPt, q_FinishPt)
        Dim q_radius As Object = (q_ChordDistance / 2) / Math.Tan(q_BulgeAngle / 2)
        ' With the radius R, the half-chord equals R·sin(θ/2), so this value equals R.
        Dim q_radiusDist As Object = (q_ChordDistance / 2) / Math.Sin(q_BulgeAngle / 2)
        Dim q_AngleOfAlignment As Double = solleRen_GetAngle(q_pt1, q_pt2)
        ' Equals R·cos(θ/2), the distance from the chord midpoint to the centre. Negative θ makes
        ' it negative, which flips the centre to the right of start→finish.
        Dim q_HeightTriangle As Object = (q_ChordDistance / 2) / Math.Tan(q_BulgeAngle / 2)
        Dim q_RetVal As New Point3d
        Dim q_RetVal1 As Point3d = solleRen_Polar(solleRen_GetMidPoint(q_pt1, q_pt2), q_AngleOfAlignment + Math.PI / 2, q_HeightTriangle)

        Return q_RetVal1

    End Function
    ''' <summary>
    ''' Same construction as the array overload, but the result's Z is the average of the inputs' Z.
    ''' When θ = π, tan(π/2) is huge, so h is near 0 and the centre sits at the chord midpoint.
    ''' </summary>
    Public Function solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d

        Dim q_ChordDistance As Object = solleRen_GetDist2D(q_StartPt, q_FinishPt)
        Dim q_radius As Object = (q_ChordDistance / 2) / Math.Tan(q_BulgeAngle / 2)
        Dim q_radiusDist As Object = (q_ChordDistance / 2) / Math.Sin(q_BulgeAngle / 2)
        Dim q_AngleOfAlignment As Double = solleRen_GetAngle(q_StartPt, q_FinishPt)
        Dim q_HeightTriangle As Object = (q_ChordDistance / 2) / Math.Tan(q_BulgeAngle / 2)
        Dim q_RetVal As New Point3d
        Dim q_RetVal1 As Point3d = solleRen_Polar(solleRen_GetMidPoint(q_StartPt, q_FinishPt), q_AngleOfAlignment + Math.PI / 2, q_HeightTriangle)

        Return q_RetVal1

    End Function

    ''' <summary>
    ''' A polyline bulge is the tangent of a quarter of the included angle, hence 4·Atan. For
    ''' example, bulge 1 gives π (a semicircle), and a negative bulge puts the centre on the right.
    ''' </summary>
    Public Function solleRen_GetCenterPointFrom2ptsAndBulge(q_StartPt As Point3d, q_FinishPt As Point3d, q_BulgeAngle As Double) As Point3d
        Dim q_AngleOfArch As Double = Math.Atan(q_BulgeAngle) * 4
        Dim q_ReturnValue As Point3d = solleRen_GetCenterPointFrom2ptsAndAngleOfEqualSides(q_StartPt, q_FinishPt, q_AngleOfArch)
        Return q_ReturnValue
    End Function
    ''' <summary>
    ''' Intersects the infinite XY lines through pt1-pt2 and pt3-pt4, giving Z 0. q_Precision serves
    ''' both as the X tolerance for treating a line as vertical and as the slope tolerance for
    ''' treating lines as parallel. When q_Flag ends False, q_RetVal is not assigned.
    ''' </summary>
    Public Sub solleRen_GetInterSection2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_pt4 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0)

        q_Flag = True

        Dim q_eqLine1Vert As Boolean
        Dim q_eqLine2Vert As Boolean

        Dim q_k1 As Double
        Dim q_c1 As Double
        Dim q_k2 As Double
        Dim q_c2 As Double

        ' A vertical line has no slope-intercept form, so it is flagged instead.
        If (Math.Abs(q_pt2.X - q_pt1.X) <= q_Precision) Then
            q_eqLine1Vert = True
        Else
            q_k1 = (q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X)
            q_c1 = q_pt1.Y - q_k1 * q_pt1.X
        End If

        If (Math.Abs(q_pt4.X - q_pt3.X) <= q_Precision) Then
            q_eqLine2Vert = True
        Else
            q_k2 = (q_pt4.Y - q_pt3.Y) / (q_pt4.X - q_pt3.X)
            q_c2 = q_pt3.Y - q_k2 * q_pt3.X
        End If

        If (q_eqLine1Vert And q_eqLine2Vert) = True Then

            q_Flag = False

        End If

        ' This line todetect that lines are parallel but errors in huge coordinates
        ' Setting preciision will resolve the issue
        If q_k2.GetType.Name = "Double" And q_k1.GetType.Name = "Double" And (q_eqLine1Vert Or q_eqLine2Vert) = False Then
            ' With the default precision of 0, only slopes that are exactly equal count as
            ' parallel.
            If Math.Abs(q_k2 - q_k1) <= q_Precision Then
                q_Flag = False
            End If
        End If

        If q_Flag = True Then

            q_Flag = True

            If q_eqLine1Vert Then
                q_RetVal = New Point3d(q_pt2.X, q_k2 * q_pt2.X + q_c2, 0)
            ElseIf q_eqLine2Vert Then
                q_RetVal = New Point3d(q_pt4.X, q_k1 * q_pt4.X + q_c1, 0)
            Else
                ' Solves k1·x + c1 = k2·x + c2. For example, y = x and y = -x + 2 give x =
                ' (2-0)/(1+1) = 1 and y = 1.
                q_RetVal = New Point3d((q_c2 - q_c1) / (q_k1 - q_k2), q_k1 * (q_c2 - q_c1) / (q_k1 - q_k2) + q_c1, 0)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Finds the foot of the perpendicular from pt3 to line pt1-pt2. A second point is placed 10000
    ''' units from pt3 at the line's direction plus 90°, then the two lines are intersected.
    ''' q_RetVal and q_Flag carry through from solleRen_GetInterSection2D.
    ''' </summary>
    Public Sub solleRen_GetPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_Flag As Boolean, Optional q_Precision As Double = 0)

        Dim q_AngleOfLine As Double = solleRen_GetAngle(q_pt1, q_pt2) + Math.PI / 2

        'new line through point 3 perpendicular to 1-2
        Dim q_NewParallel As Point3d = solleRen_Polar(q_pt3, q_AngleOfLine, 10000)

        solleRen_GetInterSection2D(q_pt1, q_pt2, q_pt3, q_NewParallel, q_RetVal, q_Flag, q_Precision)

    End Sub

    ''' <summary>
    ''' Assumes pt1 is the lower-left corner and pt2 the upper-right. Returns 0 outside, 1 inside,
    ''' or 2 within precision of an edge line. For example, box (0,0)-(10,10) with point (10,5) at
    ''' precision 0 gives 2.
    ''' </summary>
    Public Function solleRen_PTinBB(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Integer
        solleRen_PTinBB = 0 ' No
        If q_pt1.X - q_Precision <= q_pt3.X And q_pt1.Y - q_Precision <= q_pt3.Y _
            And q_pt2.X + q_Precision >= q_pt3.X And q_pt2.Y + q_Precision >= q_pt3.Y Then
            solleRen_PTinBB = 1 ' Yes
            If Math.Abs(q_pt1.X - q_pt3.X) <= q_Precision Or Math.Abs(q_pt1.Y - q_pt3.Y) <= q_Precision _
            Or Math.Abs(q_pt2.X - q_pt3.X) <= q_Precision Or Math.Abs(q_pt2.Y - q_pt3.Y) <= q_Precision Then
                solleRen_PTinBB = 2 ' On Bounds
            End If
        End If
    End Function

    ''' <summary>
    ''' The intersection flag is dropped. Only the position of the foot relative to the segment
    ''' is reported, using the codes of solleRen_IsPointBelongToLine.
    ''' </summary>
    Public Sub solleRen_GetObviousPerpendicular2D(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, ByRef q_RetVal As Point3d, ByRef q_State As Integer, Optional q_Precision As Double = 0)
        Dim qFlag As Boolean
        solleRen_GetPerpendicular2D(q_pt1, q_pt2, q_pt3, q_RetVal, qFlag, q_Precision)
        ' Endpoint snapping in the classification uses the same precision as the intersection.
        q_State = solleRen_IsPointBelongToLine(q_pt1, q_pt2, q_RetVal, q_Precision)
    End Sub

    ''' <summary>
    ''' Endpoints are checked first, and start wins, so a zero-length segment returns 2. The main
    ''' test requires (pt1-pt3)/(pt3-pt2) to be equal and non-negative in X and Y, which places pt3
    ''' between the ends. For example, pt1 (0,0), pt2 (4,2), pt3 (2,1) gives ratios 1 and 1, so the
    ''' result is 1. Using (6,3) instead gives an X ratio of -3, so the result is 0.
    ''' </summary>
    Public Function solleRen_IsPointBelongToLine(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Integer ' 0 - No Intersection, 1 - On line, 2 - On start point, 3 - On End point
        ' works for orthogonal coordinate set
        If solleRen_GetDist2D(q_pt1, q_pt3) <= q_Precision Then Return 2
        If solleRen_GetDist2D(q_pt2, q_pt3) <= q_Precision Then Return 3
        ' If pt3 shares X (or, on the next line, Y) with pt2 to 6 decimals, that axis's ratio
        ' would divide by about zero, so only the other axis's ratio sign is tested.
        If Math.Round(q_pt3.X - q_pt2.X, 6) = 0 And Math.Round((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y), 6) >= 0 Then Return 1
        If Math.Round(q_pt3.Y - q_pt2.Y, 6) = 0 And Math.Round((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X), 6) >= 0 Then Return 1
        If (q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X) >= 0 And (q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y) >= 0 Then
            ' The ratios are compared both exactly and rounded to 6 decimals, which absorbs
            ' floating-point error.
            If (q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X) = (q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y) _
                Or Math.Round((q_pt1.X - q_pt3.X) / (q_pt3.X - q_pt2.X), 6) = Math.Round((q_pt1.Y - q_pt3.Y) / (q_pt3.Y - q_pt2.Y), 6) Then Return 1    ' On line
        End If
        Return 0 ' no
    End Function

    ''' <summary>
    ''' Classifies angle1 against the counterclockwise span from start to finish: 2 near start
    ''' (checked first), 3 near finish, 1 inside, 0 outside. Precision here is in radians.
    ''' </summary>
    Public Function solleRen_IsAng3BetweenAng1andAng2(q_StartAngle As Double, q_FinishAngle As Double, q_angle1 As Double, q_precision As Double) As Integer
        Dim q_RetVal As Integer = 0
        If Math.Abs(q_StartAngle - q_angle1) <= q_precision Then
            Return 2  ' On q_StartAngle
        ElseIf Math.Abs(q_FinishAngle - q_angle1) <= q_precision Then
            Return 3    ' On q_FinishAngle
        Else
            If q_StartAngle <= q_FinishAngle Then
                If q_StartAngle <= q_angle1 And q_angle1 <= q_FinishAngle Then
                    Return 1
                End If
            ElseIf q_StartAngle >= q_FinishAngle Then
                ' And binds tighter than Or, so this reads (start ≤ a ≤ 2π) Or (0 ≤ a ≤ finish),
                ' covering spans that cross 0. For example, start 5.5 and finish 0.5 accept 0.2.
                If q_StartAngle <= q_angle1 And q_angle1 <= Math.PI * 2 Or 0 <= q_angle1 And q_angle1 <= q_FinishAngle Then
                    Return 1
                End If
            End If
        End If
        Return q_RetVal
    End Function

    ''' <summary>
    ''' Returns the point of the bulged segment pt1→pt2 nearest pt3. If the ray from the arc centre
    ''' through pt3 falls in the arc's span, the result is on the arc at that angle; otherwise it is
    ''' the closer endpoint, with ties going to pt1.
    ''' </summary>
    Public Function solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, q_bulge As Double, Optional q_Precision As Double = 0) As Point3d

        Dim q_CenterPtOfArch As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_pt1, q_pt2, q_bulge)
        Dim q_Radius As Double = solleRen_GetDist2D(q_CenterPtOfArch, q_pt1)
        Dim q_Angle3 As Double = solleRen_GetAngle(q_CenterPtOfArch, q_pt3)
        Dim q_Angle1 As Double = solleRen_GetAngle(q_CenterPtOfArch, q_pt1)
        Dim q_Angle2 As Double = solleRen_GetAngle(q_CenterPtOfArch, q_pt2)
        Dim q_tmpAngle As Double
        ' A negative bulge runs clockwise from pt1 to pt2. Swapping the angles makes the
        ' counterclockwise span test valid, and the block at 301 swaps codes 2 and 3 back so they
        ' still mean pt1 and pt2.
        If q_bulge < 0 Then
            q_tmpAngle = q_Angle1
            q_Angle1 = q_Angle2
            q_Angle2 = q_tmpAngle
        End If

        Dim q_InBetween As Integer = solleRen_IsAng3BetweenAng1andAng2(q_Angle1, q_Angle2, q_Angle3, q_Precision)


        If q_bulge < 0 Then
            If q_InBetween = 2 Then
                q_InBetween = 3
            ElseIf q_InBetween = 3 Then
                q_InBetween = 2
            End If
        End If

        If q_InBetween = 2 Then
            Return q_pt1
        ElseIf q_InBetween = 3 Then
            Return q_pt2
        ElseIf q_InBetween = 1 Then
            Return solleRen_Polar(q_CenterPtOfArch, q_Angle3, q_Radius)
        Else
            If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then
                Return q_pt1
            Else
                Return q_pt2
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the perpendicular foot when it lies on segment pt1-pt2, snapping to exact endpoints
    ''' for codes 2 and 3; otherwise it returns the closer endpoint, with ties going to pt1. For
    ''' example, (0,0)-(10,0) with pt3 at (15,3) has its foot at (15,0), off the segment, so pt2 is
    ''' returned.
    ''' </summary>
    Public Function solleRen_ReturnPerpenToLineOrClosetStation(q_pt1 As Point3d, q_pt2 As Point3d, q_pt3 As Point3d, Optional q_Precision As Double = 0) As Point3d

        Dim q_RetVal As Point3d
        Dim q_state As Integer

        solleRen_GetObviousPerpendicular2D(q_pt1, q_pt2, q_pt3, q_RetVal, q_state, q_Precision)

        If q_state = 2 Then
            Return q_pt1
        ElseIf q_state = 3 Then
            Return q_pt2
        ElseIf q_state = 1 Then
            Return q_RetVal
        Else
            If solleRen_GetDist2D(q_pt1, q_pt3) <= solleRen_GetDist2D(q_pt2, q_pt3) Then
                Return q_pt1
            Else
                Return q_pt2
            End If
        End If

    End Function

    ''' <summary>
    ''' Gives the counterclockwise sweep from ray 1 to ray 2 about the corner, in [0, 2π). For
    ''' example, ray angles 3π/2 and π/2 give 2π - 3π/2 + π/2 = π; equal angles give 0.
    ''' </summary>
    Public Function solleRen_GetAngleBy3PtsCCW(q_RayPt1 As Point3d, q_CornerPt As Point3d, q_RayPt2 As Point3d) As Double
        Dim q_Ang1 As Double = solleRen_GetAngle(q_CornerPt, q_RayPt1)
        Dim q_Ang2 As Double = solleRen_GetAngle(q_CornerPt, q_RayPt2)
        If q_Ang1 <= q_Ang2 Then Return q_Ang2 - q_Ang1 Else Return Math.PI * 2 - q_Ang1 + q_Ang2
    End Function

    ''' <summary>
    ''' Gets a temporary lightweight polyline from the alignment through COM and keeps X, Y and
    ''' bulge per vertex. It projects pt3 onto each segment and keeps the closest projection. It
    ''' returns the full lengths of the earlier segments plus the partial length on the chosen one.
    ''' As side effects, it adds a point entity at the projection and deletes the temporary
    ''' polyline.
    ''' </summary>
    Public Function solleRen_GetAlignmentLengthFrom0toPT(q_Al As AECC.Interop.Land.AeccAlignment, q_pt3 As Point3d, Optional q_prec As Double = 0) As Double

        Dim q_AlLW As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline = q_Al.GetLWPolyline
        Dim qBulgeCollectionList As New List(Of Double())
        'pulling polyline info 
        Dim q_coord As Double() = q_AlLW.Coordinates
        ' Coordinates is a flat list of X,Y pairs, so the vertex count is half its length. Bulge i
        ' belongs to the segment from vertex i to vertex i+1.
        For i As Integer = 0 To q_coord.Length / 2 - 1
            Dim q_tmpBulge As Double() = {q_AlLW.Coordinate(i)(0), q_AlLW.Coordinate(i)(1), q_AlLW.GetBulge(i)}
            qBulgeCollectionList.Add(q_tmpBulge)
        Next
        ' This large start value is replaced by the first real distance. The strict comparison
        ' below means ties keep the earlier segment.
        Dim q_Distance As Double = 999999999.0
        Dim q_p3coordOnPol As Point3d
        Dim q_MinIndex As Integer
        Dim q_MinLength As Double

        For index = 0 To qBulgeCollectionList.Count - 2
            ' Holds the length along this segment from its start vertex to the projected point.
            Dim q_tmpLength As Double = 1
            Dim q_tmpPerp As Point3d
            Dim q_start As New Point3d(qBulgeCollectionList(index)(0), qBulgeCollectionList(index)(1), 0)
            Dim q_Finish As New Point3d(qBulgeCollectionList(index + 1)(0), qBulgeCollectionList(index + 1)(1), 0)
            Dim q_Bulge As Double = qBulgeCollectionList(index)(2)
            If Math.Abs(q_Bulge) > 0.000001 Then
                q_tmpPerp = solleRen_ReturnPerpenToBulgeArchOrClosetStation(q_start, q_Finish, q_pt3, q_Bulge, q_prec)
                Dim q_ArcCenter As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_start, q_Finish, q_Bulge)
                Dim q_ArcRadius As Double = solleRen_GetDist2D(q_ArcCenter, q_start)
                Dim q_StartAngle As Double = solleRen_GetAngle(q_ArcCenter, q_start)
                Dim q_PerpAngle As Double = solleRen_GetAngle(q_ArcCenter, q_tmpPerp)

                ' A positive bulge sweeps counterclockwise from start to projection; a negative
                ' one sweeps the other way, so the rays are swapped. Arc length is the sweep times
                ' the radius; for example, radius 10 and sweep π/4 give about 7.854.
                If q_Bulge >= 0 Then
                    q_StartAngle = solleRen_GetAngleBy3PtsCCW(q_start, q_ArcCenter, q_tmpPerp)
                Else
                    q_StartAngle = solleRen_GetAngleBy3PtsCCW(q_tmpPerp, q_ArcCenter, q_start)
                End If

                q_tmpLength = q_StartAngle * q_ArcRadius

            Else
                q_tmpPerp = solleRen_ReturnPerpenToLineOrClosetStation(q_start, q_Finish, q_pt3, q_prec)
                ' For a straight segment, the partial length is the straight distance from start
                ' to the foot.
                q_tmpLength = solleRen_GetDist2D(q_start, q_tmpPerp)
            End If
            If q_Distance > solleRen_GetDist2D(q_pt3, q_tmpPerp) Then
                q_Distance = solleRen_GetDist2D(q_pt3, q_tmpPerp)
                q_p3coordOnPol = q_tmpPerp
                q_MinIndex = index
                q_MinLength = q_tmpLength

            End If
        Next
        ' Every call leaves a marker point (colour index 2) at the projection in model space.
        solleRen_CreatePoint(q_p3coordOnPol)
        Dim q_Length As Double
        q_Length = q_MinLength
        ' Adds the full length of each segment before the chosen one. Arcs use the start-to-finish
        ' sweep times the radius, with the same bulge-sign handling as above.
        For jj = 0 To q_MinIndex - 1

            Dim q_tmpBulge As Double = qBulgeCollectionList(jj)(2)
            Dim q_start As New Point3d(qBulgeCollectionList(jj)(0), qBulgeCollectionList(jj)(1), 0)
            Dim q_Finish As New Point3d(qBulgeCollectionList(jj + 1)(0), qBulgeCollectionList(jj + 1)(1), 0)

            If Math.Abs(q_tmpBulge) > 0.000001 Then
                Dim q_ArcCenter As Point3d = solleRen_GetCenterPointFrom2ptsAndBulge(q_start, q_Finish, q_tmpBulge)
                Dim q_ArcRadius As Double = solleRen_GetDist2D(q_ArcCenter, q_start)
                Dim q_StartAngle As Double
                If q_tmpBulge >= 0 Then
                    q_StartAngle = solleRen_GetAngleBy3PtsCCW(q_start, q_ArcCenter, q_Finish)
                Else
                    q_StartAngle = solleRen_GetAngleBy3PtsCCW(q_Finish, q_ArcCenter, q_start)
                End If
                q_Length += q_StartAngle * q_ArcRadius
            Else
                Dim q_tmpLength As Double = solleRen_GetDist2D(q_start, q_Finish)
                q_Length += q_tmpLength
            End If

        Next
        ' The temporary polyline is removed only after all coordinates and bulges have been read.
        q_AlLW.Delete()
        Return q_Length

    End Function

End Module
