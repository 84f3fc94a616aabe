' Gathers the options for building a new Civil 3D surface from boreholes, and adds 3D geometry
' helpers for triangle planes and line intersections. On load, the two combos are filled from the
' active document's COM database. The caller fills the attribute/surface combo through
' SetAttOrSurfList. On OK, the choices are packed into retbuff as key/value strings, ReturnCode is
' set, and the form is hidden. Because the OK handler reads cboattorsurf.SelectedItem,
' SetAttOrSurfList must have filled that combo before OK is pressed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports AE = Autodesk.AECC.Interop.Land
Imports CE = CivilEssentials
Imports System.Runtime.InteropServices.Marshal
Public Class frmSurfaceBorehole

    ''' <summary>
    ''' Set to "OK" or "CANCEL" by the buttons. The form is only hidden, never closed, so the caller
    ''' can still read this field and retbuff after the dialog returns.
    ''' </summary>
    Public ReturnCode As String
    ''' <summary>
    ''' A new buffer is created on each OK, so a second OK replaces the earlier contents instead of
    ''' adding to them.
    ''' </summary>
    Public retbuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    ''' <summary>
    ''' X, Y and Z index the three-element Double arrays that every geometry helper below uses for
    ''' points and vectors.
    ''' </summary>
    Const X = 0
    Const Y = 1
    Const Z = 2

    Private Sub frmSurfaceOffset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cdoc As Autodesk.AECC.Interop.Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim COMSurfaces As AE.AeccSurfaces = cdoc.Surfaces
        Dim COMSurface As AE.AeccSurface

        Dim i As Integer
        ' Surface names are added in the collection's index order. Setting SelectedIndex to 0
        ' below assumes the drawing has at least one surface, because selecting index 0 in an
        ' empty list raises an exception.
        For i = 0 To COMSurfaces.Count - 1
            COMSurface = COMSurfaces.Item(i)
            cboFirstSurface.Items.Add(COMSurface.Name)
        Next
        cboFirstSurface.SelectedIndex = 0

        Dim COMSurfaceStyles As AE.AeccSurfaceStyles
        COMSurfaceStyles = cdoc.SurfaceStyles
        Dim COMSurfaceStyle As AE.AeccSurfaceStyle
        ' Styles need the same non-empty precondition. Selecting the first style by default means
        ' the style check in cmdOk_Click passes unless the list is empty.
        For i = 0 To COMSurfaceStyles.Count - 1
            COMSurfaceStyle = COMSurfaceStyles.Item(i)
            cboSurfaceStyle.Items.Add(COMSurfaceStyle.Name)
        Next
        cboSurfaceStyle.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Only Text, Int16 and Double entries become items, and numbers are shown as strings. Any
    ''' other type code, such as list delimiters, is skipped. The combo is cleared first, so
    ''' repeated calls replace the list, and at least one kept entry is needed for index 0.
    ''' </summary>
    Public Sub SetAttOrSurfList(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        ' Convert the returns to a list of string and add it to listbox
        Dim tvs() As TypedValue = args.AsArray
        cboattorsurf.Items.Clear()
        For Each tv As TypedValue In tvs
            If tv.TypeCode = LispDataType.Text Then
                cboattorsurf.Items.Add(tv.Value)
            ElseIf tv.TypeCode = LispDataType.Int16 Then
                cboattorsurf.Items.Add(CStr(tv.Value))
            ElseIf tv.TypeCode = LispDataType.Double Then
                cboattorsurf.Items.Add(CStr(tv.Value))
            End If
        Next
        cboattorsurf.SelectedIndex = 0
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' Only the style and the new name are checked. The source surface and attribute combos are
        ' read without a check, so they rely on the defaults set at load and in SetAttOrSurfList.
        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
            Exit Sub
        End If

        If txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
            Exit Sub
        End If


        ReturnCode = "OK"
        retbuff = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' Each entry is a key followed by its value, appended in this fixed order.
        ceResultBuffer.AddStringToResult(retbuff, "surf", cboFirstSurface.SelectedItem.ToString)

        ceResultBuffer.AddStringToResult(retbuff, "newsurf", txtSurfaceName.Text)

        ' Any state of the radio buttons other than bounding box is reported as SURFACEBOUNDARY.
        If rbBoundingBox.Checked = True Then
            ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "BOUNDINGBOX")
        Else
            ceResultBuffer.AddStringToResult(retbuff, "new-surf-bndry", "SURFACEBOUNDARY")
        End If

        ceResultBuffer.AddStringToResult(retbuff, "surf-style", cboSurfaceStyle.SelectedItem.ToString)

        ceResultBuffer.AddStringToResult(retbuff, "surf-desc", txtDescription.Text)
        ceResultBuffer.AddStringToResult(retbuff, "surf-att", cboattorsurf.SelectedItem.ToString)

        Me.Hide()


    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub OffsetSurface()
        Dim cdoc As Autodesk.AECC.Interop.Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        ' The surface is looked up by the name chosen in the combo and is used as a TIN surface.
        Dim COMTinSurface As AE.AeccTinSurface = cdoc.Surfaces.Item(cboFirstSurface.SelectedItem.ToString)
        Dim triCount As Integer = COMTinSurface.OutputTriangles
        Dim i As Integer

        For i = 0 To triCount

        Next


    End Sub

    ''' <summary>
    ''' Returns the cross product v1×v2 or its negation v2×v1, whichever has a positive Z, so the
    ''' normal points upward. For example, p1=(0,0,0), p2=(0,1,0), p3=(1,0,0) gives n1=(0,0,-1), so
    ''' n2=(0,0,1) is returned. The result is not unit length: its length is twice the triangle's
    ''' area.
    ''' </summary>
    Private Function FindPerpendicularVector(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double) As Double()
        Dim v1(2) As Double
        Dim v2(2) As Double
        Dim n1(2) As Double
        Dim n2(2) As Double
        v1(X) = p2(X) - p1(X)
        v1(Y) = p2(Y) - p1(Y)
        v1(Z) = p2(Z) - p1(Z)
        v2(X) = p3(X) - p1(X)
        v2(Y) = p3(Y) - p1(Y)
        v2(Z) = p3(Z) - p1(Z)
        n1(X) = v1(Y) * v2(Z) - v1(Z) * v2(Y)
        n1(Y) = v1(Z) * v2(X) - v1(X) * v2(Z)
        n1(Z) = v1(X) * v2(Y) - v1(Y) * v2(X)
        n2(X) = v2(Y) * v1(Z) - v2(Z) * v1(Y)
        n2(Y) = v2(Z) * v1(X) - v2(X) * v1(Z)
        n2(Z) = v2(X) * v1(Y) - v2(Y) * v1(X)
        If n1(Z) > 0 Then
            Return n1
        Else
            Return n2
        End If
    End Function
    ''' <summary>
    ''' Divides each component by the Euclidean length. A zero vector gives 0/0, which is NaN in
    ''' Double arithmetic.
    ''' </summary>
    Private Function NormalizeVector(ByVal SourceVector() As Double) As Double()
        Dim vLen As Double
        Dim NorVector(2) As Double
        vLen = Math.Sqrt(SourceVector(X) * SourceVector(X) + SourceVector(Y) * SourceVector(Y) + SourceVector(Z) * SourceVector(Z))
        NorVector(X) = SourceVector(X) / vLen
        NorVector(Y) = SourceVector(Y) / vLen
        NorVector(Z) = SourceVector(Z) / vLen
        Return NorVector
    End Function
    ''' <summary>
    ''' PA, PB and PC expand (p2-p1)×(p3-p1), and ND is minus the determinant of the three points,
    ''' that is -n·p1. The result is the signed distance from DP to the plane, and its sign flips
    ''' with vertex winding. For example, p1=(0,0,0), p2=(1,0,0), p3=(0,1,0) gives n=(0,0,1) and
    ''' ND=0, so DP=(2,3,5) returns 5.
    ''' </summary>
    Private Function DistanceToPlane(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double
        Dim PA As Double
        Dim PB As Double
        Dim PC As Double
        Dim ND As Double
        PA = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        PB = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        PC = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))
        ND = -(p1(X) * (p2(Y) * p3(Z) - p3(Y) * p2(Z)) + p2(X) * (p3(Y) * p1(Z) - p1(Y) * p3(Z)) + p3(X) * (p1(Y) * p2(Z) - p2(Y) * p1(Z)))
        Return (PA * DP(X) + PB * DP(Y) + PC * DP(Z) + ND) / Math.Sqrt(PA * PA + PB * PB + PC * PC)
    End Function

    ''' <summary>
    ''' Recomputes the same plane normal and makes it unit length with GetNormal. Subtracting t
    ''' times that normal from DP gives the foot of the perpendicular on the plane. With the example
    ''' above, this is (2,3,0).
    ''' </summary>
    Private Function DistanceToTriangle(ByVal p1() As Double, ByVal p2() As Double, ByVal p3() As Double, ByVal DP() As Double) As Double

        Dim VP1 As Double
        Dim VP2 As Double
        Dim VP3 As Double

        Dim VectorToPlane(2) As Double
        Dim NP As New Point3d(DP(X), DP(Y), DP(Z))
        Dim t As Double
        Dim NormalVector As Vector3d

        t = DistanceToPlane(p1, p2, p3, DP)

        VP1 = p1(Y) * (p2(Z) - p3(Z)) + p2(Y) * (p3(Z) - p1(Z)) + p3(Y) * (p1(Z) - p2(Z))
        VP2 = p1(Z) * (p2(X) - p3(X)) + p2(Z) * (p3(X) - p1(X)) + p3(Z) * (p1(X) - p2(X))
        VP3 = p1(X) * (p2(Y) - p3(Y)) + p2(X) * (p3(Y) - p1(Y)) + p3(X) * (p1(Y) - p2(Y))
        NormalVector = New Vector3d(VP1, VP2, VP3)
        NormalVector = NormalVector.GetNormal
        VectorToPlane(X) = DP(X) - t * NormalVector.X
        VectorToPlane(Y) = DP(Y) - t * NormalVector.Y
        VectorToPlane(Z) = DP(Z) - t * NormalVector.Z
        'Now I have the vectorToPlane which is colinear with the NormalVector
        Intersection3D(p1, VectorToPlane, p2, p3, False)
        ' The value returned is the signed plane distance, which matches DistanceToPlane for the
        ' same inputs.
        Return t

    End Function

    ''' <summary>
    ''' Treats both pairs as infinite lines in the XY plane and returns a two-element array, or
    ''' Nothing. Since bnoSlope1 is True, each test below simply checks its own condition. Nothing
    ''' comes back when both lines are vertical or their slopes are equal. For example, A
    ''' (0,0)-(2,2) and B (0,2)-(2,0) give slopes 1 and -1 and intercepts 0 and 2, so intX =
    ''' -(0-2)/(1+1) = 1 and intY = 1.
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1() As Double, ByVal ptA2() As Double, _
                                                 ByVal ptB1() As Double, ByVal ptB2() As Double) As Object

        Dim slope1 As Double
        Dim slope2 As Double
        Dim YInt1 As Double
        Dim YInt2 As Double
        Dim intX As Double
        Dim intY As Double
        Dim LLP(1) As Double 'Line Line Point Containes the point info on the plane where the perpendicular line intersects
        Dim bnoSlope1 As Boolean = True

        ' Line AB represented as y = A1x + B1
        ' Line CD represented as y = A2x + B1
        If bnoSlope1 = ((ptA2(X) = ptA1(X)) And (ptB2(X) = ptB1(X))) Then Return Nothing
        If bnoSlope1 = (ptA2(X) = ptA1(X)) Then
            'parallel to the y axis
            intX = ptA1(X)
            ' When line A is vertical, the crossing X is A's X, and Y is read from line B's
            ' equation at that X.
            intY = (ptB2(Y) - ptB1(Y)) * (intX - ptB1(X)) / (ptB2(X) - ptB1(X)) + ptB1(Y)
        ElseIf bnoSlope1 = (ptB2(X) = ptB1(X)) Then
            'parallel to the y axis
            intX = ptB1(X)
            intY = (ptA2(Y) - ptA1(Y)) * (intX - ptA1(X)) / (ptA2(X) - ptA1(X)) + ptA1(Y)
        Else
            'none are parallel to the y axis
            slope1 = (ptA2(Y) - ptA1(Y)) / (ptA2(X) - ptA1(X))
            slope2 = (ptB2(Y) - ptB1(Y)) / (ptB2(X) - ptB1(X))
            YInt1 = ptA1(Y) - slope1 * ptA1(X)
            YInt2 = ptB1(Y) - slope2 * ptB1(X)
            If slope1 = slope2 Then
                'LineAB  || LineCD 
                Return Nothing
            Else
                intX = -(YInt1 - YInt2) / (slope1 - slope2)
                intY = YInt1 + slope1 * intX
            End If
        End If

        'Line AB represented as y = A1x + B1
        'Line CD represented as y = A2x + B1

        LLP(X) = intX
        LLP(Y) = intY
        Return LLP

    End Function

    ''' <summary>
    ''' Solves the two lines' parameters in plan only: d2 along pt1→pt2 and d1 along pt3→pt4. Both
    ''' lines are then evaluated in 3D. For example, pt1=(0,0,0), pt2=(2,0,0), pt3=(1,-1,0),
    ''' pt4=(1,1,0) gives d1=d2=0.5, and both lines give (1,0,0).
    ''' </summary>
    Private Function Intersection3D(ByVal pt1() As Double, ByVal pt2() As Double, _
                                                 ByVal pt3() As Double, ByVal pt4() As Double, ByVal Extend As Boolean) As Double()

        Dim v1(2) As Double
        Dim v2(2) As Double
        Dim d1 As Double
        Dim d2 As Double

        v1(X) = pt2(X) - pt1(X)
        v1(Y) = pt2(Y) - pt1(Y)
        v1(Z) = pt2(Z) - pt1(Z)
        v2(X) = pt4(X) - pt3(X)
        v2(Y) = pt4(Y) - pt3(Y)
        v2(Z) = pt4(Z) - pt3(Z)
        d1 = (v1(X) * (pt3(Y) - pt1(Y)) - v1(Y) * (pt3(X) - pt1(X))) / (v2(X) * v1(Y) - v1(X) * v2(Y))
        d2 = (v2(X) * (pt1(Y) - pt3(Y)) - v2(Y) * (pt1(X) - pt3(X))) / (v1(X) * v2(Y) - v2(X) * v1(Y))
        Dim p1v(2) As Double
        Dim p2v(2) As Double

        p1v(X) = pt1(X) + v1(X) * d2
        p1v(Y) = pt1(Y) + v1(Y) * d2
        p1v(Z) = pt1(Z) + v1(Z) * d2
        p2v(X) = pt3(X) + v2(X) * d1
        p2v(Y) = pt3(Y) + v2(Y) * d1
        p2v(Z) = pt3(Z) + v2(Z) * d1
        ' Both parametric points must match within the global tolerance, Z included, so lines that
        ' cross in plan but pass at different heights return Nothing.
        If (New Point3d(p1v(X), p1v(Y), p1v(Z))).IsEqualTo(New Point3d(p2v(X), p2v(Y), p2v(Z))) Then
            'This is a point of intersection
            If Extend = True Then Return p1v
            ' if it is not a extend function, then the point should be within the bounds of the two points that define the line
            Dim pt_1 As New Point3d(pt1(X), pt1(Y), pt1(Z))
            Dim pt_2 As New Point3d(pt2(X), pt2(Y), pt2(Z))
            Dim pt_3 As New Point3d(pt3(X), pt3(Y), pt3(Z))
            Dim pt_4 As New Point3d(pt4(X), pt4(Y), pt4(Z))
            Dim pt_v As New Point3d(p1v(X), p1v(Y), p1v(Z))
            ' For a point already on a segment's line, being no farther from either endpoint than
            ' the segment's length means it lies between them. In the example, both lengths are 2
            ' and all endpoint distances are 1, so (1,0,0) is returned.
            If pt_1.DistanceTo(pt_2) >= pt_1.DistanceTo(pt_v) And pt_1.DistanceTo(pt_2) >= pt_2.DistanceTo(pt_v) Then
                If pt_3.DistanceTo(pt_4) >= pt_3.DistanceTo(pt_v) And pt_3.DistanceTo(pt_4) >= pt_4.DistanceTo(pt_v) Then
                    Return p1v
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim acCurDb As Database = ceDatabase.GetCurDwg()
        Try
            ' Looks up the help file through AutoCAD's file search and opens the borehole topic.
            ' An exception from either call is caught and ignored, so the help simply does not
            ' appear.
            Dim helpFileName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, helpFileName, "surf_from_borehole.htm")
        Catch ex As System.Exception

        End Try
    End Sub
    Private Sub cboattorsurf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboattorsurf.SelectedIndexChanged

    End Sub
End Class
