' Stores polylines given in real-world coordinates, fits them into the control with one uniform
' scale and paints them with point markers and extent labels. The AddLine overloads turn doubles
' or PointF arrays into entries of MainArrayList through FormatMainArrayList, and UpdateLine and
' DeleteLine find entries by the id kept at index 5. TransformToScr computes the shared bounding
' box, scale and shift, then rebuilds MainArrayListScr and CrossPtLsScr as pixel Points with Y
' flipped against Hscr. OnPaint draws only those screen lists, so after adding lines or marked
' points a caller runs TransformToScr and then UpdateScreen.
Option Compare Text
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Drawing

Public Class frmUC_DrawRect

#Region "Public Properties"
    Public BackGroundColor As Color = Color.LightGoldenrodYellow
    Public BorderColor As Color = Color.Blue
    ''' <summary>
    ''' The border pen is twice this width; zero or less skips the border.
    ''' </summary>
    Public BorderWidth As Single = 2

    ''' <summary>
    ''' Default colours and widths that FormatMainArrayList uses when an added line gives none; the
    ''' HL pair applies to highlighted lines.
    ''' </summary>
    Public PLineColor As Color = Color.Red
    Public PlineWidth As Single = 1

    Public PLineColorHL As Color = Color.Indigo
    Public PlineWidthHL As Single = 2

    Public CrossColor As Color = Color.BlueViolet
    Public CrossSize As Single = 6
    Public CrossWidth As Single = 2
    ''' <summary>
    ''' Real-world points marked with a square whether or not they lie on a line; they reach the
    ''' screen only through TransformToScr.
    ''' </summary>
    Public CrossPtLsSelected As New List(Of PointF) 'Namelist of PtF
    ''' <summary>
    ''' Pixel positions of every square, rebuilt by TransformToScr from line indices and
    ''' CrossPtLsSelected.
    ''' </summary>
    Private CrossPtLsScr As New List(Of Point) 'Namelist of Pt

    ''' <summary>
    ''' Nothing in this class sets these from the control's size, so they must be assigned before
    ''' TransformToScr and painting.
    ''' </summary>
    Public Wscr As Integer 'Control Screen Width
    Public Hscr As Integer 'Control Screen Height
    ''' <summary>
    ''' Factors applied to X and Y before fitting, so a larger VerticalExaggeration stretches
    ''' heights relative to widths.
    ''' </summary>
    Public RealWorldExaggerateX As Double = 1
    Public VerticalExaggeration As Double = 1

    ''' <summary>
    ''' Pixel margins: entries 0 and 1 are subtracted from the width, entries 2 and 3 from the
    ''' height.
    ''' </summary>
    Public ScreenOffset() As Integer = {16, 16, 16, 16}

    Private ScreenShiftForNextTime As PointF
    Private kGlForNextTime As PointF

    Private MinX As Double
    Private MaxX As Double
    Private MinY As Double
    Private MaxY As Double

    Public TextHeight As Integer = 10
    Public TextColor As Brush = Brushes.Black

    ''' <summary>
    ''' Label texts; they hold these placeholders until the first TransformToScr replaces them with
    ''' the visible extents.
    ''' </summary>
    Protected RealXminScrBoxStr As String = "Xmin"
    Protected RealYminScrBoxStr As String = "Ymin"
    Protected RealXmaxScrBoxStr As String = "Xmax"
    Protected RealYmaxScrBoxStr As String = "Ymax"

    ''' <summary>
    ''' Each entry is an ArrayList: 0 PointF() points, 1 Color, 2 Boolean highlighted, 3 Single
    ''' width, 4 Integer() marked point indices or Nothing, 5 Integer id.
    ''' </summary>
    Private MainArrayList As New ArrayList


#End Region
    Private Sub DrawRectGraphic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Same layout as MainArrayList, but slot 0 holds screen Point() values built by
    ''' TransformToScr.
    ''' </summary>
    Private MainArrayListScr As New ArrayList

#Region "Draws"
    ''' <summary>
    ''' Paints only the screen lists, so lines added since the last TransformToScr are not drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim CrossPn = New Pen(Me.CrossColor, Me.CrossWidth)
        Dim LabelFont = New System.Drawing.Font("Serif", Me.TextHeight)
        e.Graphics.Clear(Me.BackGroundColor)

        If Me.BorderWidth > 0 Then
            ' The pen is centred on the rectangle edge at 0 and Wscr/Hscr, so only about half its
            ' width falls inside the control.
            Dim pnBorder = New Pen(Me.BorderColor, CType(Me.BorderWidth * 2, Integer))
            Dim rect = New Rectangle(0, 0, Wscr, Hscr)
            e.Graphics.DrawRectangle(pnBorder, rect)
            pnBorder.Dispose()
        End If

        If Me.MainArrayListScr IsNot Nothing Then
            For Each PLine As ArrayList In Me.MainArrayListScr
                ' Slot 1 gives the colour, slot 3 the width, and the highlighted flag in slot 2
                ' switches the line to dashes.
                Dim pn = New Pen(CType(PLine(1), Color), CType(PLine(3), Single))

                If CBool(PLine(2)) = True Then
                    pn.DashStyle = Drawing2D.DashStyle.Dash
                Else
                    pn.DashStyle = Drawing2D.DashStyle.Solid
                End If

                ' DrawLines needs at least two points, so a one-point line is skipped.
                If CType(PLine(0), Point()).Length > 1 Then e.Graphics.DrawLines(pn, CType(PLine(0), Point()))
                pn.Dispose()
            Next
        End If

        CrossPn.Width = CrossWidth
        ' The Single half is converted to Integer with rounding to even: CrossSize 6 gives 3,
        ' CrossSize 5 gives 2.
        Dim HalfCrossSize As Integer = CrossSize / 2
        If CrossPtLsScr IsNot Nothing Then
            For Each pt As Point In CrossPtLsScr
                ' With half size 3, a marker at (50,40) gives a 3 by 3 square with its corner at
                ' (47,39).
                Dim rect = New Rectangle(pt.X - HalfCrossSize, pt.Y - HalfCrossSize + 2, HalfCrossSize, HalfCrossSize)
                e.Graphics.DrawRectangle(CrossPn, rect)
            Next
        End If

        ' Labels sit at the bottom-left (both minima), bottom-right (X maximum) and top-left (Y
        ' maximum).
        e.Graphics.DrawString("x=" & RealXminScrBoxStr & " , y=" & RealYminScrBoxStr, CType(LabelFont, Font), Me.TextColor, New Point(10, Hscr - 20))
        e.Graphics.DrawString("x=" & RealXmaxScrBoxStr, CType(LabelFont, Font), Me.TextColor, New Point(Wscr - 75, Hscr - 20))
        e.Graphics.DrawString("y=" & RealYmaxScrBoxStr, CType(LabelFont, Font), Me.TextColor, New Point(10, 10))
        CrossPn.Dispose()
        LabelFont.Dispose()
    End Sub
#End Region


#Region "Update Functions"
    ''' <summary>
    ''' Refresh repaints at once through OnPaint; it does not recompute the screen coordinates.
    ''' </summary>
    Public Sub UpdateScreen()
        Me.Refresh()
    End Sub

    Public Sub UpdateLine(nPline As Integer, ptfs() As PointF)
        Dim PositionOfItemWithIndexPline As Integer
        ' Removing and inserting at the same index keeps Count unchanged, so the loop bound stays
        ' valid; TransformToScr runs once for each matching id.
        For i = 0 To Me.MainArrayList.Count - 1
            If Me.MainArrayList(i)(5) = nPline Then
                PositionOfItemWithIndexPline = i
                ' The clone keeps the entry's colour, width, flags and id, so only the point array
                ' in slot 0 is replaced.
                Dim a As ArrayList = qF_CloneArray(CType(Me.MainArrayList(PositionOfItemWithIndexPline), ArrayList))
                a.RemoveAt(0)
                a.Insert(0, ptfs)
                Me.MainArrayList.RemoveAt(PositionOfItemWithIndexPline)
                Me.MainArrayList.Insert(PositionOfItemWithIndexPline, a)
                Me.TransformToScr()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Takes a flat array of x,y pairs, converted by DblArr2PtfArr.
    ''' </summary>
    Public Sub UpdateLine(nPline As Integer, ptfs() As Double)
        Dim PositionOfItemWithIndexPline As Integer
        For i = 0 To Me.MainArrayList.Count - 1
            If Me.MainArrayList(i)(5) = nPline Then
                PositionOfItemWithIndexPline = i
                Dim a As ArrayList = qF_CloneArray(CType(Me.MainArrayList(PositionOfItemWithIndexPline), ArrayList))
                a.RemoveAt(0)
                a.Insert(0, DblArr2PtfArr(ptfs))
                Me.MainArrayList.RemoveAt(PositionOfItemWithIndexPline)
                Me.MainArrayList.Insert(PositionOfItemWithIndexPline, a)
                Me.TransformToScr()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Takes an n by 2 array with x in column 0 and y in column 1.
    ''' </summary>
    Public Sub UpdateLine(nPline As Integer, ptfs(,) As Double)
        Dim PositionOfItemWithIndexPline As Integer
        For i = 0 To Me.MainArrayList.Count - 1
            If Me.MainArrayList(i)(5) = nPline Then
                PositionOfItemWithIndexPline = i
                Dim a As ArrayList = qF_CloneArray(CType(Me.MainArrayList(PositionOfItemWithIndexPline), ArrayList))
                a.RemoveAt(0)
                a.Insert(0, solleRen_ConvertArrDbl2ArrPTs(ptfs))
                Me.MainArrayList.RemoveAt(PositionOfItemWithIndexPline)
                Me.MainArrayList.Insert(PositionOfItemWithIndexPline, a)
                Me.TransformToScr()
            End If
        Next
    End Sub
    Public Sub DeleteLine(nPline As Integer)
        Dim PositionOfItemWithIndexPline As Integer
        For i = 0 To Me.MainArrayList.Count - 1
            If Me.MainArrayList(i)(5) = nPline Then
                PositionOfItemWithIndexPline = i
                Me.MainArrayList.RemoveAt(PositionOfItemWithIndexPline)
                ' TransformToScr needs at least one line because qF_GetBBL reads the first sorted
                ' value; when none are left, the screen lists are cleared instead, which also
                ' hides the selected-point squares.
                If Me.MainArrayList.Count > 0 Then
                    Me.TransformToScr()
                Else
                    Me.MainArrayListScr.Clear()
                    Me.CrossPtLsScr.Clear()
                End If
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "Add Function"
    ''' <summary>
    ''' Adding only stores the line; the result is its position in MainArrayList. This equals its id
    ''' only while no earlier line was deleted: after adding ids 0, 1 and 2 and deleting id 0, the
    ''' next line gets id 3 but returns 2.
    ''' </summary>
    Public Function AddLine(ByVal nPline() As Double) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), Nothing, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function
    Public Function AddLine(ByVal nPline() As Double, ByVal crl As Color) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), crl, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function
    ''' <summary>
    ''' The untyped arguments are passed through as colour, highlighted flag, width and 1-based
    ''' marked point indices.
    ''' </summary>
    Public Function AddLine(ByVal nPline() As Double, ByVal obj2, ByVal obj3, ByVal obj4, ByVal obj5) As Integer
        FormatMainArrayList(DblArr2PtfArr(nPline), obj2, obj3, obj4, obj5)
        Return Me.MainArrayList.Count - 1
    End Function

    Public Function AddLine(ByVal nPline() As PointF) As Integer
        FormatMainArrayList(nPline, Nothing, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function
    Public Function AddLine(ByVal nPline() As PointF, ByVal crl As Color) As Integer
        FormatMainArrayList(nPline, crl, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function


    Public Function AddLine(ByVal nPline(,) As Double) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), Nothing, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function
    Public Function AddLine(ByVal nPline(,) As Double, ByVal crl As Color) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), crl, Nothing, Nothing, Nothing)
        Return Me.MainArrayList.Count - 1
    End Function
    Public Function AddLine(ByVal nPline(,) As Double, ByVal obj2, ByVal obj3, ByVal obj4, ByVal obj5) As Integer
        FormatMainArrayList(solleRen_ConvertArrDbl2ArrPTs(nPline), obj2, obj3, obj4, obj5)
        Return Me.MainArrayList.Count - 1
    End Function


    Public Function AddLine(ByVal nPline() As PointF, ByVal obj2, ByVal obj3, ByVal obj4, ByVal obj5) As Integer
        FormatMainArrayList(nPline, obj2, obj3, obj4, obj5)
        Return Me.MainArrayList.Count - 1
    End Function
#End Region


#Region "Transform Function"
    Public Sub TransformToScr()
        ' BB holds minX, minY, maxX, maxY of all lines; scaling them by the exaggeration factors
        ' puts the box in the same units as the scaled points.
        Dim BB() As Double = qF_GetBBL(MainArrayList)
        MinX = BB(0) * RealWorldExaggerateX
        MinY = BB(1) * VerticalExaggeration
        MaxX = BB(2) * RealWorldExaggerateX
        MaxY = BB(3) * VerticalExaggeration

        Dim ScreenShift As PointF
        Dim kG As PointF
        Dim RealWorldMinX As Double
        Dim RealWorldMinY As Double
        Dim RealWorldMaxX As Double
        Dim RealWorldMaxY As Double

        Dim kGX As Double
        ' A zero extent, such as a single point or a vertical line, uses scale 1 and so avoids
        ' dividing by zero.
        If MaxX - MinX = 0 Then
            kGX = 1
        Else
            ' The usable span is the width minus both margins minus 1, so the maximum lands on the
            ' last pixel inside the margin.
            kGX = (Wscr - ScreenOffset(0) - ScreenOffset(1) - 1) / (MaxX - MinX)
        End If

        Dim kGY As Double
        If MaxY - MinY = 0 Then
            kGY = 1
        Else
            kGY = (Hscr - ScreenOffset(2) - ScreenOffset(3) - 1) / (MaxY - MinY)
        End If

        ' The smaller scale is used for both axes to keep the drawing's proportions. Example: Wscr
        ' 200, Hscr 100, margins 16, box 0..10 by 0..5 gives kGX 16.7 and kGY 13.4, so 13.4 is
        ' chosen and the Else branch runs.
        If kGY > kGX Then
            kG = New PointF(kGX, kGX)

            ' X fills the width from the left margin; Y is centred by moving the middle of the Y
            ' range to Hscr/2, and the Y labels then cover the full control height around that
            ' middle.
            ScreenShift = New PointF(CSng(-1 * kG.X * MinX + ScreenOffset(0)), CSng(Hscr / 2 - ((MaxY - MinY) / 2 + MinY) * kG.X))

            RealWorldMinX = MinX / RealWorldExaggerateX
            RealWorldMaxX = MaxX / RealWorldExaggerateX
            RealWorldMinY = (MinY + (MaxY - MinY) / 2 - Hscr / 2 / kG.X) / VerticalExaggeration
            RealWorldMaxY = (MinY + (MaxY - MinY) / 2 + Hscr / 2 / kG.X) / VerticalExaggeration

        Else
            kG = New PointF(kGY, kGY)

            ' In the example, the X shift is 100 - 5*13.4 = 33 and the Y shift is the margin 16;
            ' the X labels span 5 ± 100/13.4, about -2.46 to 12.46.
            ScreenShift = New PointF(CSng(Wscr / 2 - ((MaxX - MinX) / 2 + MinX) * kG.X), CSng(-1 * kG.X * MinY + ScreenOffset(1)))

            RealWorldMinX = (MinX + (MaxX - MinX) / 2 - Wscr / 2 / kG.X) / RealWorldExaggerateX
            RealWorldMaxX = (MinX + (MaxX - MinX) / 2 + Wscr / 2 / kG.X) / RealWorldExaggerateX
            RealWorldMinY = MinY / VerticalExaggeration
            RealWorldMaxY = MaxY / VerticalExaggeration

        End If


        ScreenShiftForNextTime = ScreenShift
        kGlForNextTime = kG

        ScreenShift = ScreenShiftForNextTime
        kG = kGlForNextTime

        ' The labels are cut to five characters with no rounding, so -2.4626 becomes "-2.46" and
        ' 12345.6 becomes "12345".
        RealXminScrBoxStr = RealWorldMinX.ToString()
        If RealXminScrBoxStr.Length > 5 Then RealXminScrBoxStr = RealXminScrBoxStr.Substring(0, 5)
        RealYminScrBoxStr = RealWorldMinY.ToString()
        If RealYminScrBoxStr.Length > 5 Then RealYminScrBoxStr = RealYminScrBoxStr.Substring(0, 5)
        RealXmaxScrBoxStr = RealWorldMaxX.ToString()
        If RealXmaxScrBoxStr.Length > 5 Then RealXmaxScrBoxStr = RealXmaxScrBoxStr.Substring(0, 5)
        RealYmaxScrBoxStr = RealWorldMaxY.ToString()
        If RealYmaxScrBoxStr.Length > 5 Then RealYmaxScrBoxStr = RealYmaxScrBoxStr.Substring(0, 5)

        Me.MainArrayListScr.Clear()
        Me.CrossPtLsScr.Clear()
        If Me.MainArrayList IsNot Nothing Then
            For Each PLine As ArrayList In Me.MainArrayList
                ' The clone gives a separate copy of the point array. solleRen_Multiply and solleRen_Add
                ' change arrays in place, and without the copy they would overwrite the real-world
                ' points in MainArrayList.
                Dim pts2 As ArrayList = qF_CloneArray(PLine)
                ' Each point is scaled by kG, then by the exaggeration, then shifted, rounded to
                ' pixels and flipped so that y becomes Hscr - y. In the example, (10,5) becomes
                ' (167,83) and then (167,17).
                Dim pt As Point() = solleRen_ScrD(solleRen_ConvertPTF2PT(solleRen_Add(solleRen_Multiply(solleRen_Multiply(pts2(0), kG), New PointF(CSng(RealWorldExaggerateX), CSng(VerticalExaggeration))), ScreenShift)))
                pts2.RemoveAt(0)
                pts2.Insert(0, pt)
                Me.MainArrayListScr.Add(pts2)
                If pts2(4) IsNot Nothing Then
                    ' The indices in slot 4 are 1-based into the line's points; 0 or a value past
                    ' the end throws.
                    For Each i In CType(pts2(4), Integer())
                        Dim a As Point = pt(i - 1)
                        Me.CrossPtLsScr.Add(New Point(a.X, a.Y))
                    Next
                End If
            Next
        End If

        If CrossPtLsSelected IsNot Nothing Then
            For Each i In CrossPtLsSelected
                ' The single-point overloads return new values, so CrossPtLsSelected itself keeps
                ' its real-world coordinates.
                Me.CrossPtLsScr.Add(solleRen_ConvertPTF2PT(solleRen_ScrD(solleRen_ConvertPTF2PT(solleRen_Add(solleRen_Multiply(solleRen_Multiply(i, kG), New PointF(CSng(RealWorldExaggerateX), CSng(VerticalExaggeration))), ScreenShift)))))
            Next
        End If
        ScreenShiftForNextTime = ScreenShift
        kGlForNextTime = kG

        ' The square pen width is reset from CrossSize on every transform, overriding any
        ' CrossWidth set earlier; CrossSize 6 gives 3.
        Me.CrossWidth = CInt(CrossSize / 2)
    End Sub
#End Region


#Region "Mirror Y"

    ''' <summary>
    ''' ByRef, so the caller's point is flipped as well as returned.
    ''' </summary>
    Public Function solleRen_MrByY(ByRef q_pt As PointF, ByVal Height As Double) As PointF
        q_pt.Y = CSng(Height - q_pt.Y)
        Return q_pt
    End Function
    ''' <summary>
    ''' The array is changed in place and the same array is returned.
    ''' </summary>
    Public Function solleRen_MrByY(ByRef ArrPtLs() As PointF, ByVal Height As Double) As PointF()
        For Size As Integer = 0 To ArrPtLs.Length - 1
            ArrPtLs(Size).Y = CSng(Height - ArrPtLs(Size).Y)
        Next
        Return ArrPtLs
    End Function
    Public Function solleRen_MrByY(ByRef ArrPtLs() As Point, ByVal Height As Double) As Point()
        For Size As Integer = 0 To ArrPtLs.Length - 1
            ArrPtLs(Size).Y = CInt(Height - ArrPtLs(Size).Y)
        Next
        Return ArrPtLs
    End Function

    ''' <summary>
    ''' The arrays inside the list are flipped in place; assigning to Pl only rebinds the loop
    ''' variable.
    ''' </summary>
    Public Function solleRen_MrByY(ByVal LsPts As List(Of PointF()), ByVal Height As Double) As List(Of PointF())
        For Each Pl As PointF() In LsPts
            Pl = solleRen_MrByY(Pl, Height)
        Next
        Return LsPts
    End Function

    Public Function solleRen_MrByY(ByVal pt As Point, ByVal Height As Double) As Point
        pt.Y = CInt(Height - pt.Y)
        Return pt
    End Function

    Public Function solleRen_MrByY(ByVal LsPts As List(Of Point()), ByVal Height As Double) As List(Of Point())
        For Each Pl As Point() In LsPts
            Pl = solleRen_MrByY(Pl, Height)
        Next
        Return LsPts
    End Function

    ''' <summary>
    ''' The point is passed ByVal, so the caller's copy stays unflipped; flipping against Hscr turns
    ''' upward Y into the downward screen Y.
    ''' </summary>
    Public Function solleRen_ScrD(ByVal q_pt As PointF) As PointF
        Return solleRen_MrByY(q_pt, Hscr)
    End Function
    Public Function qF_ScrD(ByVal ArrPtLs As PointF) As PointF
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function
    Public Function qF_ScrD(ByVal ArrPtLs() As PointF) As PointF()
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function
    Public Function qF_ScrD(ByVal ArrPtLs As Point) As Point
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function
    ''' <summary>
    ''' The array overload flips the caller's array in place.
    ''' </summary>
    Public Function qF_ScrD(ByVal ArrPtLs() As Point) As Point()
        Return solleRen_MrByY(ArrPtLs, Hscr)
    End Function

    ''' <summary>
    ''' Slot 0 of each entry must be a PointF(); the minima and maxima of every line are sorted
    ''' together, and an empty list throws when element 0 is read.
    ''' </summary>
    Public Function qF_GetBBL(ByRef LsPts As ArrayList) As Double()
        Dim ArrayX As New ArrayList
        Dim ArrayY As New ArrayList
        For Each i As ArrayList In LsPts
            Dim bn() As Double = qF_GetBB(CType(i(0), PointF()))
            ArrayX.Add(bn(0))
            ArrayX.Add(bn(2))

            ArrayY.Add(bn(1))
            ArrayY.Add(bn(3))
        Next
        ArrayX.Sort()
        ArrayY.Sort()
        Return {CType(ArrayX(0), Double), CType(ArrayY(0), Double), CType(ArrayX(ArrayX.Count - 1), Double), CType(ArrayY(ArrayX.Count - 1), Double)}
    End Function

    Public Function qF_GetBB(ByRef LsPts As List(Of PointF())) As Double()
        Dim ArrayX As New ArrayList
        Dim ArrayY As New ArrayList
        For Each i As PointF() In LsPts
            Dim bn() As Double = qF_GetBB(i)
            ArrayX.Add(bn(0))
            ArrayX.Add(bn(2))

            ArrayY.Add(bn(1))
            ArrayY.Add(bn(3))
        Next
        ArrayX.Sort()
        ArrayY.Sort()
        Return {CType(ArrayX(0), Double), CType(ArrayY(0), Double), CType(ArrayX(ArrayX.Count - 1), Double), CType(ArrayY(ArrayX.Count - 1), Double)}
    End Function

    ''' <summary>
    ''' After sorting, the first element is the minimum and the last the maximum; both lists have
    ''' the same count, so either count finds the last element.
    ''' </summary>
    Public Function qF_GetBB(ByRef pts() As PointF) As Double()
        Dim ArrayX As New ArrayList
        Dim ArrayY As New ArrayList
        For Each pt As PointF In pts
            ArrayX.Add(pt.X)
            ArrayY.Add(pt.Y)
        Next
        ArrayX.Sort()
        ArrayY.Sort()
        Return {CType(ArrayX(0), Double), CType(ArrayY(0), Double), CType(ArrayX(ArrayX.Count - 1), Double), CType(ArrayY(ArrayX.Count - 1), Double)}
    End Function

    Public Function solleRen_ScrD(ByVal q_pt() As Point) As Point()
        Return solleRen_MrByY(q_pt, Hscr)
    End Function


#End Region


#Region "Scale & Translate Ops"
    ''' <summary>
    ''' Multiplies component by component; it serves as a scale with kG and the exaggeration pair.
    ''' </summary>
    Public Function solleRen_Multiply(ByVal q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Return New PointF(q_pt1.X * q_pt2.X, q_pt1.Y * q_pt2.Y)
    End Function
    ''' <summary>
    ''' The array overload scales the caller's array in place, which is why TransformToScr works on
    ''' a clone.
    ''' </summary>
    Public Function solleRen_Multiply(ByVal q_pt1() As PointF, ByVal q_pt2 As PointF) As PointF()
        For Size As Integer = 0 To q_pt1.Length - 1
            q_pt1(Size).X = q_pt1(Size).X * q_pt2.X
            q_pt1(Size).Y = q_pt1(Size).Y * q_pt2.Y
        Next
        Return q_pt1
    End Function


    ''' <summary>
    ''' Returns a new point even though the argument is ByRef; the array overload below shifts in
    ''' place.
    ''' </summary>
    Public Function solleRen_Add(ByRef q_pt1 As PointF, ByVal q_pt2 As PointF) As PointF
        Return New PointF(q_pt1.X + q_pt2.X, q_pt1.Y + q_pt2.Y)
    End Function
    Public Function solleRen_Add(ByRef q_pt1() As PointF, ByVal q_pt2 As PointF) As PointF()
        For size = 0 To q_pt1.Length - 1
            q_pt1(size).X = q_pt1(size).X + q_pt2.X
            q_pt1(size).Y = q_pt1(size).Y + q_pt2.Y
        Next
        Return q_pt1
    End Function

#End Region

#Region "Convert Ops"
    ''' <summary>
    ''' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Function solleRen_ConvertPTF2PT(ByVal q_pt1() As PointF) As Point()

        Dim Pts(q_pt1.Length - 1) As Point
        For size = 0 To q_pt1.Length - 1
            Pts(size) = New Point(CInt(q_pt1(size).X), CInt(q_pt1(size).Y))
        Next
        Return Pts
    End Function
    Public Function solleRen_ConvertPTF2PT(ByVal q_pt1 As PointF) As Point
        Return New Point(CInt(q_pt1.X), CInt(q_pt1.Y))
    End Function

    ''' <summary>
    ''' Each row holds x at index 0 and y at index 1; any further values are ignored.
    ''' </summary>
    Public Function solleRen_ConvertArrDbl2ArrPTs(ByRef Arrd As Double()()) As PointF()
        Dim nPts(Arrd.Length - 1) As PointF
        For i = 0 To Arrd.Length - 1
            nPts(i) = New PointF(CSng(Arrd(i)(0)), CSng(Arrd(i)(1)))
        Next
        Return nPts
    End Function

    Public Function solleRen_ConvertArrDbl2ArrPTs(ByRef Arrd As Double(,)) As PointF()
        Dim nPts(Arrd.GetLength(0) - 1) As PointF
        ' If a row cannot be read, the loop stops and the remaining points keep the default (0,0).
        Try
            For i = 0 To nPts.Length - 1
                nPts(i) = New PointF(CSng(Arrd(i, 0)), CSng(Arrd(i, 1)))
            Next

        Catch ex As Exception
        End Try
        Return nPts
    End Function
#End Region

#Region "Clone Array"
    ''' <summary>
    ''' Copies one level deep: arrays are cloned through ICloneable, so the point array is separate,
    ''' and every other item is added as the same object.
    ''' </summary>
    Public Function qF_CloneArray(ByVal List As ArrayList) As ArrayList
        Dim lst As New ArrayList(List.Count)
        For Each o As Object In List
            If TypeOf o Is ICloneable Then
                lst.Add(o.Clone())
            Else
                Dim tmp As New Object
                tmp = o
                lst.Add(tmp)
            End If
        Next
        Return lst
    End Function
#End Region

#Region "Format Main Array List"
    ''' <summary>
    ''' Only a PointF() in pts111 adds a line; anything else adds nothing. A Nothing argument falls
    ''' back to the defaults: a colour through the TypeOf test, the others through the
    ''' NullReferenceException raised by GetType.
    ''' </summary>
    Public Sub FormatMainArrayList(ByVal pts111, ByVal LColor1, ByVal Highlighted, ByVal Width, ByVal SelectedPts)
        Dim hl As Boolean = False
        Dim a As New ArrayList
        Try
            ' Only a real Boolean counts, so a string such as "True" leaves the line
            ' unhighlighted.
            If Highlighted.GetType.FullName = "System.Boolean" Then
                hl = CBool(Highlighted)
            End If
        Catch ex As Exception
            hl = False
        End Try


        If TypeOf pts111 Is PointF() Then
            a.Add(pts111)
            'Adding Color & HL
            ' The highlight colour and width are defaults only. A colour or width passed in is
            ' used as given, even for a highlighted line.
            If TypeOf LColor1 Is Color Then
                a.Add(LColor1)
            ElseIf hl Then
                a.Add(Me.PLineColorHL)
            Else
                a.Add(Me.PLineColor)
            End If
            a.Add(hl)
            'Adding Width
            Try
                ' A non-numeric width makes CSng throw as well, so it also falls back to the
                ' default width.
                Width.GetType()
                a.Add(CSng(Width))
            Catch ex As Exception
                If hl Then
                    a.Add(Me.PlineWidthHL)
                Else
                    a.Add(Me.PlineWidth)
                End If
            End Try
            Try
                ' Casting Nothing gives Nothing without an exception; any value that is not an
                ' Integer() throws, and Nothing is stored.
                a.Add(CType(SelectedPts, Integer()))
            Catch ex As Exception
                a.Add(Nothing)
            End Try

            ' The id is one more than the last entry's, starting at 0, so deleting the last line
            ' lets its id be issued again.
            If Me.MainArrayList.Count = 0 Then
                a.Add(0)
            Else
                a.Add(Me.MainArrayList(Me.MainArrayList.Count - 1)(5) + 1)
            End If
            Me.MainArrayList.Add(New ArrayList(a))
        End If
    End Sub
#End Region

    Private Sub UserControl1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    ''' <summary>
    ''' Inn holds x,y pairs in order, so its length should be even; 6 values give MaxX 2 and three
    ''' points.
    ''' </summary>
    Public Function DblArr2PtfArr(ByVal Inn As Double()) As PointF()
        Dim MaxX As Integer = Inn.Length / 2 - 1
        Dim rn(MaxX) As PointF
        For i As Integer = 0 To MaxX
            rn(i) = New PointF(CSng(Inn(i * 2)), CSng(Inn(i * 2 + 1)))
        Next
        Return rn
    End Function


#Region "Highlights Points Selected"
    ''' <summary>
    ''' Returns True whenever two elements can be read, whatever Remove found; the PointF overload
    ''' returns Remove's own result.
    ''' </summary>
    Public Function DeleteHLpoint(ByVal pt() As Double) As Boolean
        Try
            Dim ptf As New PointF(CSng(pt(0)), CSng(pt(1)))
            DeleteHLpoint(ptf)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function DeleteHLpoint(ByVal pt As PointF) As Boolean

        ' Remove matches exact PointF equality, so a point must be given with the same Single
        ' values it was added with.
        Return CrossPtLsSelected.Remove(pt)

    End Function
    ''' <summary>
    ''' Duplicates are allowed and each is drawn; added or removed points show only after the next
    ''' TransformToScr.
    ''' </summary>
    Public Function AddHLpoint(ByVal pt() As Double) As Boolean
        Try
            Dim ptf As New PointF(CSng(pt(0)), CSng(pt(1)))
            CrossPtLsSelected.Add(ptf)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AddHLpoint(ByVal pt As PointF) As Boolean
        Try
            CrossPtLsSelected.Add(pt)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
