' Helpers for the surface form that turn parcels and lightweight polylines into flat coordinate
' arrays, test points against closed outlines, offset outlines inward and fill combo and list
' boxes with surface and parcel names. Parcel2PL produces the closed x,y array that IsPtinPL
' expects, while CreateAdjustedPoints builds closed x,y,z triples draped on a TIN surface. Pcs,
' Sfs and mindelta are shared form fields read here. The ListBox branch of LoadSurface depends on
' Sfs having been set earlier, which the ComboBox branch does.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exchange sort: each position i is swapped with every later item that compares smaller, so
    ''' after pass i it holds the smallest remaining item.
    ''' </summary>
    Sub SortListBox(ByRef lst1)
        Dim index As Integer = lst1.SelectedIndex
        Dim n As Integer = lst1.Items.Count
        Dim i, j As Integer
        Dim temp As Object
        For i = 0 To n - 2
            For j = i + 1 To n - 1
                ' The items are compared late-bound, so strings sort by string comparison and
                ' numbers by value.
                If (lst1.Items(i)) > (lst1.Items(j)) Then
                    temp = lst1.Items(i)
                    lst1.Items(i) = lst1.Items(j)
                    lst1.Items(j) = temp
                End If
            Next
        Next
        ' Only the index is restored, so the selection now points at whatever item was sorted into
        ' that position.
        lst1.SelectedIndex = index
    End Sub

    ''' <summary>
    ''' Takes the start point of every segment of every loop, in order, into one flat x,y array with
    ''' the loops joined end to end, then repeats the first point to close it.
    ''' </summary>
    Function Parcel2PL(pc As AeccParcel)
        'Do not substract the last point
        Dim n As Long = 7
        ' n is the upper bound, so the array starts with 8 slots.
        Dim plPts(n) As Double
        Dim m As Long = 0
        Dim pls As AeccParcelLoops
        pls = pc.ParcelLoops
        Dim pl As AeccParcelLoop
        Dim seg As AeccParcelSegmentElement
        Dim i As Integer
        For Each pl In pls
            For i = 0 To pl.Count - 1
                seg = pl(i)
                plPts(m) = seg.StartX
                plPts(m + 1) = seg.StartY
                m += 2
                ' Growth keeps at least two free slots past m, so the closing pair below always
                ' fits; e.g. with m=6, 8>7 sets n=14.
                If m + 2 > n Then
                    n = m + 8
                    ReDim Preserve plPts(n)
                End If
            Next
        Next
        'Close the loop with the first point
        plPts(m) = plPts(0)
        plPts(m + 1) = plPts(1)
        m += 2
        ' Trims the spare slots so the array holds exactly m values; a parcel with no segments
        ' yields just the pair (0,0).
        ReDim Preserve plPts(m - 1)
        Return plPts
    End Function
    ''' <summary>
    ''' Ray test: counts how many outline edges a horizontal ray to the right and a vertical ray
    ''' upward cross, and calls the point inside only when both counts are odd.
    ''' </summary>
    Function IsPtinPL(pt, plpt) As Boolean ' plpt must close the start and end points
        Dim p1(2) As Double
        Dim p2(2) As Double
        Dim p3(2) As Double
        Dim p4(2) As Double
        Dim i As Long
        'Compute max
        'Find the boundary of the input pline
        Dim r1 As Double = -999999
        Dim r2 As Double = -999999
        For i = 0 To UBound(plpt) - 1 Step 2
            If plpt(i) > r1 Then
                r1 = plpt(i)
            End If
            If plpt(i + 1) > r2 Then
                r2 = plpt(i + 1)
            End If
        Next
        'Choose 1 part of the inputpoint and count how many pline pass through.
        p1(0) = pt(0)
        p1(1) = pt(1)
        p2(0) = r1 + 1000
        p2(1) = pt(1)
        p3(0) = pt(0)
        p3(1) = pt(1)
        p4(0) = pt(0)
        p4(1) = r2 + 1000
        Dim po(2) As Double
        Dim pn(2) As Double
        Dim ir As Object
        Dim il As Object
        Dim ctR As Long = 0
        Dim ctL As Long = 0
        ' Stopping at UBound-3 pairs each vertex with the next one, which covers the closing edge
        ' only because the last point repeats the first.
        For i = 0 To UBound(plpt) - 3 Step 2
            po(0) = plpt(i)
            po(1) = plpt(i + 1)
            pn(0) = plpt(i + 2)
            pn(1) = plpt(i + 3)
            ir = Intersection2D(p1, p2, po, pn, False)
            il = Intersection2D(p3, p4, po, pn, False)
            ' A crossing is counted only when neither coordinate equals the -99999 value
            ' Intersection2D returns here for no hit.
            If (ir(0) <> -99999 And ir(1) <> -99999) Then
                ctR = ctR + 1
            End If
            If (il(0) <> -99999 And il(1) <> -99999) Then
                ctL = ctL + 1
            End If
        Next
        ' For the square from (0,0) to (10,10) and point (5,5), each ray crosses one edge, giving
        ' 1 and 1, so True.
        If (ctR Mod 2 = 1) And (ctL Mod 2 = 1) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns the polyline's 2D vertices into x,y,z triples whose z is the surface elevation plus
    ''' Depth, then repeats the first triple to close the loop.
    ''' </summary>
    Private Function CreateAdjustedPoints(ByVal lParcelBoarder_LWPolyLine As AcadLWPolyline, ByVal Depth As Double, ByVal sfInput As AeccTinSurface) As Double()
        'this function is used to convert pline to insect points
        'note that:the last point
        'for sta, will be like a-b = c,
        'so at the end, need to insert the last point as they intersect at the same point
        Dim w As Integer
        Dim sUserOrder As Integer
        Dim lorigPts() As Double
        Try
            w = 0
            sUserOrder = 0
            Dim i As Long = (UBound(lParcelBoarder_LWPolyLine.Coordinates) + 1)
            ' i is the coordinate count; four vertices give 8 coordinates and 12 slots, indexes 0
            ' to 11.
            ReDim lorigPts(i / 2 * 3 - 1)
            For sUserOrder = 0 To i - 1 Step 2
                Err.Clear()
                If w + 2 > UBound(lorigPts) Then ReDim Preserve lorigPts(w + 2)
                lorigPts(w) = lParcelBoarder_LWPolyLine.Coordinates(sUserOrder)
                lorigPts(w + 1) = lParcelBoarder_LWPolyLine.Coordinates((sUserOrder + 1))
                lorigPts(w + 2) = FindElevation(sfInput, lorigPts(w), lorigPts(w + 1)) + Depth
                ' A result at or below -9999 is treated as off the surface: the previous vertex's
                ' z is reused, or the surface's mean elevation for the first vertex.
                If lorigPts(w + 2) <= -9999 Then
                    If w >= 3 Then
                        lorigPts(w + 2) = lorigPts(w - 1)
                    Else
                        lorigPts(w + 2) = sfInput.Statistics.MeanElevation
                    End If
                End If
                w = w + 3
            Next
        Catch ex As Exception
        End Try
        ' Four vertices leave w=12, so the array grows to index 14 and the first triple is copied
        ' there, giving five points; with w=0 nothing is closed.
        If w > 0 Then
            If w + 2 <> UBound(lorigPts) Then ReDim Preserve lorigPts(w + 2)
            lorigPts(w) = lorigPts(0)
            lorigPts(w + 1) = lorigPts(1)
            lorigPts(w + 2) = lorigPts(2)
            w = w + 3
        End If
        Return lorigPts
    End Function
    ''' <summary>
    ''' Offsets the polyline by Value, halving the distance on each failure, and if the first
    ''' result's area is larger than the original, deletes the results and offsets the other way.
    ''' The input polyline is deleted in both cases, and the caller gets only the returned array.
    ''' </summary>
    Function OffsetInside(ByVal oPl As AcadLWPolyline, ByVal Value As Double) As Object()
        Dim oArea As Double = oPl.Area
        Dim r
        On Error GoTo failed
        r = oPl.Offset(Value)
        GoTo extract
failed:
        Err.Clear()
        ' Once halving has brought the distance to zero, a retry repeats the same failing call,
        ' so the offset gives up with Nothing, which the callers skip.
        If Value = 0 Then Return Nothing
        Value = Value / 2
        ' Resume reruns the Offset call with the halved distance.
        Resume
extract:
        ' Error handling is off from here, so a failing opposite-direction offset raises to the
        ' caller.
        On Error GoTo 0
        If r(0).area > oArea Then
            Dim i As Integer
            Dim r2
            For i = LBound(r) To UBound(r)
                r(i).Delete()
            Next
            r2 = oPl.Offset(-Value)
            oPl.Delete()
            oPl = r2(0)
            r = r2
        Else
            oPl.Delete()
            oPl = r(0)
        End If
        Return r
    End Function
    ''' <summary>
    ''' Selects the item equal to Value, or clears the selection when Value is empty or not found.
    ''' </summary>
    Function DisplayPopupListbox(cbolist As Object, Value As String)
        If Value <> "" Then
            Dim i As Integer
            For i = 0 To cbolist.Items.Count - 1
                If cbolist.Items(i) = Value Then
                    'Check if the item has already existed in the list
                    cbolist.SelectedIndex = i
                    Exit For
                End If
            Next
            ' When no match breaks the loop, i ends equal to Items.Count.
            If i = cbolist.Items.Count Then cbolist.SelectedIndex = -1
        Else
            cbolist.SelectedIndex = -1   'Set label text to blank
        End If
    End Function

    ''' <summary>
    ''' Two parcels count as the same only when both bounding-box corners lie within mindelta of
    ''' each other and their area and perimeter each differ by less than mindelta.
    ''' </summary>
    Public Function CheckParcelOverlap(pc1 As AeccParcel, pc2 As AeccParcel) As Boolean
        'If it returns True, the two parcel is duplicated.
        Dim bdPT1, bdPt2
        pc1.GetBoundingBox(bdPT1, bdPt2)
        Dim bdPT3, bdPt4
        pc2.GetBoundingBox(bdPT3, bdPt4)
        Dim bd1Dist As Double = GetDistPts(bdPT1, bdPT3)
        Dim bd2Dist As Double = GetDistPts(bdPt2, bdPt4)
        Dim ps1 As AeccParcelStatistics = pc1.Statistics
        Dim ps2 As AeccParcelStatistics = pc2.Statistics
        Dim AreaDiff As Double = Math.Abs(ps1.Area - ps2.Area)
        Dim Peri As Double = Math.Abs(ps1.Perimeter - ps2.Perimeter)
        If bd1Dist < mindelta And bd2Dist < mindelta And AreaDiff < mindelta And Peri < mindelta Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the first parcel in Pcs whose name matches ignoring case and surrounding spaces, or
    ''' Nothing.
    ''' </summary>
    Public Function GetParcelItem(ParcelName As String) As AeccParcel
        Dim obj As AeccParcel
        Dim retobj As AeccParcel = Nothing
        For Each obj In Pcs
            If StrComp(Trim(obj.Name), Trim(ParcelName), CompareMethod.Text) = 0 Then
                retobj = obj
                Exit For
            End If
        Next
        If retobj Is Nothing Then
            GetParcelItem = Nothing
        Else
            GetParcelItem = retobj
        End If
        obj = Nothing
        retobj = Nothing
    End Function
    Function IsEmptyA(ByVal ret As Object) As Boolean
        ' True only for a zero-length array, where UBound is one below LBound.
        IsEmptyA = ((UBound(ret) - LBound(ret)) = -1)
    End Function
    ''' <summary>
    ''' Mode 0 reads bdPts as x,y pairs and mode 1 as x,y,z triples; the closest point is returned
    ''' as a new x,y array with its third slot zero, or Nothing when bdPts holds no point.
    ''' </summary>
    Function FindClosestPoint(ByVal bdPts As Object, ByVal pt1 As Object, Optional ByVal Mode As Integer = 0) As Object
        'Find the closest point between pt and bdpts
        Dim mindist As Double = Double.MaxValue
        Dim p2(2) As Double
        Dim minPoint
        Dim mydist As Double
        Dim inc As Integer
        If Mode = 0 Then
            inc = 2
        ElseIf Mode = 1 Then
            inc = 3
        End If
        Dim i As Long
        For i = 0 To UBound(bdPts) - LBound(bdPts) - 1 Step inc
            p2(0) = bdPts(i)
            p2(1) = bdPts(i + 1)
            mydist = GetDistPts(pt1, p2)
            If (mydist < mindist) Then
                mindist = mydist
                ' The copy is needed because p2 is overwritten on each pass.
                minPoint = p2.Clone()
            End If
        Next
        Return minPoint
    End Function
    Public Sub LoadSurface(control1 As Object, Optional Mode As Integer = 0)
        ' Purpose:      This subroutine will load all surface in the drawing into control.
        ' Arguements:      control1 - Combobox or Listbox to hold surface names
        '               Mode - 0 - Default - All surface
        '                      1 - Only load Grid and TIN surface
        '                      2 - Only load Catchment and DTM surface
        If TypeOf control1 Is System.Windows.Forms.ComboBox Then
            Dim cboSurface As System.Windows.Forms.ComboBox
            cboSurface = control1
            Dim activeDocument As AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication).ActiveDocument
            Dim objSurface As AeccSurface
            ' Refreshes the shared application, document, first site, alignment and surface fields
            ' before listing.
            AeccApp = ceApp.AeccCOMApp
            gDocument = AeccApp.ActiveDocument
            gSite = gDocument.Sites(0)
            Alns = gSite.Alignments
            Sfs = gDocument.Surfaces

            For Each objSurface In Sfs
                ' Mode 1 keeps only TIN surfaces and mode 2 only grid-volume and TIN-volume
                ' surfaces; any other mode adds nothing, and existing items are never cleared.
                Select Case Mode
                    Case 0
                        cboSurface.Items.Add(objSurface.Name)
                    Case 1
                        If objSurface.Type = AeccSurfaceType.aecckTinSurface Then
                            cboSurface.Items.Add(objSurface.Name)
                        End If
                    Case 2
                        If objSurface.Type = AeccSurfaceType.aecckGridVolumeSurface Or objSurface.Type = AeccSurfaceType.aecckTinVolumeSurface Then
                            cboSurface.Items.Add(objSurface.Name)
                        End If
                End Select
            Next

        ElseIf TypeOf control1 Is System.Windows.Forms.ListBox Then
            Dim lstsurface As System.Windows.Forms.ListBox
            lstsurface = control1
            Dim objSurface As AeccSurface

            ' Sfs is read as left by an earlier call, since this branch does not set it.
            For Each objSurface In Sfs
                Select Case Mode
                    Case 0
                        lstsurface.Items.Add(objSurface.Name)
                    Case 1
                        If objSurface.Type = AeccSurfaceType.aecckTinSurface Then
                            lstsurface.Items.Add(objSurface.Name)
                        End If
                    Case 2
                        If objSurface.Type = AeccSurfaceType.aecckGridVolumeSurface Or objSurface.Type = AeccSurfaceType.aecckTinVolumeSurface Then
                            lstsurface.Items.Add(objSurface.Name)
                        End If
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Inserts each parcel name before the first existing item that sorts after it, else appends
    ''' it, so a sorted list stays sorted; an equal name lands after its match.
    ''' </summary>
    Sub LoadParcel(control1)
        If TypeOf control1 Is System.Windows.Forms.ComboBox Then

            Dim cboParcel As System.Windows.Forms.ComboBox
            cboParcel = control1
            Dim objPC As AeccParcel
            For Each objPC In Pcs
                Dim Added As Boolean = False
                Dim i As Long = 0
                Do While Not Added And i < cboParcel.Items.Count
                    If objPC.Name < cboParcel.Items((i)) Then
                        cboParcel.Items.Insert(CInt(i), objPC.Name)
                        Added = True
                    End If
                    i = i + 1
                Loop
                'if we add
                If Not Added Then cboParcel.Items.Add(objPC.Name)

            Next

        ElseIf TypeOf control1 Is System.Windows.Forms.ListBox Then
            Dim lstParcel As System.Windows.Forms.ListBox
            lstParcel = control1
            Dim objPC As AeccParcel
            For Each objPC In Pcs
                Dim Added As Boolean = False
                Dim i As Long = 0
                Do While Not Added And i < lstParcel.Items.Count
                    If objPC.Name < lstParcel.Items((i)) Then
                        lstParcel.Items.Insert(CInt(i), objPC.Name)
                        Added = True
                    End If
                    i = i + 1
                Loop
                'if we add
                If Not Added Then lstParcel.Items.Add(objPC.Name)
            Next
        End If
    End Sub
End Class
