' Runs a dialog that lists the active Civil 3D drawing's surfaces, layers and surface styles, and
' checks the user's choices before accepting them. Both buttons set ReturnCode and then call Hide
' instead of Close, so the form object, its controls and ReturnCode stay readable after the dialog
' is dismissed. Load sets ReturnCode to "CANCEL" first, so any dismissal other than a valid OK
' reads as a cancel. The rest of the class is triangle geometry on three-element Double arrays
' indexed by X, Y and Z: an upward normal, a unit vector, signed distance to a plane, and 2D and
' 3D line intersection.
Imports System.Runtime.InteropServices.Marshal


Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway


Public Class frmSurfaceOffset
    Public ReturnCode As String
    ''' <summary>
    ''' Index constants for the three-element coordinate arrays that every geometry helper below
    ''' reads and writes.
    ''' </summary>
    Private Const X = 0
    Private Const Y = 1
    Private Const Z = 2
    Private Sub frmSurfaceOffset_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim MyDB As AeccDatabase = CeApp.AeccCOMApp.ActiveDocument.Database
        Dim Surfaces As AeccSurfaces = MyDB.Surfaces
        Dim MySurface As AeccSurface
        Dim i As Integer
        Dim myLayer As AcadLayer
        Dim mySurfaceStyle As AeccSurfaceStyle

        For i = 0 To Surfaces.Count - 1
            MySurface = Surfaces.Item(i)
            lstSurface.Items.Add(MySurface.Name)
        Next

        For i = 0 To MyDB.Layers.Count - 1
            myLayer = MyDB.Layers.Item(i)
            cboLayer.Items.Add(myLayer.Name)
        Next

        ' Selects the first layer and, below, the first style, so the style check in cmdOk passes
        ' unless the user clears the selection.
        cboLayer.SelectedIndex = 0

        For i = 0 To MyDB.SurfaceStyles.Count - 1
            mySurfaceStyle = MyDB.SurfaceStyles.Item(i)
            cboSurfaceStyle.Items.Add(mySurfaceStyle.Name)
        Next

        cboSurfaceStyle.SelectedIndex = 0

        ' Set on every load, so closing the window without pressing OK or Cancel still leaves
        ' "CANCEL".
        ReturnCode = "CANCEL"
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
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

        ' IsNumeric also rejects text such as "abc" or "1,2,3x", while "12.5" or "-3" passes.
        If txtOffsetAmount.Text = "" Or Not IsNumeric(txtOffsetAmount.Text) Then
            MsgBox("The Offset Amount must be a valid numeric value")
            Exit Sub
        End If

        ReturnCode = "OK"
        Me.Hide()

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub OffsetSurface()
        Dim SurfaceTin As AeccTinSurface
        SurfaceTin = CeApp.AeccCOMApp.ActiveDocument.Database.Surfaces.Item(lstSurface.SelectedItem.ToString)

        For i As Integer = 0 To SurfaceTin.OutputTriangles

        Next
    End Sub

    ''' <summary>
    ''' Builds the edge vectors p2-p1 and p3-p1 and their cross product both ways (v4 is -v3), then
    ''' returns whichever has positive Z, so the normal points up whatever the winding. For example,
    ''' (0,0,0),(1,0,0),(0,1,0) gives v3 = (0,0,1), which is returned. With p2 and p3 swapped, v3 =
    ''' (0,0,-1) and v4 = (0,0,1) is returned. If Z is zero, v4 is returned.
    ''' </summary>
    Private Function FindPerpendicularVector(p1() As Double, p2() As Double, p3() As Double) As Double()
        'The 1, 2 and 3 mean that the object is based on points 1, 2 & 3 from the terrain and vector 4 is the result of the operation
        Dim v1(2) As Double
        Dim v2(2) As Double
        Dim v3(2) As Double
        Dim v4(2) As Double
        v1(X) = p2(X) - p1(X)
        v1(Y) = p2(Y) - p1(Y)
        v1(Z) = p2(Z) - p1(Z)

        v2(X) = p3(X) - p1(X)
        v2(Y) = p3(Y) - p1(Y)
        v2(Z) = p3(Z) - p1(Z)

        v3(X) = v1(Y) * v2(Z) - v1(Z) * v2(Y)
        v3(Y) = v1(Z) * v2(X) - v1(X) * v2(Z)
        v3(Z) = v1(X) * v2(Y) - v1(Y) * v2(X)

        v4(X) = v2(Y) * v1(Z) - v2(Z) * v1(Y)
        v4(Y) = v2(Z) * v1(X) - v2(X) * v1(Z)
        v4(Z) = v2(X) * v1(Y) - v2(Y) * v1(X)

        If v3(Z) > 0 Then
            FindPerpendicularVector = v3
        Else
            FindPerpendicularVector = v4
        End If
    End Function
    ''' <summary>
    ''' Divides each component by the Euclidean length: (3,0,4) has length 5 and becomes
    ''' (0.6,0,0.8). A zero vector gives 0/0, which yields NaN components for Double.
    ''' </summary>
    Private Function NormalizeVector(ByVal SourceVector() As Double) As Double()
        Dim VectorLength As Double
        Dim v1(2) As Double
        VectorLength = Math.Sqrt(SourceVector(X) * SourceVector(X) + SourceVector(Y) * SourceVector(Y) + SourceVector(Z) * SourceVector(Z))
        v1(X) = SourceVector(X) / VectorLength
        v1(Y) = SourceVector(Y) / VectorLength
        v1(Z) = SourceVector(Z) / VectorLength

        NormalizeVector = v1

    End Function
    ''' <summary>
    ''' A, B and c are the plane's normal coefficients and D its constant, all taken from the three
    ''' points. The result is a signed distance whose sign depends on the winding of p1, p2, p3. For
    ''' example, (0,0,0),(1,0,0),(0,1,0) gives A=0, B=0, c=1, D=0, so DP=(5,5,3) returns 3.
    ''' Collinear points make every coefficient zero, and the division is then 0/0.
    ''' </summary>
    Private Function DistanceToPlane(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double

        Dim A As Double = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        Dim B As Double = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        Dim c As Double = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))
        Dim D As Double = -(p1(X) * (p2(Y) * p3(Z) - p3(Y) * p2(Z)) + p2(X) * (p3(Y) * p1(Z) - p1(Y) * p3(Z)) + p3(X) * (p1(Y) * p2(Z) - p2(Y) * p1(Z)))

        DistanceToPlane = (A * DP(X) + B * DP(Y) + c * DP(Z) + D) / Math.Sqrt(A * A + B * B + c * c)
    End Function

    Private Function DistanceToTriangle(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double

        Dim distance As Double
        Dim A As Double = DistanceToPlane(p1, p2, p3, DP)
        Dim B, c, D As Double
        Dim ClosestPoint(2) As Double


        Dim nDP As Point3d = New Point3d(DP(X), DP(Y), DP(Z))

        ' Recomputes the same normal coefficients as DistanceToPlane so the signed distance in A
        ' can be applied along the unit normal.
        B = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        c = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        D = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))

        Dim vNormal As New Vector3d(B, c, D)
        vNormal = vNormal.GetNormal

        ' project the point onto the plane
        ClosestPoint(X) = DP(X) - (A * vNormal.X)
        ' With the example plane z=0 and DP=(5,5,3), A=3 and the normal is (0,0,1), giving
        ' ClosestPoint (5,5,0).
        ClosestPoint(Y) = DP(Y) - (A * vNormal.Y)
        ClosestPoint(Z) = DP(Z) - (A * vNormal.Z)


        Intersection3D(p1, ClosestPoint, p2, p3, False)


        ' The value returned is the signed distance to the triangle's plane.
        distance = A
        DistanceToTriangle = distance

    End Function
    ''' <summary>
    ''' Intersects the infinite lines through each point pair in XY only and returns a two-element
    ''' array, or Nothing when both lines are vertical or their slopes are equal. A vertical line is
    ''' handled by putting its X into the other line's equation. For example, (0,0)-(2,2) against
    ''' (0,2)-(2,0) gives slopes 1 and -1 and intercepts 0 and 2, so ptX = 2/2 = 1 and ptY = 1.
    ''' </summary>
    Private Function Intersection2D(ptA1 As Double(), ptA2 As Double(), ptB1 As Double(), ptB2 As Double()) As Object
        Dim a1 As Double
        Dim b1 As Double
        Dim a2 As Double
        Dim b2 As Double
        Dim ptX As Double
        Dim ptY As Double
        Dim ptIntersect(1) As Double
        If ((ptA2(X) = ptA1(X)) And (ptB2(X) = ptB1(X))) Then
            Intersection2D = Nothing
            Exit Function
        End If
        If ptA2(X) = ptA1(X) Then
            ptX = ptA1(X)
            ptY = (ptB2(Y) - ptB1(Y)) * (ptX - ptB1(X)) / (ptB2(X) - ptB1(X)) + ptB1(Y)
        ElseIf ptB2(X) = ptB1(X) Then
            ptX = ptB1(X)
            ptY = (ptA2(Y) - ptA1(Y)) * (ptX - ptA1(X)) / (ptA2(X) - ptA1(X)) + ptA1(Y)
        Else
            a1 = (ptA2(Y) - ptA1(Y)) / (ptA2(X) - ptA1(X))
            a2 = (ptB2(Y) - ptB1(Y)) / (ptB2(X) - ptB1(X))

            b1 = ptA1(Y) - (a1 * ptA1(X))
            b2 = ptB1(Y) - (a2 * ptB1(X))

            If a1 = a2 Then
                Intersection2D = Nothing
                Exit Function
            End If
            ptX = (-(b1 - b2)) / (a1 - a2)
            ptY = b1 + (a1 * ptX)
        End If

        ptIntersect(X) = ptX
        ptIntersect(Y) = ptY


        Intersection2D = ptIntersect
    End Function
    ''' <summary>
    ''' Solves the plan (XY) crossing parametrically: dY is the fraction along pt1-pt2 and dX the
    ''' fraction along pt3-pt4, and each is applied in 3D to its own line. For example,
    ''' (0,0,0)-(2,2,2) against (0,2,1)-(2,0,1) gives both fractions 0.5 and both points (1,1,1), so
    ''' (1,1,1) is returned. When Extend is True, the point may lie beyond either segment.
    ''' </summary>
    Private Function Intersection3D(pt1 As Double(), pt2 As Double(), pt3 As Double(), pt4 As Double(), Extend As Boolean) As Double()
        Dim v1(2) As Double
        Dim v2(2) As Double
        Dim dX As Double
        Dim dY As Double
        Dim pt13d(2) As Double
        Dim pt23d(2) As Double

        v1(X) = pt2(X) - pt1(X)
        v1(Y) = pt2(Y) - pt1(Y)
        v1(Z) = pt2(Z) - pt1(Z)

        v2(X) = pt4(X) - pt3(X)
        v2(Y) = pt4(Y) - pt3(Y)
        v2(Z) = pt4(Z) - pt3(Z)

        dX = ((v1(X) * (pt3(Y) - pt1(Y))) - (v1(Y) * (pt3(X) - pt1(X)))) / ((v2(X) * v1(Y)) - (v1(X) * v2(Y)))
        dY = ((v2(X) * (pt1(Y) - pt3(Y))) - (v2(Y) * (pt1(X) - pt3(X)))) / ((v1(X) * v2(Y)) - (v2(X) * v1(Y)))

        pt13d(X) = pt1(X) + (v1(X) * dY)
        pt13d(Y) = pt1(Y) + (v1(Y) * dY)
        pt13d(Z) = pt1(Z) + (v1(Z) * dY)

        pt23d(X) = pt3(X) + (v2(X) * dX)
        pt23d(Y) = pt3(Y) + (v2(Y) * dX)
        pt23d(Z) = pt3(Z) + (v2(Z) * dX)

        ' A point is returned only when both lines reach the same X, Y and Z within the global
        ' tolerance. Lines that cross in plan but at different heights give Nothing.
        If (New Point3d(pt13d(X), pt13d(Y), pt13d(Z))).IsEqualTo(New Point3d(pt23d(X), pt23d(Y), pt23d(Z))) Then
            If (Extend) Then
                Intersection3D = pt13d
            Else

                Dim p1 As Point3d = New Point3d(pt1(X), pt1(Y), pt1(Z))
                Dim p2 As Point3d = New Point3d(pt2(X), pt2(Y), pt2(Z))
                Dim p3 As Point3d = New Point3d(pt3(X), pt3(Y), pt3(Z))
                Dim p4 As Point3d = New Point3d(pt4(X), pt4(Y), pt4(Z))
                Dim p5 As Point3d = New Point3d(pt13d(X), pt13d(Y), pt13d(Z))

                'Ensure that the intersection point lies on both line segments
                If p1.DistanceTo(p2) >= p1.DistanceTo(p5) And p1.DistanceTo(p2) >= p2.DistanceTo(p5) And p3.DistanceTo(p4) >= p3.DistanceTo(p5) And p3.DistanceTo(p4) >= p4.DistanceTo(p5) Then
                    Intersection3D = pt13d
                Else
                    Intersection3D = Nothing
                End If

            End If

        Else
            Intersection3D = Nothing
        End If

    End Function

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database

        db = ceDatabase.GetCurDwg
        Try
            ' The help file is looked up through the host's file search relative to the current
            ' drawing. Any exception from the lookup or from showing the topic is caught and
            ' ignored, so the dialog stays open.
            Dim helpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(cmdHelp, helpFilePath, "Volume_from_Surface.htm")

        Catch outerEx As System.Exception

        End Try


    End Sub

End Class
