''' <summary>
''' Places an intersection point between a begin and an end station-elevation pair and keeps it
''' consistent with the percent grades of the lines meeting there. The caller sets the four begin
''' and end fields and calls Init, which starts at the midpoint. Editing the point's station or
''' elevation then recomputes both grades, and editing either grade intersects the two grade lines
''' to find a new point. qGL_InitOver is cleared while code writes the numeric controls, so their
''' ValueChanged handlers stay idle before Init and never re-enter.
''' </summary>
Public Class IntPtOf2Stations

    Public qGL_StBegin As Double
    Public qGL_StEnd As Double
    Public qGL_ElevBegin As Double
    Public qGL_ElevEnd As Double
    Public qGL_StB As PointF
    Public qGL_StE As PointF
    Public qGL_GradeIn As Double
    Public qGL_GradeOut As Double
    ''' <summary>
    ''' Intersection as (station, elevation). It changes only on an accepted edit, so after a
    ''' rejected edit it still holds the last valid point.
    ''' </summary>
    Public qGl_IntPt As PointF
    Public qGL_ErrorMessage As String = ""
    Public qGL_InitOver As Boolean = False
    Public qGL_Precision As Double = 0.002

    ''' <summary>
    ''' Needs the four begin and end fields set first, since both points and grades are built from
    ''' them.
    ''' </summary>
    Sub Init()
        Me.lblStBegin.Text = qGL_StBegin.ToString("#.00")
        Me.lblStEnd.Text = qGL_StEnd.ToString("#.00")
        Me.lblElevBegin.Text = qGL_ElevBegin.ToString("#.00")
        Me.lblElevEnd.Text = qGL_ElevEnd.ToString("#.00")
        qGL_StB = New PointF(qGL_StBegin, qGL_ElevBegin)
        qGL_StE = New PointF(qGL_StEnd, qGL_ElevEnd)
        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        Me.numCtrlStInt.Value = qGl_IntPt.X
        Me.numCtrlElevInt.Value = qGl_IntPt.Y
        ' Grades are rise over run times 100. Begin (100,10) and end (200,20) give midpoint
        ' (150,15), and (10-15)/(100-150)*100 = 10 for both grades.
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100
        Me.numCtrSlope1.Value = qGL_GradeIn
        Me.numCtrSlope2.Value = qGL_GradeOut
        qGL_InitOver = True
    End Sub
    Function qF_MidPt(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Dim q_ptR As PointF
        q_ptR = New PointF((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2)
        Return q_ptR
    End Function

    ''' <summary>
    ''' Returns the direction from the first point to the second in radians, from 0 up to but not
    ''' including 2π. Atan alone covers only -π/2 to π/2, so a leftward pair gets π added: (0,0) to
    ''' (-1,-1) gives π/4 + π = 5π/4. Equal points fall into the vertical branch and give 3π/2.
    ''' </summary>
    Function qF_GetAngle(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As Double

        Dim q_angle As Double
        q_angle = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_angle = Math.PI * 0.5
            Else
                q_angle = 3 / 2 * Math.PI
            End If
        Else
            q_angle = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))
            If q_pt1.X > q_pt2.X Then
                q_angle = Math.PI + q_angle
            Else
                If q_angle < 0 Then
                    q_angle = Math.PI * 2 + q_angle
                End If
            End If
        End If
        If q_angle = Math.PI * 2 Then
            q_angle = 0
        End If
        Return q_angle
    End Function
    Function qF_Polar(ByVal q_pt As PointF, ByVal q_angle As Double, ByVal q_dist As Double) As PointF
        Dim q_ptR As PointF
        q_ptR = New PointF(q_pt.X + q_dist * Math.Cos(q_angle), q_pt.Y + q_dist * Math.Sin(q_angle))
        Return q_ptR
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the edited station and elevation and, if they are accepted, recomputes both grades
    ''' from them. On rejection the point and grades keep their previous values.
    ''' </summary>
    Sub qF_StationChanged()

        qGL_InitOver = False
        Dim q_pt As PointF = New PointF(Convert.ToDouble(Me.numCtrlStInt.Value), Convert.ToDouble(Me.numCtrlElevInt.Value))
        ' Both grades divide by the station difference, so a station within qGL_Precision of
        ' either end is rejected rather than recomputed, and so is one outside the two.
        If Math.Abs(q_pt.X - qGL_StB.X) <= qGL_Precision Or Math.Abs(q_pt.X - qGL_StE.X) <= qGL_Precision _
                Or q_pt.X < Math.Min(qGL_StB.X, qGL_StE.X) Or q_pt.X > Math.Max(qGL_StB.X, qGL_StE.X) Then
            qGL_ErrorMessage = "Station should be between Start and End Stations"
            btnOK.Enabled = False
        Else
            qGl_IntPt = New PointF(Convert.ToDouble(Me.numCtrlStInt.Value), Convert.ToDouble(Me.numCtrlElevInt.Value))
            qGL_ErrorMessage = ""
            btnOK.Enabled = True
            ' The check above keeps the station at least qGL_Precision from both ends, so neither
            ' division is by zero.
            qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
            qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

            Me.numCtrSlope1.Value = qGL_GradeIn
            Me.numCtrSlope2.Value = qGL_GradeOut
        End If
        Me.lblErrorMessage.Text = qGL_ErrorMessage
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

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ' Cleared before the two control writes below. Otherwise the station write would run
        ' qF_StationChanged while the elevation control still held its old value.
        qGL_InitOver = False
        qGL_ErrorMessage = ""
        Me.lblErrorMessage.Text = qGL_ErrorMessage
        btnOK.Enabled = True

        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        Me.numCtrlStInt.Value = qGl_IntPt.X
        Me.numCtrlElevInt.Value = qGl_IntPt.Y
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100
        Me.numCtrSlope1.Value = qGL_GradeIn
        Me.numCtrSlope2.Value = qGL_GradeOut
        qGL_InitOver = True
    End Sub

    ''' <summary>
    ''' Works in reverse: it draws a line forward from the begin point at the first grade and one
    ''' backward from the end point at the second grade, then takes their crossing as the new point.
    ''' </summary>
    Sub qF_SlopeChanged()
        qGL_InitOver = False
        Dim q_Angle1 As Double = Math.Atan(Convert.ToDouble(Me.numCtrSlope1.Value / 100))
        ' Adding π turns the out-grade direction around, so its line leaves the end point back
        ' toward the begin.
        Dim q_Angle2 As Double = Math.PI + Math.Atan(Convert.ToDouble(Me.numCtrSlope2.Value / 100))

        Dim q_Pt1a As PointF = qGL_StB
        Dim q_PT2a As PointF = qGL_StE

        ' The 1000 distance only fixes a second point on each line; qF_GetIntersect treats both
        ' lines as unbounded.
        Dim q_pt1b As PointF = qF_Polar(qGL_StB, q_Angle1, 1000)
        Dim q_pt2b As PointF = qF_Polar(qGL_StE, q_Angle2, 1000)
        Dim q_ptInt As New PointF
        q_ptInt = qF_GetIntersect(q_Pt1a, q_pt1b, q_PT2a, q_pt2b, qGL_Precision)
        ' An empty point comes back for parallel lines and also when qF_GetIntersect caught an
        ' exception.
        If q_ptInt.IsEmpty Then
            qGL_ErrorMessage = "Lines are parallel"
            btnOK.Enabled = False
        Else
            If Math.Abs(q_ptInt.X - qGL_StB.X) <= qGL_Precision Or Math.Abs(q_ptInt.X - qGL_StE.X) <= qGL_Precision _
                    Or q_ptInt.X < Math.Min(qGL_StB.X, qGL_StE.X) Or q_ptInt.X > Math.Max(qGL_StB.X, qGL_StE.X) Then
                qGL_ErrorMessage = "New Station should be between Start and End Stations"
                btnOK.Enabled = False
            Else
                qGL_ErrorMessage = ""
                btnOK.Enabled = True
                qGl_IntPt = q_ptInt
                Me.numCtrlStInt.Value = q_ptInt.X.ToString
                Me.numCtrlElevInt.Value = q_ptInt.Y.ToString
                ' The grades come straight from the controls, since the point was built from them.
                qGL_GradeIn = Me.numCtrSlope1.Value
                qGL_GradeOut = Me.numCtrSlope2.Value
                qGL_ErrorMessage = ""
                btnOK.Enabled = True
            End If
        End If
        Me.lblErrorMessage.Text = qGL_ErrorMessage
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
    ''' Intersects the line through q_pt1 and q_pt1a with the line through q_pt2 and q_pt2a. It
    ''' returns an empty PointF when they are parallel within the tolerance. The tolerance parameter
    ''' shares the field's name and hides it here.
    ''' </summary>
    Function qF_GetIntersect(ByVal q_pt1 As PointF, ByVal q_pt1a As PointF,
    ByVal q_pt2 As PointF, ByVal q_pt2a As PointF,
    Optional ByVal qGL_Precision As Double = 0) As PointF
        Dim q_ptR As PointF
        Dim q_ptI As PointF

        q_ptI = New PointF

        Try
            ' Both lines horizontal, or both vertical, within tolerance count as parallel.
            If (Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision And Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision) _
            Or (Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision And Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision) Then
                Return q_ptI
            Else
                Dim q_X, q_Y As Double
                Dim q_F As Double
                ' When the first line is vertical, F weights q_pt2 and q_pt2a so that their
                ' weighted average has X equal to q_pt1.X, and Y is taken at the same weight. The
                ' next three branches do the same for the other vertical or horizontal cases.
                If Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision Then
                    q_F = (q_pt2.X - q_pt1.X) / (q_pt1.X - q_pt2a.X)
                    q_X = (q_pt2.X + q_pt2a.X * q_F) / (1 + q_F)
                    q_Y = (q_pt2.Y + q_pt2a.Y * q_F) / (1 + q_F)
                    q_ptI = New PointF(q_X, q_Y)
                ElseIf Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision Then
                    q_F = (q_pt1.X - q_pt2.X) / (q_pt2.X - q_pt1a.X)
                    q_X = (q_pt1.X + q_pt1a.X * q_F) / (1 + q_F)
                    q_Y = (q_pt1.Y + q_pt1a.Y * q_F) / (1 + q_F)
                    q_ptI = New PointF(q_X, q_Y)
                ElseIf Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision Then
                    q_F = (q_pt2.Y - q_pt1.Y) / (q_pt1.Y - q_pt2a.Y)
                    q_X = (q_pt2.X + q_pt2a.X * q_F) / (1 + q_F)
                    q_Y = (q_pt2.Y + q_pt2a.Y * q_F) / (1 + q_F)
                    q_ptI = New PointF(q_X, q_Y)
                ElseIf Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision Then
                    q_F = (q_pt1.Y - q_pt2.Y) / (q_pt2.Y - q_pt1a.Y)
                    q_X = (q_pt1.X + q_pt1a.X * q_F) / (1 + q_F)
                    q_Y = (q_pt1.Y + q_pt1a.Y * q_F) / (1 + q_F)
                    q_ptI = New PointF(q_X, q_Y)
                Else
                    Dim q_S1, q_S2 As Double
                    q_S1 = (q_pt1a.Y - q_pt1.Y) / (q_pt1a.X - q_pt1.X)
                    q_S2 = (q_pt2a.Y - q_pt2.Y) / (q_pt2a.X - q_pt2.X)
                    If Math.Abs(q_S1 - q_S2) < qGL_Precision Then
                        Return q_ptI
                    Else
                        ' Solves q_S1(x - q_pt1.X) + q_pt1.Y = q_S2(x - q_pt2.X) + q_pt2.Y for x,
                        ' then evaluates the first line at that x.
                        q_X = (q_pt2.Y - q_S2 * q_pt2.X - q_pt1.Y + q_S1 * q_pt1.X) / (q_S1 - q_S2)
                        q_Y = q_S1 * q_X + q_pt1.Y - q_S1 * q_pt1.X
                        q_ptI = New PointF(q_X, q_Y)
                    End If
                End If
            End If
            q_ptR = q_ptI
        Catch ex As Exception
            q_ptR = New PointF
        End Try
        Return q_ptR

    End Function
End Class
