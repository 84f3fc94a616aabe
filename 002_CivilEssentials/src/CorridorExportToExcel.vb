''' <summary>
''' Turns corridor point and link lists, which callers fill through the public list properties, into
''' a station table on a spreadsheet through one shared ceExcel object. OpenExcel creates the
''' workbook that every later write goes to, WriteHeaderValues lays out rows 1 to 13, and
''' WriteStationValues walks StationList, which CollectStationList builds from all seven lists. For
''' each station, the private writers search one or two lists for the first item at that exact
''' station whose Y is negative (left columns) or positive (right columns). They write its Y on the
''' station's first row and its Z on the second. Missing values stay blank in the stripping and
''' cross fall columns and show as "-" in the A, B1, B2, C and D columns, where A and B1 first try a
''' fallback list.
''' </summary>
Public Class CorridorExportToExcel

#Region "Properties"

    'A_EOS
    Public Property Corridor_A_EOSPtList As New List(Of CorridorPointData)
    'B2 Ditch Inside OUT
    Public Property Corridor_B2_DitchOutPtList As New List(Of CorridorPointData)
    'B1 Ditch Inside IN
    Public Property Corridor_B1_DitchInPtList As New List(Of CorridorPointData)
    'A Blvd Breakpoint
    Public Property Corridor_A_BlvdBreakPtList As New List(Of CorridorPointData)
    'C Daylight IN
    Public Property Corridor_C_DaylightCutPtList As New List(Of CorridorPointData)
    'B1 Daylight OUT
    Public Property Corridor_B1_DaylightFillPtList As New List(Of CorridorPointData)
    'Cross fall links
    Public Property CorridorXFallLinks As New List(Of CorridorLinkData)

    ''' <summary>
    ''' CollectStationList fills this with sorted, duplicate-free stations; WriteStationValues
    ''' writes one two-row block per entry, in list order.
    ''' </summary>
    Public Property StationList As New List(Of Double)

#End Region

    ''' <summary>
    ''' Shared, so every instance of this class makes its OpenExcel, header and station calls on
    ''' this one ceExcel object.
    ''' </summary>
    Public Shared oExcel As New ceExcel

    ''' <summary>
    ''' Gathers the SectionStation of every item in all seven lists, removing duplicates within each
    ''' list first and then across the combined list. For example, stations 0, 20, 20 from the EOS
    ''' list and 20, 40 from the cross fall links give 0, 20, 40. Stations are compared as exact
    ''' Double values, so 20 and 20.0000001 would become two separate rows.
    ''' </summary>
    Public Sub CollectStationList()

        'A_EOS
        Me.StationList.AddRange((From s In Me.Corridor_A_EOSPtList Select s.SectionStation).Distinct)
        'B2 Ditch Inside OUT
        Me.StationList.AddRange((From s In Me.Corridor_B2_DitchOutPtList Select s.SectionStation).Distinct)
        'B1 Ditch Inside IN
        Me.StationList.AddRange((From s In Me.Corridor_B1_DitchInPtList Select s.SectionStation).Distinct)
        'A Blvd Breakpoint
        Me.StationList.AddRange((From s In Me.Corridor_A_BlvdBreakPtList Select s.SectionStation).Distinct)
        'C Daylight IN
        Me.StationList.AddRange((From s In Me.Corridor_C_DaylightCutPtList Select s.SectionStation).Distinct)
        'B1 Daylight OUT
        Me.StationList.AddRange((From s In Me.Corridor_B1_DaylightFillPtList Select s.SectionStation).Distinct)
        'Cross fall links
        Me.StationList.AddRange((From s In Me.CorridorXFallLinks Select s.SectionStation).Distinct)

        ' Sorting here makes the sheet list stations top to bottom in increasing order, and
        ' Distinct drops stations found in several lists. The result replaces the list filled
        ' above, so a repeated call yields the same stations again.
        Me.StationList = (From s In Me.StationList Order By s).Distinct().ToList()

    End Sub

    ''' <summary>
    ''' Creates the workbook through the shared ceExcel object; every Write method below addresses
    ''' cells through that same object.
    ''' </summary>
    Public Sub OpenExcel(excelFileName As String)

        oExcel.ExcelCreateNew(excelFileName)

    End Sub

    ''' <summary>
    ''' Lays out rows 1 to 13: a title across columns 1 to 17, a sheet title across 2 to 16,
    ''' labelled underlined fields in rows 5 to 7, and a three-row column header. The header's
    ''' blocks (1, 2–5, 6–11, 12–17) are the same ones WriteStationValues outlines below the data,
    ''' so column numbers here must stay in step with those hard-coded in each private writer.
    ''' </summary>
    Public Sub WriteHeaderValues()

        ' Columns 2 to 17 share one narrow width; column 1, which holds the station text, is not
        ' in this range.
        oExcel.ExcelColumnWidth(2, 17, 6.25)
        oExcel.ExcelWriteString(1, 1, "THE REGIONAL MUNICIPALITY OF NORTHVALE  -  WORKS DEPARTMENT")
        ' Throughout this class, ExcelMergeCells is called with first row, last row, first column,
        ' last column, so this merges row 1 across columns 1 to 17.
        oExcel.ExcelMergeCells(1, 1, 1, 17, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)

        oExcel.ExcelWriteString(3, 2, "SHOULDER, STRIPPING, SLOPE, & DITCH SHEET")
        oExcel.ExcelMergeCells(3, 3, 2, 16, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)

        oExcel.ExcelWriteString(5, 1, "REGIONAL RD. No.")
        oExcel.ExcelWriteString(6, 1, "AREA MUNIC.")
        oExcel.ExcelWriteString(7, 1, "CONTRACT No.")
        ' Each label in column 1 gets an underlined, left-aligned merged cell in columns 4 to 5 on
        ' its own row.
        oExcel.ExcelMergeCells(5, 5, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelMergeCells(6, 6, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelMergeCells(7, 7, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)

        oExcel.ExcelWriteString(5, 7, "LOCATION")
        oExcel.ExcelWriteString(6, 7, "PREPARED BY")
        oExcel.ExcelWriteString(7, 7, "CHECKED BY")
        ' LOCATION gets a longer field (columns 9 to 17) than PREPARED BY and CHECKED BY (10 to
        ' 12), which leaves columns 14 to 17 on rows 6 and 7 for the DATE labels and their fields.
        oExcel.ExcelMergeCells(5, 5, 9, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelMergeCells(6, 6, 10, 12, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelMergeCells(7, 7, 10, 12, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)

        oExcel.ExcelWriteString(6, 14, "DATE")
        oExcel.ExcelWriteString(7, 14, "DATE")
        oExcel.ExcelMergeCells(6, 6, 15, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelMergeCells(7, 7, 15, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left, ceExcel.ExcelMergeCellVAlignment.None)

        oExcel.ExcelWriteString(11, 1, "STATION")
        ' STATION spans all three header rows in column 1, above the station text written in
        ' column 1 from row 14 down.
        oExcel.ExcelMergeCells(11, 13, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.Center)

        ' Row 12 splits stripping into Cut (columns 2–3) and Fill (4–5), and row 13 splits each
        ' into Lt and Rt; WriteCutLt/Rt and WriteFillLt/Rt write to exactly these columns.
        oExcel.ExcelWriteString(12, 2, "Cut")
        oExcel.ExcelMergeCells(12, 12, 2, 3, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 4, "Fill")
        oExcel.ExcelMergeCells(12, 12, 4, 5, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(13, 2, "Lt")
        oExcel.ExcelMergeCells(13, 13, 2, 2, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(13, 3, "Rt")
        oExcel.ExcelMergeCells(13, 13, 3, 3, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(13, 4, "Lt")
        oExcel.ExcelMergeCells(13, 13, 4, 4, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(13, 5, "Rt")
        oExcel.ExcelMergeCells(13, 13, 5, 5, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(11, 2, "STRIPPING")
        oExcel.ExcelMergeCells(11, 11, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        ' After the single-cell merges, the whole stripping block (rows 11 to 13, columns 2 to 5)
        ' gets a heavy outline.
        oExcel.ExcelBorders(11, 13, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)


        ' In the left block, each sub-column is merged over rows 12 and 13, under the group title
        ' Left on row 11 across columns 6 to 11. Chr(10) is a line feed, putting Blvd. and Xfall
        ' on two lines in one cell.
        oExcel.ExcelMergeCells(12, 13, 6, 6, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 6, "Blvd." + Chr(10) + "Xfall")
        oExcel.ExcelWriteString(12, 7, "A")
        oExcel.ExcelMergeCells(12, 13, 7, 7, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 8, "B1")
        oExcel.ExcelMergeCells(12, 13, 8, 8, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 9, "B2")
        oExcel.ExcelMergeCells(12, 13, 9, 9, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 10, "C")
        oExcel.ExcelMergeCells(12, 13, 10, 10, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 11, "D")
        oExcel.ExcelMergeCells(12, 13, 11, 11, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(11, 6, "Left")
        oExcel.ExcelMergeCells(11, 11, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelBorders(11, 13, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)


        ' The right block mirrors the left one six columns further on (12–17) in the same
        ' sub-column order, so each Rt writer uses its Lt column plus six.
        oExcel.ExcelMergeCells(12, 13, 12, 12, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 12, "Blvd." + Chr(10) + "Xfall")
        oExcel.ExcelWriteString(12, 13, "A")
        oExcel.ExcelMergeCells(12, 13, 13, 13, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 14, "B1")
        oExcel.ExcelMergeCells(12, 13, 14, 14, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 15, "B2")
        oExcel.ExcelMergeCells(12, 13, 15, 15, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 16, "C")
        oExcel.ExcelMergeCells(12, 13, 16, 16, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(12, 17, "D")
        oExcel.ExcelMergeCells(12, 13, 17, 17, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelWriteString(11, 12, "Right")
        oExcel.ExcelMergeCells(11, 11, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelBorders(11, 13, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)

    End Sub

    ''' <summary>
    ''' Writes one two-row block per StationList entry, starting at row 14 just below the header;
    ''' the first row holds the station and the Y values or slopes, and the second row the Z values.
    ''' With stations 0 and 20, rows 14–15 hold station 0 and rows 16–17 hold station 20, and the
    ''' loop ends with currentRow at 18.
    ''' </summary>
    Public Sub WriteStationValues()

        Dim currentRow As Integer

        currentRow = 14
        For Each sectionStation In Me.StationList
            ' The custom format puts a literal + before the last three whole digits: 1234.5
            ' becomes 1+234.50 and 12.3 becomes 0+012.30.
            oExcel.ExcelWriteString(currentRow, 1, sectionStation.ToString("0+000.00"))
            ' Outlines the station cell over both rows of its block, since the station text sits
            ' only on the first row.
            oExcel.ExcelBorders(currentRow, currentRow + 1, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)

            'Cut, Rt
            WriteCutRt(sectionStation, currentRow)
            ' Each writer touches only its own columns, so calling Rt before Lt here does not
            ' change what ends up on the sheet.
            WriteCutLt(sectionStation, currentRow)

            'Fill, Rt
            WriteFillRt(sectionStation, currentRow)
            WriteFillLt(sectionStation, currentRow)

            'Blvd Xfall, Rt
            WriteBlvdXFallRt(sectionStation, currentRow)
            WriteBlvdXFallLt(sectionStation, currentRow)

            'A, Lt
            Write_A_Lt(sectionStation, currentRow)
            Write_A_Rt(sectionStation, currentRow)

            'B1, Lt
            Write_B1_Lt(sectionStation, currentRow)
            Write_B1_Rt(sectionStation, currentRow)

            'B2, Lt
            Write_B2_Lt(sectionStation, currentRow)
            Write_B2_Rt(sectionStation, currentRow)

            'C, Lt
            Write_C_Lt(sectionStation, currentRow)
            Write_C_Rt(sectionStation, currentRow)

            'D, Lt
            Write_D_Lt(sectionStation, currentRow)
            Write_D_Rt(sectionStation, currentRow)

            ' Each station uses two rows, Y above Z, so the next block starts two rows down.
            currentRow = currentRow + 2

        Next

        ' currentRow - 1 is the last row written, the Z row of the final station; with no
        ' stations, currentRow is still 14, so these ranges run from row 14 to row 13.
        oExcel.ExcelBordersInterior(14, currentRow - 1, 1, 17, ceExcel.ExcelMergeCellBorderType.InteriorMedium, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)

        ' Heavy outlines come after the interior lines, around the same four column blocks as the
        ' header (1, 2–5, 6–11, 12–17), so the data area continues the header's boxes.
        oExcel.ExcelBorders(14, currentRow - 1, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelBorders(14, currentRow - 1, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelBorders(14, currentRow - 1, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)
        oExcel.ExcelBorders(14, currentRow - 1, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.None)


    End Sub

    ''' <summary>
    ''' Stripping Cut Lt, column 2: takes the daylight cut point at this exact station with negative
    ''' Y. When several match, FirstOrDefault keeps the first in list order. A point with Y exactly
    ''' 0 matches neither this nor WriteCutRt. With no match, both rows stay empty, unlike
    ''' Write_C_Lt, which reads the same list and writes "-".
    ''' </summary>
    Private Sub WriteCutLt(sectionStation As Double, currentRow As Integer)

        'Cut, Lt
        Dim cutPt = (From d In Me.Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not cutPt Is Nothing Then
            ' Y goes on the station's first row and Z on the second, with two decimals; for
            ' example, -7.456 becomes -7.46.
            oExcel.ExcelWriteString(currentRow, 2, cutPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 2, cutPt.PointLocationSOE.Z.ToString("0.00"))
        End If

    End Sub

    ''' <summary>
    ''' Same lookup as WriteCutLt, but for positive Y, written to column 3.
    ''' </summary>
    Private Sub WriteCutRt(sectionStation As Double, currentRow As Integer)

        'Cut, Rt
        Dim cutPt = (From d In Me.Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not cutPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 3, cutPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 3, cutPt.PointLocationSOE.Z.ToString("0.00"))
        End If

    End Sub

    ''' <summary>
    ''' Fill Lt, column 4, from the daylight fill list with negative Y; the same point also appears
    ''' in column 8 through Write_B1_Lt when no inside ditch point exists there.
    ''' </summary>
    Private Sub WriteFillLt(sectionStation As Double, currentRow As Integer)

        'Fill, Lt
        Dim fillPt = (From d In Me.Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not fillPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 4, fillPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 4, fillPt.PointLocationSOE.Z.ToString("0.00"))
        End If

    End Sub

    ''' <summary>
    ''' Right-side counterpart of WriteFillLt, for positive Y, in column 5.
    ''' </summary>
    Private Sub WriteFillRt(sectionStation As Double, currentRow As Integer)

        'Fill, Rt
        Dim fillPt = (From d In Me.Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not fillPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 5, fillPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 5, fillPt.PointLocationSOE.Z.ToString("0.00"))
        End If

    End Sub

    ''' <summary>
    ''' Picks the side of a cross fall link by the Y of its first point, LinkPointsSOE(0), not of
    ''' any later point. It writes only LinkSlope, on the station's first row in column 6, and
    ''' leaves the second row empty. The percent format multiplies by 100, so a slope of -0.02 shows
    ''' as -2.00%. With no link, the cell gets neither a value nor a dash.
    ''' </summary>
    Private Sub WriteBlvdXFallLt(sectionStation As Double, currentRow As Integer)

        'Blvd Xfall, Lt
        Dim xFall = (From d In Me.CorridorXFallLinks Where d.SectionStation = sectionStation And d.LinkPointsSOE(0).Y < 0).FirstOrDefault
        If Not xFall Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 6, xFall.LinkSlope.ToString("0.00%"))
        End If

    End Sub

    ''' <summary>
    ''' Column 7 prefers the boulevard break point; only when none lies on the left at this station
    ''' does it fall back to Write_A_EOS_Lt.
    ''' </summary>
    Private Sub Write_A_Lt(sectionStation As Double, currentRow As Integer)

        'A, Lt
        Dim blvdBreakPt = (From d In Me.Corridor_A_BlvdBreakPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not blvdBreakPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 7, blvdBreakPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 7, blvdBreakPt.PointLocationSOE.Z.ToString("0.00"))
        Else
            Write_A_EOS_Lt(sectionStation, currentRow)
        End If

    End Sub

    ''' <summary>
    ''' Runs only as the fallback of Write_A_Lt and writes to the same column 7 cells.
    ''' </summary>
    Private Sub Write_A_EOS_Lt(sectionStation As Double, currentRow As Integer)

        'A EOS, Lt
        Dim eosPt = (From d In Me.Corridor_A_EOSPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not eosPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 7, eosPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 7, eosPt.PointLocationSOE.Z.ToString("0.00"))
        Else
            ' With neither a break point nor an edge point, the dash fills both rows, so column 7
            ' always receives something for each station.
            oExcel.ExcelWriteString(currentRow, 7, "-")
            oExcel.ExcelWriteString(currentRow + 1, 7, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 8 prefers the inside ditch point, falls back to the daylight fill point, and then to
    ''' "-". Both lookups run before the choice, and the ditch point wins when both exist.
    ''' </summary>
    Private Sub Write_B1_Lt(sectionStation As Double, currentRow As Integer)

        'B1, Lt
        Dim ditchIn = (From d In Me.Corridor_B1_DitchInPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        Dim dayLightFill = (From d In Me.Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not ditchIn Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 8, ditchIn.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 8, ditchIn.PointLocationSOE.Z.ToString("0.00"))
        ElseIf Not dayLightFill Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 8, dayLightFill.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 8, dayLightFill.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 8, "-")
            oExcel.ExcelWriteString(currentRow + 1, 8, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 9 comes from the outside ditch list alone, with no fallback list before the dash.
    ''' </summary>
    Private Sub Write_B2_Lt(sectionStation As Double, currentRow As Integer)

        'B2, Lt
        Dim ditchOut = (From d In Me.Corridor_B2_DitchOutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not ditchOut Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 9, ditchOut.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 9, ditchOut.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 9, "-")
            oExcel.ExcelWriteString(currentRow + 1, 9, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 10 reads the same daylight cut list as WriteCutLt, so when a point exists, the two
    ''' columns show equal values; here a missing point gives "-" instead of blanks.
    ''' </summary>
    Private Sub Write_C_Lt(sectionStation As Double, currentRow As Integer)

        'Cut Lt
        Dim cutPtLt = (From d In Me.Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0).FirstOrDefault
        If Not cutPtLt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 10, cutPtLt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 10, cutPtLt.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 10, "-")
            oExcel.ExcelWriteString(currentRow + 1, 10, "-")
        End If

    End Sub

    ''' <summary>
    ''' No list feeds column D: both rows of column 11 always get "-", whatever the station.
    ''' </summary>
    Private Sub Write_D_Lt(sectionStation As Double, currentRow As Integer)

        'D Lt
        oExcel.ExcelWriteString(currentRow, 11, "-")
        oExcel.ExcelWriteString(currentRow + 1, 11, "-")

    End Sub

    ''' <summary>
    ''' Right-side version of WriteBlvdXFallLt for column 12, choosing links whose first point has
    ''' positive Y; a link whose first point has Y of 0 lands in neither column.
    ''' </summary>
    Private Sub WriteBlvdXFallRt(sectionStation As Double, currentRow As Integer)

        'Blvd Xfall, Rt
        Dim xFall = (From d In Me.CorridorXFallLinks Where d.SectionStation = sectionStation And d.LinkPointsSOE(0).Y > 0).FirstOrDefault
        If Not xFall Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 12, xFall.LinkSlope.ToString("0.00%"))
        End If

    End Sub

    ''' <summary>
    ''' Mirrors Write_A_Lt in column 13 for positive Y, falling back to Write_A_EOS_Rt.
    ''' </summary>
    Private Sub Write_A_Rt(sectionStation As Double, currentRow As Integer)

        'A, Rt
        Dim blvdBreakPt = (From d In Me.Corridor_A_BlvdBreakPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not blvdBreakPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 13, blvdBreakPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 13, blvdBreakPt.PointLocationSOE.Z.ToString("0.00"))
        Else
            Write_A_EOS_Rt(sectionStation, currentRow)
        End If

    End Sub

    ''' <summary>
    ''' Fallback of Write_A_Rt; it writes "-" to both rows of column 13 when no edge point lies on
    ''' the right at this station.
    ''' </summary>
    Private Sub Write_A_EOS_Rt(sectionStation As Double, currentRow As Integer)

        'A EOS, Rt
        Dim eosPt = (From d In Me.Corridor_A_EOSPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not eosPt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 13, eosPt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 13, eosPt.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 13, "-")
            oExcel.ExcelWriteString(currentRow + 1, 13, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 14, with the same priority as Write_B1_Lt: inside ditch first, then daylight fill,
    ''' then "-".
    ''' </summary>
    Private Sub Write_B1_Rt(sectionStation As Double, currentRow As Integer)

        'B1, Rt
        Dim ditchIn = (From d In Me.Corridor_B1_DitchInPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        Dim dayLightFill = (From d In Me.Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not ditchIn Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 14, ditchIn.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 14, ditchIn.PointLocationSOE.Z.ToString("0.00"))
        ElseIf Not dayLightFill Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 14, dayLightFill.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 14, dayLightFill.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 14, "-")
            oExcel.ExcelWriteString(currentRow + 1, 14, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 15 comes from the outside ditch list for positive Y, otherwise "-".
    ''' </summary>
    Private Sub Write_B2_Rt(sectionStation As Double, currentRow As Integer)

        'B2, Rt
        Dim ditchOut = (From d In Me.Corridor_B2_DitchOutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not ditchOut Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 15, ditchOut.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 15, ditchOut.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 15, "-")
            oExcel.ExcelWriteString(currentRow + 1, 15, "-")
        End If

    End Sub

    ''' <summary>
    ''' Column 16 shares the daylight cut list with WriteCutRt in column 3, but writes "-" where
    ''' that method leaves blanks.
    ''' </summary>
    Private Sub Write_C_Rt(sectionStation As Double, currentRow As Integer)

        'Cut Rt
        Dim cutPtRt = (From d In Me.Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0).FirstOrDefault
        If Not cutPtRt Is Nothing Then
            oExcel.ExcelWriteString(currentRow, 16, cutPtRt.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 16, cutPtRt.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 16, "-")
            oExcel.ExcelWriteString(currentRow + 1, 16, "-")
        End If

    End Sub

    ''' <summary>
    ''' Like Write_D_Lt, column 17 always receives "-" on both rows of each station.
    ''' </summary>
    Private Sub Write_D_Rt(sectionStation As Double, currentRow As Integer)

        'D Rt
        oExcel.ExcelWriteString(currentRow, 17, "-")
        oExcel.ExcelWriteString(currentRow + 1, 17, "-")

    End Sub

End Class
