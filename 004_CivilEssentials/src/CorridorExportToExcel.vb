''' <summary>
''' Builds a spreadsheet of corridor cross-section values with one station per pair of rows, drawn
''' from point and link lists that a caller fills through the public properties. The caller fills
''' the lists, calls CollectStationList to build the sorted station set, then OpenExcel so the
''' shared oExcel workbook exists, and then WriteHeaderValues and WriteStationValues.
''' WriteStationValues walks the stations and passes each station and its first row to the private
''' Write methods. Each of those takes the first point whose station matches exactly and whose Y
''' offset has the wanted sign (negative for Lt, positive for Rt), then writes Y on the first row
''' and Z on the second. All output goes through the single Shared oExcel object, so every instance
''' writes into the same workbook.
''' </summary>
Public Class CorridorExportToExcel

    ''' <summary>
    ''' The point lists start empty and are only read by the Write methods. Each setter replaces the
    ''' list reference outright, so a caller can hand over its own list instead of filling this one.
    ''' </summary>
    Dim _Corridor_A_EOSPtList As New List(Of CorridorPointData)
    Public Property Corridor_A_EOSPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_A_EOSPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_A_EOSPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by the B2 writers, which fill column 9 on the left and column 15 on the right.
    ''' </summary>
    Dim _Corridor_B2_DitchOutPtList As New List(Of CorridorPointData)
    Public Property Corridor_B2_DitchOutPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_B2_DitchOutPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_B2_DitchOutPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Tried first by the B1 writers (columns 8 and 14), before they fall back to the daylight fill
    ''' list.
    ''' </summary>
    Dim _Corridor_B1_DitchInPtList As New List(Of CorridorPointData)
    Public Property Corridor_B1_DitchInPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_B1_DitchInPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_B1_DitchInPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Tried first for column A (7 left, 13 right). When no point matches, the A_EOS list is used.
    ''' </summary>
    Dim _Corridor_A_BlvdBreakPtList As New List(Of CorridorPointData)
    Public Property Corridor_A_BlvdBreakPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_A_BlvdBreakPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_A_BlvdBreakPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Feeds two places: the Cut columns (2 and 3), and column C (10 and 16), which shows the same
    ''' Y and Z again.
    ''' </summary>
    Dim _Corridor_C_DaylightCutPtList As New List(Of CorridorPointData)
    Public Property Corridor_C_DaylightCutPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_C_DaylightCutPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_C_DaylightCutPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the Fill columns (4 and 5), and also serves as the B1 fallback when no ditch-in point
    ''' matches.
    ''' </summary>
    Dim _Corridor_B1_DaylightFillPtList As New List(Of CorridorPointData)
    Public Property Corridor_B1_DaylightFillPtList() As List(Of CorridorPointData)
        Get
            Return _Corridor_B1_DaylightFillPtList
        End Get
        Set(ByVal value As List(Of CorridorPointData))
            _Corridor_B1_DaylightFillPtList = value
        End Set
    End Property

    ''' <summary>
    ''' Links are sorted to a side by the Y of their first link point, and their LinkSlope is
    ''' written as a percentage.
    ''' </summary>
    Dim _CorridorXFallLinks As New List(Of CorridorLinkData)
    Public Property CorridorXFallLinks() As List(Of CorridorLinkData)
        Get
            Return _CorridorXFallLinks
        End Get
        Set(ByVal value As List(Of CorridorLinkData))
            _CorridorXFallLinks = value
        End Set
    End Property

    ''' <summary>
    ''' Stations that drive the row layout. CollectStationList builds this list, and
    ''' WriteStationValues writes one two-row block per entry in list order.
    ''' </summary>
    Dim _StationList As New List(Of Double)
    Public Property StationList() As List(Of Double)
        Get
            Return _StationList
        End Get
        Set(ByVal value As List(Of Double))
            _StationList = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor does nothing, because every list already starts empty from its field
    ''' initializer.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Gathers every station that appears in any of the seven lists. The results are appended to
    ''' whatever StationList already holds, so calling it again adds no duplicates, but stations
    ''' from lists cleared since the last call stay in.
    ''' </summary>
    Public Sub CollectStationList()
        ' Distinct here only removes repeats within one list. Repeats across lists are removed by
        ' the final step.
        StationList.AddRange(Corridor_A_EOSPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(Corridor_B2_DitchOutPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(Corridor_B1_DitchInPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(Corridor_A_BlvdBreakPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(Corridor_C_DaylightCutPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(Corridor_B1_DaylightFillPtList.Select(Function(s) s.SectionStation).Distinct())
        StationList.AddRange(CorridorXFallLinks.Select(Function(s) s.SectionStation).Distinct())
        ' Sorts ascending and then removes duplicates, and Distinct keeps first-occurrence order,
        ' so the result stays sorted. Comparison is exact Double equality, so 100.0 and
        ' 100.0000001 become two separate rows.
        StationList = StationList.Select(Function(s) s).OrderBy(Function(s) s).Distinct.ToList
    End Sub

    ''' <summary>
    ''' Must run before any write call, because every writer goes through oExcel.
    ''' </summary>
    Public Sub OpenExcel(ByVal excelFileName As String)
        oExcel.ExcelCreateNew(excelFileName)
    End Sub

    ''' <summary>
    ''' Shared, so all instances and all calls share one workbook; opening a new file affects every
    ''' user of the class.
    ''' </summary>
    Public Shared oExcel As New ceExcel
    ''' <summary>
    ''' Lays out the fixed title and column headers in rows 1 to 13 across 17 columns. Judging by
    ''' the writes that come just before them, the merge and border calls take first row, last row,
    ''' first column, last column.
    ''' </summary>
    Public Sub WriteHeaderValues()
        ' Sets the width of columns 2 through 17; column 1, the station column, keeps its default
        ' width.
        oExcel.ExcelColumnWidth(2, 17, 6.25)
        oExcel.ExcelWriteString(1, 1, "THE REGIONAL MUNICIPALITY OF DRATEVO  -  WORKS DEPARTMENT")
        ' Merges the title across all 17 data columns so it spans the full sheet width.
        oExcel.ExcelMergeCells(1, 1, 1, 17, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(3, 2, "SHOULDER, STRIPPING, SLOPE, & DITCH SHEET")
        oExcel.ExcelMergeCells(3, 3, 2, 16, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(5, 1, "REGIONAL RD. No.")
        oExcel.ExcelWriteString(6, 1, "AREA MUNIC.")
        oExcel.ExcelWriteString(7, 1, "CONTRACT No.")
        ' These underlined merged blanks sit beside the labels and hold no value; they are left
        ' empty for entry on the printed sheet.
        oExcel.ExcelMergeCells(5, 5, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelMergeCells(6, 6, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelMergeCells(7, 7, 4, 5, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelWriteString(5, 7, "LOCATION")
        oExcel.ExcelWriteString(6, 7, "PREPARED BY")
        oExcel.ExcelWriteString(7, 7, "CHECKED BY")
        oExcel.ExcelMergeCells(5, 5, 9, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelMergeCells(6, 6, 10, 12, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelMergeCells(7, 7, 10, 12, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelWriteString(6, 14, "DATE")
        oExcel.ExcelWriteString(7, 14, "DATE")
        oExcel.ExcelMergeCells(6, 6, 15, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)
        oExcel.ExcelMergeCells(7, 7, 15, 17, ceExcel.ExcelMergeCellBorderType.Underline, ceExcel.ExcelMergeCellHAlignment.Left)

        ' Station header is merged down rows 11 to 13 so it lines up with the two header rows
        ' beside it. Data starts at row 14.
        oExcel.ExcelWriteString(11, 1, "STATION")
        oExcel.ExcelMergeCells(11, 13, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center, ceExcel.ExcelMergeCellVAlignment.Center)
        ' The stripping group uses columns 2 to 5: Cut on 2 and 3, Fill on 4 and 5, each split
        ' into Lt and Rt on row 13.
        oExcel.ExcelWriteString(12, 2, "Cut")
        oExcel.ExcelMergeCells(12, 12, 2, 3, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 4, "Fill")
        oExcel.ExcelMergeCells(12, 12, 4, 5, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(13, 2, "Lt")
        oExcel.ExcelMergeCells(13, 13, 2, 2, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(13, 3, "Rt")
        oExcel.ExcelMergeCells(13, 13, 3, 3, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(13, 4, "Lt")
        oExcel.ExcelMergeCells(13, 13, 4, 4, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(13, 5, "Rt")
        oExcel.ExcelMergeCells(13, 13, 5, 5, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)

        oExcel.ExcelWriteString(11, 2, "STRIPPING")
        oExcel.ExcelMergeCells(11, 11, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        ' Merging only framed row 11, so this call draws the heavy frame around the whole
        ' three-row stripping header block.
        oExcel.ExcelBorders(11, 13, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        ' The left group uses columns 6 to 11: cross-fall in 6, then A, B1, B2, C, D in 7 to 11.
        ' Each label is merged down rows 12 and 13.
        oExcel.ExcelMergeCells(12, 13, 6, 6, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        ' vbLf puts a line break inside the cell, so the label shows on two lines.
        oExcel.ExcelWriteString(12, 6, "Blvd." + vbLf + "Xfall")
        oExcel.ExcelWriteString(12, 7, "A")
        oExcel.ExcelMergeCells(12, 13, 7, 7, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 8, "B1")
        oExcel.ExcelMergeCells(12, 13, 8, 8, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 9, "B2")
        oExcel.ExcelMergeCells(12, 13, 9, 9, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 10, "C")
        oExcel.ExcelMergeCells(12, 13, 10, 10, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 11, "D")
        oExcel.ExcelMergeCells(12, 13, 11, 11, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)


        ' Written after its sub-headers, but it only fills row 11, so the order does not overwrite
        ' anything.
        oExcel.ExcelWriteString(11, 6, "Left")
        oExcel.ExcelMergeCells(11, 11, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(11, 13, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        ' The right group mirrors the left, shifted six columns: cross-fall in 12, then A to D in
        ' 13 to 17.
        oExcel.ExcelMergeCells(12, 13, 12, 12, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 12, "Blvd." + vbLf + "Xfall")
        oExcel.ExcelWriteString(12, 13, "A")
        oExcel.ExcelMergeCells(12, 13, 13, 13, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 14, "B1")
        oExcel.ExcelMergeCells(12, 13, 14, 14, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 15, "B2")
        oExcel.ExcelMergeCells(12, 13, 15, 15, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 16, "C")
        oExcel.ExcelMergeCells(12, 13, 16, 16, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelWriteString(12, 17, "D")
        oExcel.ExcelMergeCells(12, 13, 17, 17, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)

        oExcel.ExcelWriteString(11, 12, "Right")
        oExcel.ExcelMergeCells(11, 11, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(11, 13, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
    End Sub

    ''' <summary>
    ''' Writes one two-row block per station, Y offsets on the first row and Z values on the second,
    ''' then draws the grid that matches the header groups.
    ''' </summary>
    Public Sub WriteStationValues()
        ' Row 14 is the first row below the header block that WriteHeaderValues leaves in rows 11
        ' to 13.
        Dim currentRow As Integer = 14
        For Each ss As Double In StationList
            ' The custom format puts a literal plus sign before the last three integer digits. For
            ' example 1234.5 becomes "1+234.50", and 45.2 becomes "0+045.20".
            oExcel.ExcelWriteString(currentRow, 1, ss.ToString("0+000.00"))
            ' Frames the station cell over both rows of its block.
            oExcel.ExcelBorders(currentRow, currentRow + 1, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundMedium, ceExcel.ExcelMergeCellHAlignment.Center)

            ' Each writer targets its own column, so the call order does not change the result.
            WriteCutRt(ss, currentRow)
            WriteCutLt(ss, currentRow)
            WriteFillRt(ss, currentRow)
            WriteFillLt(ss, currentRow)
            WriteBlvdXFallRt(ss, currentRow)
            WriteBlvdXFallLt(ss, currentRow)


            Write_A_Lt(ss, currentRow)
            Write_A_Rt(ss, currentRow)
            Write_B1_Lt(ss, currentRow)
            Write_B1_Rt(ss, currentRow)
            Write_B2_Lt(ss, currentRow)
            Write_B2_Rt(ss, currentRow)
            Write_C_Lt(ss, currentRow)
            Write_C_Rt(ss, currentRow)
            Write_D_Lt(ss, currentRow)
            Write_D_Rt(ss, currentRow)

            ' Each station takes two rows. Three stations fill rows 14 to 19 and leave currentRow
            ' at 20.
            currentRow += 2
        Next
        ' currentRow - 1 is the last row written. The interior grid goes first, then heavy frames
        ' around the station column and the three groups, matching the header frames.
        oExcel.ExcelBordersInterior(14, currentRow - 1, 1, 17, ceExcel.ExcelMergeCellBorderType.InteriorMedium, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(14, currentRow - 1, 1, 1, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(14, currentRow - 1, 2, 5, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(14, currentRow - 1, 6, 11, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)
        oExcel.ExcelBorders(14, currentRow - 1, 12, 17, ceExcel.ExcelMergeCellBorderType.AroundHeavy, ceExcel.ExcelMergeCellHAlignment.Center)


    End Sub

    ''' <summary>
    ''' Writes nothing when no point matches, so the cells stay blank instead of showing "-" as the
    ''' A to C columns do.
    ''' </summary>
    Private Sub WriteCutLt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        ' Y below zero selects the left side. A point with Y exactly 0 matches neither side, and
        ' only the first match is used if several share the station.
        Dim CorridorData = (From d In Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 2, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 2, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        End If
    End Sub

    ''' <summary>
    ''' Right-side counterpart, using column 3 and Y above zero.
    ''' </summary>
    Private Sub WriteCutRt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 3, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 3, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        End If
    End Sub

    ''' <summary>
    ''' Fill on the left, in column 4, taken from the daylight fill list; it also stays blank when
    ''' nothing matches.
    ''' </summary>
    Private Sub WriteFillLt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 4, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 4, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        End If
    End Sub
    ''' <summary>
    ''' Right-side fill in column 5.
    ''' </summary>
    Private Sub WriteFillRt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 5, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 5, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        End If
    End Sub
    ''' <summary>
    ''' Writes only the first row of the block. The "0.00%" format multiplies by 100, so a slope of
    ''' 0.02 shows as "2.00%" and -0.025 shows as "-2.50%".
    ''' </summary>
    Private Sub WriteBlvdXFallLt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        ' The side is decided only by the Y of the link's first point.
        Dim CorridorData = (From d In CorridorXFallLinks Where d.SectionStation = sectionStation And d.LinkPointsSOE(0).Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 6, CorridorData.LinkSlope.ToString("0.00%"))
        End If
    End Sub
    ''' <summary>
    ''' Column A on the left uses the boulevard break point when one exists. Otherwise it falls back
    ''' to Write_A_EOS_Lt, which writes the same column.
    ''' </summary>
    Private Sub Write_A_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_A_BlvdBreakPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 7, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 7, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            Write_A_EOS_Lt(sectionStation, currentRow)
        End If
    End Sub
    ''' <summary>
    ''' Second choice for column 7. When this list has no match either, both rows get "-".
    ''' </summary>
    Private Sub Write_A_EOS_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_A_EOSPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 7, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 7, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 7, "-")
            oExcel.ExcelWriteString(currentRow + 1, 7, "-")
        End If
    End Sub

    ''' <summary>
    ''' Both queries run every time, even when the ditch-in point is found. The ditch-in point wins,
    ''' the daylight fill point is second, and "-" is written when neither matches.
    ''' </summary>
    Private Sub Write_B1_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B1_DitchInPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        Dim CorridorDataTw = (From d In Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 8, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 8, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        ElseIf CorridorDataTw IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 8, CorridorDataTw.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 8, CorridorDataTw.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 8, "-")
            oExcel.ExcelWriteString(currentRow + 1, 8, "-")
        End If
    End Sub
    ''' <summary>
    ''' Column 9 has no fallback list; a missing ditch-out point gives "-".
    ''' </summary>
    Private Sub Write_B2_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B2_DitchOutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 9, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 9, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 9, "-")
            oExcel.ExcelWriteString(currentRow + 1, 9, "-")
        End If
    End Sub
    ''' <summary>
    ''' Reads the same cut list as WriteCutLt, so column 10 repeats column 2. The difference is that
    ''' column 10 shows "-" when nothing matches, where column 2 stays blank.
    ''' </summary>
    Private Sub Write_C_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y < 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 10, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 10, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 10, "-")
            oExcel.ExcelWriteString(currentRow + 1, 10, "-")
        End If
    End Sub
    ''' <summary>
    ''' Column D has no data source, so every station gets "-" on both rows.
    ''' </summary>
    Private Sub Write_D_Lt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        oExcel.ExcelWriteString(currentRow, 11, "-")
        oExcel.ExcelWriteString(currentRow + 1, 11, "-")
    End Sub


    ''' <summary>
    ''' Right-side cross-fall slope in column 12, chosen by a first link point with Y above zero.
    ''' </summary>
    Private Sub WriteBlvdXFallRt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In CorridorXFallLinks Where d.SectionStation = sectionStation And d.LinkPointsSOE(0).Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 12, CorridorData.LinkSlope.ToString("0.00%"))
        End If
    End Sub
    ''' <summary>
    ''' Right-side A in column 13, with the same fallback to the A_EOS list as the left side.
    ''' </summary>
    Private Sub Write_A_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_A_BlvdBreakPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 13, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 13, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            Write_A_EOS_Rt(sectionStation, currentRow)
        End If
    End Sub

    ''' <summary>
    ''' Second choice for column 13, writing "-" on both rows when no right-side point matches.
    ''' </summary>
    Private Sub Write_A_EOS_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_A_EOSPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 13, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 13, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 13, "-")
            oExcel.ExcelWriteString(currentRow + 1, 13, "-")
        End If
    End Sub

    ''' <summary>
    ''' Right-side B1 in column 14, using the same ditch-in, then daylight fill, then "-" order as
    ''' the left side.
    ''' </summary>
    Private Sub Write_B1_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B1_DitchInPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        Dim CorridorDataTw = (From d In Corridor_B1_DaylightFillPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 14, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 14, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        ElseIf CorridorDataTw IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 14, CorridorDataTw.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 14, CorridorDataTw.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 14, "-")
            oExcel.ExcelWriteString(currentRow + 1, 14, "-")
        End If
    End Sub
    ''' <summary>
    ''' Right-side B2 in column 15.
    ''' </summary>
    Private Sub Write_B2_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_B2_DitchOutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 15, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 15, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 15, "-")
            oExcel.ExcelWriteString(currentRow + 1, 15, "-")
        End If
    End Sub
    ''' <summary>
    ''' Right-side C in column 16, repeating the values of Cut Rt in column 3.
    ''' </summary>
    Private Sub Write_C_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        Dim CorridorData = (From d In Corridor_C_DaylightCutPtList Where d.SectionStation = sectionStation And d.PointLocationSOE.Y > 0 Select d).FirstOrDefault
        If CorridorData IsNot Nothing Then
            oExcel.ExcelWriteString(currentRow, 16, CorridorData.PointLocationSOE.Y.ToString("0.00"))
            oExcel.ExcelWriteString(currentRow + 1, 16, CorridorData.PointLocationSOE.Z.ToString("0.00"))
        Else
            oExcel.ExcelWriteString(currentRow, 16, "-")
            oExcel.ExcelWriteString(currentRow + 1, 16, "-")
        End If
    End Sub
    ''' <summary>
    ''' Right-side D in column 17, always "-".
    ''' </summary>
    Private Sub Write_D_Rt(ByVal sectionStation As Double, ByVal currentRow As Integer)
        oExcel.ExcelWriteString(currentRow, 17, "-")
        oExcel.ExcelWriteString(currentRow + 1, 17, "-")
    End Sub


End Class
