Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Public Class frmSurfaceOffset
    Public ReturnCode As String
    ''' <summary>
    ''' Index positions of X, Y and Z in the Double() point arrays.
    ''' </summary>
    Const X As Integer = 0
    Const Y As Integer = 1
    Const Z As Integer = 2
    Private Sub frmSurfaceOffset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim aecDb As AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim aecSurfaces As AeccSurfaces = aecDb.Surfaces
        Dim SurfaceName As AeccSurface
        Dim i As Integer

        For i = 0 To aecSurfaces.Count - 1
            SurfaceName = aecSurfaces.Item(i)
            lstSurface.Items.Add(SurfaceName.Name)
        Next
        Dim Layer As Autodesk.AutoCAD.Interop.Common.AcadLayer
        For i = 0 To aecDb.Layers.Count - 1
            Layer = aecDb.Layers.Item(i)
            cboLayer.Items.Add(Layer.Name)
        Next
        ' Setting index 0 needs at least one item in the list; an empty list throws here.
        cboLayer.SelectedIndex = 0
        Dim aecSurfaceStyle As AeccSurfaceStyle
        For i = 0 To aecDb.SurfaceStyles.Count - 1
            aecSurfaceStyle = aecDb.SurfaceStyles.Item(i)
            cboSurfaceStyle.Items.Add(aecSurfaceStyle.Name)
        Next
        ' The same holds for the style list, which needs at least one surface style.
        cboSurfaceStyle.SelectedIndex = 0
        ' Starting at CANCEL makes any close other than OK read as a cancel.
        ReturnCode = "CANCEL"
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If lstSurface.SelectedIndex = -1 Then
            MsgBox("You must select a surface")
            Exit Sub
        End If
        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
            Exit Sub
        End If
        If txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
            Exit Sub
        End If
        ' Empty text already fails IsNumeric; Or evaluates both sides.
        If txtOffsetAmount.Text = "" Or Not IsNumeric(txtOffsetAmount.Text) Then
            MsgBox("The Offset Amount must be a valid numeric value")
            Exit Sub
        End If
        ReturnCode = "OK"
        ' Hide, not Close, so the caller can still read ReturnCode and the fields after the dialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'Cancel without offsetting the surface
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub
    Private Sub OffsetSurface()
        Dim aecDb As AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim aecSurfaces As AeccSurfaces = aecDb.Surfaces
        Dim aecTinSurface As AeccTinSurface = aecSurfaces.Item(lstSurface.SelectedItem.ToString)
        Dim i As Integer
        For i = 0 To aecTinSurface.OutputTriangles
        Next


    End Sub
    Private Function FindPerpendicularVector(p1() As Double, p2() As Double, p3() As Double) As Double()
        ' This function returns a vector perpendicular to a triangle (defined for 3 points, p1, p2, p3 

        'Define two vectors from the three triangle points (3 points define a plane)
        Dim v21(2), v31(2), v12(2), v32(2) As Double
        v21(0) = p2(0) - p1(0) : v21(1) = p2(1) - p1(1) : v21(2) = p2(2) - p1(2)
        v31(0) = p3(0) - p1(0) : v31(1) = p3(1) - p1(1) : v31(2) = p3(2) - p1(2)

        'Find the cross product of the two vectors to get 2 opposing vectors perpendicular to the triangle
        v12(0) = v21(1) * v31(2) - v21(2) * v31(1)
        v12(1) = v21(2) * v31(0) - v21(0) * v31(2)
        v12(2) = v21(0) * v31(1) - v21(1) * v31(0)

        ' This is the same cross product taken in reverse order, so v32 is exactly -v12. Example:
        ' p1 (0,0,0), p2 (1,0,0), p3 (0,1,0) give v12 (0,0,1) and v32 (0,0,-1). A vertical face,
        ' with a zero Z component, gets v32.
        v32(0) = v31(1) * v21(2) - v31(2) * v21(1)
        v32(1) = v31(2) * v21(0) - v31(0) * v21(2)
        v32(2) = v31(0) * v21(1) - v31(1) * v21(0)

        'A plane's normal is a vector (calculated this way) pointing up from the triangle's face, otherwise it is pointed down, must reverse direction in this case.
        If v12(2) > 0 Then Return v12 Else Return v32
    End Function
    Private Function NormalizeVector(ByVal SourceVector() As Double) As Double()
        'This function turns a vector into a normalized vector
        Dim sVecLen As Double
        Dim NormalVector(2) As Double

        ' A zero-length vector divides by zero here, which for Double gives NaN instead of an
        ' error. Example: (3,0,4) has length 5 and becomes (0.6,0,0.8).
        sVecLen = Math.Sqrt((SourceVector(0) * SourceVector(0)) + (SourceVector(1) * SourceVector(1)) + (SourceVector(2) * SourceVector(2)))
        NormalVector(0) = SourceVector(0) / sVecLen : NormalVector(1) = SourceVector(1) / sVecLen : NormalVector(2) = SourceVector(2) / sVecLen

        Return NormalVector
    End Function

    Private Function DistanceToPlane(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        ' This function returns the distance from the plane represented by pointsPn to the point DP
        Dim A As Double = p1(1) * (p2(2) - p3(2)) + p2(1) * (p3(2) - p1(2)) + p3(1) * (p1(2) - p2(2))
        Dim B As Double = p1(2) * (p2(0) - p3(0)) + p2(2) * (p3(0) - p1(0)) + p3(2) * (p1(0) - p2(0))
        Dim C As Double = p1(0) * (p2(1) - p3(1)) + p2(0) * (p3(1) - p1(1)) + p3(0) * (p1(1) - p2(1))
        Dim d As Double = -(p1(0) * (p2(1) * p3(2) - p3(1) * p2(2)) + p2(0) * (p3(1) * p1(2) - p1(1) * p3(2)) + p3(0) * (p1(1) * p2(2) - p2(1) * p1(2)))
        Dim del As Double = (A * DP(0) + B * DP(1) + C * DP(2) + d) / Math.Sqrt(A * A + B * B + C * C)
        Return del
    End Function
    Private Function DistanceToTriangle(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        Dim dist As Double
        Dim del As Double
        del = DistanceToPlane(p1, p2, p3, DP)
        Dim pt As Point3d = New Point3d(DP(0), DP(1), DP(2))
        Dim A, b, c As Double
        A = (p1(1) * (p2(2) - p3(2)) + p2(1) * (p3(2) - p1(2)) + p3(1) * (p1(2) - p2(2)))
        b = (p1(2) * (p2(0) - p3(0)) + p2(2) * (p3(0) - p1(0)) + p3(2) * (p1(0) - p2(0)))
        c = (p1(0) * (p2(1) - p3(1)) + p2(0) * (p3(1) - p1(1)) + p3(0) * (p1(1) - p2(1)))
        Dim u As Vector3d = New Vector3d(A, b, c)
        u = u.GetNormal
        Dim pttemp(2) As Double
        ' Moves DP by del against the unit normal.
        pttemp(0) = DP(0) - del * u.X : pttemp(1) = DP(1) - del * u.Y : pttemp(2) = DP(2) - del * u.Z
        Dim intPoint() As Double = Intersection3D(p1, pttemp, p2, p3, False)
        dist = del
        Return dist
    End Function

    ''' <summary>
    ''' Treats both inputs as infinite lines in X and Y, so the result may lie outside either
    ''' segment. It returns a two-element Double array or Nothing.
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1() As Double, ByVal ptA2() As Double, ByVal ptB1() As Double, ByVal ptB2() As Double) As Object
        ' Returns the point of intersection from two sets of lines, each one defined by two points
        Dim mA, mB, bA, bB, ix, iy As Double
        Dim crossing(1) As Double
        ' Two vertical lines are parallel or the same line, so there is no single crossing.
        If ptA2(0) = ptA1(0) And ptB2(0) = ptB1(0) Then Return Nothing
        If ptA2(0) = ptA1(0) Then
            ix = ptA1(0) : iy = ((ptB2(1) - ptB1(1)) * (ix - ptB1(0)) / (ptB2(0) - ptB1(0))) + ptB1(1)
        ElseIf ptB2(0) = ptB1(0) Then
            ix = ptB1(0) : iy = ((ptA2(1) - ptA1(1)) * (ix - ptA1(0)) / (ptA2(0) - ptA1(0))) + ptA1(1)
        Else
            ' Example: A (0,0)-(2,2) and B (0,2)-(2,0) give mA 1, mB -1, bA 0, bB 2, so the
            ' crossing is (1,1).
            mA = (ptA2(1) - ptA1(1)) / (ptA2(0) - ptA1(0))
            mB = (ptB2(1) - ptB1(1)) / (ptB2(0) - ptB1(0))
            bA = ptA1(1) - (mA * ptA1(0))
            bB = ptB1(1) - (mB * ptB1(0))

            ' Equal slopes mean parallel or identical lines.
            If mA = mB Then Return Nothing
            ix = -(bA - bB) / (mA - mB)
            iy = mA * ix + bA
        End If
        crossing(0) = ix
        crossing(1) = iy
        Return crossing


    End Function
    ''' <summary>
    ''' Returns the meeting point of the lines through pt1-pt2 and pt3-pt4, or Nothing. With Extend
    ''' True a meeting point outside either segment is still returned.
    ''' </summary>
    Private Function Intersection3D(ByVal pt1() As Double, ByVal pt2() As Double, ByVal pt3() As Double, ByVal pt4() As Double, ByVal Extend As Boolean) As Double()
        Dim intersectedSegments As Integer = 0
        Dim dirA(2), dirB(2) As Double
        'Translate to get vectors
        dirA(0) = pt2(0) - pt1(0) : dirA(1) = pt2(1) - pt1(1) : dirA(2) = pt2(2) - pt1(2)
        dirB(0) = pt4(0) - pt3(0) : dirB(1) = pt4(1) - pt3(1) : dirB(2) = pt4(2) - pt3(2)
        'Solve for intersection
        Dim alpha As Double = (dirA(0) * (pt3(1) - pt1(1)) - dirA(1) * (pt3(0) - pt1(0))) / (dirB(0) * dirA(1) - dirA(0) * dirB(1))
        Dim beta As Double = (dirB(0) * (pt1(1) - pt3(1)) - dirB(1) * (pt1(0) - pt3(0))) / (dirA(0) * dirB(1) - dirB(0) * dirA(1))

        'translate back to get intersection point
        Dim pointA(2), PointB(2) As Double
        pointA(0) = pt1(0) + (dirA(0) * beta) : pointA(1) = pt1(1) + (dirA(1) * beta) : pointA(2) = pt1(2) + (dirA(2) * beta)
        PointB(0) = pt3(0) + (dirB(0) * alpha) : PointB(1) = pt3(1) + (dirB(1) * alpha) : PointB(2) = pt3(2) + (dirB(2) * alpha)

        If (New Point3d(pointA(0), pointA(1), pointA(2))).IsEqualTo(New Point3d(PointB(0), PointB(1), PointB(2))) Then

            'OK, they crossed or there at least crossing extensions of segments.  Do they cross within each
            'segment's defined range?

            If Extend = True Then Return pointA 'ok, they cross in the extensions of the segments, consider this a cross

            'they cross if and only if the intersection point between the extensions lay within both segments
            Dim C1, C2, Ix As Point3d
            C1 = New Point3d(pt1(0), pt1(1), pt1(2))
            C2 = New Point3d(pt2(0), pt2(1), pt2(2))
            Dim C3 As Point3d = New Point3d(pt3(0), pt3(1), pt3(2))
            Dim C4 As Point3d = New Point3d(pt4(0), pt4(1), pt4(2))
            Ix = New Point3d(pointA(0), pointA(1), pointA(2))
            ' A point already on the line lies within the segment when neither end is farther from
            ' it than the segment length. Example: length 4, Ix 1 from C1 and 3 from C2, so it is
            ' inside; Ix 5 from C1 is outside.
            If (C1.DistanceTo(C2) >= C1.DistanceTo(Ix) And (C1.DistanceTo(C2) >= C2.DistanceTo(Ix))) Then
                If (C3.DistanceTo(C4) >= C3.DistanceTo(Ix) And (C3.DistanceTo(C4) >= C4.DistanceTo(Ix))) Then

                    'Yes, they cross within each segments defined range
                    Return pointA
                Else
                    Return Nothing    'no, they do not cross in each segments defined range
                End If
            Else
                Return Nothing  'no, they do not cross in each segments defined range

            End If
        End If
        Return Nothing

    End Function
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim cdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Dim chmlocation As String
        Try
            ' If the file is not found, FindFile throws and the empty Catch leaves the click with
            ' no effect.
            chmlocation = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", cdwg, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, chmlocation, "Volume_from_Surface.htm")
        Catch ex As Exception

        End Try
    End Sub
End Class
