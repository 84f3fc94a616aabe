' Dialog that collects settings for a new surface and returns them as keyed strings. On load it
' fills one combo with the drawing's surface names and another with its surface style names. The
' third combo is filled only through SetAttOrSurfList. OK checks the style and name, then writes
' ReturnCode and a ResultBuffer of key/value strings and hides the form so its public fields stay
' readable; Cancel only sets ReturnCode. The private functions are vector helpers over
' three-element Double arrays: triangle normals, signed plane distance, and line intersections in
' plan and in 3D.
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Civil = Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Public Class frmSurfaceBorehole
    ''' <summary>
    ''' Set to "OK" or "CANCEL" by the button handlers just before the form hides, so callers can
    ''' tell whether retbuff holds fresh values.
    ''' </summary>
    Public ReturnCode As String
    ''' <summary>
    ''' Only the OK path assigns a new buffer; Cancel leaves whatever it held before.
    ''' </summary>
    Public retbuff As ResultBuffer
    ''' <summary>
    ''' Index names for the X, Y and Z slots of the three-element point arrays used by
    ''' Intersection3D.
    ''' </summary>
    Const X As Integer = 0, Y As Integer = 1, Z As Integer = 2

    Private Sub frmSurfaceOffset_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim oAeccDb As Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim AeccSurfaces As Land.AeccSurfaces = oAeccDb.Surfaces
        Dim idx As Integer
        Dim AeccSurf As Land.AeccSurface


        For idx = 0 To AeccSurfaces.Count - 1
            AeccSurf = AeccSurfaces(idx)
            cboFirstSurface.Items.Add(AeccSurf.Name)
        Next

        ' Assumes the drawing has at least one surface, since index 0 is selected without a count
        ' check; the style list below relies on the same condition.
        cboFirstSurface.SelectedIndex = 0

        Dim aecSurfStyle As Land.AeccSurfaceStyle

        For idx = 0 To oAeccDb.SurfaceStyles.Count - 1
            aecSurfStyle = oAeccDb.SurfaceStyles.Item(idx)

            cboSurfaceStyle.Items.Add(aecSurfStyle.Name)
        Next

        cboSurfaceStyle.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Replaces the list with the values in args; the buffer must hold at least one entry with an
    ''' accepted type code, because index 0 is selected at the end.
    ''' </summary>
    Public Sub SetAttOrSurfList(args As ResultBuffer)
        cboattorsurf.Items.Clear()

        For i As Integer = 0 To UBound(args.AsArray())


            Dim tv As TypedValue = args.AsArray()(i)

            ' Type code 5005 values are added as returned, 5003 and 5001 values are converted to
            ' strings with CStr, and entries with any other code are skipped.
            If tv.TypeCode = 5005 Then
                cboattorsurf.Items.Add(tv.Value())
            ElseIf tv.TypeCode = 5003 Then
                cboattorsurf.Items.Add(CStr(tv.Value()))
            ElseIf tv.TypeCode = 5001 Then
                cboattorsurf.Items.Add(CStr(tv.Value()))
            End If

        Next
        cboattorsurf.SelectedIndex = 0

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Only the style and the new name are checked here; the first surface and the attribute
        ' combo are read through SelectedItem below.
        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
        ElseIf txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
        Else
            ReturnCode = "OK"
            retbuff = New ResultBuffer

            ' Keys are written in this fixed order: surf, newsurf, new-surf-bndry, surf-style,
            ' surf-desc, surf-att; the boundary key carries BOUNDINGBOX when that option is
            ' checked and SURFACEBOUNDARY otherwise.
            ceResultBuffer.AddStringToResult(retbuff, "surf", cboFirstSurface.SelectedItem.ToString)
            ceResultBuffer.AddStringToResult(retbuff, "newsurf", txtSurfaceName.Text)
            If rbBoundingBox.Checked Then
                ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "BOUNDINGBOX")
            Else
                ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "SURFACEBOUNDARY")

            End If
            ceResultBuffer.AddStringToResult(retbuff, "surf-style", cboSurfaceStyle.SelectedItem.ToString)
            ceResultBuffer.AddStringToResult(retbuff, "surf-desc", txtDescription.Text)
            ceResultBuffer.AddStringToResult(retbuff, "surf-att", cboattorsurf.SelectedItem.ToString)


            ' Hiding rather than closing keeps the instance alive so ReturnCode and retbuff can
            ' still be read.
            Me.Hide()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub OffsetSurface()


        Dim aeccDb As Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim surfs As Land.AeccSurfaces = aeccDb.Surfaces
        Dim theSurf As Land.AeccTinSurface = surfs.Item(cboFirstSurface.SelectedItem.ToString)

        Dim J As Integer

        For J = 0 To theSurf.OutputTriangles Step 1

        Next

    End Sub
    ''' <summary>
    ''' Builds edge vectors p2−p1 and p3−p1 and returns whichever of a×b or its negation b×a has a
    ''' positive Z, so the normal points up whatever the vertex order. Example:
    ''' (0,0,0),(1,0,0),(0,1,0) give a×b=(0,0,1); swapping the last two gives (0,0,−1), so
    ''' b×a=(0,0,1) is returned. When Z is zero, as for a vertical triangle, b×a is returned. The
    ''' result is not normalized.
    ''' </summary>
    Private Function FindPerpendicularVector(ByVal p1() As Double, _
                            ByVal p2() As Double, ByVal p3() As Double) As Double()
        ' for all p1, p2, p3 are the vertices of the triangle
        Dim vector_a(2), vector_b(2), cross_vector1(2), cross_vector2(2) As Double

        vector_a(0) = p2(0) - p1(0)
        vector_a(1) = p2(1) - p1(1)
        vector_a(2) = p2(2) - p1(2)

        vector_b(0) = p3(0) - p1(0)
        vector_b(1) = p3(1) - p1(1)
        vector_b(2) = p3(2) - p1(2)

        cross_vector1(0) = vector_a(1) * vector_b(2) - vector_a(2) * vector_b(1)
        cross_vector1(1) = vector_a(2) * vector_b(0) - vector_a(0) * vector_b(2)
        cross_vector1(2) = vector_a(0) * vector_b(1) - vector_a(1) * vector_b(0)

        cross_vector2(0) = vector_b(1) * vector_a(2) - vector_b(2) * vector_a(1)
        cross_vector2(1) = vector_b(2) * vector_a(0) - vector_b(0) * vector_a(2)
        cross_vector2(2) = vector_b(0) * vector_a(1) - vector_b(1) * vector_a(0)

        If cross_vector1(2) > 0.0 Then
            Return cross_vector1
        Else
            Return cross_vector2
        End If

    End Function
    ''' <summary>
    ''' Divides each component by the Euclidean length, so (3,0,4) becomes (0.6,0,0.8). A zero
    ''' vector yields NaN components, since Double division by zero does not raise.
    ''' </summary>
    Private Function NormalizeVector(ByVal SourceVector() As Double) As Double()
        Dim Normal As Double
        Dim NormalVector(2) As Double
        Normal = Math.Sqrt((SourceVector(0) * SourceVector(0)) + _
                           (SourceVector(1) * SourceVector(1)) + _
                           (SourceVector(2) * SourceVector(2)))
        NormalVector(0) = SourceVector(0) / Normal
        NormalVector(1) = SourceVector(1) / Normal
        NormalVector(2) = SourceVector(2) / Normal
        Return (NormalVector)
    End Function
    ''' <summary>
    ''' a, b and c are the components of (p2−p1)×(p3−p1) and d fixes the plane through the three
    ''' points, so the result is the signed distance of DP, positive on the side that normal points
    ''' to. Example: p1=(0,0,0), p2=(1,0,0), p3=(0,1,0) give a=0, b=0, c=1, d=0, and DP=(0,0,5)
    ''' returns 5; swapping p2 and p3 returns −5. Collinear points give a zero normal and a NaN
    ''' result.
    ''' </summary>
    Private Function DistanceToPlane(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        Dim a As Double = p1(1) * (p2(2) - p3(2)) + p2(1) * (p3(2) - p1(2)) + p3(1) * (p1(2) - p2(2))
        Dim b As Double = p1(2) * (p2(0) - p3(0)) + p2(2) * (p3(0) - p1(0)) + p3(2) * (p1(0) - p2(0))
        Dim c As Double = p1(0) * (p2(1) - p3(1)) + p2(0) * (p3(1) - p1(1)) + p3(0) * (p1(1) - p2(1))
        Dim d As Double = -(p1(0) * (p2(1) * p3(2) - p3(1) * p2(2)) + p2(0) * (p3(1) * p1(2) - p1(1) * p3(2)) + p3(0) * (p1(1) * p2(2) - p2(1) * p1(2)))
        Dim Distance As Double = (a * DP(0) + b * DP(1) + c * DP(2) + d) / Math.Sqrt(a * a + b * b + c * c)
        Return Distance
    End Function
    ''' <summary>
    ''' The returned value is the signed plane distance from DistanceToPlane; the later steps
    ''' project DP onto the plane and test a line against the edge p2–p3.
    ''' </summary>
    Private Function DistanceToTriangle(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, _
                                        ByVal DP() As Double) As Double
        ' --  may or may not be associated with point perpendicularly

        Dim Dist As Double = DistanceToPlane(p1, p2, p3, DP)

        'Find plane
        Dim a As Double = p1(1) * (p2(2) - p3(2)) + p2(1) * (p3(2) - p1(2)) + p3(1) * (p1(2) - p2(2))
        Dim b As Double = p1(2) * (p2(0) - p3(0)) + p2(2) * (p3(0) - p1(0)) + p3(2) * (p1(0) - p2(0))
        Dim c As Double = p1(0) * (p2(1) - p3(1)) + p2(0) * (p3(1) - p1(1)) + p3(0) * (p1(1) - p2(1))
        Dim PointDP As New Point3d(DP(0), DP(1), DP(2))

        ' Same a, b, c as in DistanceToPlane, so the unit normal has the orientation the sign of
        ' Dist refers to, and subtracting Dist times it lands on the plane; for DP=(0,0,5) over
        ' the XY-plane triangle this gives (0,0,0).
        Dim NormVector As New Vector3d(a, b, c)
        NormVector = NormVector.GetNormal

        Dim NewDPvector(2) As Double
        NewDPvector(0) = DP(0) - Dist * NormVector.X
        NewDPvector(1) = DP(1) - Dist * NormVector.Y
        NewDPvector(2) = DP(2) - Dist * NormVector.Z

        ' Line from p1 through the projected point, tested against edge p2–p3 as bounded segments.
        Dim IntersectPt() As Double = Intersection3D(p1, NewDPvector, p2, p3, False)
        Return Dist

    End Function
    ''' <summary>
    ''' Intersects the infinite lines through A1–A2 and B1–B2 in XY and returns a two-element array,
    ''' or Nothing when both are vertical or their slopes are equal. A vertical line is handled on
    ''' its own so no slope is computed with a zero run. Example: (0,0)–(2,2) and (0,2)–(2,0) give
    ''' m1=1, m2=−1, y1=0, y2=2, so x=1, y=1.
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1() As Double, ByVal ptA2() As Double, _
                                   ByVal ptB1() As Double, ByVal ptB2() As Double) _
                                   As Object

        Dim m1, m2, y1, y2, x1, y3 As Double
        Dim IntersectPt(1) As Double

        If ptA2(0) = ptA1(0) And ptB2(0) = ptB1(0) Then
            Return Nothing
        ElseIf ptA2(0) = ptA1(0) Then
            x1 = ptA1(0)
            y3 = (ptB2(1) - ptB1(1)) * (x1 - ptB1(0)) / (ptB2(0) - ptB1(0)) + ptB1(1)
        ElseIf ptB2(0) = ptB1(0) Then
            x1 = ptB1(0)
            y3 = (ptA2(1) - ptA1(1)) * (x1 - ptA1(0)) / (ptA2(0) - ptA1(0)) + ptA1(1)
        Else
            m1 = (ptA2(1) - ptA1(1)) / (ptA2(0) - ptA1(0))
            m2 = (ptB2(1) - ptB1(1)) / (ptB2(0) - ptB1(0))
            y1 = ptA1(1) - m1 * ptA1(0)
            y2 = ptB1(1) - m2 * ptB1(0)
            ' Slopes are compared with exact equality, so parallel and coincident lines both
            ' return Nothing.
            If m1 = m2 Then
                Return Nothing
            Else
                x1 = -(y1 - y2) / (m1 - m2)
                y3 = y1 + m1 * x1
            End If
        End If

        IntersectPt(0) = x1
        IntersectPt(1) = y3
        Return (IntersectPt)
    End Function

    ''' <summary>
    ''' Solves both line parameters from the X and Y components only: Crs2 is the parameter along
    ''' pt1→pt2 and Crs1 along pt3→pt4. Each is applied to its own line including Z, which is why
    ''' two points are built and compared.
    ''' </summary>
    Private Function Intersection3D(ByVal pt1() As Double, ByVal pt2() As Double, _
                                    ByVal pt3() As Double, ByVal pt4() As Double, ByVal Extend As Boolean) As Double()
        Dim CoPlanarity As Integer = 0
        Dim Vector1(2), Vector2(2) As Double

        Vector1(0) = pt2(0) - pt1(0)
        Vector1(1) = pt2(1) - pt1(1)
        Vector1(2) = pt2(2) - pt1(2)

        Vector2(0) = pt4(0) - pt3(0)
        Vector2(1) = pt4(1) - pt3(1)
        Vector2(2) = pt4(2) - pt3(2)

        ' Example: pt1=(0,0,0), pt2=(2,0,0), pt3=(1,−1,0), pt4=(1,1,0) give Vector1=(2,0,0),
        ' Vector2=(0,2,0), Crs1=−2/−4=0.5 and Crs2=2/4=0.5, so both points come out (1,0,0).
        Dim Crs1 As Double = (Vector1(0) * (pt3(Y) - pt1(Y)) - Vector1(1) * (pt3(X) - pt1(X))) / (Vector2(0) * Vector1(1) - Vector1(0) * Vector2(1))
        Dim Crs2 As Double = (Vector2(0) * (pt1(Y) - pt3(Y)) - Vector2(1) * (pt1(X) - pt3(X))) / (Vector1(0) * Vector2(1) - Vector2(0) * Vector1(1))

        Dim IntersectPt1(2) As Double
        Dim IntersectPt2(2) As Double
        IntersectPt1(X) = pt1(X) + Vector1(0) * Crs2
        IntersectPt1(Y) = pt1(Y) + Vector1(1) * Crs2
        IntersectPt1(Z) = pt1(Z) + Vector1(2) * Crs2
        IntersectPt2(X) = pt3(X) + Vector2(0) * Crs1
        IntersectPt2(Y) = pt3(Y) + Vector2(1) * Crs1
        IntersectPt2(Z) = pt3(Z) + Vector2(2) * Crs1
        ' The comparison is within the global tolerance, so lines that do not meet in Z return
        ' Nothing.
        If (New Point3d(IntersectPt1(X), IntersectPt1(Y), IntersectPt1(Z))).IsEqualTo(New Point3d(IntersectPt2(X), IntersectPt2(Y), IntersectPt2(Z))) Then
            ' With Extend the lines are treated as infinite and the point is returned wherever it
            ' falls.
            If Extend = True Then
                Return IntersectPt1
            ElseIf Extend = False Then
                Dim AcadPt1 As New Point3d(pt1(X), pt1(Y), pt1(Z))
                Dim AcadPt2 As New Point3d(pt2(X), pt2(Y), pt2(Z))
                Dim AcadPt3 As New Point3d(pt3(X), pt3(Y), pt3(Z))
                Dim AcadPt4 As New Point3d(pt4(X), pt4(Y), pt4(Z))
                Dim AcadPt5 As New Point3d(IntersectPt1(X), IntersectPt1(Y), IntersectPt1(Z))
                ' The point lies within both segments when no endpoint is farther from it than its
                ' segment's length; in the example both lengths are 2 and every endpoint distance
                ' is 1, so (1,0,0) is returned. These comparisons use no tolerance.
                If (AcadPt1.DistanceTo(AcadPt2) >= AcadPt1.DistanceTo(AcadPt5)) And _
                    (AcadPt1.DistanceTo(AcadPt2) >= AcadPt2.DistanceTo(AcadPt5)) And _
                    (AcadPt3.DistanceTo(AcadPt4) >= AcadPt3.DistanceTo(AcadPt5)) And _
                    (AcadPt3.DistanceTo(AcadPt4) >= AcadPt4.DistanceTo(AcadPt5)) Then

                    Return IntersectPt1
                Else
                    Return Nothing
                End If
            End If

        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Locates the help file through the host's file search relative to the current drawing and
    ''' opens the borehole topic; any exception raised while locating or opening it is caught and
    ''' ignored.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            'Note: chm file name should match Project Name value in project properties.  

            Dim chmFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)

            'Note: for the Filename[in] value, provide the help file name as it appears in the Flare project’s Target file manager.
            Help.ShowHelp(Me.cmdHelp, chmFile, "surf_from_borehole.htm")
        Catch ex As System.Exception


        End Try
    End Sub

    Private Sub cboattorsurf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboattorsurf.SelectedIndexChanged

    End Sub
End Class
