Public Class IntPtOf2Stations

    'Public class variables
    Public qGL_StBegin As Double   'Contains the station at the beginning of the line given by the user
    Public qGL_StEnd As Double     'Contains the station at the end of the line given by the user
    Public qGL_ElevBegin As Double   'Contains the elevation at the beginning of the line given by the user
    Public qGL_ElevEnd As Double     'Contains the elevation at the end of the line given by the user
    Public qGL_StB As PointF      'Point representing the start of the line
    Public qGL_StE As PointF      'Point representing the end of the line
    Public qGL_GradeIn As Double    'Grade of the first portion of the line
    Public qGL_GradeOut As Double   'Grade of the second portion of the line
    Public qGl_IntPt As PointF    'New station
    Public qGL_ErrorMessage As String = ""  'Possible error message
    Public qGL_InitOver As Boolean = False 'Set to "true" at the end of the initialization process
    ''' <summary>
    ''' Used both for station distances in drawing units and for slope differences in
    ''' qF_GetIntersect.
    ''' </summary>
    Public qGL_Precision As Double = 0.002 'small value to compare lines to determine coincidences, parallels. set to 2 mms, 2 millimeters, approx 1/125 in

    Sub Init()
        'Initialization code:
        'Set the start and end stations of the line
        lblStBegin.Text = qGL_StBegin.ToString("#.00")
        lblStEnd.Text = qGL_StEnd.ToString("#.00")
        lblElevBegin.Text = qGL_ElevBegin.ToString("#.00")
        lblElevEnd.Text = qGL_ElevEnd.ToString("#.00")

        'Set Start and end points
        qGL_StB = New PointF(qGL_StBegin, qGL_ElevBegin)
        qGL_StE = New PointF(qGL_StEnd, qGL_ElevEnd)

        'Set initial point to be the mid point
        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        ' Value is a Decimal limited to plus or minus 100000000; assigning a value outside that
        ' range throws.
        numCtrlStInt.Value = qGl_IntPt.X
        numCtrlElevInt.Value = qGl_IntPt.Y

        'Determine initial slope componants
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

        numCtrSlope1.Value = qGL_GradeIn
        numCtrSlope2.Value = qGL_GradeOut
        qGL_InitOver = True

    End Sub
    Function qF_MidPt(q_pt1 As PointF, q_pt2 As PointF) As PointF
        'Determines the mid point of a line given by two extreme points
        Return New PointF((q_pt1.X + q_pt2.X) / 2, (q_pt1.Y + q_pt2.Y) / 2)
    End Function

    Function qF_GetAngle(q_pt1 As PointF, q_pt2 As PointF) As Double
        'Determines the slope of the line connecting point 1 to point 2
        'It calculates the angle in radian of the line starting at the first point up to the second one
        Dim l_ReturnedAngle As Double = 0  'Value returned by the function

        'If the denominator is 0:
        If q_pt1.X = q_pt2.X Then
            'If q_Pt2 is further UP q_pt1 then pi/2 else 3pi/2
            If q_pt1.Y < q_pt2.Y Then
                l_ReturnedAngle = Math.PI / 2
            Else
                l_ReturnedAngle = Math.PI * 1.5
            End If

        Else
            l_ReturnedAngle = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))

            ' Atan only returns -pi/2..pi/2, so a second point to the left is turned by half a
            ' turn; results lie in 0..2*pi, e.g. (0,0) to (-1,-1) gives 5*pi/4.
            If q_pt1.X > q_pt2.X Then
                l_ReturnedAngle = Math.PI + l_ReturnedAngle
            ElseIf l_ReturnedAngle < 0 Then
                l_ReturnedAngle = Math.PI * 2 + l_ReturnedAngle
            End If

        End If

        'Revision
        If l_ReturnedAngle = Math.PI * 2 Then l_ReturnedAngle = 0

        Return l_ReturnedAngle

    End Function

    Function qF_Polar(q_pt As PointF, q_angle As Double, q_dist As Double) As PointF
        'Determines the point situated at a given distance and given angle of a point

        Return (New PointF(q_pt.X + q_dist * Math.Cos(q_angle), q_pt.Y + q_dist * Math.Sin(q_angle)))

    End Function
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Sub qF_StationChanged()
        'If station changed
        qGL_InitOver = False

        Dim l_MyPoint As New PointF(numCtrlStInt.Value, numCtrlElevInt.Value)
        'Ensure that the intersection called is within the Start and End stations
        If Math.Abs(l_MyPoint.X - qGL_StB.X) <= qGL_Precision Or Math.Abs(l_MyPoint.X - qGL_StE.X) <= qGL_Precision _
                Or l_MyPoint.X < Math.Min(qGL_StB.X, qGL_StE.X) Or l_MyPoint.X > Math.Max(qGL_StB.X, qGL_StE.X) Then

            qGL_ErrorMessage = "Station should be between Start and End Stations"
            btnOK.Enabled = False

        Else
            qGl_IntPt = New PointF(numCtrlStInt.Value, numCtrlElevInt.Value)
            'Clear Error message
            qGL_ErrorMessage = ""
            btnOK.Enabled = True

            'Redefine grades
            qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
            qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

            numCtrSlope1.Value = qGL_GradeIn
            numCtrSlope2.Value = qGL_GradeOut

        End If

        lblErrorMessage.Text = qGL_ErrorMessage

        qGL_InitOver = True


    End Sub

    Private Sub numCtrlStInt_ValueChanged(sender As Object, e As EventArgs) Handles numCtrlStInt.ValueChanged
        ' Code that writes to a control also raises ValueChanged. Recalculation runs only while
        ' qGL_InitOver is True, so the routines below clear it while they write to controls and
        ' set it again at the end. This stops the station and slope handlers from calling each
        ' other.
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
        'Reset values as initial settings
        qGL_InitOver = False

        qGL_ErrorMessage = ""
        lblErrorMessage.Text = qGL_ErrorMessage
        btnOK.Enabled = True

        'Set initial point to be the mid point
        qGl_IntPt = qF_MidPt(qGL_StB, qGL_StE)
        numCtrlStInt.Value = qGl_IntPt.X
        numCtrlElevInt.Value = qGl_IntPt.Y

        'Determine initial slope componants
        qGL_GradeIn = (qGL_StB.Y - qGl_IntPt.Y) / (qGL_StB.X - qGl_IntPt.X) * 100
        qGL_GradeOut = (qGl_IntPt.Y - qGL_StE.Y) / (qGl_IntPt.X - qGL_StE.X) * 100

        numCtrSlope1.Value = qGL_GradeIn
        numCtrSlope2.Value = qGL_GradeOut
        qGL_InitOver = True

    End Sub

    Sub qF_SlopeChanged()
        'User wants to play with the slopes of the two segments

        qGL_InitOver = False

        'Position of angles - radians
        Dim l_AncB As Double = Math.Atan(numCtrSlope1.Value / 100)
        ' The end line starts at the end point and runs back toward the begin point, so half a
        ' turn is added to its grade angle.
        Dim l_AncE As Double = Math.PI + Math.Atan(numCtrSlope2.Value / 100)

        Dim l_PtB As PointF = qGL_StB
        Dim l_PtE As PointF = qGL_StE

        'Other points
        Dim l_PtB2 As PointF = qF_Polar(qGL_StB, l_AncB, 1000)
        Dim l_PtE2 As PointF = qF_Polar(qGL_StE, l_AncE, 1000)

        'New intersection point
        Dim l_IntPt As New PointF
        l_IntPt = qF_GetIntersect(l_PtB, l_PtB2, l_PtE, l_PtE2, qGL_Precision)

        'If l_IntPt is empty then lines are parallel
        If l_IntPt.IsEmpty Then
            qGL_ErrorMessage = "Lines are parallel"
            ' btnOK stays disabled while a message is shown, so the dialog cannot be accepted with
            ' these values.
            btnOK.Enabled = False
        Else
            'If new intersection point is outside of the boundaries the station should be between Start and End Stations
            If Math.Abs(l_IntPt.X - qGL_StB.X) <= qGL_Precision Or Math.Abs(l_IntPt.X - qGL_StE.X) <= qGL_Precision _
                    Or l_IntPt.X < Math.Min(qGL_StB.X, qGL_StE.X) Or l_IntPt.X > Math.Max(qGL_StB.X, qGL_StE.X) Then
                qGL_ErrorMessage = "New Station should be between Start and End Stations"
                btnOK.Enabled = False
            Else
                qGL_ErrorMessage = ""
                btnOK.Enabled = True
                'Redefine intersection pt
                qGl_IntPt = l_IntPt
                numCtrlStInt.Value = l_IntPt.X.ToString
                numCtrlElevInt.Value = l_IntPt.Y.ToString
                'Grades
                qGL_GradeIn = numCtrSlope1.Value
                qGL_GradeOut = numCtrSlope2.Value
                'Clear Error message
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

    Function qF_GetIntersect(q_pt1 As PointF, q_pt1a As PointF, q_pt2 As PointF, q_pt2a As PointF, Optional qGL_Precision As Double = 0) As PointF
        'Returns the intersection of two lines (if existant).
        'Line 1 is made up of points q_pt1 and q_pt1a
        'Line 2 is made up of points q_pt2 and q_pt2a
        'qGL_Precision is a very small value to ensure coincidences - parallel lines

        Dim qGl_IntersectionPt As New PointF
        Try
            'Coordinates of intersection point
            Dim ql_x As Double
            Dim ql_y As Double
            'Exception procedures for different cases

            'No intersection point if both lines are parallel to the X axis or both are parallel to the Y axis
            If Not (Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision And Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision) And
                Not (Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision And Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision) Then

                'If line 1 is vertical
                If Math.Abs(q_pt1a.X - q_pt1.X) <= qGL_Precision Then
                    Dim l_lambda As Double = (q_pt2.X - q_pt1.X) / (q_pt1.X - q_pt2a.X)
                    ql_x = (q_pt2.X + q_pt2a.X * l_lambda) / (1 + l_lambda)
                    ql_y = (q_pt2.Y + q_pt2a.Y * l_lambda) / (1 + l_lambda)
                    qGl_IntersectionPt = New PointF(ql_x, ql_y)

                    'If line 2 is vertical
                ElseIf Math.Abs(q_pt2a.X - q_pt2.X) <= qGL_Precision Then
                    Dim l_lambda As Double = (q_pt1.X - q_pt2.X) / (q_pt2.X - q_pt1a.X)
                    ql_x = (q_pt1.X + q_pt1a.X * l_lambda) / (1 + l_lambda)
                    ql_y = (q_pt1.Y + q_pt1a.Y * l_lambda) / (1 + l_lambda)
                    qGl_IntersectionPt = New PointF(ql_x, ql_y)

                    'If line 1 is horizontal
                ElseIf Math.Abs(q_pt1a.Y - q_pt1.Y) <= qGL_Precision Then
                    Dim l_lambda As Double = (q_pt2.Y - q_pt1.Y) / (q_pt1.Y - q_pt2a.Y)
                    ql_x = (q_pt2.X + q_pt2a.X * l_lambda) / (1 + l_lambda)
                    ql_y = (q_pt2.Y + q_pt2a.Y * l_lambda) / (1 + l_lambda)
                    qGl_IntersectionPt = New PointF(ql_x, ql_y)

                    'If line 2 is horizontal
                ElseIf Math.Abs(q_pt2a.Y - q_pt2.Y) <= qGL_Precision Then
                    Dim l_lambda As Double = (q_pt1.Y - q_pt2.Y) / (q_pt2.Y - q_pt1a.Y)
                    ql_x = (q_pt1.X + q_pt1a.X * l_lambda) / (1 + l_lambda)
                    ql_y = (q_pt1.Y + q_pt1a.Y * l_lambda) / (1 + l_lambda)
                    qGl_IntersectionPt = New PointF(ql_x, ql_y)

                    'The main case
                    'Cartesian coordinates
                Else
                    Dim l_a1 As Double = (q_pt1a.Y - q_pt1.Y) / (q_pt1a.X - q_pt1.X)
                    Dim l_a2 As Double = (q_pt2a.Y - q_pt2.Y) / (q_pt2a.X - q_pt2.X)

                    'Coordinates
                    If (Math.Abs(l_a1 - l_a2) >= qGL_Precision) Then
                        ' Solves a1*x + b1 = a2*x + b2, where each b = y - a*x is taken at that
                        ' line's first point.
                        ql_x = (q_pt2.Y - (l_a2 * q_pt2.X) - q_pt1.Y + (l_a1 * q_pt1.X)) / (l_a1 - l_a2)
                        ql_y = (l_a1 * ql_x) + q_pt1.Y - (l_a1 * q_pt1.X)
                        qGl_IntersectionPt = New PointF(ql_x, ql_y)
                    End If
                End If
            End If
            Return qGl_IntersectionPt

        Catch ex As Exception
            ' Nothing for a PointF is the default (0,0) point, which callers see as IsEmpty.
            Return Nothing
        End Try

    End Function

End Class
