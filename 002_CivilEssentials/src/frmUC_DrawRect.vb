'Coordinate System Transformations
'Purpose: 
' Automate the transformation between the real world coordinate system (x,y) and the
' user control's screen coordinates (xscr, yscr).
' Note: We set origine 0,0 at lower left corner
' Alternative can be White Background with Black Border
Partial Public Class frmUC_DrawRect
    ''' <summary>
    ''' ArrayList structure: first item -> PTs Array; second item -> Color; third item -> highlighted; Fourth item -> Line Width
    ''' </summary>
    ''' <remarks></remarks>

#Region "Declarations for the Drawing Control"

#Region "Public Variables"
    Public BackGroundColor As Color = Color.LightGoldenrodYellow
    Public BorderColor As Color = Color.Blue
    Public BorderWidth As Single = 2

    Public PLineColor As Color = Color.Red
    Public PlineWidth As Single = 1

    Public PLineColorHL As Color = Color.Indigo
    Public PlineWidthHL As Single = 2

    Public CrossColor As Color = Color.BlueViolet
    Public CrossSize As Single = 6 'Size of the marks drawn at the highlighted points
    Public CrossWidth As Single = 2
    ''' <summary>
    ''' Real-world points. Changes show only after the next TransformToScr.
    ''' </summary>
    Public CrossPtLsSelected As New List(Of PointF)

    Private CrossPtLsScr As New List(Of Point)

    ''' <summary>
    ''' Control Window Width
    ''' </summary>
    ''' <remarks></remarks>
    Public Wscr As Integer
    ''' <summary>
    ''' ControlWindowHeight
    ''' </summary>
    ''' <remarks></remarks>
    Public Hscr As Integer
    ''' <summary>
    ''' Used for the bounding box, the labels and the placed points.
    ''' </summary>
    Public RealWorldExaggerateX As Double = 1 'factor (input) to multiply x values by
    Public VerticalExaggeration As Double = 1 'factor (input) to multiply y values by
    ''' <summary>
    ''' Four pixel margins: 0 and 1 are taken off the width and 2 and 3 off the height. 0 or 1 is
    ''' also added to the shift of the axis that fills the control.
    ''' </summary>
    Public ScreenOffset() As Integer = {16, 16, 16, 16}  ''(input) offset to show border properly
    Private ScreenShiftForNextTime As PointF
    Private kGlForNextTime As PointF
    ''' <summary>
    ''' Bounding box of the drawn polylines, with the exaggeration applied.
    ''' </summary>
    ''' <remarks></remarks>
    Private MinX As Double
    Private MaxX As Double
    Private MinY As Double
    Private MaxY As Double
    Public TextHeight As Integer = 10
    Public TextColor As Brush = Brushes.Black
    'Real world coordinates of the screen box corners, shown as text
    Protected RealXminScrBoxStr As String = "Xmin"
    Protected RealYminScrBoxStr As String = "Ymin"
    Protected RealXmaxScrBoxStr As String = "Xmax"
    Protected RealYmaxScrBoxStr As String = "Ymax"
#End Region

#End Region
    ''' <summary>
    ''' Each entry is an ArrayList: 0 points as PointF(), 1 Color, 2 Boolean highlighted, 3 Single
    ''' width, 4 Integer() of 1-based marked vertices or Nothing, 5 Integer id. MainArrayListScr
    ''' holds copies whose item 0 is a screen Point().
    ''' </summary>
    Private MainArrayList As New ArrayList
    Private MainArrayListScr As New ArrayList

    Private Sub DrawRectGraphic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim CrossPen As New Pen(CrossColor, CrossWidth)
        Dim TextFont As New Font("Serif", TextHeight)
        e.Graphics.Clear(BackGroundColor)
        Dim HalfCross As Integer

        If BorderWidth > 0 Then
            ' A pen on a rectangle at the control's edge is centered on that edge, so half its
            ' width falls outside and is clipped. Doubling leaves BorderWidth visible inside.
            Dim BorderPen As New Pen(BorderColor, BorderWidth * 2)
            Dim BorderRect As New Rectangle(0, 0, Wscr, Hscr)
            e.Graphics.DrawRectangle(BorderPen, BorderRect)
            BorderPen.Dispose()
        End If

        If Not MainArrayListScr Is Nothing Then
            For Each pline As ArrayList In MainArrayListScr
                Dim LinePen As New Pen(CType(pline.Item(1), Color), CSng(pline.Item(3)))
                If CBool(pline.Item(2)) Then
                    LinePen.DashStyle = Drawing2D.DashStyle.Dash
                Else
                    LinePen.DashStyle = Drawing2D.DashStyle.Solid
                End If
                ' DrawLines needs at least two points in each polyline.
                If CType(pline.Item(0), Point()).Length > 1 Then e.Graphics.DrawLines(LinePen, pline.Item(0))
                LinePen.Dispose()
            Next
        End If

        CrossPen.Width = CrossWidth
        ' CInt rounds ties to even, so CrossSize 5 gives 2 and CrossSize 7 gives 4.
        HalfCross = CInt(CrossSize / 2)
        If Not CrossPtLsScr Is Nothing Then
            For Each pt As Point In CrossPtLsScr
                ' The square is HalfCross wide, placed up and left of the point and moved 2 pixels
                ' down. With CrossSize 6, a point at (50,50) gets a square from (47,49) to
                ' (50,52).
                Dim CrossRect As New Rectangle(pt.X - HalfCross, pt.Y - HalfCross + 2, HalfCross, HalfCross)
                e.Graphics.DrawRectangle(CrossPen, CrossRect)
            Next
        End If

        ' Shows the strings from the last TransformToScr, or the placeholder names before the
        ' first one. Positions are fixed offsets from Wscr and Hscr.
        e.Graphics.DrawString("x=" & RealXminScrBoxStr & " , y=" & RealYminScrBoxStr, TextFont, TextColor, New Point(10, Hscr - 20))
        e.Graphics.DrawString("x=" & RealXmaxScrBoxStr, TextFont, TextColor, New Point(Wscr - 75, Hscr - 20))
        e.Graphics.DrawString("y=" & RealYmaxScrBoxStr, TextFont, TextColor, New Point(10, 10))
        CrossPen.Dispose()
        TextFont.Dispose()
    End Sub

    ''' <summary>
    ''' Updates a polyline in the array
    ''' </summary>
    ''' <param name="nPline">Polylina number (0-based)</param>
    ''' <remarks></remarks>
    Public Sub UpdateLine(ByVal nPline As Integer, ByVal ptfs() As PointF)
        Dim i As Integer
        For i = 0 To MainArrayList.Count - 1
            ' Ids are unique, so at most one entry matches. An id not in the list changes nothing
            ' and skips the transform.
            If MainArrayList.Item(i).Item(5) = nPline Then
                Dim index As Integer = i

                Dim Temp As ArrayList = qF_CloneArray(MainArrayList.Item(index))
                Temp.RemoveAt(0)
                Temp.Insert(0, ptfs)
                MainArrayList.RemoveAt(index)
                ' Only the points are replaced; color, highlight, width and marked positions carry
                ' over. Marked positions must stay within the new point count, or TransformToScr
                ' throws.
                MainArrayList.Insert(index, Temp)
                TransformToScr()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates a polyline in the array
    ''' </summary>
    ''' <param name="nPline">Polylina number (0-based)</param>
    ''' <remarks></remarks>
    Public Sub UpdateLine(ByVal nPline As Integer, ByVal ptfs() As Double)
        Dim i As Integer
        For i = 0 To MainArrayList.Count - 1
            If MainArrayList.Item(i).Item(5) = nPline Then
                Dim index As Integer = i

                Dim Temp As ArrayList = qF_CloneArray(MainArrayList.Item(index))
                Temp.RemoveAt(0)
                Temp.Insert(0, DblArr2PtfArr(ptfs))
                MainArrayList.RemoveAt(index)
                MainArrayList.Insert(index, Temp)
                TransformToScr()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Updates a polyline in the array
    ''' </summary>
    ''' <param name="nPline">Polylina number (0-based)</param>
    ''' <remarks></remarks>
    Public Sub UpdateLine(ByVal nPline As Integer, ByVal ptfs(,) As Double)
        Dim i As Integer
        For i = 0 To MainArrayList.Count - 1
            If MainArrayList.Item(i).Item(5) = nPline Then
                Dim index As Integer = i

                Dim Temp As ArrayList = qF_CloneArray(MainArrayList.Item(index))
                Temp.RemoveAt(0)
                Temp.Insert(0, solleRen_ConvertArrDbl2ArrPTs(ptfs))
                MainArrayList.RemoveAt(index)
                MainArrayList.Insert(index, Temp)
                TransformToScr()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina number (0-based)</param>
    ''' <remarks></remarks>
    Public Sub DeleteLine(ByVal nPline As Integer)
        Dim i As Integer
        For i = 0 To MainArrayList.Count - 1
            If MainArrayList.Item(i).Item(5) = nPline Then
                Dim index As Integer = i
                MainArrayList.RemoveAt(index)
                If MainArrayList.Count > 0 Then
                    TransformToScr()
                Else
                    MainArrayListScr.Clear()
                    CrossPtLsScr.Clear()
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As Double) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), Nothing, Nothing, Nothing, Nothing)
        ' The return value is the list position of the new entry. It equals the id in item 5 only
        ' until an earlier line is deleted.
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As Double, ByVal crl As Color) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), crl, Nothing, Nothing, Nothing)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As Double, ByVal obj2 As Object, ByVal obj3 As Object, ByVal obj4 As Object, ByVal obj5 As Object) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), obj2, obj3, obj4, obj5)
        Return MainArrayList.Count - 1
    End Function


    ''' <summary>
    ''' Adds a polyline to the array
    ''' </summary>
    ''' <param name="nPline">Polyline in PointF format</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As PointF) As Integer
        FormatMainArrayList(nPline, Nothing, Nothing, Nothing, Nothing)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline to the array
    ''' </summary>
    ''' <param name="nPline">Polyline in PointF format</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As PointF, ByVal crl As Color) As Integer
        FormatMainArrayList(nPline, crl, Nothing, Nothing, Nothing)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline(,) As Double) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), Nothing, Nothing, Nothing, Nothing)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline(,) As Double, ByVal crl As Color) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), crl, Nothing, Nothing, Nothing)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline(,) As Double, ByVal obj2 As Object, ByVal obj3 As Object, ByVal obj4 As Object, ByVal obj5 As Object) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), obj2, obj3, obj4, obj5)
        Return MainArrayList.Count - 1
    End Function

    ''' <summary>
    ''' Adds a polyline from the array
    ''' </summary>
    ''' <param name="nPline">Polylina array of double</param>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal nPline() As PointF, ByVal obj2 As Object, ByVal obj3 As Object, ByVal obj4 As Object, ByVal obj5 As Object) As Integer
        FormatMainArrayList(nPline, obj2, obj3, obj4, obj5)
        Return MainArrayList.Count - 1
    End Function

    Public Sub TransformToScr()
        ' Needs at least one polyline. qF_GetBBL reads the first item of its sorted lists, which
        ' throws when there are none.
        Dim bb() As Double = qF_GetBBL(MainArrayList)
        Me.MinX = bb(0) * Me.RealWorldExaggerateX
        Me.MinY = bb(1) * Me.VerticalExaggeration
        Me.MaxX = bb(2) * Me.RealWorldExaggerateX
        Me.MaxY = bb(3) * Me.VerticalExaggeration

        Dim scr2grShift, scr2grK As PointF
        Dim GoToRealWorldVal1, GoToRealWorldVal2, GoToRealWorldVal3, GoToRealWorldVal4 As Double

        ' A zero extent (a single point, or a line parallel to an axis) falls back to a factor of
        ' 1 instead of dividing by zero.
        If MaxX - MinX = 0 Then
            GoToRealWorldVal2 = 1.0
        Else
            ' Pixels available divided by the real extent. Wscr and Hscr come from the caller, not
            ' from the control's size. Example: Wscr 200 with margins 16 and 16 leaves 167 pixels,
            ' and an extent of 50 gives 3.34 pixels per unit.
            GoToRealWorldVal2 = (Me.Wscr - Me.ScreenOffset(0) - Me.ScreenOffset(1) - 1) / (MaxX - MinX)
        End If

        If MaxY - MinY = 0 Then
            GoToRealWorldVal4 = 1.0
        Else
            GoToRealWorldVal4 = (Me.Hscr - Me.ScreenOffset(2) - Me.ScreenOffset(3) - 1) / (MaxY - MinY)
        End If

        'Check the y-direction to see if it is more restrictive.
        ' If so a shift in x-direction is needed to center the mesh
        ' in the available GDI space (by centering the mesh on the mid-width of the window)
        Dim tScrn As Integer
        ' The smaller factor is used on both axes so the shapes keep their proportions and fit
        ' both ways. The looser axis is then centered in the control.
        If GoToRealWorldVal4 > GoToRealWorldVal2 Then
            scr2grK = New PointF(GoToRealWorldVal2, GoToRealWorldVal2)
            scr2grShift = New PointF(-scr2grK.X * MinX + Me.ScreenOffset(0), Me.Hscr / 2 - ((MaxY - MinY) / 2 + MinY) * scr2grK.X) 'NOTE: this shifts the mesh up into the center of the available GDI space
            ' The first operator on the next lines transforms the user control coordinate system back to the real one:
            GoToRealWorldVal1 = MinX / Me.RealWorldExaggerateX
            GoToRealWorldVal3 = MaxX / Me.RealWorldExaggerateX
            ' With the x factor in use, the y labels give the range the whole control height
            ' covers, centered on the data and divided back by the exaggeration. Example: MinY 0,
            ' MaxY 10, Hscr 200 and factor 4 give -20 to 30.
            GoToRealWorldVal2 = (MinY + (MaxY - MinY) / 2 - Me.Hscr / 2 / scr2grK.X) / Me.VerticalExaggeration
            GoToRealWorldVal4 = (MinY + (MaxY - MinY) / 2 + Me.Hscr / 2 / scr2grK.X) / Me.VerticalExaggeration
            tScrn = 1
        Else
            scr2grK = New PointF(GoToRealWorldVal4, GoToRealWorldVal4)
            scr2grShift = New PointF(Me.Wscr / 2 - ((MaxX - MinX) / 2 + MinX) * scr2grK.X, -scr2grK.X * MinY + Me.ScreenOffset(1))  'NOTE: this shifts the mesh over into the center of the available GDI space
            ' The first operator on the next lines transforms the user control coordinate system back to the real one:
            GoToRealWorldVal1 = (MinX + (MaxX - MinX) / 2 - Me.Wscr / 2 / scr2grK.X) / Me.RealWorldExaggerateX
            GoToRealWorldVal3 = (MinX + (MaxX - MinX) / 2 + Me.Wscr / 2 / scr2grK.X) / Me.RealWorldExaggerateX
            GoToRealWorldVal2 = MinY / Me.VerticalExaggeration
            GoToRealWorldVal4 = MaxY / Me.VerticalExaggeration
        End If
        ScreenShiftForNextTime = scr2grShift
        kGlForNextTime = scr2grK
        scr2grShift = ScreenShiftForNextTime
        scr2grK = kGlForNextTime

        RealXminScrBoxStr = GoToRealWorldVal1.ToString()
        ' Labels are cut to five characters, not rounded: 123.456 shows as 123.4, 123456 as 12345,
        ' and a value in exponent form loses its exponent digits.
        If RealXminScrBoxStr.Length > 5 Then
            RealXminScrBoxStr = RealXminScrBoxStr.Substring(0, 5)
        End If
        RealYminScrBoxStr = GoToRealWorldVal2.ToString()
        If RealYminScrBoxStr.Length > 5 Then
            RealYminScrBoxStr = RealYminScrBoxStr.Substring(0, 5)
        End If
        RealXmaxScrBoxStr = GoToRealWorldVal3.ToString()
        If RealXmaxScrBoxStr.Length > 5 Then
            RealXmaxScrBoxStr = RealXmaxScrBoxStr.Substring(0, 5)
        End If
        RealYmaxScrBoxStr = GoToRealWorldVal4.ToString()
        If RealYmaxScrBoxStr.Length > 5 Then
            RealYmaxScrBoxStr = RealYmaxScrBoxStr.Substring(0, 5)
        End If



        ' Both screen lists are rebuilt from scratch. Changes to CrossPtLsSelected, the
        ' exaggeration, the margins, Wscr or Hscr show only after TransformToScr followed by
        ' UpdateScreen.
        Me.MainArrayListScr.Clear()
        Me.CrossPtLsScr.Clear()
        If Not MainArrayList Is Nothing Then
            Dim pline As ArrayList
            For Each pline In MainArrayList
                ' Temp holds copies of the point and index arrays. solleRen_Multiply and solleRen_Add change
                ' an array in place, so working on pline's own array would rescale the stored
                ' real-world points on every transform.
                Dim Temp As ArrayList = qF_CloneArray(pline)

                ' Real world to screen: scale by scr2grK, multiply by the exaggeration factors,
                ' add the centering shift, round to pixels, then mirror through Hscr so y grows
                ' upward.
                ' Example: scale 2, shift (16,16), Hscr 200 and point (10,5) give (36,26), then
                ' (36,174).
                Dim ScrPts() As Point = solleRen_ScrD(solleRen_ConvertPTF2PT(solleRen_Add(solleRen_Multiply(solleRen_Multiply(Temp.Item(0), scr2grK), New PointF(CSng(Me.RealWorldExaggerateX), CSng(Me.VerticalExaggeration))), scr2grShift)))
                Temp.RemoveAt(0)
                Temp.Insert(0, ScrPts)

                MainArrayListScr.Add(Temp)

                If Not Temp.Item(4) Is Nothing Then
                    For Each idx As Integer In CType(Temp.Item(4), Integer())
                        ' Item 4 holds 1-based vertex positions, so 1 marks the first point. A 0,
                        ' or a position past the end of the polyline, throws here.
                        Dim pt As System.Drawing.Point = ScrPts(idx - 1)
                        CrossPtLsScr.Add(New Point(pt.X, pt.Y))
                    Next
                End If

            Next
        End If

        ' Selected points are in real-world units and take the same transform as the polylines.
        ' They do not widen the bounding box, so a point away from the lines may land outside the
        ' border.
        If Not CrossPtLsSelected Is Nothing Then
            For Each pt As PointF In CrossPtLsSelected
                CrossPtLsScr.Add(solleRen_ConvertPTF2PT(solleRen_ScrD(solleRen_ConvertPTF2PT(solleRen_Add(solleRen_Multiply(solleRen_Multiply(pt, scr2grK), New PointF(CSng(Me.RealWorldExaggerateX), CSng(Me.VerticalExaggeration))), scr2grShift)))))
            Next
        End If

        ScreenShiftForNextTime = scr2grShift
        kGlForNextTime = scr2grK
        ' Every transform resets CrossWidth from CrossSize, so a CrossWidth set by the caller
        ' lasts only until the next TransformToScr. With CrossSize 6 the pen becomes 3 wide.
        CrossWidth = CInt(CrossSize / 2)
    End Sub


    ''' <summary>
    ''' <b>Reflects any point across the horizontal axis:</b>
    ''' Used for converting from screen coordinates to a coordinate system with the origin at the lower left corner
    ''' </summary>
    ''' <param name="q_pt">The point class to reflect across the horizontal</param>
    ''' <param name="Height">The height of the media in appropriate media units (Typically device context units)</param>
    ''' <returns>The reflected point in the same units as the height.</returns>
    ''' <remarks>Handles one point</remarks>
    Function solleRen_MrByY(ByRef q_pt As PointF, ByVal Height As Double) As PointF

        ' q_pt is ByRef, so the caller's point changes too. Example: Height 300 and y 20 give 280.
        q_pt.Y = Height - q_pt.Y
        Return q_pt
    End Function
    ''' <summary>
    ''' <b>Reflects an array of points across the horizontal axis:</b>
    ''' </summary>
    ''' <param name="ArrPtLs">The point class array to reflect across the horizontal</param>
    ''' <param name="Height">The height across which the object is to be reflected </param>
    ''' <returns>The reflected object in orginal points format</returns>
    ''' <remarks>Handles general arrays of PointF class.</remarks>
    Function solleRen_MrByY(ByRef ArrPtLs() As PointF, ByVal Height As Double) As PointF()

        For i As Integer = 0 To ArrPtLs.Length - 1
            ArrPtLs(i).Y = Height - ArrPtLs(i).Y
        Next

        Return ArrPtLs
    End Function

    ''' <summary>
    ''' <b>Reflects an array of points across the horizontal axis:</b>
    ''' </summary>
    ''' <param name="ArrPtLs">The point class array to reflect across the horizontal</param>
    ''' <param name="Height">The height across which the object is to be reflected </param>
    ''' <returns>The reflected object in orginal points format</returns>
    ''' <remarks>Handles general arrays of Point class.</remarks>
    Function solleRen_MrByY(ByRef ArrPtLs() As Point, ByVal Height As Double) As Point()

        For i As Integer = 0 To ArrPtLs.Length - 1
            ArrPtLs(i).Y = CInt(Height - ArrPtLs(i).Y)
        Next

        Return ArrPtLs
    End Function

    ''' <summary>
    ''' <b>Reflects a list of point arrys across the horizontal axis:</b>
    ''' </summary>
    ''' <param name="LsPts">The list of pointF Arrys in PointF format</param>
    ''' <param name="Height">The height across which the object is to be reflected </param>
    ''' <returns>The reflected object in orginal points format</returns>
    ''' <remarks>Handles general arrays of PointF class.</remarks>
    Function solleRen_MrByY(ByVal LsPts As List(Of PointF()), ByVal Height As Double) As List(Of PointF())

        For Each ArrPtLs As PointF() In LsPts
            ' Each array is mirrored in place, so the assignment to the loop variable has no
            ' effect on the list.
            ArrPtLs = solleRen_MrByY(ArrPtLs, Height)
        Next

        Return LsPts
    End Function

    ''' <summary>
    ''' <b>Reflects a point across the horizontal axis:</b>
    ''' </summary>
    ''' <param name="pt">A point to be reflected </param>
    ''' <param name="Height">The height across which the object is to be reflected </param>
    ''' <returns>The reflected object in orginal points format</returns>
    Function solleRen_MrByY(ByVal pt As Point, ByVal Height As Double) As Point
        pt.Y = (Height - pt.Y)
        Return pt
    End Function

    ''' <summary>
    ''' <b>Reflects a list of point arrys across the horizontal axis:</b>
    ''' </summary>
    ''' <param name="LsPts">The list of point Arrys in Point format</param>
    ''' <param name="Height">The height across which the object is to be reflected </param>
    ''' <returns>The reflected object in orginal points format</returns>
    ''' <remarks>Handles general arrays of Point class.</remarks>
    Function solleRen_MrByY(ByVal LsPts As List(Of Point()), ByVal Height As Double) As List(Of Point())

        For Each ArrPtLs As Point() In LsPts
            ArrPtLs = solleRen_MrByY(ArrPtLs, Height)
        Next

        Return LsPts
    End Function
    ''' <summary>
    ''' <b>Reflects a point across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="q_pt">The point class to reflect</param>
    ''' <returns>The reflected point in the form of a PointF-Class</returns>
    ''' <remarks></remarks>
    Function solleRen_ScrD(ByVal q_pt As PointF) As PointF
        Return solleRen_MrByY(q_pt, Hscr)
    End Function
    ''' <summary>
    ''' <b>Reflects an array of points across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="ArrPtLs">an array of points to reflect about the horizontal</param>
    ''' <returns>The reflected points in the form of an array of PointF-Class</returns>
    ''' <remarks></remarks>
    Function qF_ScrD(ByVal ArrPtLs() As PointF) As PointF()
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function
    ''' <summary>
    ''' <b>Reflects a point across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="ArrPtLs">a point to reflect about the horizontal</param>
    ''' <returns>The reflected point in the form of a PointF-Class</returns>
    ''' <remarks></remarks>
    Function qF_ScrD(ByVal ArrPtLs As PointF) As PointF
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function

    ''' <summary>
    ''' <b>Reflects an array of points across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="ArrPtLs">an array of points to reflect about the horizontal</param>
    ''' <returns>The reflected points in the form of an array of Point-Class</returns>
    ''' <remarks></remarks>
    Function qF_ScrD(ByVal ArrPtLs() As Point) As Point()
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function
    ''' <summary>
    ''' <b>Reflects a point across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="ArrPtLs">a point to reflect about the horizontal</param>
    ''' <returns>The reflected point in the form of a Point-Class</returns>
    ''' <remarks></remarks>
    Function qF_ScrD(ByVal ArrPtLs As Point) As Point
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function

    ''' <summary>
    ''' <b>Takes the list of polylines and finds the min and max of the associated bounding box vals</b>
    ''' </summary>
    ''' <param name="LsPts">The list of polylines, each with its pointf array as first item</param>
    ''' <returns>a double array {xmin, ymin, xmax, ymax}</returns>
    ''' <remarks></remarks>
    Function qF_GetBBL(ByRef LsPts As ArrayList) As Double()
        Dim tX As New ArrayList
        Dim tY As New ArrayList
        For Each ArrPtLs As ArrayList In LsPts
            Dim TranToBB() As Double = qF_GetBB(ArrPtLs.Item(0))
            tX.Add(TranToBB(0))
            tX.Add(TranToBB(2))
            tY.Add(TranToBB(1))
            tY.Add(TranToBB(3))
        Next
        tX.Sort()
        tY.Sort()
        Return {tX.Item(0), tY.Item(0), tX.Item(tX.Count - 1), tY.Item(tX.Count - 1)}
    End Function

    ''' <summary>
    ''' <b>Takes a list of pointf arrays and finds the min and max of the associated bounding box vals</b>
    ''' </summary>
    ''' <param name="LsPts">The list of pointf arrays</param>
    ''' <returns>a double array {xmin, ymin, xmax, ymax}</returns>
    ''' <remarks></remarks>
    Function qF_GetBB(ByRef LsPts As List(Of PointF())) As Double()
        Dim tX As New ArrayList
        Dim tY As New ArrayList
        For Each ArrPtLs As PointF() In LsPts
            Dim TranToBB() As Double = qF_GetBB(ArrPtLs)
            tX.Add(TranToBB(0))
            tX.Add(TranToBB(2))
            tY.Add(TranToBB(1))
            tY.Add(TranToBB(3))
        Next
        tX.Sort()
        tY.Sort()
        Return {tX.Item(0), tY.Item(0), tX.Item(tX.Count - 1), tY.Item(tX.Count - 1)}
    End Function
    ''' <summary>
    ''' <b>Takes a pointf array and returns the min and max of the associated bounding box vals</b>
    ''' </summary>
    ''' <param name="pts">The pointfs to measure</param>
    ''' <returns>a double array {xmin, ymin, xmax, ymax}</returns>
    ''' <remarks></remarks>
    Function qF_GetBB(ByRef pts() As PointF) As Double()
        Dim tX As New ArrayList
        Dim tY As New ArrayList
        For Each pt As PointF In pts
            tX.Add(pt.X)
            tY.Add(pt.Y)
        Next
        ' Sorted to read min and max. An empty array throws at Item(0).
        tX.Sort()
        tY.Sort()
        Return {tX.Item(0), tY.Item(0), tX.Item(tX.Count - 1), tY.Item(tX.Count - 1)}
    End Function
    ''' <summary>
    ''' <b>Reflects an array of points across the horizontal axis of the control (its height)</b>
    ''' </summary>
    ''' <param name="q_pt">The point class array to reflect across the horizontal</param>
    ''' <returns>The reflected points in device context (GDI) units.</returns>
    ''' <remarks></remarks>
    Function solleRen_ScrD(ByVal q_pt() As Point) As Point()
        Return solleRen_MrByY(q_pt, Hscr)
    End Function

    ''' <summary>
    ''' <b>Multiplies all of the elements of one pointf by each element of a another:</b>
    ''' Used for scaling
    ''' </summary>
    ''' <param name="q_pt1">The point class to shift and manipulate</param>
    ''' <returns>A PointF in X,Y coordinate format.</returns>
    ''' <remarks></remarks>
    Function solleRen_Multiply(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Dim outpt As New PointF(q_pt1.X * q_pt2.X, q_pt1.Y * q_pt2.Y)
        Return outpt
    End Function

    ''' <summary>
    ''' <b>Multiplies all of the elements of a point array by each respective element of the pointf object:</b>
    ''' Used for scaling
    ''' </summary>
    ''' <param name="q_pt1">The point class to shift and manipulate</param>
    ''' <returns>A PointF array in X,Y coordinate format.</returns>
    ''' <remarks></remarks>
    Function solleRen_Multiply(ByVal q_pt1() As PointF, ByVal q_pt2 As PointF) As PointF()
        ' Scales the array passed in and returns that same array, not a copy.
        For i As Integer = 0 To q_pt1.Length - 1
            q_pt1(i).X = q_pt1(i).X * q_pt2.X
            q_pt1(i).Y = q_pt1(i).Y * q_pt2.Y
        Next
        Return q_pt1
    End Function
    ''' <summary>
    ''' <b>Adds a pointF in X,Y coordinate format:</b>
    ''' Used for shifting
    ''' </summary>
    ''' <param name="q_pt1">The point class to shift and manipulate</param>
    ''' <returns>A PointF in X,Y coordinate format.</returns>
    ''' <remarks></remarks>
    Function solleRen_Add(ByRef q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Dim outpt As New PointF(q_pt1.X + q_pt2.X, q_pt1.Y + q_pt2.Y)
        Return outpt
    End Function

    ''' <summary>
    ''' <b>Shifts by adding the pointf object to each element of a point array:</b>
    ''' Used for shifting.
    ''' </summary>
    ''' <param name="q_pt1">The point class to shift and manipulate</param>
    ''' <returns>A PointF array in X,Y coordinate format.</returns>
    ''' <remarks></remarks>
    Function solleRen_Add(ByRef q_pt1() As PointF, ByVal q_pt2 As PointF) As PointF()
        ' Shifts the array passed in and returns that same array, not a copy.
        For i As Integer = 0 To q_pt1.Length - 1
            q_pt1(i).X = q_pt1(i).X + q_pt2.X
            q_pt1(i).Y = q_pt1(i).Y + q_pt2.Y
        Next
        Return q_pt1
    End Function
    Function solleRen_ConvertPTF2PT(ByVal q_pt1() As PointF) As Point()
        Dim newarr(q_pt1.Length - 1) As Point
        For i As Integer = 0 To q_pt1.Length - 1
            ' CInt rounds to nearest with ties to even: 2.5 becomes 2 and 3.5 becomes 4.
            newarr(i) = New Point(CInt(q_pt1(i).X), CInt(q_pt1(i).Y))
        Next
        Return newarr
    End Function
    Function solleRen_ConvertPTF2PT(ByVal q_pt1 As PointF) As Point
        Return New Point(CInt(q_pt1.X), CInt(q_pt1.Y))
    End Function
    ''' <summary>
    ''' <b>Converts an array of double pairs to an array of PointF</b>
    ''' </summary>
    ''' <param name="Arrd">The double pairs to convert to a Pointf-Class</param>
    ''' <returns>An array of PointF in X,Y coordinate format.</returns>
    ''' <remarks></remarks>
    Function solleRen_ConvertArrDbl2ArrPTs(ByRef Arrd()() As Double) As PointF()
        Dim outary(Arrd.Length - 1) As PointF
        For i As Integer = 0 To Arrd.Length - 1
            outary(i) = New PointF(Arrd(i)(0), Arrd(i)(1))
        Next
        Return outary
    End Function

    ''' <summary>
    ''' Converts a n*2 double array into a PointF Array
    ''' </summary>
    ''' <param name="Arrd">An array of Double</param>
    ''' <returns>An array of PointF</returns>
    ''' <remarks></remarks>
    Function solleRen_ConvertArrDbl2ArrPTs(ByRef Arrd(,) As Double) As PointF()
        ' Rows are points, with columns 0 and 1 as x and y; further columns are ignored. If a row
        ' can't be read, the exception is swallowed and that point and all later ones stay at
        ' (0,0).
        Dim outary(Arrd.GetLength(0) - 1) As PointF
        Try
            For i As Integer = 0 To outary.Length - 1
                outary(i) = New PointF(Arrd(i, 0), Arrd(i, 1))
            Next
        Catch ex As Exception
        End Try
        Return outary
    End Function

    ''' <summary>
    ''' Clone a deep arraylist list
    ''' </summary>
    ''' <param name="List"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function qF_CloneArray(ByVal List As ArrayList) As ArrayList
        ' Clones one level only. An ICloneable item gets its own Clone (an array becomes a new
        ' array of the same elements), and other items are added as they are.
        Dim localList As New ArrayList(List.Count)

        For Each cloneableObject As Object In List
            If TypeOf cloneableObject Is ICloneable Then
                localList.Add(cloneableObject.Clone())
            Else
                Dim lis As New Object
                lis = cloneableObject
                localList.Add(lis)
            End If
        Next
        Return localList
    End Function

    Public Sub FormatMainArrayList(ByVal pts111 As Object, ByVal LColor1 As Object, ByVal Highlighted As Object, _
                                    ByVal Width As Object, ByVal SelectedPts As Object)
        'This subroutine forces the MainArrayList into it's canonical form so that 
        ' when calling functions use it, the programmer only has to check for 
        ' errors once.
        ' First item (element 0) in the array is pointf()
        ' Second(element 1) is color
        ' Third(element 2) highlighted 
        ' Fourth(element 3) linewidth

        Dim HL As Boolean = False
        Dim temLst As New ArrayList
        Try
            ' Nothing or a non-Boolean value leaves the line unhighlighted.
            Dim typeC As Type = Highlighted.GetType()
            If typeC.FullName = "System.Boolean" Then
                HL = Highlighted
            End If
        Catch ex As Exception
            'Force the parameters to give them a default value'
            HL = False
        End Try

        ' Only a PointF array is stored; any other value, including Nothing, adds no entry.
        If TypeOf (pts111) Is PointF() Then

            'We'll pass Points along if they are the array types we need them to be.'
            'We'll force changes in the parameter values if they are not:
            temLst.Add(pts111)
            ' Anything but a Color, including Nothing, picks the default color for the highlight
            ' state.
            If TypeOf LColor1 Is Color Then
                temLst.Add(LColor1)
            ElseIf HL Then
                temLst.Add(PLineColorHL)
            Else
                temLst.Add(PLineColor)
            End If
            temLst.Add(HL)
            Try
                ' A Nothing or non-numeric width ends in the Catch and takes the default width for
                ' the highlight state.
                Dim typeC As Type = Width.GetType()
                temLst.Add(CSng(Width))
            Catch ex As Exception
                If HL Then
                    temLst.Add(PlineWidthHL)
                Else
                    temLst.Add(PlineWidth)
                End If
            End Try
            Try
                ' Nothing is stored as Nothing, and anything that is not an Integer array fails
                ' the conversion and is stored as Nothing too.
                Dim lst() As Integer = SelectedPts
                temLst.Add(lst)
            Catch ex As Exception
                temLst.Add(Nothing)
            End Try
            If MainArrayList.Count = 0 Then
                temLst.Add(0)
            Else
                Dim lntmp As Integer = 1
                ' The id in item 5 is one more than the last entry's id. Ids therefore rise along
                ' the list and stay unique after deletions, and UpdateLine and DeleteLine find
                ' lines by this id.
                temLst.Add(MainArrayList.Item(MainArrayList.Count - 1).Item(5) + 1)
            End If

            MainArrayList.Add(New ArrayList(temLst))

        End If

    End Sub
    Private Sub UserControl1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub


    ''' <summary>
    ''' Refresh repaints from the current screen lists; it does not recompute them.
    ''' </summary>
    Public Sub UpdateScreen()
        'This gets called anytime the control is supposed to update, so you call it from outside the object.

        Me.Refresh()


    End Sub


    Public Function DblArr2PtfArr(ByVal Inn As Double()) As PointF()
        ' Flat x,y pairs: 6 values give 3 points, and an empty array gives an empty result.
        Dim lastIndex As Integer = CInt(Inn.Length / 2 - 1)
        Dim outll(lastIndex) As PointF
        For i As Integer = 0 To lastIndex
            outll(i) = New PointF(Inn(i * 2), Inn(i * 2 + 1))
        Next
        Return outll
    End Function

    Public Function DeleteHLpoint(ByVal pt() As Double) As Boolean
        Try
            Dim pf As New PointF(pt(0), pt(1))
            ' Returns True even when no point was removed. It returns False only when pt is
            ' Nothing or holds fewer than two values.
            DeleteHLpoint(pf)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function DeleteHLpoint(ByVal pt As PointF) As Boolean
        ' Removes only the first exactly equal PointF, and returns False if there is none.
        Return Me.CrossPtLsSelected.Remove(pt)
    End Function

    Public Function AddHLpoint(ByVal pt() As Double) As Boolean
        Try
            Dim pf As New PointF(pt(0), pt(1))
            ' Duplicates are kept, and each copy draws its own square.
            Me.CrossPtLsSelected.Add(pf)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AddHLpoint(ByVal pt As PointF) As Boolean
        Try
            Me.CrossPtLsSelected.Add(pt)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
