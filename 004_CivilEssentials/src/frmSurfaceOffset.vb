' Dialog that collects the settings for making an offset copy of a Civil 3D surface, plus vector
' and intersection helpers for working with surface triangles. On load it fills the surface list
' and the layer and surface style combo boxes from the active drawing's COM database, and sets
' ReturnCode to "CANCEL". OK checks the inputs, sets ReturnCode to "OK" and hides the form, so the
' instance and its controls stay readable after it is dismissed. The helpers work on 3-element
' Double arrays indexed through the X, Y and Z constants. Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Public Class frmSurfaceOffset
    ''' <summary>
    ''' "OK" only after every check in cmdOk_Click passes, and "CANCEL" otherwise; set again on each
    ''' load, so a reused instance starts at "CANCEL".
    ''' </summary>
    Public ReturnCode As String
    ''' <summary>
    ''' Index positions into the 3-element Double point and vector arrays used by every helper
    ''' below.
    ''' </summary>
    Private Const X As Integer = 0
    Private Const Y As Integer = 1
    Private Const Z As Integer = 2
    Private Sub frmSurfaceOffset_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim pDrawing As Autodesk.AECC.Interop.Land.AeccDatabase
        Dim pSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim pSurface As Autodesk.AECC.Interop.Land.AeccSurface
        Dim pStyle As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim pSurfaceStyle As Autodesk.AECC.Interop.Land.AeccSurfaceStyle
        Dim n As Integer
        pDrawing = ceApp.AeccCOMApp.ActiveDocument.Database
        pSurfaces = pDrawing.Surfaces

        ' The COM collection is walked by zero-based index, so list order matches collection
        ' order; no surface is preselected, which forces an explicit choice that cmdOk_Click
        ' checks.
        For n = 0 To pSurfaces.Count - 1

            pSurface = pSurfaces.Item(n)
            Me.lstSurface.Items.Add(pSurface.Name)

        Next

        'Get the layers for the postings
        For n = 0 To pDrawing.Layers.Count - 1
            pStyle = pDrawing.Layers.Item(n)
            Me.cboLayer.Items.Add(pStyle.Name)
        Next
        ' Preselects the first layer; this needs the combo box to hold at least one item.
        Me.cboLayer.SelectedIndex = 0

        'Get the surface styles 

        For n = 0 To pDrawing.SurfaceStyles.Count - 1
            pSurfaceStyle = pDrawing.SurfaceStyles.Item(n)
            Me.cboSurfaceStyle.Items.Add(pSurfaceStyle.Name)
        Next
        ' Preselects the first surface style on the same condition.
        Me.cboSurfaceStyle.SelectedIndex = 0

        ' Closing the form by any route other than a passing OK leaves this value.
        ReturnCode = "CANCEL"

    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' The checks run in order, and the first failure shows its message and returns with the
        ' form still open and ReturnCode unchanged.
        If Me.lstSurface.SelectedIndex = -1 Then
            MsgBox("You must select a surface")
            Exit Sub
        End If
        If Me.cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
            Exit Sub
        End If
        If Me.txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
            Exit Sub
        End If
        ' Or does not short-circuit, so IsNumeric runs even on empty text; "2.5" or "-1" pass,
        ' while "abc" fails.
        If Me.txtOffsetAmount.Text = "" Or IsNumeric(Me.txtOffsetAmount.Text) = False Then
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
        Dim pDrawing As Autodesk.AECC.Interop.Land.AeccDatabase
        Dim pSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim noTriangles As Integer
        Dim i As Integer
        Dim pTinSurface As Autodesk.AECC.Interop.Land.AeccTinSurface

        pDrawing = ceApp.AeccCOMApp.ActiveDocument.Database
        pSurfaces = pDrawing.Surfaces
        ' The surface is looked up by the name chosen in the list, and the item must be a TIN
        ' surface to fit this variable.
        pTinSurface = pSurfaces.Item(lstSurface.SelectedItem.ToString)

        noTriangles = pTinSurface.OutputTriangles
        For i = 0 To noTriangles

        Next i



    End Sub

    ''' <summary>
    ''' Takes the cross product of the edges p1→p2 and p1→p3 in both orders, which gives opposite
    ''' vectors, and returns whichever has positive Z so the normal points up. For p1=(0,0,0),
    ''' p2=(1,0,0), p3=(0,1,0) the first product is (0,0,1) and is returned. With p2 and p3 swapped
    ''' it is (0,0,-1), so the second, (0,0,1), is returned. For a vertical triangle (Z = 0) the
    ''' second product is returned. The result is not normalized, and its length is twice the
    ''' triangle's area.
    ''' </summary>
    Private Function FindPerpendicularVector(ByVal p1 As Double(), ByVal p2 As Double(), ByVal p3 As Double()) As Double()
        Dim vec1(2) As Double
        Dim vec2(2) As Double
        Dim vecT1(2) As Double
        Dim vecT2(2) As Double
        Dim FPV(2) As Double

        vec1(X) = p2(X) - p1(X)
        vec1(Y) = p2(Y) - p1(Y)
        vec1(Z) = p2(Z) - p1(Z)

        vec2(X) = p3(X) - p1(X)
        vec2(Y) = p3(Y) - p1(Y)
        vec2(Z) = p3(Z) - p1(Z)

        vecT1(X) = vec1(Y) * vec2(Z) - vec1(Z) * vec2(Y)
        vecT1(Y) = vec1(Z) * vec2(X) - vec1(X) * vec2(Z)
        vecT1(Z) = vec1(X) * vec2(Y) - vec1(Y) * vec2(X)

        vecT2(X) = vec2(Y) * vec1(Z) - vec2(Z) * vec1(Y)
        vecT2(Y) = vec2(Z) * vec1(X) - vec2(X) * vec1(Z)
        vecT2(Z) = vec2(X) * vec1(Y) - vec2(Y) * vec1(X)

        If vecT1(Z) > 0.0# Then
            FPV = vecT1

        Else

            FPV = vecT2

        End If
        Return FPV
    End Function

    ''' <summary>
    ''' Divides each component by the Euclidean length, so (3,0,4) has length 5 and becomes
    ''' (0.6,0,0.8); a zero vector gives 0/0, which is NaN for Doubles.
    ''' </summary>
    Private Function NormalizeVector(ByVal SourceVector As Double()) As Double()
        Dim NormalizedVector(2) As Double
        Dim VectorLength As Double

        VectorLength = Math.Sqrt(SourceVector(X) * SourceVector(X) + SourceVector(Y) * SourceVector(Y) + SourceVector(Z) * SourceVector(2))
        NormalizedVector(X) = SourceVector(X) / VectorLength
        NormalizedVector(Y) = SourceVector(Y) / VectorLength
        NormalizedVector(Z) = SourceVector(Z) / VectorLength
        Return NormalizedVector
    End Function

    ''' <summary>
    ''' A, B and c are the plane normal built from the three points, and d places the plane through
    ''' them. The result is the signed distance, positive on the side the normal points to. For
    ''' p1=(0,0,0), p2=(1,0,0), p3=(0,1,0) the normal is (0,0,1) with d=0, so DP=(5,5,3) gives 3.
    ''' Collinear points make the denominator zero.
    ''' </summary>
    Private Function DistanceToPlane(ByVal p1 As Double(), ByVal p2 As Double(), ByVal p3 As Double(), ByVal DP As Double()) As Double
        Dim A As Double
        Dim B As Double
        Dim c As Double
        Dim d As Double

        A = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        B = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        c = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))
        d = -(p1(X) * (p2(Y) * p3(2) - p3(Y) * p2(2)) + p2(X) * (p3(Y) * p1(Z) - p1(Y) * p3(Z)) + p3(X) * (p1(Y) * p2(Z) - p2(Y) * p1(Z)))

        DistanceToPlane = (A * DP(X) + B * DP(Y) + c * DP(Z) + d) / Math.Sqrt(A * A + B * B + c * c)

    End Function

    ''' <summary>
    ''' Returns the same signed plane distance as DistanceToPlane. It also moves DP back along the
    ''' unit normal by that distance to get its foot in the plane: for the triangle above and
    ''' DP=(5,5,3), IntxPt is (5,5,0).
    ''' </summary>
    Private Function DistanceToTriangle(ByVal p1 As Double(), ByVal p2 As Double(), ByVal p3 As Double(), ByVal DP As Double()) As Double
        Dim A As Double
        Dim B As Double
        Dim c As Double
        Dim ArbitraryDistance As Double
        Dim NormalVector As Autodesk.AutoCAD.Geometry.Vector3d
        Dim IntxPt As Double()


        ArbitraryDistance = DistanceToPlane(p1, p2, p3, DP)


        A = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        B = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        c = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))

        NormalVector = New Autodesk.AutoCAD.Geometry.Vector3d(A, B, c)
        ' GetNormal scales to unit length, so subtracting distance × normal lands exactly on the
        ' plane.
        NormalVector = NormalVector.GetNormal

        ReDim IntxPt(2)

        IntxPt(X) = DP(X) - ArbitraryDistance * NormalVector.X
        IntxPt(Y) = DP(Y) - ArbitraryDistance * NormalVector.Y
        IntxPt(Z) = DP(Z) - ArbitraryDistance * NormalVector.Z

        Intersection3D(p1, IntxPt, p2, p3, False)
        DistanceToTriangle = ArbitraryDistance

    End Function

    ''' <summary>
    ''' Intersects the infinite XY lines through each pair of points, with no segment bounds. It
    ''' returns (x,y) or Nothing when both lines are vertical or their slopes are equal. For
    ''' (0,0)-(2,2) and (0,2)-(2,0) the slopes are 1 and -1 and the intercepts 0 and 2, so x = 2/2 =
    ''' 1 and y = 1.
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1 As Double(), ByVal ptA2 As Double(), ByVal ptB1 As Double(), ByVal ptB2 As Double())

        Dim i1 As Double
        Dim i2 As Double
        Dim A As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim IntxPt(1) As Double
        Dim SegmentACount As Integer
        Dim SegmentBCount As Integer


        Dim bTrue As Boolean = True

        ' Comparing True with the condition makes Case True run exactly when the condition holds;
        ' each nested Select uses the same pattern.
        Select Case bTrue = (ptA2(X) = ptA1(X) And ptB2(X) = ptB1(X))
            Case True
                'no intersection - the lines are parallel,and in this case, vertical
                Intersection2D = Nothing


            Case Else
                'now process the cases where one segment is vertical
                Select Case bTrue = (ptA2(X) = ptA1(X))
                    ' A vertical first line fixes x at its X, and y is read from the second line's
                    ' slope: (1,0)-(1,5) against (0,0)-(2,2) gives (1,1).
                    Case True

                        'Segment 1 is vertical
                        i1 = ptA1(X)
                        'find intersection with Segment 2
                        i2 = ((ptB2(Y) - ptB1(Y)) * (i1 - ptB1(X))) / ((ptB2(X) - ptB1(X))) + ptB1(Y)

                    Case Else


                        Select Case bTrue = (ptB2(X) = ptB1(X))
                            Case True

                                'Segment 2 is vertical
                                i1 = ptB1(X)
                                'find intersection with Segment 1
                                i2 = ((ptA2(Y) - ptA1(Y)) * (i1 - ptA1(X))) / ((ptA2(X) - ptA1(X))) + ptA1(Y)

                            Case Else
                                A = ((ptA2(Y) - ptA1(Y)) / (ptA2(X) - ptA1(X)))
                                b = ((ptB2(Y) - ptB1(Y)) / (ptB2(X) - ptB1(X)))

                                c = ptA1(Y) - (A * ptA1(X))
                                d = ptB1(Y) - (b * ptB1(X))

                                'find the intersection of the lines
                                If A = b Then
                                    Return Nothing

                                Else
                                    i1 = -(c - d) / (A - b)
                                    i2 = c + (A * i1)


                                End If
                        End Select
                End Select
                IntxPt(X) = i1
                IntxPt(Y) = i2
                Intersection2D = IntxPt

        End Select
    End Function

    ''' <summary>
    ''' Writes both lines parametrically as pt1 + st·p1 and pt3 + xP·p2, solves st and xP from X and
    ''' Y only, then evaluates both in 3D. For (0,0,0)-(2,2,2) and (0,2,1)-(2,0,1) both parameters
    ''' are 0.5, and both points are (1,1,1), so they match. Lines parallel in plan make the shared
    ''' denominator zero.
    ''' </summary>
    Private Function Intersection3D(ByVal pt1#(), ByVal pt2#(), ByVal pt3#(), ByVal pt4#(), ByVal Extend As Boolean) _
    As Double()

        Dim p1(2) As Double
        Dim p2(2) As Double
        Dim I1(2) As Double
        Dim I2(2) As Double
        Dim xP As Double
        Dim st As Double
        Dim pInter(2) As Double
        Dim AC_pt1 As Autodesk.AutoCAD.Geometry.Point3d
        Dim AC_pt2 As Autodesk.AutoCAD.Geometry.Point3d
        Dim AC_pt3 As Autodesk.AutoCAD.Geometry.Point3d
        Dim AC_pt4 As Autodesk.AutoCAD.Geometry.Point3d
        Dim AC_ptInter As Autodesk.AutoCAD.Geometry.Point3d

        'Computes the intersection between two 3D line Segments
        ' p1 & p2 define the Segment 1
        ' p3 & p4 define the Segment 2
        ' Extend skips the bounds check on the intersection point

        p1(X) = pt2(X) - pt1(X)
        p1(Y) = pt2(Y) - pt1(Y)
        p1(Z) = pt2(Z) - pt1(Z)
        p2(X) = pt4(X) - pt3(X)
        p2(Y) = pt4(Y) - pt3(Y)
        p2(Z) = pt4(Z) - pt3(Z)

        xP = (p1(X) * (pt3(Y) - pt1(Y)) - p1(Y) * (pt3(X) - pt1(X))) / _
      (p2(X) * p1(Y) - p1(X) * p2(Y))
        st = (p2(X) * (pt1(Y) - pt3(Y)) - p2(Y) * (pt1(X) - pt3(X))) / _
          (p1(X) * p2(Y) - p2(X) * p1(Y))

        'Intersection Point

        I1(X) = pt1(X) + p1(X) * st
        I1(Y) = pt1(Y) + p1(Y) * st
        I1(Z) = pt1(Z) + p1(Z) * st
        I2(X) = pt3(X) + p2(X) * xP
        I2(Y) = pt3(Y) + p2(Y) * xP
        I2(Z) = pt3(Z) + p2(Z) * xP

        ' Equality within the global tolerance, so two 3D lines that pass near each other but not
        ' through one point return Nothing.
        If (New Autodesk.AutoCAD.Geometry.Point3d(I1(X), I1(Y), I1(Z))).IsEqualTo(New Autodesk.AutoCAD.Geometry.Point3d(I2(X), I2(Y), I2(Z))) Then
            If Extend Then
                'No bounds check on Intersection Point
                pInter = I1
            Else
                'Bounds check Intersection Point

                AC_pt1 = New Autodesk.AutoCAD.Geometry.Point3d(pt1(X), pt1(Y), pt1(Z))
                AC_pt2 = New Autodesk.AutoCAD.Geometry.Point3d(pt2(X), pt2(Y), pt2(Z))
                AC_pt3 = New Autodesk.AutoCAD.Geometry.Point3d(pt3(X), pt3(Y), pt3(Z))
                AC_pt4 = New Autodesk.AutoCAD.Geometry.Point3d(pt4(X), pt4(Y), pt4(Z))
                AC_ptInter = New Autodesk.AutoCAD.Geometry.Point3d(I1(X), I1(Y), I1(Z))

                ' A point already on the line lies between the endpoints exactly when neither
                ' endpoint is farther from it than the segment's length; this must hold for both
                ' segments.
                If AC_pt1.DistanceTo(AC_pt2) >= AC_pt1.DistanceTo(AC_ptInter) And _
               AC_pt1.DistanceTo(AC_pt2) >= AC_pt2.DistanceTo(AC_ptInter) And _
               AC_pt3.DistanceTo(AC_pt4) >= AC_pt3.DistanceTo(AC_ptInter) And _
               AC_pt3.DistanceTo(AC_pt4) >= AC_pt4.DistanceTo(AC_ptInter) Then

                    pInter = I1
                Else
                    'intersection at one endpoint, but outside the line
                    pInter = Nothing
                End If
            End If
        Else
            'lines don't intersect
            pInter = Nothing
        End If

        Return pInter

    End Function

    ''' <summary>
    ''' FindFile searches the host's support paths for the help file relative to the current
    ''' drawing; any exception from the lookup or from ShowHelp is caught and ignored, so the form
    ''' stays open without a message.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        Dim fileName As String
        Dim dwg As Autodesk.AutoCAD.DatabaseServices.Database


        dwg = ceDatabase.GetCurDwg()
        Try

            ' find the help file
            fileName = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)

            'Show only topic from the help
            Help.ShowHelp(Me.cmdHelp, fileName, "Volume_from_Surface.htm")
        Catch ex As Exception
        End Try

    End Sub

End Class
