''' <summary>
''' A dialog that picks an intersection point between a begin and an end station, each with an
''' elevation, and keeps that point consistent with the two grades that meet there. Callers set the
''' begin and end station and elevation fields and then call Init, which seeds the point at the
''' midpoint. After that, editing the station or elevation recomputes both grades, and editing
''' either grade intersects the two grade lines to place a new point. The qGL_InitOver flag is
''' cleared while the code writes to the controls, so their ValueChanged handlers do not re-enter
''' the recalculation.
''' </summary>
Public Class IntPtOf2Stations
    Public qGL_StBegin As Double
    Public qGL_StEnd As Double
    Public qGL_ElevBegin As Double
    Public qGL_ElevEnd As Double
    ''' <summary>
    ''' Built in Init as (station, elevation), so X is station and Y is elevation everywhere below.
    ''' </summary>
    Public qGL_StB As PointF
    Public qGL_StE As PointF
    ''' <summary>
    ''' Grades are percentages, rise over run times 100, entering from the begin point and leaving
    ''' toward the end point.
    ''' </summary>
    Public qGL_GradeIn As Double
    Public qGL_GradeOut As Double
    Public qGl_IntPt As PointF
    Public qGL_ErrorMessage As String = ""
    Public qGL_InitOver As Boolean = False
    ''' <summary>
    ''' A tolerance in station units, used for the end-coincidence tests and passed to
    ''' qF_GetIntersect.
    ''' </summary>
    Public qGL_Precision As Double = 0.002

    Sub Init()

        lblStBegin.Text = qGL_StBegin.ToString("#.00")
        lblStEnd.Text = qGL_StEnd.ToString("#.00")
        lblElevBegin.Text = qGL_ElevBegin.ToString("#.00")
        lblElevEnd.Text = qGL_ElevEnd.ToString("#.00")

        'Set values for intesection point
        qGL_StB = New PointF(qGL_StBegin, qGL_ElevBegin)
        qGL_StE = New PointF(qGL_StEnd, qGL_ElevEnd)

        ' The midpoint makes both grades equal; for begin (100, 10) and end (200, 14) it gives
        ' (150, 12), and both grades are (10-12)/(100-150)*100 = 4.
        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        ' Writing these values raises ValueChanged, but the handlers do nothing until qGL_InitOver
        ' becomes True below.
        numCtrlStInt.Value = qGl_IntPt.X
        numCtrlElevInt.Value = qGl_IntPt.Y

        'Calculate  slope
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

        numCtrSlope1.Value = qGL_GradeIn
        numCtrSlope2.Value = qGL_GradeOut

        qGL_InitOver = True

    End Sub

    Function qF_MidPt(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Return New PointF((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2)
    End Function

    ''' <summary>
    ''' Returns the direction from q_pt1 to q_pt2 in radians in [0, 2π). Atan alone covers only
    ''' (-π/2, π/2), so π is added when the line runs toward smaller X, and 2π is added to negative
    ''' angles otherwise; for (0,0) to (-1,-1), atan(1) = π/4 becomes 5π/4.
    ''' </summary>
    Function qF_GetAngle(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As Double
        Dim q_Angle As Double = 0.0

        'If X are equal then line is vertical
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_Angle = Math.PI / 2
            Else
                q_Angle = 3 * Math.PI / 2
            End If
        Else
            q_Angle = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            'Check angle corresponds to the orientation of the line
            If q_pt1.X > q_pt2.X Then
                q_Angle = Math.PI + q_Angle
            Else
                If q_Angle < 0 Then
                    q_Angle = 2 * Math.PI + q_Angle
                End If
            End If
        End If
        ' Adding a tiny negative angle to 2π can round to exactly 2π, which is folded back to 0.
        If q_Angle = 2 * Math.PI Then q_Angle = 0
        Return q_Angle
    End Function

    ''' <summary>
    ''' The angle is in radians, measured counterclockwise from the +X axis.
    ''' </summary>
    Function qF_Polar(ByVal q_pt As PointF, ByVal q_angle As Double, ByVal q_dist As Double) As PointF
        'Function to get polar point
        Return New PointF(q_pt.X + q_dist * Math.Cos(q_angle), q_pt.Y + q_dist * Math.Sin(q_angle))
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A station within qGL_Precision of either end is rejected, because a grade divides by the
    ''' station difference to that end and would divide by nearly zero. Only the station is
    ''' range-checked; any elevation is accepted.
    ''' </summary>
    Sub qF_StationChanged()
        'Validate if Station are between 2 stations
        qGL_InitOver = False

        Dim q_ptTemp As New PointF(Convert.ToDouble(numCtrlStInt.Value), Convert.ToDouble(numCtrlElevInt.Value))

        ' Coincidence with either end and stations outside the two are rejected here.
        If Math.Abs(q_ptTemp.X - qGL_StB.X) <= qGL_Precision _
                Or Math.Abs(q_ptTemp.X - qGL_StE.X) <= qGL_Precision _
                Or q_ptTemp.X < Math.Min(qGL_StB.X, qGL_StE.X) _
                Or q_ptTemp.X > Math.Max(qGL_StB.X, qGL_StE.X) Then
            qGL_ErrorMessage = "Station should be between Start and End Stations"
            btnOK.Enabled = False
        Else
            qGl_IntPt = New PointF(Convert.ToDouble(numCtrlStInt.Value), Convert.ToDouble(numCtrlElevInt.Value))
            qGL_ErrorMessage = ""
            btnOK.Enabled = True
            ' For begin (100, 10), end (200, 14) and a point at (150, 13), the grades are 6 and 2.
            qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
            qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100
            numCtrSlope1.Value = qGL_GradeIn
            numCtrSlope2.Value = qGL_GradeOut
        End If
        lblErrorMessage.Text = qGL_ErrorMessage
        qGL_InitOver = True
    End Sub

    Private Sub numCtrlStInt_ValueChanged(sender As Object, e As EventArgs) Handles numCtrlStInt.ValueChanged
        If qGL_InitOver Then
            qF_StationChanged()
        End If
    End Sub

    Private Sub numCtrlElevInt_ValueChanged(sender As Object, e As EventArgs) Handles numCtrlElevInt.ValueChanged
        If qGL_InitOver Then
            qF_StationChanged()
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the midpoint seeding from Init and clears any error so OK is usable again.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click

        'Restore values equal to middle station
        qGL_InitOver = False
        qGL_ErrorMessage = ""
        lblErrorMessage.Text = qGL_ErrorMessage
        btnOK.Enabled = True

        'Set values for intesection point
        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        numCtrlStInt.Value = qGl_IntPt.X
        numCtrlElevInt.Value = qGl_IntPt.Y

        'Calculate Initial slope
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

        numCtrSlope1.Value = qGL_GradeIn
        numCtrSlope2.Value = qGL_GradeOut
        qGL_InitOver = True
    End Sub

    ''' <summary>
    ''' Each grade becomes a line: one from the begin point at atan(grade/100), and one from the end
    ''' point turned by π so that it points back toward the begin point. With grades 6 and 2 from
    ''' (100, 10) and (200, 14), the lines meet where 10+0.06(x-100) = 14+0.02(x-200), at (150, 13).
    ''' </summary>
    Sub qF_SlopeChanged()
        qGL_InitOver = False
        Dim q_SlopeIn As Double = Math.Atan(Convert.ToDouble(numCtrSlope1.Value / 100))
        Dim q_SlopeOut As Double = Math.PI + Math.Atan(Convert.ToDouble(numCtrSlope2.Value / 100))

        Dim q_ptTempS1 As PointF = qGL_StB
        Dim q_ptTempE1 As PointF = qGL_StE

        ' The 1000 length only supplies a second distinct point on each line, because
        ' qF_GetIntersect works on the full lines through each pair of points.
        Dim q_ptTempS2 As PointF = qF_Polar(qGL_StB, q_SlopeIn, 1000)
        Dim q_ptTempE2 As PointF = qF_Polar(qGL_StE, q_SlopeOut, 1000)

        Dim q_ptTemp As PointF
        q_ptTemp = New PointF
        q_ptTemp = qF_GetIntersect(q_ptTempS1, q_ptTempS2, q_ptTempE1, q_ptTempE2, qGL_Precision)

        ' A default (0, 0) PointF is what qF_GetIntersect returns when it finds no intersection or
        ' throws.
        If q_ptTemp.IsEmpty Then
            qGL_ErrorMessage = "Lines are parallel"
            btnOK.Enabled = False
        Else
            If Math.Abs(q_ptTemp.X - qGL_StB.X) <= qGL_Precision _
                    Or Math.Abs(q_ptTemp.X - qGL_StE.X) <= qGL_Precision _
                    Or q_ptTemp.X < Math.Min(qGL_StB.X, qGL_StE.X) _
                    Or q_ptTemp.X > Math.Max(qGL_StB.X, qGL_StE.X) Then
                qGL_ErrorMessage = "New Station should be between Start and End Stations"
                btnOK.Enabled = False
            Else
                qGL_ErrorMessage = ""
                btnOK.Enabled = True
                qGl_IntPt = q_ptTemp
                numCtrlStInt.Value = q_ptTemp.X.ToString
                numCtrlElevInt.Value = q_ptTemp.Y.ToString
                ' The grades are taken straight from the controls, since they define the lines
                ' that produced this point.
                qGL_GradeIn = Convert.ToDouble(numCtrSlope1.Value)
                qGL_GradeOut = Convert.ToDouble(numCtrSlope2.Value)
                qGL_ErrorMessage = ""
                btnOK.Enabled = True
            End If
        End If
        lblErrorMessage.Text = qGL_ErrorMessage
        qGL_InitOver = True
    End Sub
    Private Sub numCtrSlope1_ValueChanged(sender As Object, e As EventArgs) Handles numCtrSlope1.ValueChanged
        If qGL_InitOver Then
            qF_SlopeChanged()
        End If
    End Sub

    Private Sub numCtrSlope2_ValueChanged(sender As Object, e As EventArgs) Handles numCtrSlope2.ValueChanged
        If qGL_InitOver Then
            qF_SlopeChanged()
        End If
    End Sub

    ''' <summary>
    ''' Intersects the infinite line through q_pt1 and q_pt1a with the line through q_pt2 and
    ''' q_pt2a. The parameter qGL_Precision shadows the field of the same name. The result stays a
    ''' default PointF when both lines are horizontal, both are vertical, or their slopes differ by
    ''' less than the tolerance.
    ''' </summary>
    Function qF_GetIntersect(ByVal q_pt1 As PointF, ByVal q_pt1a As PointF,
                 ByVal q_pt2 As PointF, ByVal q_pt2a As PointF, Optional ByVal qGL_Precision As Double = 0) As PointF
        Dim q_Pt As New PointF
        Try
            'Try to process intersection once the points are found
            If Not (Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision And Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision) _
                    And Not (Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision And Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision) _
                    Then
                Dim Yab As Double
                'Adjust Y coordinates of the line 2 in relation to line 1
                If (Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision) Then
                    Yab = (q_pt2.X - q_pt1.X) / (q_pt1.X - q_pt2a.X)
                    q_Pt = New PointF((q_pt2.X + q_pt2a.X * Yab) / (1 + Yab), (q_pt2.Y + q_pt2a.Y * Yab) / (1 + Yab))
                ElseIf (Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision) Then
                    Yab = (q_pt1.X - q_pt2.X) / (q_pt2.X - q_pt1a.X)
                    q_Pt = New PointF((q_pt1.X + q_pt1a.X * Yab) / (1 + Yab), (q_pt1.Y + q_pt1a.Y * Yab) / (1 + Yab))
                ElseIf (Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision) Then
                    Yab = (q_pt2.Y - q_pt1.Y) / (q_pt1.Y - q_pt2a.Y)
                    q_Pt = New PointF((q_pt2.X + q_pt2a.X * Yab) / (1 + Yab), (q_pt2.Y + q_pt2a.Y * Yab) / (1 + Yab))
                ElseIf (Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision) Then
                    Yab = (q_pt1.Y - q_pt2.Y) / (q_pt2.Y - q_pt1a.Y)
                    q_Pt = New PointF((q_pt1.X + q_pt1a.X * Yab) / (1 + Yab), (q_pt1.Y + q_pt1a.Y * Yab) / (1 + Yab))
                Else

                    'Calculate Slopes
                    Dim Mde1, Mde2, q_x, q_y As Double
                    Mde1 = (q_pt1a.Y - q_pt1.Y) / (q_pt1a.X - q_pt1.X)
                    Mde2 = (q_pt2a.Y - q_pt2.Y) / (q_pt2a.X - q_pt2.X)
                    'Locate new intersection
                    If Math.Abs(Mde1 - Mde2) >= qGL_Precision Then
                        q_x = (q_pt2.Y - Mde2 * q_pt2.X - q_pt1.Y + Mde1 * q_pt1.X) / (Mde1 - Mde2)
                        q_y = Mde1 * q_x + q_pt1.Y - Mde1 * q_pt1.X
                        q_Pt = New PointF(q_x, q_y)
                    End If
                End If
            End If
            Return q_Pt
        Catch ex As Exception
            ' Nothing converts to a default PointF, so callers see IsEmpty as True.
            Return Nothing
        End Try
    End Function

End Class
