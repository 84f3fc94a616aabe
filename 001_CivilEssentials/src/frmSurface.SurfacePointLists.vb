' Gathers x,y,z points from a TIN surface into flat arrays of consecutive triples, merges them,
' and adds them to the drawing as points in a point group; it also collects parcel data from the
' form's parcel list. Surface points come from three sources: a regular grid sampled over the
' bounding box, the vertices of contour and breakline entities, or the surface's triangle output
' with repeated vertices removed by the merge routine. Each long loop shows the shared progress
' bar objcls and its label, advances the bar through SetProgressValue, and hides both at the end.
' Application.DoEvents lets the form repaint between these steps. Parcel list items are strings:
' the text before "|" names a parcel and the text after it is a depth. Parcels are resolved from
' that name and compared pairwise for overlap.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop

Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Merges two flat x,y,z arrays into one, removing duplicate triples and keeping the order in
    ''' which they were first seen. NewList is sized to hold every value of both inputs and is
    ''' trimmed at the end. Example: list1 {1,2,3} and list2 {1,2,3,4,5,6} give UBound 2+5+1 = 8.
    ''' The triple (1,2,3) is kept once and (4,5,6) is added, so NewListCount ends at 6 and the
    ''' array is cut to 6 values.
    ''' </summary>
    Private Function CombineList(ByVal PointList1() As Double, ByVal PointList2() As Double)
        Dim NewList(UBound(PointList1) + UBound(PointList2) + 1) As Double
        Dim NewListCount As Long
        NewListCount = 0

        objcls.Visible = True
        objclsLabel.Visible = True

        objclsLabel.Text = "Combining Point Lists..."
        Application.DoEvents()

        Dim ib1 As Long
        Dim isDup As Boolean
        Dim TopCnt As Long = UBound(PointList1) + UBound(PointList2)

        objcls.Maximum = TopCnt
        objcls.Minimum = 0
        objcls.Value = 0

        '   check list1
        Dim iCnt As Long = UBound(PointList1)
        ' Each first-list triple is compared with the triples already kept, using a 0.01 tolerance
        ' on each coordinate, so near-identical points within list1 collapse to the first one.
        ' Every check scans all kept triples, so the cost grows with the square of the point
        ' count.
        For ib1 = 0 To iCnt Step 3
            Dim itexistx As Long
            isDup = False

            '   check if point exist in new list
            For itexistx = 0 To NewListCount - 1 Step 3
                If Math.Abs(NewList(itexistx) - PointList1(ib1)) < 0.01 AndAlso _
                    Math.Abs(NewList(itexistx + 1) - PointList1(ib1 + 1)) < 0.01 AndAlso _
                    Math.Abs(NewList(itexistx + 2) - PointList1(ib1 + 2)) < 0.01 Then
                    isDup = True
                End If
            Next itexistx

            ' NewListCount always points at the next free slot and stays a multiple of 3.
            If Not isDup Then
                NewList(NewListCount) = PointList1(ib1)
                NewList(NewListCount + 1) = PointList1(ib1 + 1)
                NewList(NewListCount + 2) = PointList1(ib1 + 2)
                NewListCount = NewListCount + 3
            End If

            SetProgressValue(objcls, TopCnt, ib1)

        Next ib1

        ' Second-list triples are matched by exact equality, not by the tolerance used above. A
        ' list2 point that differs from a kept point by less than 0.01 is therefore still added.
        Dim iCnt2 As Long = UBound(PointList2)

        'check List 2
        For ib1 = 0 To iCnt2 Step 3
            Dim itexistx As Long

            isDup = False

            '   check if point exist in new list
            For itexistx = 0 To NewListCount - 1 Step 3
                If NewList(itexistx) = PointList2(ib1) AndAlso _
                       NewList(itexistx + 1) = PointList2(ib1 + 1) AndAlso _
                       NewList(itexistx + 2) = PointList2(ib1 + 2) Then
                    isDup = True
                End If
            Next itexistx

            If Not isDup Then
                NewList(NewListCount) = PointList2(ib1)
                NewList(NewListCount + 1) = PointList2(ib1 + 1)
                NewList(NewListCount + 2) = PointList2(ib1 + 2)
                NewListCount = NewListCount + 3

            End If

            ' Progress continues from where list1 stopped, offset by UBound(PointList1).
            SetProgressValue(objcls, TopCnt, UBound(PointList1) + ib1)
            If ib1 < 800000 Then
                isDup = False
            End If

        Next ib1

        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents()


        '   resize new list
        If NewListCount < UBound(NewList) Then
            ' Trimming runs only when fewer values were kept than the array holds. With no
            ' duplicates, NewListCount exceeds UBound(NewList) and the array is returned at full
            ' size.
            ReDim Preserve NewList(NewListCount - 1)
        End If
        CombineList = NewList


    End Function
    ''' <summary>
    ''' Returns True when any triple in PointList exactly equals p1,p2,p3. The scan does not stop at
    ''' the first match, and And evaluates all three comparisons.
    ''' </summary>
    Private Function PointInList(ByVal PointList() As Double, ByVal p1 As Double, ByVal p2 As Double, ByVal p3 As Double) As Boolean
        Dim icnt As Long
        Dim Result As Boolean
        Result = False
        For icnt = 0 To UBound(PointList) Step 3


            If PointList(icnt) = p1 And _
            PointList(icnt + 1) = p2 And _
            PointList(icnt + 2) = p3 Then
                Result = True
            End If
        Next icnt
        PointInList = Result
    End Function
    ''' <summary>
    ''' Adds each triple of PointList to the document's points and stamps RawDesc as the raw
    ''' description when it is not empty. It then finds or creates the group PointGroupName and sets
    ''' the group's query to include that raw description, so membership follows the description
    ''' rather than the point numbers.
    ''' </summary>
    Private Sub CreateTinPointsFromArray(ByVal PointList() As Double, ByVal RawDesc As String, ByVal PointGroupName As String)

        Dim newpt(2) As Double
        Dim itot As Long
        Dim i As Long
        Dim AeccPointsRef As Land.AeccPoints
        Dim ep1 As Land.AeccPoint

        AeccPointsRef = gDocument.Points
        itot = UBound(PointList)

        objcls.Visible = True
        objclsLabel.Visible = True
        objclsLabel.Text = "Creating new Tin Points ..."
        Application.DoEvents() 'Update the form and Controls


        objcls.Maximum = itot 'The max value of the progres bar
        objcls.Minimum = 0 'the min value of the progress bar
        objcls.Value = 0 'set the current value of the progress bar

        SetProgressValue(objcls, itot, 0)

        For i = 0 To itot Step 3

            ' newpt is reused for every point; each Add receives the current three values.
            newpt(0) = PointList(i)
            newpt(1) = PointList(i + 1)
            newpt(2) = PointList(i + 2)
            ep1 = AeccPointsRef.Add(newpt)
            If RawDesc <> "" Then
                ep1.RawDescription = RawDesc
            End If
            SetProgressValue(objcls, itot, i)

        Next i


        '   Assign Point to Point Group
        '   ==========================
        Dim pggroup As Land.AeccPointGroups
        Dim PointsgroupItem As Land.AeccPointGroup
        Dim Listcnt As Long

        pggroup = gDocument.PointGroups
        PointsgroupItem = Nothing
        ' An empty group name skips the whole point-group step.
        If PointGroupName <> "" Then
            ' The loop does not exit on a match, so if group names repeat, the last matching group
            ' is used.
            For Listcnt = 0 To pggroup.Count - 1
                If pggroup.Item(CInt(Listcnt)).Name = PointGroupName Then
                    PointsgroupItem = pggroup.Item(Listcnt)
                End If
            Next Listcnt

            If PointsgroupItem Is Nothing Then
                Try
                    ' If creation fails, the AutoCAD runtime exception is reported in a message
                    ' box and no query is set.
                    PointsgroupItem = pggroup.Add(PointGroupName)
                Catch objException As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox("Add Point Groups. Reason:" & Err.Description)
                End Try
            End If
            If Not PointsgroupItem Is Nothing Then
                ' With an empty RawDesc, this sets an empty include pattern.
                PointsgroupItem.QueryBuilder.IncludeRawDescriptions = RawDesc
            End If
        End If
        pggroup = Nothing
        PointsgroupItem = Nothing
        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents() 'Update the form and controls
        AeccPointsRef = Nothing
        ep1 = Nothing
    End Sub
    ''' <summary>
    ''' Samples the surface on a square grid of spacing Steps across its bounding box and returns
    ''' the hits as a flat x,y,z array. Grid coordinates start at the box corners, rounded to whole
    ''' numbers by CLng.
    ''' </summary>
    Private Function GetListofPointsonSurface2(ByVal sfInput As Land.AeccTinSurface, ByVal Steps As Long)
        'Function to Get List of Points on Surface - NEW NEW


        Dim ilat As Long
        Dim ilng As Long
        Dim testz As Double

        Dim pnt1 As Object
        Dim pnt2 As Object
        Dim totalspace As Long
        sfInput.GetBoundingBox(pnt1, pnt2)

        ' This estimate is used only for the progress bar. A 1000 by 500 box with Steps 10 gives
        ' 100*50 = 5000, while the loops actually visit 101*51 nodes; SetProgressValue clamps the
        ' overshoot.
        totalspace = CLng(System.Math.Round(((pnt2(0) - pnt1(0)) / Steps) * ((pnt2(1) - pnt1(1)) / Steps)))

        objcls.Visible = True
        objclsLabel.Visible = True
        objclsLabel.Text = "Sampling Tin Points ..."
        Application.DoEvents() 'Update the form and Controls
        objcls.Maximum = totalspace 'The max value of the progres bar
        objcls.Minimum = 0 'the min value of the progress bar
        objcls.Value = 0 'set the current value of the progress bar

        Dim inow As Long = 0
        SetProgressValue(objcls, totalspace, inow)
        Dim PointList(102) As Double
        Dim NextPoint As Long
        Dim maxPoint As Long

        NextPoint = 0
        maxPoint = 101

        Try
            For ilat = CLng(pnt1(0)) To CLng(pnt2(0)) Step Steps
                For ilng = CLng(pnt1(1)) To CLng(pnt2(1)) Step Steps
                    ' The buffer grows in blocks of 102 before a triple would pass maxPoint. This
                    ' keeps maxPoint at or below UBound(PointList), so the three writes below stay
                    ' in range.
                    If (NextPoint + 3) > maxPoint Then
                        maxPoint = maxPoint + 102

                        ReDim Preserve PointList(maxPoint)
                    End If
                    Err.Clear()
                    Try

                        ' Nodes where FindElevationAtXY throws are skipped silently by the inner
                        ' Catch. Only elevations of -99999 or higher are stored.
                        testz = sfInput.FindElevationAtXY(ilat, ilng)
                        If testz >= -99999 Then
                            PointList(NextPoint) = ilat
                            PointList(NextPoint + 1) = ilng
                            PointList(NextPoint + 2) = testz
                            NextPoint = NextPoint + 3

                        End If

                    Catch ex As Exception


                    End Try

                    inow = inow + 1
                    SetProgressValue(objcls, totalspace, inow)

                Next ilng
            Next ilat
        Catch ex As Exception

        End Try

        ' Any other error ends sampling early, but the points gathered so far are still returned.
        ' With no points, the ReDim to -1 yields a zero-length array.
        ReDim Preserve PointList(NextPoint - 1)
        objcls.Visible = False

        objclsLabel.Visible = False
        Application.DoEvents() 'Update the form and Controls
        GetListofPointsonSurface2 = PointList

    End Function
    ''' <summary>
    ''' Collects the vertices of the surface's contour entities first, then its breakline entities,
    ''' into one buffer shared with GetPointsFromEntity. Each vertex gets the surface elevation at
    ''' its XY.
    ''' </summary>
    Private Function GetListofPointsonSurface(ByVal sfInput As Land.AeccTinSurface)
        Dim PointList(102) As Double
        Dim NextPoint As Long
        Dim maxPoint As Long


        objclsLabel.Text = "Sampling Tin Points ..."

        objcls.Visible = True
        objclsLabel.Visible = True
        Application.DoEvents() 'Update the form and Controls

        ' The bar maximum is fixed at 200 here. GetPointsFromEntity reports entity indices against
        ' each array's own UBound, so only indices 1 to 199 move the bar.
        objcls.Maximum = 200 'The max value of the progres bar
        objcls.Minimum = 0 'the min value of the progress bar
        objcls.Value = 0 'set the current value of the progress bar
        ' in case no contours or breaklines
        SetProgressValue(objcls, 1, 1)


        NextPoint = 0
        maxPoint = 101


        '   note - points on contours are not created as points so they cannot be get directly
        '   use intepolation in a grid
        '   get list of entities from contours
        Dim icontours As AeccSurfaceContours
        icontours = sfInput.Contours
        Dim ibreaklines As AeccSurfaceBreaklines
        Dim ilistentities As Object
        Dim i As Long

        objclsLabel.Text = "Sampling Tin Points ... from Contours"
        Application.DoEvents()
        For i = 0 To icontours.Count - 1
            ilistentities = icontours.Item(i).ContourEntities
            ' NextPoint and maxPoint are passed ByRef, so each call appends after the previous
            ' call's points.
            GetPointsFromEntity(ilistentities, sfInput, PointList, NextPoint, maxPoint)

        Next i

        '   get list of entities from breaklines

        ibreaklines = sfInput.Breaklines
        objclsLabel.Text = "Sampling Tin Points ... from Breaklines"
        Application.DoEvents()

        For i = 0 To ibreaklines.Count - 1
            ilistentities = ibreaklines.Item(i).BreaklineEntities
            GetPointsFromEntity(ilistentities, sfInput, PointList, NextPoint, maxPoint)

        Next i

        ' With no entities, the result is a one-element array holding 0, not an empty array as the
        ' grid sampler returns.
        If NextPoint > 0 Then
            ReDim Preserve PointList(NextPoint - 1)
        Else
            ReDim Preserve PointList(0)
        End If

        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents() 'Update the form and Controls

        icontours = Nothing
        GetListofPointsonSurface = PointList

    End Function
    ''' <summary>
    ''' Appends points for each entity to PointList. A line gives its start and end XY, and a
    ''' polyline gives every vertex of its Coordinates read as triples. In each case the stored Z is
    ''' the surface elevation at that XY, not the entity's own Z. PointList, NextPoint and Maxpoint
    ''' are ByRef and carry over between calls. Errors from FindElevationAtXY are not caught here.
    ''' </summary>
    Private Sub GetPointsFromEntity(ByVal EntityArray As Object, ByVal InputSurface As Land.AeccTinSurface, ByRef PointList() As Double, ByRef NextPoint As Long, ByRef Maxpoint As Long)

        Dim i As Long
        Dim ip As Long
        Dim ipolyline As AcadPolyline
        Dim iline As AcadLine
        Dim hasvalue As Boolean



        For i = 0 To UBound(EntityArray)
            hasvalue = False
            If TypeOf EntityArray(i) Is AcadLine Then
                iline = EntityArray(i)
                ' A line writes six values, so growth is checked against NextPoint+5. For example,
                ' NextPoint 99 with Maxpoint 101 grows Maxpoint to 203 before indices 99 to 104
                ' are written.
                If NextPoint + 5 > Maxpoint Then
                    Maxpoint = Maxpoint + 102
                    ReDim Preserve PointList(Maxpoint)
                End If
                PointList(NextPoint) = iline.StartPoint(0)
                PointList(NextPoint + 1) = iline.StartPoint(1)
                PointList(NextPoint + 2) = InputSurface.FindElevationAtXY(PointList(NextPoint), PointList(NextPoint + 1))
                PointList(NextPoint + 3) = iline.EndPoint(0)
                PointList(NextPoint + 4) = iline.EndPoint(1)
                PointList(NextPoint + 5) = InputSurface.FindElevationAtXY(PointList(NextPoint + 3), PointList(NextPoint + 4))
                NextPoint = NextPoint + 6
                hasvalue = True
            End If
            If TypeOf EntityArray(i) Is AcadPolyline Then
                hasvalue = True
                ipolyline = EntityArray(i)
                For ip = 0 To UBound(ipolyline.Coordinates) Step 3
                    If NextPoint + 3 > Maxpoint Then
                        Maxpoint = Maxpoint + 102
                        ReDim Preserve PointList(Maxpoint)
                    End If
                    PointList(NextPoint) = ipolyline.Coordinates(ip)
                    PointList(NextPoint + 1) = ipolyline.Coordinates(ip + 1)
                    PointList(NextPoint + 2) = InputSurface.FindElevationAtXY(ipolyline.Coordinates(ip), ipolyline.Coordinates(ip + 1))
                    NextPoint = NextPoint + 3

                Next ip
            End If
            ' Entities that are neither lines nor polylines add nothing and raise one message box
            ' each.
            If Not hasvalue Then
                MsgBox("Unsupported Entity Encountered in GetPointsFromEntity - please contact support")
            End If
            SetProgressValue(objcls, UBound(EntityArray), i)
        Next i

        ipolyline = Nothing
        iline = Nothing

    End Sub
    ''' <summary>
    ''' Reads OutputTriangles as consecutive x,y,z triples and returns its distinct triples in
    ''' first-seen order. The first triple is passed as the seed list, so the whole array goes
    ''' through CombineList's exact-match pass, where the repeat of the seed is dropped.
    ''' </summary>
    Private Function GetListOfExistingPoints(ByVal sfInput As Land.AeccTinSurface)
        ' should match what is in points collection and in point group
        Dim elist = sfInput.OutputTriangles
        Dim PointList() As Double = elist
        Dim firstpoint(2) As Double
        firstpoint(0) = elist(0)
        firstpoint(1) = elist(1)
        firstpoint(2) = elist(2)
        GetListOfExistingPoints = CType(CombineList(firstpoint, PointList), Double())


    End Function
    ''' <summary>
    ''' The delete and change controls are enabled only while the parcel list has items.
    ''' </summary>
    Private Function Enable_Del_Change()

        cmdDel.Enabled = (lstParcel.Items.Count > 0)
        cmdChange.Enabled = (lstParcel.Items.Count > 0)

    End Function
    ''' <summary>
    ''' Clamps Value1 to MaxValue, then writes it only if it lies strictly between the bar's Minimum
    ''' and Maximum, so the bar never receives an out-of-range value. Example: with a bar maximum of
    ''' 100, MaxValue 100 and Value1 150, the value clamps to 100, which is not below 100, so the
    ''' bar keeps its previous value.
    ''' </summary>
    Private Function SetProgressValue(ByVal objcls As System.Windows.Forms.ProgressBar, ByVal MaxValue As Long, ByVal Value1 As Long)
        If Value1 > MaxValue Then
            Value1 = MaxValue
        End If
        If Value1 < objcls.Maximum And Value1 > objcls.Minimum Then
            objcls.Value = Value1
        End If
    End Function
    ''' <summary>
    ''' Builds a ParcelInfo for each listed parcel that overlaps no earlier list item, and collects
    ''' every overlapping pair into one warning.
    ''' </summary>
    Private Function GetAllParcelInfos(ByVal lstParcel As Object, ByRef lngcounter As Long) As Collection
        GetAllParcelInfos = New Collection
        Dim Item1 As Object
        Dim Item2 As Object
        Dim strPT As String
        Dim i As Long
        Dim itmp As Long

        Dim lstP1 As AeccParcel
        Dim lstP2 As AeccParcel
        Dim Parcels As ParcelInfo
        Dim msgBack As String = "Warning:" & Chr(13) & Chr(10)

        For i = 0 To lstParcel.Items.Count - 1
            Item1 = lstParcel.Items(i)
            lstP1 = GetListP(Item1)
            If Not lstP1 Is Nothing Then

                ' Each parcel is compared only with the items before it, so in an overlapping pair
                ' the earlier parcel is kept. The comparison covers every earlier item, including
                ' items already dropped.
                Dim bIsOverlapPrev As Boolean = False

                ' minus 1 as suggested 30/8/2019
                For itmp = 0 To i - 1


                    lstP2 = GetListP(lstParcel.Items(itmp))
                    If Not lstP2 Is Nothing Then
                        If CheckParcelOverlap(lstP1, lstP2) Then
                            msgBack = msgBack & lstP1.Name & " and " & lstP2.Name & " overlap." & Chr(13) & Chr(10)
                            bIsOverlapPrev = True
                        End If
                    End If
                Next itmp

                If bIsOverlapPrev = False Then
                    '   assume no overlap
                    WriteDebugParcel(strPT)
                    Parcels = Nothing
                    Parcels = New ParcelInfo
                    Parcels.plpt = Parcel2PL(lstP1)
                    ' Depth is the trimmed text after the first "|". For example, "Lot 5 | 2.5"
                    ' gives depth "2.5", while GetListP looks up "Lot 5".
                    Item2 = InStr(Item1, "|")
                    strPT = Trim(Mid(Item1, Item2 + 1))
                    Parcels.Depth = strPT
                    Parcels.Number = lstP1.ObjectID
                    Parcels.Name = lstP1.Name
                    GetAllParcelInfos.Add(Parcels)
                End If

            End If

        Next i
        ' lngcounter is ByRef and advances once per call, measured against the form-level
        ' maxlngcnt.
        lngcounter = lngcounter + 1
        SetProgressValue(objcls, maxlngcnt, lngcounter)
        ' The header "Warning:" plus CRLF is 10 characters, and each overlap line adds at least
        ' 16. The message therefore shows exactly when one or more overlaps were found.
        If Len(msgBack) > 20 Then
            MsgBox(msgBack & "Only 1st Column will be proceed")
        End If


        Parcels = Nothing
        lstP1 = Nothing
        lstP2 = Nothing
    End Function

    Private Function WriteDebugParcel(ByVal msg As String)

    End Function
    ''' <summary>
    ''' Checks every unordered pair of list items once (ip &lt; ip2) and shows the collected
    ''' warning. The message box appears even when no overlap was found.
    ''' </summary>
    Private Function CheckPOverlap()
        Dim ip As Long
        Dim ip2 As Long
        Dim Item1 As Object
        Dim Item2 As Object
        Dim lstP1 As AeccParcel
        Dim lstP2 As AeccParcel
        Dim msgBack As String = "Warning: " & Chr(13) & Chr(10)

        Dim imax As Long = lstParcel.Items.Count
        ' With fewer than two items, the outer loop does not run.
        For ip = 0 To imax - 2
            '   loop 2 parcel list
            Item1 = lstParcel.Items(ip)
            lstP1 = GetListP(Item1)
            If Not lstP1 Is Nothing Then


                For ip2 = ip + 1 To imax - 1
                    Item2 = lstParcel.Items(ip2)
                    lstP2 = GetListP(Item2)
                    If Not lstP2 Is Nothing Then
                        If CheckParcelOverlap(lstP1, lstP2) Then
                            msgBack = msgBack & lstP1.Name & " and " & lstP2.Name & " overlap." & Chr(13) & Chr(10)
                        End If
                    End If
                Next ip2

            End If

        Next ip

        msgBack = msgBack & "Only 1st Column will be proceed"

        MsgBox(msgBack)


    End Function
    ''' <summary>
    ''' Resolves a list item to a parcel through GetParcelItem, using the trimmed text before the
    ''' item's first "|". A Nothing item or a failed lookup returns Nothing. The item must contain
    ''' "|", because an InStr result of 0 would pass Mid a length of -1.
    ''' </summary>
    Private Function GetListP(ByVal Item1 As Object) As AeccParcel
        Dim i As Object
        Dim strPT As String
        Dim lstP As AeccParcel = Nothing
        If Not Item1 = Nothing Then
            i = InStr(Item1, "|")
            strPT = Trim(Mid(Item1, 1, i - 1))
            lstP = Nothing

            lstP = GetParcelItem(strPT)
        End If

        If lstP Is Nothing Then
            GetListP = Nothing
            Exit Function

        End If
        Return lstP
    End Function



End Class
