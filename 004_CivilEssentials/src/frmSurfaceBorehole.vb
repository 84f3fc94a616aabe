Option Compare Text
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Modal choice dialog. The caller reads ReturnCode and retbuff after the form hides itself.
''' </summary>
Public Class frmSurfaceBorehole
    ''' <summary>
    ''' Set only by the OK and Cancel buttons, to "OK" or "CANCEL".
    ''' </summary>
    Public ReturnCode As String
    ''' <summary>
    ''' Built anew on each OK, with pairs in the order surf, newsurf, new-surf-bndry, surf-style,
    ''' surf-desc, surf-att.
    ''' </summary>
    Public retbuff As ResultBuffer
    Const X As Integer = 0
    Const Y As Integer = 1
    Const Z As Integer = 2
    ''' <summary>
    ''' Requires at least one surface and one surface style in the drawing, because setting
    ''' SelectedIndex to 0 on an empty list throws.
    ''' </summary>
    Private Sub frmSurfaceOffset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This form loads the surfaces and surface styles for the lists

        Dim SurfaceColl As AeccSurfaces
        Dim surface As AeccSurface
        Dim surfacestyle As AeccSurfaceStyle

        Dim CurDBObj As AeccDatabase
        CurDBObj = ceApp.AeccCOMApp.ActiveDocument.Database


        SurfaceColl = CurDBObj.Surfaces

        Dim i As Integer
        For i = 0 To SurfaceColl.Count - 1
            surface = SurfaceColl.Item(i)
            cboFirstSurface.Items.Add(surface.Name)

        Next i
        cboFirstSurface.SelectedIndex = 0

        For i = 0 To CurDBObj.SurfaceStyles.Count - 1
            surfacestyle = CurDBObj.SurfaceStyles(i)
            cboSurfaceStyle.Items.Add(surfacestyle.Name)
        Next

        cboSurfaceStyle.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Fills the attribute-or-surface list from the caller's buffer. Only values tagged 5005, 5003
    ''' or 5001 become entries, and other tags are skipped. The list must end up non-empty before OK
    ''' is pressed, because cmdOk_Click reads SelectedItem.
    ''' </summary>
    Public Sub SetAttOrSurfList(args As ResultBuffer)
        ' Clearing first makes repeated calls replace the list instead of appending to it.
        cboattorsurf.Items.Clear()
        Dim i As Integer
        Dim UBnd As Integer
        ' An empty buffer gives -1 here, so the loop does not run.
        UBnd = UBound(args.AsArray())
        Dim val As TypedValue
        For i = 0 To UBnd
            val = args.AsArray()(i)
            If val.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then
                cboattorsurf.Items.Add(val.Value)
            ElseIf val.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Int16 Then
                cboattorsurf.Items.Add((CStr(val.Value)))
            ElseIf val.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Double Then
                cboattorsurf.Items.Add(CStr(val.Value))
            End If
        Next
        ' Throws if no value had one of the accepted tags.
        cboattorsurf.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Checks only the style and the name. The description may be empty, and the boundary always
    ''' has a value because one radio button starts checked.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
            Exit Sub

        End If

        ' A name made only of spaces passes this test.
        If txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
            Exit Sub
        End If

        ReturnCode = "OK"

        ' A fresh buffer keeps values from an earlier OK from being carried over.
        retbuff = New ResultBuffer

        ceResultBuffer.AddStringToResult(retbuff, "surf", cboFirstSurface.SelectedItem.ToString())
        ceResultBuffer.AddStringToResult(retbuff, "newsurf", txtSurfaceName.Text)

        If rbBoundingBox.Checked Then
            ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "BOUNDINGBOX")
        Else
            ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "SURFACEBOUNDARY")
        End If
        ceResultBuffer.AddStringToResult(retbuff, "surf-style", cboSurfaceStyle.SelectedItem.ToString())

        ceResultBuffer.AddStringToResult(retbuff, "surf-desc", txtDescription.Text)
        ceResultBuffer.AddStringToResult(retbuff, "surf-att", cboattorsurf.SelectedItem.ToString())


        ' Hide instead of Close keeps the form alive, so the caller can still read ReturnCode and
        ' retbuff.
        Me.Hide()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()


    End Sub

    Private Sub OffsetSurface()
        ' Offset the surface
        Dim tinSurface As AeccTinSurface


        tinSurface = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase).Surfaces.Item(cboFirstSurface.SelectedItem.ToString())


        Dim some As Integer

        For some = 0 To CInt(tinSurface.OutputTriangles)
        Next
    End Sub

    ''' <summary>
    ''' The two cross products are opposites, so their Z values differ only in sign. Example:
    ''' (0,0,0), (1,0,0), (0,1,0) returns result1 = (0,0,1). When the Z value is zero, as with
    ''' collinear points, result2 is returned.
    ''' </summary>
    Private Function FindPerpendicularVector(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double) As Double()
        ' Return the direction of a vector that is perpendicular to the plane containing the three points.
        ' Assume p1, p2, and p3 have a Z value of 0.
        Dim dir_vec1(2) As Double
        Dim dir_vec2(2) As Double

        Dim result1(2) As Double
        Dim result2(2) As Double

        'dir_vec1 = p2 - p1
        dir_vec1(0) = p2(0) - p1(0)
        dir_vec1(1) = p2(1) - p1(1)
        dir_vec1(2) = p2(2) - p1(2)

        ' dir_vec2 = p3 - p1
        dir_vec2(0) = p3(0) - p1(0)
        dir_vec2(1) = p3(1) - p1(1)
        dir_vec2(2) = p3(2) - p1(2)

        ' result1 = dir_vec1 X dir_vec2;
        result1(0) = dir_vec1(1) * dir_vec2(2) - dir_vec1(2) * dir_vec2(1)
        result1(1) = dir_vec1(2) * dir_vec2(0) - dir_vec1(0) * dir_vec2(2)
        result1(2) = dir_vec1(0) * dir_vec2(1) - dir_vec1(1) * dir_vec2(0)

        ' result2 = dir_vec2 X dir_vec1;
        result2(0) = dir_vec2(1) * dir_vec1(2) - dir_vec2(2) * dir_vec1(1)
        result2(1) = dir_vec2(2) * dir_vec1(0) - dir_vec2(0) * dir_vec1(2)
        result2(2) = dir_vec2(0) * dir_vec1(1) - dir_vec2(1) * dir_vec1(0)

        ' Make sure the Z coordinate of the answer is positive.
        If result1(2) > 0 Then
            FindPerpendicularVector = result1
        Else
            FindPerpendicularVector = result2
        End If
    End Function

    ''' <summary>
    ''' Example: (3,4,0) has length 5 and gives (0.6,0.8,0). A zero vector gives NaN parts, because
    ''' Double division by zero does not throw.
    ''' </summary>
    Private Function NormalizeVector(ByVal SourceVector() As Double) As Double()
        ' This routine calculates the equivalent normalized vector for the
        ' one passed.  Normalized vectors are vectors with a length of 1.
        ' This is done by dividing it by its magnitude.  Before we get to
        ' the code, let's look at the math:

        ' len = Sqr(source x ˆ 2 + source y ˆ 2 + source z ˆ 2)
        ' normalized x = source x / len
        ' normalized y = source y / len
        ' normalized z = source z / len

        Dim normlen As Double
        Dim normvec(2) As Double


        normlen = Math.Sqrt(SourceVector(0) * SourceVector(0) + SourceVector(1) * SourceVector(1) + SourceVector(2) * SourceVector(2))
        normvec(0) = SourceVector(0) / normlen
        normvec(1) = SourceVector(1) / normlen
        normvec(2) = SourceVector(2) / normlen
        Return normvec
    End Function
    ''' <summary>
    ''' The sign follows the order of p1, p2, p3, and swapping two points flips it. Example:
    ''' (0,0,0), (1,0,0), (0,1,0) give A=B=D=0 and C=1, so (0,0,5) is 5 and (0,0,-5) is -5.
    ''' Collinear points make A, B and C zero and divide by zero.
    ''' </summary>
    Private Function DistanceToPlane(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        ' Return the distance from the indicated point to the plane containing the three points.
        ' Return a negative value if the point is on the back side (the side whose normal does
        ' not point toward the eye).

        ' Assume p1, p2, and p3 have a Z value of 0.


        ' We want A, B, C, and D such that Ax + By + Cz + D = 0
        ' for all of the points p1, p2, and p3.
        ' See http://mathworld.wolfram.com/Plane.html
        ' and use determinants and Cramer's rule to solve for A, B,
        ' C, and D in terms of x, y and z.

        Dim A As Double
        Dim B As Double
        Dim C As Double
        Dim D As Double

        A = p1(1) * (p2(2) - p3(2)) + _
            p2(1) * (p3(2) - p1(2)) + _
            p3(1) * (p1(2) - p2(2))

        B = p1(2) * (p2(0) - p3(0)) + _
            p2(2) * (p3(0) - p1(0)) + _
            p3(2) * (p1(0) - p2(0))

        C = p1(0) * (p2(1) - p3(1)) + _
            p2(0) * (p3(1) - p1(1)) + _
            p3(0) * (p1(1) - p2(1))

        D = -(p1(0) * (p2(1) * p3(2) - p3(1) * p2(2)) + _
            p2(0) * (p3(1) * p1(2) - p1(1) * p3(2)) + _
            p3(0) * (p1(1) * p2(2) - p2(1) * p1(2)))


        ' Get the distance.
        DistanceToPlane = (A * DP(0) + B * DP(1) + C * DP(2) + D) / _
              Math.Sqrt(A * A + B * B + C * C)
    End Function

    Private Function DistanceToTriangle(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        ' Return the distance from the indicated point to the triangle.
        ' Return a negative value if the point is on the back side (the side whose normal does
        ' not point toward the eye).

        ' Assume p1, p2, and p3 have a Z value of 0.

        Dim dist As Double
        Dim A As Double
        Dim B As Double
        Dim C As Double
        Dim BaseP(2) As Double  ' This is a point on the base plane


        Dim D As Double

        ' Get the distance to the plane.
        dist = DistanceToPlane(p1, p2, p3, DP)

        '*** Find the base point ***
        ' Get a normal for the triangle.
        A = p1(1) * (p2(2) - p3(2)) + _
            p2(1) * (p3(2) - p1(2)) + _
            p3(1) * (p1(2) - p2(2))

        B = p1(2) * (p2(0) - p3(0)) + _
            p2(2) * (p3(0) - p1(0)) + _
            p3(2) * (p1(0) - p2(0))

        C = p1(0) * (p2(1) - p3(1)) + _
            p2(0) * (p3(1) - p1(1)) + _
            p3(0) * (p1(1) - p2(1))

        Dim pt3d As New Point3d(DP(0), DP(1), DP(2))
        Dim nrmal As Vector3d = New Vector3d(A, B, C)
        ' This must be unit length, because dist is already divided by the normal's length.
        ' Example: DP=(0,0,5) with dist 5 and normal (0,0,1) gives BaseP=(0,0,0).
        nrmal = nrmal.GetNormal()

        ' Subtract dist from the appropriate elements of p5 to move
        ' p5 to the intersection with the plane.
        BaseP(0) = DP(0) - dist * nrmal.X
        BaseP(1) = DP(1) - dist * nrmal.Y
        BaseP(2) = DP(2) - dist * nrmal.Z

        ' Compare p1, p2, p3 and BaseP values to determine shape and orientation

        'test two lines p1 to p2 and BaseP to point p4(No specific point is needed for p4, just make a vertical line off the edge of the triangle
        Intersection3D(p1, BaseP, p2, p3, False)

        Return dist
    End Function

    ''' <summary>
    ''' Works on infinite lines, not segments, and returns a two-element array. A2 holds the slope
    ''' of the first line and A1 that of the second. Example: (0,0)-(2,2) with (0,2)-(2,0) gives
    ''' slopes 1 and -1 and the point (1,1).
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1() As Double, ByVal ptA2() As Double, ByVal ptB1() As Double, ByVal ptB2() As Double) As Object
        ' Calculate the coordinates of the intersection of two lines.
        ' Lines are defined by two points ptA1 and ptA2 for the
        ' first line and ptB1 and ptB2 for the second line.
        '
        ' If the lines do not intersect it returns null.

        Dim tempx As Double
        Dim tempy As Double
        Dim A1 As Double
        Dim A2 As Double
        Dim b1 As Double
        Dim b2 As Double
        Dim xcoor As Double
        Dim ycoor As Double
        Dim ptIntersect(1) As Double

        ' Prevent division by zero (their intersection is undefined.
        If (ptA2(0) = ptA1(0) And ptB2(0) = ptB1(0)) Then
            Return Nothing
        End If

        ' Get the equation of the first line.
        If (ptA2(0) = ptA1(0)) Then
            ' The first line is vertical.
            xcoor = ptA1(0)
            ycoor = ((ptB2(1) - ptB1(1)) * (xcoor - ptB1(0)) / (ptB2(0) - ptB1(0)) + ptB1(1))
        Else
            ' The second line is vertical
            If (ptB2(0) = ptB1(0)) Then
                xcoor = ptB1(0)
                ycoor = ((ptA2(1) - ptA1(1)) * (xcoor - ptA1(0)) / (ptA2(0) - ptA1(0)) + ptA1(1))
            Else
                ' Neither line is vertical.
                A2 = (ptA2(1) - ptA1(1)) / (ptA2(0) - ptA1(0))
                A1 = (ptB2(1) - ptB1(1)) / (ptB2(0) - ptB1(0))
                b1 = ptA1(1) - A2 * ptA1(0)
                b2 = ptB1(1) - A1 * ptB1(0)

                ' Slopes are compared exactly, so parallel and coincident lines both return
                ' Nothing, while nearly parallel lines give very large coordinates.
                If (A2 = A1) Then
                    Return Nothing
                End If

                xcoor = -(b1 - b2) / (A2 - A1)
                ycoor = b1 + A2 * xcoor
            End If
        End If

        ' Form the point of intersection.
        ptIntersect(0) = xcoor
        ptIntersect(1) = ycoor
        Return ptIntersect
    End Function

    ''' <summary>
    ''' Intersects the line through pt1 and pt2 with the line through pt3 and pt4. t is applied
    ''' along the first line and s along the second. The result is a three-element array, or Nothing
    ''' when the lines do not meet.
    ''' </summary>
    Private Function Intersection3D(ByVal pt1() As Double, ByVal pt2() As Double, ByVal pt3() As Double, ByVal pt4() As Double, ByVal Extend As Boolean) As Double()
        ' Return the intersection of the lines through p1 + s*(p2 - p1) and p3 + t*(p4-p3).
        ' Return null if the lines do not intersect.

        ' Assume p1, p2, p3, and p4 have a Z value of 0.


        ' The intersection is given by:
        ' p1 + s*(p2 - p1) = p3 + t*(p4 - p3)
        '
        ' Since the X and Y components of the intersection must be equal
        ' we have:
        '       (p1.x + s * (p2.x - p1.x) = p3.x + t * (p4.x - p3.x) and
        '       (p1.y + s * (p2.y - p1.y) = p3.y + t * (p4.y - p3.y)
        '
        ' Solving for s and t gives:
        '       s = ((p2.x - p1.x) * (p3.y - p1.y) - (p2.y - p1.y) * (p3.x - p1.x)) /
        '           ((p4.x - p3.x) * (p2.y - p1.y) - (p4.y - p3.y) * (p2.x - p1.x)) and
        '       t = ((p4.x - p3.x) * (p1.y - p3.y) - (p4.y - p3.y) * (p1.x - p3.x)) /
        '           ((p2.x - p1.x) * (p4.y - p3.y) - (p2.y - p1.y) * (p4.x - p3.x))
        '
        ' Then the value of s or t gives the position of the intersection
        ' along the corresponding line.

        Dim s As Double
        Dim t As Double
        Dim dir_vec1(2) As Double
        Dim dir_vec2(2) As Double


        dir_vec1(0) = pt2(0) - pt1(0)
        dir_vec1(1) = pt2(1) - pt1(1)
        dir_vec1(2) = pt2(2) - pt1(2)

        dir_vec2(0) = pt4(0) - pt3(0)
        dir_vec2(1) = pt4(1) - pt3(1)
        dir_vec2(2) = pt4(2) - pt3(2)

        ' The equations use only X and Y. Example: pt1=(0,0,0), pt2=(4,0,0), pt3=(1,-1,0),
        ' pt4=(1,1,0) gives s=0.5 and t=0.25, so both points come out as (1,0,0).
        s = (dir_vec1(0) * (pt3(1) - pt1(1)) - _
            dir_vec1(1) * (pt3(0) - pt1(0))) / _
            (dir_vec2(0) * dir_vec1(1) - dir_vec1(0) * dir_vec2(1))
        t = (dir_vec2(0) * (pt1(1) - pt3(1)) - _
            dir_vec2(1) * (pt1(0) - pt3(0))) / _
            (dir_vec1(0) * dir_vec2(1) - dir_vec2(0) * dir_vec1(1))

        Dim pt5(2) As Double
        Dim pt6(2) As Double

        pt5(0) = pt1(0) + dir_vec1(0) * t
        pt5(1) = pt1(1) + dir_vec1(1) * t
        pt5(2) = pt1(2) + dir_vec1(2) * t
        pt6(0) = pt3(0) + dir_vec2(0) * s
        pt6(1) = pt3(1) + dir_vec2(1) * s
        pt6(2) = pt3(2) + dir_vec2(2) * s

        ' If the lines cross each other Then return the intersection.
        If (New Point3d(pt5(0), pt5(1), pt5(2))).IsEqualTo(New Point3d(pt6(0), pt6(1), pt6(2))) Then
            ' Make sure the intersection is on the correct line segment

            If (Extend = True) Then
                Return pt5

            Else

                Dim pt7 As New Point3d(pt1(0), pt1(1), pt1(2))
                Dim pt8 As New Point3d(pt2(0), pt2(1), pt2(2))

                Dim pt9 As New Point3d(pt3(0), pt3(1), pt3(2))
                Dim pt0 As New Point3d(pt4(0), pt4(1), pt4(2))
                Dim pt11 As New Point3d(pt5(0), pt5(1), pt5(2))

                ' The point is on both segments when its distance to each end is no more than the
                ' segment length. Example: for (0,0)-(4,0), (1,0) passes with 4>=1 and 4>=3, but
                ' (5,0) fails with 4>=5.
                If (pt7.DistanceTo(pt8) >= pt7.DistanceTo(pt11)) And (pt7.DistanceTo(pt8) >= pt8.DistanceTo(pt11)) And (pt9.DistanceTo(pt0) >= pt9.DistanceTo(pt11)) And _
                    (pt9.DistanceTo(pt0) >= pt0.DistanceTo(pt11)) Then
                    Return pt5
                Else
                    Return Nothing
                End If

            End If

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Any exception from the file lookup or from ShowHelp is caught and ignored, so the click then
    ''' shows nothing.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim helpProvider As String
        Dim db As Database

        db = ceDatabase.GetCurDwg()

        Try
            helpProvider = HostApplicationServices.Current.FindFile( _
                            "Civil3dEssentials.chm", db, _
                            FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpProvider, "surf_from_borehole.htm")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboattorsurf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboattorsurf.SelectedIndexChanged

    End Sub
End Class
