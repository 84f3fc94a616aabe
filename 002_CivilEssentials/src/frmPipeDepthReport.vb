' Builds a cover-depth report for selected pipe network pipes. The form gathers the pipes, a
' surface, an output file and label options, then walks each pipe at a fixed spacing and measures
' how far the surface lies above the pipe's top or invert at each point. Every sample that lands
' on the surface goes to the nested PipeDepthReportDataClass. That class bins sampled length into
' equal-width depth columns, per pipe name and per size/material pair, and collects each pipe's
' end structures. It then writes four CSV sections into one file: WriteData creates or overwrites
' the file and the other three writers append to it. Average-depth and minimum-cover labels are
' drawn inside one transaction that commits only after the whole file has been written.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.Civil.ApplicationServices
Imports System.Runtime.InteropServices
Public Class frmPipeDepthReport
    '===========================================================================
    Private Class PipeDepthReportDataClass
        ''' <summary>
        ''' One row per distinct pipe name in the detail section. The text fields go into the CSV
        ''' exactly as stored, while MinDepth and MaxDepth stay numeric until they are written.
        ''' </summary>
        Private Structure PipeListStructure
            Dim Name As String
            Dim PipeSize As String
            Dim FromMH As String
            Dim ToMH As String
            Dim Length As String
            Dim Material As String
            Dim DepthAverage As String
            Dim MinDepth As Double
            Dim MaxDepth As Double
        End Structure
        ''' <summary>
        ''' Key of one pipe summary row; there is one row per distinct pair of size text and
        ''' material.
        ''' </summary>
        Private Structure PipeSummaryTableStructure
            Dim PipeSize As String
            Dim Material As String
        End Structure
        ''' <summary>
        ''' One depth bin. For pipes, Number accumulates sampled length (SamplingDistance per
        ''' sample); for structures it counts one per structure. Every row of a column holds the
        ''' same StartRange and EndRange, and the writers read row 0 for the column headers.
        ''' </summary>
        Private Structure ResultListStructure
            Dim StartRange As Double
            Dim EndRange As Double
            Dim Number As Double
        End Structure
        ''' <summary>
        ''' Key and running totals of one structure summary row. TotalVerticalDepth is the sum of
        ''' Depth over every structure counted into the row.
        ''' </summary>
        Private Structure StructureSummaryTableStructure
            Dim StructureSize As String
            Dim Description As String
            Dim CoverType As String
            Dim TotalVerticalDepth As Double
            Dim StructureCount As Integer
        End Structure

        ''' <summary>
        ''' Rows 0 to LastRowUsed of NameList are in use, and CountList uses the same row numbers,
        ''' so row r of both describes the same pipe.
        ''' </summary>
        Private NameList() As PipeListStructure
        ''' <summary>
        ''' CountList and PipeSummaryCountList always have the same number of columns with the same
        ''' ranges, because FindColumnIndex widens both together.
        ''' </summary>
        Private CountList(,) As ResultListStructure
        Private LastRowUsed As Integer
        ''' <summary>
        ''' Highest column index present in both pipe count arrays; it starts at 0 because column 0
        ''' exists from construction.
        ''' </summary>
        Private MaxColumnIndex As Integer
        Private PipeSummaryTable() As PipeSummaryTableStructure
        Private PipeSummaryCountList(,) As ResultListStructure
        Private PipeSummaryLastRowUsed As Integer
        Private PipeSummaryMaxColumnIndex As Integer

        ''' <summary>
        ''' The structure summary keeps its own depth columns, which grow separately from the pipe
        ''' columns as structure depths are binned.
        ''' </summary>
        Private StructureSummaryTable() As StructureSummaryTableStructure
        Private StructureSummaryCountList(,) As ResultListStructure
        Private StructureSummaryLastRowUsed As Integer
        Private StructureSummaryMaxColumnIndex As Integer

        ''' <summary>
        ''' Row capacity minus one, fixed for the object's life. Adding more distinct pipe names or
        ''' size/material pairs than the capacity raises IndexOutOfRangeException.
        ''' </summary>
        Private MaxRowIndex As Integer
        Private ReportIncrement As Double
        ''' <summary>
        ''' Length that each depth sample stands for; it is added to a bin once per sample.
        ''' </summary>
        Private SamplingDistance As Double
        ''' <summary>
        ''' Holds one ceStructure per pipe end, so a structure shared by two pipes appears twice
        ''' until RemoveDuplicateManHole runs.
        ''' </summary>
        Private ManHoles As Collection
        ''' <summary>
        ''' Capacity is fixed by MaxNumberPipes and every depth column is ReportIncrement wide.
        ''' Example: 3 pipes and an increment of 0.5 give pipe rows 0..2 and structure rows 0..5,
        ''' each starting with a single column covering 0 to 0.5.
        ''' </summary>
        Public Sub New(ByVal MyReportIncrement As Double, SampleDistance As Double, MaxNumberPipes As Integer)
            Me.ReportIncrement = MyReportIncrement
            Me.SamplingDistance = SampleDistance
            ' -1 means no row has been counted yet. Column 0 exists from the start with the range
            ' 0 to ReportIncrement.
            LastRowUsed = -1
            MaxColumnIndex = 0
            PipeSummaryLastRowUsed = -1
            PipeSummaryMaxColumnIndex = -1

            MaxRowIndex = MaxNumberPipes - 1
            ReDim NameList(MaxRowIndex)
            ReDim CountList(MaxRowIndex, 0)
            ReDim PipeSummaryTable(MaxRowIndex)
            ReDim PipeSummaryCountList(MaxRowIndex, 0)

            ' Structure arrays get two rows per pipe, because each pipe can contribute a start and
            ' an end structure. An upper bound of 2*MaxRowIndex+1 equals 2N-1, which gives 2N
            ' rows.
            ReDim StructureSummaryTable(MaxRowIndex * 2 + 1)
            ReDim StructureSummaryCountList(MaxRowIndex * 2 + 1, 0)
            StructureSummaryLastRowUsed = -1
            For RowIndex As Integer = 0 To MaxRowIndex
                CountList(RowIndex, 0).StartRange = 0
                CountList(RowIndex, 0).EndRange = ReportIncrement
                CountList(RowIndex, 0).Number = 0
                PipeSummaryCountList(RowIndex, 0).StartRange = 0
                PipeSummaryCountList(RowIndex, 0).EndRange = ReportIncrement
                PipeSummaryCountList(RowIndex, 0).Number = 0
            Next RowIndex
            For RowIndex As Integer = 0 To MaxRowIndex * 2 + 1
                StructureSummaryCountList(RowIndex, 0).StartRange = 0
                StructureSummaryCountList(RowIndex, 0).EndRange = ReportIncrement
                StructureSummaryCountList(RowIndex, 0).Number = 0
            Next RowIndex
            ManHoles = New Collection
        End Sub

#Region "Pipe Buildup data"
        ''' <summary>
        ''' Registers a pipe's descriptive fields and its summary key. Call it before AddData for
        ''' the same name so the detail row carries size, structures and material. A name that is
        ''' already listed keeps the data from its first call.
        ''' </summary>
        Public Sub AddPipeData(ByVal Name As String, ByVal PipeSize As String, ByVal FromMH As String, ByVal ToMH As String, ByVal Material As String, ByVal Length As String)
            Dim NameRowIndex As Integer
            Dim RowIndex As Integer

            'build list of pipe segments
            NameRowIndex = -1
            ' The scan covers every used row and keeps the last match; names are unique, so at
            ' most one row can match.
            For RowIndex = 0 To LastRowUsed
                If NameList(RowIndex).Name = Name Then NameRowIndex = RowIndex
            Next RowIndex
            'Are we adding a new row for this this name
            If NameRowIndex = -1 Then
                'yes
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = Name

                NameList(LastRowUsed).PipeSize = PipeSize
                NameList(LastRowUsed).Material = Material
                NameList(LastRowUsed).FromMH = FromMH
                NameList(LastRowUsed).ToMH = ToMH
                NameList(LastRowUsed).Length = Length

                NameRowIndex = LastRowUsed
            End If
            'build "summation" table by pipe size and Material
            NameRowIndex = -1
            For RowIndex = 0 To PipeSummaryLastRowUsed
                If PipeSummaryTable(RowIndex).PipeSize = PipeSize And PipeSummaryTable(RowIndex).Material = Material Then
                    NameRowIndex = RowIndex
                End If
            Next RowIndex
            ' A size/material pair not seen before opens a new summary row; its counts are filled
            ' in later by AddData.
            If NameRowIndex = -1 Then
                'yes
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1
                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material
                NameRowIndex = PipeSummaryLastRowUsed
            End If
        End Sub

        ''' <summary>
        ''' Stores a pipe's per-run statistics once its sampling is finished. A name with no row is
        ''' ignored without error.
        ''' </summary>
        Public Sub UpdatePipeStatistics(ByVal Name As String, ByVal DepthAverage As String, ByVal MinimumDepth As Double, ByVal MaximumDepth As Double)
            Dim NameRowIndex As Integer
            Dim RowIndex As Integer
            NameRowIndex = -1
            For RowIndex = 0 To LastRowUsed
                If NameList(RowIndex).Name = Name Then NameRowIndex = RowIndex
            Next RowIndex
            If NameRowIndex <> -1 Then
                NameList(NameRowIndex).DepthAverage = DepthAverage
                NameList(NameRowIndex).MinDepth = MinimumDepth
                NameList(NameRowIndex).MaxDepth = MaximumDepth
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Add data from a "run" to the count array
        ''' </summary>
        ''' <param name="Name">Count the current value into the column for this name</param>
        ''' <param name="Depth">Current value</param>
        ''' <remarks></remarks>
        Public Sub AddData(ByVal Name As String, ByVal PipeSize As String, ByVal Material As String, ByVal Depth As Double)

            Dim ColumnIndex As Integer
            Dim RowIndex As Integer
            'find column index for this value

            ColumnIndex = FindColumnIndex(Depth)
            ' The column is found first because FindColumnIndex may widen both count arrays, and
            ' the row lookups below then index into the widened arrays.
            RowIndex = FindRowIndex(Name)
            ' SamplingDistance is added instead of 1, so each cell holds the length of pipe whose
            ' depth fell in that range. Example: a sampling distance of 2.0 and 7 samples between
            ' 1.0 and 1.5 give 14.
            CountList(RowIndex, ColumnIndex).Number = CountList(RowIndex, ColumnIndex).Number + SamplingDistance
            ' The same column of the size/material row is incremented, so each summary cell is the
            ' sum of the detail cells of every pipe sharing that size and material.
            RowIndex = FindSummaryRowIndex(PipeSize, Material)
            PipeSummaryCountList(RowIndex, ColumnIndex).Number = PipeSummaryCountList(RowIndex, ColumnIndex).Number + SamplingDistance
        End Sub
        ''' <summary>
        ''' Find which column index should contain the count for the current data value
        ''' </summary>
        ''' <param name="TargetValue">Data Value to be located</param>
        ''' <returns>Column index for this data value</returns>
        ''' <remarks>If this data value is outside the range of the count array then expand the count array to include it</remarks>
        Private Function FindColumnIndex(ByVal TargetValue As Double) As Integer

            Dim ColumnIndex As Integer
            Dim StartRange As Double
            Dim EndRange As Double
            Dim RowIndex As Integer
            ' Walks right from column 0 while the value is above the current column's end,
            ' creating columns as needed. Example with increment 0.5 and depth 1.2: 1.2 > 0.5
            ' creates 0.5–1.0, 1.2 > 1.0 creates 1.0–1.5, and 1.2 ≤ 1.5 stops, so the result is
            ' column 2.
            ColumnIndex = 0
            StartRange = CountList(0, 0).StartRange
            EndRange = CountList(0, 0).EndRange
            ' Upper bounds are inclusive: a depth of exactly 0.5 stays in column 0 (0–0.5). Zero
            ' and negative depths also land in column 0.
            While TargetValue > EndRange
                ColumnIndex = ColumnIndex + 1
                ' A new column is needed only when the walk passes the last existing one. It is
                ' appended at the right, and its range continues from the previous column's end.
                If ColumnIndex > MaxColumnIndex Then
                    ' Column growth stops at 50 columns, indexes 0 to 49.
                    If ColumnIndex < 50 Then
                        ' ReDim Preserve can change only the last dimension, which is why depth
                        ' columns form the second dimension of these arrays.
                        ReDim Preserve CountList(MaxRowIndex, ColumnIndex)
                        ReDim Preserve PipeSummaryCountList(MaxRowIndex, ColumnIndex)
                        MaxColumnIndex = ColumnIndex
                        For RowIndex = 0 To MaxRowIndex
                            CountList(RowIndex, MaxColumnIndex).StartRange = EndRange
                            CountList(RowIndex, MaxColumnIndex).EndRange = EndRange + ReportIncrement
                            CountList(RowIndex, MaxColumnIndex).Number = 0

                            PipeSummaryCountList(RowIndex, MaxColumnIndex).StartRange = EndRange
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).EndRange = EndRange + ReportIncrement
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).Number = 0
                        Next
                    Else
                        ' At the cap, the walk steps back to the last column and stretches its end
                        ' to the target so the loop condition fails. Example with increment 0.5:
                        ' column 49 covers 24.5–25.0, and a depth of 30 widens it to 24.5–30.0. A
                        ' deeper value later widens it again.
                        ColumnIndex = ColumnIndex - 1
                        CountList(MaxRowIndex, ColumnIndex).EndRange = TargetValue
                        PipeSummaryCountList(MaxRowIndex, ColumnIndex).EndRange = TargetValue
                        For RowIndex = 0 To MaxRowIndex
                            CountList(RowIndex, MaxColumnIndex).EndRange = TargetValue
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).EndRange = TargetValue
                        Next
                    End If
                End If
                ' The range is re-read from row 0 of the column just reached, which may be newly
                ' created or stretched.
                StartRange = CountList(0, ColumnIndex).StartRange
                EndRange = CountList(0, ColumnIndex).EndRange
            End While
            FindColumnIndex = ColumnIndex
        End Function
        ''' <summary>
        ''' Find the row to place the count for the current data value
        ''' </summary>
        ''' <param name="TargetName">Data Value to be located</param>
        ''' <returns>Row index for this data value</returns>
        ''' <remarks>If this data value is not already on the list then add this single item to the list</remarks>
        Private Function FindRowIndex(ByVal TargetName As String) As Integer

            Dim NameRowIndex As Integer
            Dim RowIndex As Integer

            'build list of pipe segments
            NameRowIndex = -1
            ' Same name lookup as in AddPipeData. In this form AddPipeData always runs first for a
            ' pipe, so the row is normally found. Otherwise a row is added with empty descriptive
            ' text.
            For RowIndex = 0 To LastRowUsed
                If NameList(RowIndex).Name = TargetName Then NameRowIndex = RowIndex
            Next RowIndex
            'Are we adding a new row for this this name
            If NameRowIndex = -1 Then
                'yes
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = TargetName
                NameList(LastRowUsed).PipeSize = ""
                NameList(LastRowUsed).FromMH = ""
                NameList(LastRowUsed).ToMH = ""
                NameList(LastRowUsed).Length = ""
                NameRowIndex = LastRowUsed
            End If
            FindRowIndex = NameRowIndex
        End Function
        ''' <summary>
        ''' Find the summary row to place the count for the current data value
        ''' </summary>
        ''' <param name="PipeSize">Pipe size to be located</param>
        ''' <param name="Material">Pipe material to be located</param>
        ''' <returns>Row index for this data value</returns>
        ''' <remarks>If this data value is not already on the list then add this single item to the list</remarks>
        Private Function FindSummaryRowIndex(ByVal PipeSize As String, ByVal Material As String) As Integer

            Dim PipeSizeRowIndex As Integer
            Dim RowIndex As Integer

            'build list of pipe segments
            PipeSizeRowIndex = -1
            ' Both size and material must match. A new pair gets its own row, so the same size in
            ' two materials produces two rows.
            For RowIndex = 0 To PipeSummaryLastRowUsed
                If PipeSummaryTable(RowIndex).PipeSize = PipeSize And PipeSummaryTable(RowIndex).Material = Material Then PipeSizeRowIndex = RowIndex
            Next RowIndex
            'Are we adding a new row for this this name
            If PipeSizeRowIndex = -1 Then
                'yes
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1
                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material
                PipeSizeRowIndex = PipeSummaryLastRowUsed
            End If
            FindSummaryRowIndex = PipeSizeRowIndex
        End Function
        ''' <summary>
        ''' Write the current count array out to a CSV file
        ''' </summary>
        ''' <param name="Filename">Output File name</param>
        ''' <remarks>Only the rows and columns used are written.  Unused rows and columns are not included in the file</remarks>
        Public Sub WriteData(ByVal Filename As String)

            Dim MyStreamWriter As System.IO.StreamWriter
            Dim ErrorMsg As System.IO.IOException
            Dim ColumnIndex As Integer
            Dim RowIndex As Integer
            Dim FirstColumn As Integer
            Dim LenTotal As Double

            LenTotal = 0
            FirstColumn = -1
            ' FirstColumn becomes the lowest column with a nonzero count in any row, and empty
            ' leading columns are left out of the file. Example: with increment 0.5 and every
            ' depth between 1.2 and 2.8, columns 0 and 1 are skipped and the first header is
            ' 1.000-1.500. With no counts at all, output starts at column 0.
            For ColumnIndex = 0 To MaxColumnIndex
                For RowIndex = 0 To LastRowUsed
                    If CountList(RowIndex, ColumnIndex).Number <> 0 And FirstColumn = -1 Then FirstColumn = ColumnIndex
                Next
            Next
            If FirstColumn = -1 Then FirstColumn = 0
            Try
                ' Without the append flag the writer creates or overwrites the file, so this
                ' writer must run before the three appending ones. When the file cannot be opened,
                ' a message is shown and the IOException is rethrown to the caller.
                MyStreamWriter = New System.IO.StreamWriter(Filename)
            Catch ErrorMsg
                MsgBox("The report file could not be created." & vbCrLf & vbCrLf & ErrorMsg.Message)
                Throw
            End Try
            ' Header layout: five text columns, one column per depth range, then Average, Length,
            ' Min Depth and Max Depth.
            MyStreamWriter.Write("Pipe Name,Pipe Size,From MH,To MH,Material")
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = FirstColumn To MaxColumnIndex
                    ' Range labels come from row 0, formatted to three decimals, for example
                    ' 0.500-1.000.
                    MyStreamWriter.Write("," & Format(CountList(0, ColumnIndex).StartRange, "0.000") & "-" & Format(CountList(0, ColumnIndex).EndRange, "0.000"))
                Next
            End If
            MyStreamWriter.WriteLine(",Average, Length, Min Depth, Max Depth")

            For RowIndex = 0 To LastRowUsed
                MyStreamWriter.Write(NameList(RowIndex).Name & "," & NameList(RowIndex).PipeSize & "," & NameList(RowIndex).FromMH & "," & NameList(RowIndex).ToMH & "," & NameList(RowIndex).Material)
                If MaxColumnIndex >= 0 Then
                    For ColumnIndex = FirstColumn To MaxColumnIndex
                        ' Each cell is the sampled length of this pipe within the column's depth
                        ' range.
                        MyStreamWriter.Write("," & CountList(RowIndex, ColumnIndex).Number.ToString)
                    Next
                End If
                MyStreamWriter.WriteLine("," & NameList(RowIndex).DepthAverage & "," & NameList(RowIndex).Length & "," & NameList(RowIndex).MinDepth.ToStringOnePlace & "," & NameList(RowIndex).MaxDepth.ToStringOnePlace)
                LenTotal = LenTotal + NameList(RowIndex).Length.ToDouble
            Next RowIndex
            ' The comma count lines the total up with the data columns. With 3 range columns,
            ' 4+3+1 = 8 commas come before "Total:", which puts it in field 8 (Average), and the
            ' sum lands in field 9 (Length).
            MyStreamWriter.Write(",,,,")
            For ColumnIndex = FirstColumn To MaxColumnIndex
                MyStreamWriter.Write(",")
            Next
            MyStreamWriter.Write(",Total:,")
            MyStreamWriter.WriteLine(LenTotal.ToString)
            ' Closing the writer flushes it and releases the file before the next writer reopens
            ' it for appending.
            MyStreamWriter.Close()
        End Sub
        ''' <summary>
        ''' Write the current count array out to a CSV file
        ''' </summary>
        ''' <param name="Filename">Output File name</param>
        ''' <remarks>Only the rows and columns used are written.  Unused rows and columns are not included in the file</remarks>
        Public Sub WriteSummaryData(ByVal Filename As String)

            Dim MyStreamWriter As System.IO.StreamWriter
            Dim ErrorMsg As System.IO.IOException
            Dim ColumnIndex As Integer
            Dim RowIndex As Integer
            Dim FirstColumn As Integer
            Dim RowTotal As Double
            Dim GrandTotal As Double

            GrandTotal = 0
            FirstColumn = -1
            ' Every summary cell is a sum of detail cells in the same column, so the first nonzero
            ' column found here matches the one used in WriteData.
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = 0 To MaxColumnIndex
                    For RowIndex = 0 To PipeSummaryLastRowUsed
                        If PipeSummaryCountList(RowIndex, ColumnIndex).Number <> 0 And FirstColumn = -1 Then FirstColumn = ColumnIndex
                    Next
                Next
            End If
            If FirstColumn = -1 Then FirstColumn = 0
            Try
                ' Opens in append mode so this section follows the earlier ones. If it cannot be
                ' opened, this section is skipped without any message.
                MyStreamWriter = New System.IO.StreamWriter(Filename, True)
            Catch ErrorMsg
                Exit Sub
            End Try
            ' Two blank lines separate this section from the previous one in the same file.
            MyStreamWriter.WriteLine("")
            MyStreamWriter.WriteLine("")
            MyStreamWriter.Write("Pipe Size,Material")
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = FirstColumn To MaxColumnIndex
                    MyStreamWriter.Write("," & Format(PipeSummaryCountList(0, ColumnIndex).StartRange, "0.000") & "-" & Format(PipeSummaryCountList(0, ColumnIndex).EndRange, "0.000"))
                Next
            End If
            MyStreamWriter.Write(",Total")
            MyStreamWriter.WriteLine(" ")


            ' The row total adds only the shown columns, but skipped leading columns are all zero,
            ' so it still equals the full sampled length for that size and material.
            For RowIndex = 0 To PipeSummaryLastRowUsed
                RowTotal = 0
                'pipe size & material columns
                MyStreamWriter.Write(PipeSummaryTable(RowIndex).PipeSize & "," & PipeSummaryTable(RowIndex).Material)
                If MaxColumnIndex >= 0 Then
                    For ColumnIndex = FirstColumn To MaxColumnIndex   'write out the break down fro each column
                        MyStreamWriter.Write("," & PipeSummaryCountList(RowIndex, ColumnIndex).Number.ToString)
                        RowTotal = RowTotal + PipeSummaryCountList(RowIndex, ColumnIndex).Number
                    Next
                End If
                MyStreamWriter.Write("," & RowTotal.ToString)    'write out the row total
                MyStreamWriter.WriteLine(" ")

                GrandTotal = GrandTotal + RowTotal
            Next RowIndex
            ' One comma plus one per range column puts "Total:" in the last range column and the
            ' grand total under the Total header.
            MyStreamWriter.Write(",")
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = FirstColumn To MaxColumnIndex
                    MyStreamWriter.Write(",")
                Next
            End If
            MyStreamWriter.WriteLine("Total:," & GrandTotal.ToString)
            MyStreamWriter.WriteLine(" ")
            MyStreamWriter.Close()
        End Sub
        ''' <summary>
        ''' Copies the start and end structure data of one pipe item into ManHoles. It runs once per
        ''' processed item, so a structure joining two pipes is added twice and later collapsed by
        ''' RemoveDuplicateManHole.
        ''' </summary>
        Public Sub ProcessStructure(CurrentPipe As PipeImportExportItem, MinD As Double)
            Dim NewMH As ceStructure
            Try
                If CurrentPipe.StartStructure IsNot Nothing Then
                    NewMH = New ceStructure
                    NewMH.Name = CurrentPipe.StartStructure.Name
                    NewMH.StructureSize = CurrentPipe.StartStructure.StructureInnerDiameterOrWidth
                    NewMH.RimElevation = CurrentPipe.StartStructure.RimElevation
                    NewMH.SumpElevation = CurrentPipe.StartStructure.SumpElevation
                    ' Line breaks are removed from the description so each structure stays on one
                    ' CSV line.
                    NewMH.Description = FilterCRLF(CurrentPipe.StartStructure.Description)
                    ' The cover type comes from the structure's user-defined property named
                    ' "Cover".
                    NewMH.CoverType = CurrentPipe.StartStructure.GetUdpProperty("Cover")
                    ManHoles.Add(NewMH)
                End If
                ' If reading the start structure succeeded and the end structure then raises
                ' InvalidCastException, the start structure stays in ManHoles.
                If CurrentPipe.EndStructure IsNot Nothing Then
                    NewMH = New ceStructure
                    NewMH.Name = CurrentPipe.EndStructure.Name
                    NewMH.StructureSize = CurrentPipe.EndStructure.StructureInnerDiameterOrWidth
                    NewMH.RimElevation = CurrentPipe.EndStructure.RimElevation
                    NewMH.SumpElevation = CurrentPipe.EndStructure.SumpElevation
                    NewMH.Description = FilterCRLF(CurrentPipe.EndStructure.Description)
                    NewMH.CoverType = CurrentPipe.EndStructure.GetUdpProperty("Cover")
                    ManHoles.Add(NewMH)
                End If
            Catch ex As InvalidCastException
                'not a regular structure ... most likely a wall structure type
            End Try
        End Sub
        ''' <summary>
        ''' Strips line breaks only when the text contains a CR LF pair; it then removes every CR
        ''' and every LF separately. Example: "Precast\r\nType A" becomes "PrecastType A", while
        ''' text holding only a lone LF is returned unchanged.
        ''' </summary>
        Private Function FilterCRLF(ByVal inparm As String) As String
            If inparm.Contains(vbCrLf) Then
                Dim tmp As String
                tmp = inparm.Replace(vbCr, "")
                tmp = tmp.Replace(vbLf, "")
                Return tmp
            Else
                Return inparm
            End If
        End Function
        ''' <summary>
        ''' Adds every entry of ManHoles to the structure summary, so calling it twice doubles every
        ''' count and depth total. PipeDepthReport calls WriteStructureData first, so its duplicate
        ''' removal has already run when this summary is built.
        ''' </summary>
        Private Sub BuildStructureSummaryData()
            Dim ColumnIndex As Integer
            Dim RowIndex As Integer
            For Each CurrentMH As ceStructure In ManHoles
                ' A row key is size text, description and cover type; structures that differ in
                ' any of the three go to separate rows.
                RowIndex = FindSummaryStructureRowIndex(CurrentMH.StructureSize.ToString, CurrentMH.Description, CurrentMH.CoverType)
                ColumnIndex = FindStructureColumnIndex(CurrentMH.Depth)
                ' Structures add 1 per structure to their depth bin, unlike pipes, which add
                ' sampled length.
                StructureSummaryCountList(RowIndex, ColumnIndex).Number = StructureSummaryCountList(RowIndex, ColumnIndex).Number + 1
                StructureSummaryTable(RowIndex).TotalVerticalDepth = StructureSummaryTable(RowIndex).TotalVerticalDepth + CurrentMH.Depth
                StructureSummaryTable(RowIndex).StructureCount = StructureSummaryTable(RowIndex).StructureCount + 1
            Next
        End Sub

        ''' <summary>
        ''' Same walk and 50-column cap as FindColumnIndex, applied to the structure depth columns.
        ''' Example with increment 1.0 and a structure depth of 2.3: columns 1–2 and 2–3 are
        ''' created, and the result is column 2.
        ''' </summary>
        Private Function FindStructureColumnIndex(ByVal TargetValue As Double) As Integer

            Dim ColumnIndex As Integer
            Dim StartRange As Double
            Dim EndRange As Double
            Dim RowIndex As Integer
            ColumnIndex = 0
            StartRange = StructureSummaryCountList(0, 0).StartRange
            EndRange = StructureSummaryCountList(0, 0).EndRange
            While TargetValue > EndRange
                ColumnIndex = ColumnIndex + 1
                If ColumnIndex > StructureSummaryMaxColumnIndex Then
                    If ColumnIndex < 50 Then
                        ReDim Preserve StructureSummaryCountList(MaxRowIndex * 2 + 1, ColumnIndex)
                        StructureSummaryMaxColumnIndex = ColumnIndex
                        For RowIndex = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).StartRange = EndRange
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).EndRange = EndRange + ReportIncrement
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).Number = 0
                        Next
                    Else
                        ColumnIndex = ColumnIndex - 1
                        For RowIndex = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).EndRange = TargetValue
                        Next
                    End If
                End If
                StartRange = StructureSummaryCountList(0, ColumnIndex).StartRange
                EndRange = StructureSummaryCountList(0, ColumnIndex).EndRange
            End While
            FindStructureColumnIndex = ColumnIndex
        End Function
        ''' <summary>
        ''' All three key fields must match. A new row starts with zero count and zero total depth
        ''' before the caller adds to them.
        ''' </summary>
        Private Function FindSummaryStructureRowIndex(ByVal StructureSize As String, ByVal Description As String, ByVal CoverType As String) As Integer

            Dim StructureSizeRowIndex As Integer
            Dim RowIndex As Integer

            'build list of pipe segments
            StructureSizeRowIndex = -1
            For RowIndex = 0 To StructureSummaryLastRowUsed
                If StructureSummaryTable(RowIndex).StructureSize = StructureSize And _
                        StructureSummaryTable(RowIndex).Description = Description And _
                        StructureSummaryTable(RowIndex).CoverType = CoverType Then StructureSizeRowIndex = RowIndex
            Next RowIndex
            'Are we adding a new row for this this name
            If StructureSizeRowIndex = -1 Then
                'yes
                StructureSummaryLastRowUsed = StructureSummaryLastRowUsed + 1
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureSize = StructureSize
                StructureSummaryTable(StructureSummaryLastRowUsed).Description = Description
                StructureSummaryTable(StructureSummaryLastRowUsed).CoverType = CoverType
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureCount = 0
                StructureSummaryTable(StructureSummaryLastRowUsed).TotalVerticalDepth = 0
                StructureSizeRowIndex = StructureSummaryLastRowUsed
            End If
            FindSummaryStructureRowIndex = StructureSizeRowIndex
        End Function
        ''' <summary>
        ''' Lists each structure with its elevations and depth, followed by a total-depth line.
        ''' Duplicates are collapsed first, so each structure name appears once.
        ''' </summary>
        Public Sub WriteStructureData(ByVal Filename As String)

            Dim MyStreamWriter As System.IO.StreamWriter
            Dim ErrorMsg As System.IO.IOException
            Dim TotalDepth As Double
            Dim CurrentStructSize As Double

            ' Rewrites ManHoles in place; the structure summary written afterwards relies on this
            ' reduced list.
            RemoveDuplicateManHole()
            TotalDepth = 0


            Try
                MyStreamWriter = New System.IO.StreamWriter(Filename, True)
            Catch ErrorMsg
                Exit Sub
            End Try
            MyStreamWriter.WriteLine("")
            MyStreamWriter.WriteLine("Structure Name,Description, Structure Size,Rim Elevation,Sump Elevaton,Depth")

            For Each CurrentStructure As ceStructure In ManHoles
                CurrentStructSize = CurrentStructure.StructureSize
                ' The description passes through RemoveComma and the elevations and depth are
                ' formatted to two decimals, so each structure fills exactly six fields.
                MyStreamWriter.WriteLine(String.Format("{0},{1},{2},{3:0.00},{4:0.00},{5:0.00}", CurrentStructure.Name, RemoveComma(CurrentStructure.Description), CurrentStructSize, CurrentStructure.RimElevation, CurrentStructure.SumpElevation, CurrentStructure.Depth))
                TotalDepth = TotalDepth + CurrentStructure.Depth
            Next CurrentStructure
            ' Fields 0–2 are empty, "Total Depth:" falls under Rim Elevation, and the sum falls
            ' under Depth (field 5).
            MyStreamWriter.Write(String.Format(",,,Total Depth:,,{0:0.00}", TotalDepth))
            MyStreamWriter.Close()
        End Sub
        Public Sub WriteStructureSummaryData(ByVal Filename As String)

            ' The summary table is built at the start of each call, from the current contents of
            ' ManHoles.
            BuildStructureSummaryData()

            Dim MyStreamWriter As System.IO.StreamWriter
            Dim ErrorMsg As System.IO.IOException
            Dim ColumnIndex As Integer
            Dim GrandTotal As Double

            GrandTotal = 0

            Try
                MyStreamWriter = New System.IO.StreamWriter(Filename, True)
            Catch ErrorMsg
                Exit Sub
            End Try
            MyStreamWriter.WriteLine("")
            MyStreamWriter.WriteLine("")
            MyStreamWriter.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")
            MyStreamWriter.WriteLine(" ")

            For RowIndex As Integer = 0 To StructureSummaryLastRowUsed
                ' Description and cover type go through RemoveComma, because a comma in them would
                ' shift every later field of the row.
                MyStreamWriter.Write(String.Join(",", {StructureSummaryTable(RowIndex).StructureSize, RemoveComma(StructureSummaryTable(RowIndex).Description), RemoveComma(StructureSummaryTable(RowIndex).CoverType), StructureSummaryTable(RowIndex).TotalVerticalDepth.ToString, StructureSummaryTable(RowIndex).StructureCount.ToString}))
                MyStreamWriter.WriteLine(" ")
                ' The grand total counts structures, not depth.
                GrandTotal = GrandTotal + StructureSummaryTable(RowIndex).StructureCount
            Next RowIndex
            MyStreamWriter.Write(",,,,")
            MyStreamWriter.Write("Total:," & GrandTotal.ToString)
            MyStreamWriter.WriteLine(" ")
            MyStreamWriter.Close()
        End Sub
        ''' <summary>
        ''' Same rows as WriteStructureSummaryData plus one column per structure depth range and a
        ''' row total. FirstColumn skips empty leading ranges as in the pipe writers.
        ''' </summary>
        Public Sub WriteStructureSummaryDataWithDepthBreakdownTable(ByVal Filename As String)
            BuildStructureSummaryData()

            Dim MyStreamWriter As System.IO.StreamWriter
            Dim ErrorMsg As System.IO.IOException
            Dim ColumnIndex As Integer
            Dim RowIndex As Integer
            Dim FirstColumn As Integer
            Dim RowTotal As Double
            Dim GrandTotal As Double

            GrandTotal = 0
            FirstColumn = -1

            'build the first column index 
            For ColumnIndex = 0 To StructureSummaryMaxColumnIndex
                For RowIndex = 0 To StructureSummaryLastRowUsed
                    If StructureSummaryCountList(RowIndex, ColumnIndex).Number <> 0 And FirstColumn = -1 Then FirstColumn = ColumnIndex
                Next
            Next
            If FirstColumn = -1 Then FirstColumn = 0

            Try
                MyStreamWriter = New System.IO.StreamWriter(Filename, True)
            Catch ErrorMsg
                Exit Sub
            End Try
            MyStreamWriter.WriteLine("")
            MyStreamWriter.WriteLine("")
            MyStreamWriter.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")
            For ColumnIndex = FirstColumn To StructureSummaryMaxColumnIndex
                MyStreamWriter.Write("," & Format(StructureSummaryCountList(0, ColumnIndex).StartRange, "0.000") & "-" & Format(StructureSummaryCountList(0, ColumnIndex).EndRange, "0.000"))
            Next
            MyStreamWriter.Write(",Total")
            MyStreamWriter.WriteLine(" ")

            For RowIndex = 0 To StructureSummaryLastRowUsed
                RowTotal = 0
                MyStreamWriter.Write(String.Join(",", {StructureSummaryTable(RowIndex).StructureSize, RemoveComma(StructureSummaryTable(RowIndex).Description), RemoveComma(StructureSummaryTable(RowIndex).CoverType), StructureSummaryTable(RowIndex).TotalVerticalDepth.ToString, StructureSummaryTable(RowIndex).StructureCount.ToString}))
                For ColumnIndex = FirstColumn To StructureSummaryMaxColumnIndex   'write out the break down fro each column
                    MyStreamWriter.Write("," & StructureSummaryCountList(RowIndex, ColumnIndex).Number.ToString)
                    RowTotal = RowTotal + StructureSummaryCountList(RowIndex, ColumnIndex).Number
                Next
                MyStreamWriter.Write("," & RowTotal.ToString)    'write out the row total
                MyStreamWriter.WriteLine(" ")

                GrandTotal = GrandTotal + RowTotal
            Next RowIndex
            MyStreamWriter.Write(",")
            For ColumnIndex = FirstColumn To StructureSummaryMaxColumnIndex + 1
                MyStreamWriter.Write(",")
            Next
            MyStreamWriter.Write("Total:," & GrandTotal.ToString)
            MyStreamWriter.WriteLine(" ")
            MyStreamWriter.Close()
        End Sub
        ''' <summary>
        ''' Turns commas into semicolons so free text cannot split a CSV field. Example: "Type A,
        ''' precast" becomes "Type A; precast".
        ''' </summary>
        Private Function RemoveComma(ByVal invalue As String) As String
            Return invalue.Replace(",", ";")
        End Function
        ''' <summary>
        ''' Collapses ManHoles to one entry per structure name, keeping the entry with the smaller
        ''' Depth. Example: one structure seen with Depth 3.2 and again with 2.9 keeps 2.9; on equal
        ''' depths the first entry stays.
        ''' </summary>
        Private Sub RemoveDuplicateManHole()
            'create a temp Hashtable for MH to manage MH overlap from one pipe to the next
            Dim NoDupMH As New Hashtable

            'remove duplicates if any
            For Each MyMH As ceStructure In ManHoles
                If NoDupMH.Contains(MyMH.Name) Then
                    Dim CurrentMH As ceStructure
                    CurrentMH = NoDupMH.Item(MyMH.Name)
                    If CurrentMH.Depth > MyMH.Depth Then
                        NoDupMH.Remove(MyMH.Name)
                        NoDupMH.Add(MyMH.Name, MyMH)
                    End If
                Else
                    NoDupMH.Add(MyMH.Name, MyMH)
                End If
            Next
            ' ManHoles is refilled in the Hashtable's enumeration order, which need not match the
            ' order in which pipes were processed.
            ManHoles.Clear()
            For Each MHItem As DictionaryEntry In NoDupMH
                Dim CurrentMH As ceStructure = MHItem.Value
                ManHoles.Add(CurrentMH)
            Next
        End Sub
    End Class
    '===========================================================================
    Dim PipeDepthReportData As PipeDepthReportDataClass
    'Proxy 
    Private WithEvents SelectPipe2 As New ceSelectPipe2
    ''' <summary>
    ''' Validates the inputs in order (pipes, surface, file name, increment, sample distance),
    ''' disables the buttons, and runs the report inside one drawing transaction. The form closes
    ''' only when the report completes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Dim i As Integer = -1
        Dim mypipename() As String
        Dim counter As Integer
        Dim myPipeHandle() As String
        Dim GeneralNoteLabelStyleName As String
        Dim GeneralNoteLabelStyleNameOverrideForMinCover As String
        ' Names and handles go into parallel arrays of equal length; i ends at the selection count
        ' minus one.
        For counter = 0 To SelectPipe2.SelectedPipesCount - 1
            i = i + 1
            ReDim Preserve mypipename(i)
            ReDim Preserve myPipeHandle(i)
            mypipename(i) = SelectPipe2.SelectedPipes(counter).Name
            myPipeHandle(i) = SelectPipe2.SelectedPipes(counter).Handle
        Next
        ' With no pipe selected, the pipe selection tab is brought forward and no message is
        ' shown.
        If i = -1 Then
            TabControl1.SelectedTab = TabPage2
            TabPage2.Select()
            Exit Sub
        End If

        If lstSurface.SelectedIndex = -1 Then
            TabControl1.SelectedTab = TabPage1
            TabPage1.Select()
            MsgBox("Please select which surface we should use to generate the depth report")
            Exit Sub
        End If

        If txtFileName.Text = "" Then
            MsgBox("You must supply a file name for the report that will be created")
            Exit Sub
        End If
        ' The increment is checked only for being numeric; zero and negative values pass this
        ' check.
        If ReportIncrement.Text = "" Or IsNumeric(ReportIncrement.Text) = False Then
            MsgBox("The Report Increment must be a valid numeric value")
            Exit Sub
        End If
        ' The sample distance is divided by each pipe's length to get the sampling step; a zero
        ' step would leave the sampling loop in ProcessSinglePipe stuck at its start.
        If SampleDistance.Text = "" OrElse IsNumeric(SampleDistance.Text) = False OrElse CDbl(SampleDistance.Text) <= 0 Then
            MsgBox("The Sample Distance must be a valid numeric value greater than zero")
            Exit Sub
        End If

        Dim TopOrBottom As String
        ' ProcessSinglePipe tests only for "TOP"; any other value measures to the pipe's inside
        ' bottom.
        If rbTop.Checked = True Then
            TopOrBottom = "TOP"
        Else
            TopOrBottom = "BOTTOM"
        End If
        ' The buttons are disabled so the report cannot be started twice. DoEvents lets the status
        ' text paint before the long run.
        cmdOk.Enabled = False
        cmdCancel.Enabled = False
        cmdHelp.Enabled = False
        lblStatus.Text = "Working... please wait"
        Application.DoEvents()

        GeneralNoteLabelStyleName = ComboBoxGeneralNoteLabels.Text
        GeneralNoteLabelStyleNameOverrideForMinCover = ComboBoxGeneralNoteLabelsMinCover.Text
        Try
        ' Note labels and X text are created inside this transaction, and it commits only after
        ' PipeDepthReport has written all four sections. Exceptions other than IOException leave
        ' this method once the Finally block has run.
        Using currentTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            PipeDepthReport(mypipename, myPipeHandle, txtFileName.Text, CDbl(ReportIncrement.Text), TopOrBottom, chkOpenExcel.Checked, CDbl(SampleDistance.Text), lstSurface.SelectedItem.ToString, CheckBoxPlaceAvgDepthOnPlan.Checked, GeneralNoteLabelStyleName, CheckBoxShowMinCoverNotMet.Checked, GeneralNoteLabelStyleNameOverrideForMinCover, TextBoxMinCover.Text.ToDouble, CheckBoxUseMinCoverGeneralNoteLabel.Checked, CheckBoxUseMinCoverX.Checked)
            currentTrans.Commit()
        End Using
        Catch ex As System.IO.IOException
            ' WriteData has shown why the file could not be created; the labels are dropped and
            ' the dialog stays open for another file name.
            Exit Sub
        Finally

        ' Runs after success and after the IOException exit, so the buttons come back either way.
        lblStatus.Text = ""
        Application.DoEvents()
        cmdOk.Enabled = True
        cmdCancel.Enabled = True
        cmdHelp.Enabled = True
        End Try

        ' Reached only after a successful commit.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Report File Created - " & txtFileName.Text & vbCrLf)
        If chkOpenExcel.Checked = True Then
            ' Process.Start with a file path opens the report with the program associated with its
            ' extension.
            Process.Start(txtFileName.Text)
        End If
        ' Success closes the form, while Cancel only hides it.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills the form's defaults: an output path of the drawing's folder (DWGPREFIX) plus
    ''' pipedepth.csv, the surface names, the pipe selection control, and the general note label
    ''' style names.
    ''' </summary>
    Private Sub frmPipeDepthReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
        Dim currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim currentpipenetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        cDoc = ceApp.PipeCOMApp.ActiveDocument

        Dim outputfile As String
        outputfile = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("dwgprefix").ToString
        outputfile = outputfile & "pipedepth.csv"
        txtFileName.Text = outputfile

        Dim TinSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim currentTinsurface As Autodesk.AECC.Interop.Land.AeccSurface
        Dim ThisDb As Autodesk.AECC.Interop.Land.AeccDatabase
        Dim civilDoc As CivilDocument
        Dim counter As Integer

        ThisDb = ceApp.AeccCOMApp.ActiveDocument.Database
        TinSurfaces = ThisDb.Surfaces
        ' Surfaces are listed by name; PipeDepthReport later looks the chosen surface up by that
        ' same name.
        For counter = 0 To TinSurfaces.Count - 1
            currentTinsurface = TinSurfaces.Item(counter)
            lstSurface.Items.Add(currentTinsurface.Name)
        Next


        ' The pipe selection control takes the hidden label's size, position and anchoring, so the
        ' label's place in the designer fixes where the selector appears.
        lblProxy.Visible = False
        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor
        TabPage2.Controls.Add(SelectPipe2)

        civilDoc = CivilApplication.ActiveDocument

        ' Both combo boxes get the same style names, and the first is preselected when any exist,
        ' so a label style is chosen even if the user never opens the lists.
        Dim GeneralNoteLabelStyleDictionary As Dictionary(Of String, ObjectId) = civilDoc.GetGeneralNoteLabelStyles()

        ' populate the ComboBoxes
        For Each ObjName As String In GeneralNoteLabelStyleDictionary.Keys
            ComboBoxGeneralNoteLabels.Items.Add(ObjName)
            ComboBoxGeneralNoteLabelsMinCover.Items.Add(ObjName)
        Next

        If ComboBoxGeneralNoteLabels.Items.Count > 0 Then
            ComboBoxGeneralNoteLabels.SelectedIndex = 0
            ComboBoxGeneralNoteLabelsMinCover.SelectedIndex = 0
        End If
    End Sub
    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
        Dim currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim currentpipenetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        cDoc = ceApp.PipeCOMApp.ActiveDocument
        currentpipenetwork = cDoc.PipeNetworks.Item(0)
        currentpipe = currentpipenetwork.Pipes.Item(0)
        Dim tempvar As Object
        tempvar = currentpipe.Item(0.0)
        tempvar = currentpipe.Item(1.0)
        tempvar = currentpipe.Item(36.0)
        tempvar = currentpipe.Item(101.0)
    End Sub
    ''' <summary>
    ''' Hiding keeps the form instance, so its selection and entries remain if it is shown again.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Resolves the label styles, creates a fresh data store sized to the selection, samples the
    ''' pipes in the chosen mode, then writes the four report sections into OutputFile.
    ''' </summary>
    Private Sub PipeDepthReport(ByVal ListOfPipeNames() As String, ByVal ListOfPipeHandles() As String, ByVal OutputFile As String, ByVal ReportIncrement As Double, ByVal TopOrBottomOption As String, ByVal OpenExcel As Boolean, ByVal SteppingIncrement As Double, ByVal SurfaceName As String, ByRef shouldAddPlanLabel As Boolean, ByRef avgDepthLblStyleName As String, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCoverLblStyleName As String, ByRef minCover As Double, ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)
        Dim civilDoc = CivilApplication.ActiveDocument

        Dim avgDepthLblStyleObjId As ObjectId = ObjectId.Null
        Dim minCoverLblStyleObjId As ObjectId = ObjectId.Null

        ' A style id is looked up only when its label will be placed; otherwise it stays
        ' ObjectId.Null.
        If shouldAddPlanLabel Then
            avgDepthLblStyleObjId = civilDoc.GetGeneralNoteLabelStyleObjId(avgDepthLblStyleName)
        End If
        ' The minimum-cover style is needed only when both the minimum-cover check and its general
        ' note option are on.
        If shouldAddMinCoverLabel And placeMinCoverGeneralNote Then
            minCoverLblStyleObjId = civilDoc.GetGeneralNoteLabelStyleObjId(minCoverLblStyleName)
        End If

        Dim currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim currentpipenetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Dim currentTinsurface As Autodesk.AECC.Interop.Land.AeccSurface
        Dim cDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
        Dim cDocL As Autodesk.AECC.Interop.UiLand.IAeccDocument
        'Make a new data store to hold the pipe length and pipe depth data
        PipeDepthReportData = New PipeDepthReportDataClass(ReportIncrement, SteppingIncrement, UBound(ListOfPipeNames) + 1)
        cDoc = ceApp.PipeCOMApp.ActiveDocument
        cDocL = ceApp.AeccCOMApp.ActiveDocument
        currentTinsurface = cDocL.Surfaces.Item(SurfaceName)
        ' The null-structure option switches to run-based processing through
        ' ProcessPipesWithNullCheck; otherwise every selected pipe is processed directly.
        If CheckBoxIgnoreNullStructures.Checked = True Then
            ProcessPipesWithNullCheck(ListOfPipeNames, ListOfPipeHandles, TopOrBottomOption, SteppingIncrement, shouldAddPlanLabel, shouldAddMinCoverLabel, minCover, avgDepthLblStyleObjId, minCoverLblStyleObjId, cDoc, currentpipe, currentpipenetwork, currentTinsurface, placeMinCoverGeneralNote, placeMinCoverX)
        Else
            ProcessPipesWithoutNullCheck(ListOfPipeNames, ListOfPipeHandles, TopOrBottomOption, SteppingIncrement, shouldAddPlanLabel, shouldAddMinCoverLabel, minCover, avgDepthLblStyleObjId, minCoverLblStyleObjId, cDoc, currentpipenetwork, currentTinsurface, placeMinCoverGeneralNote, placeMinCoverX)
        End If

        lblStatus.Text = "Working... please wait...writing pipe details report"
        Application.DoEvents()
        ' Order matters: WriteData creates or overwrites the file and the next three append.
        ' WriteStructureData removes duplicate structures before WriteStructureSummaryData builds
        ' its counts.
        PipeDepthReportData.WriteData(OutputFile)
        lblStatus.Text = "Working... please wait...writing structure details report"
        Application.DoEvents()
        PipeDepthReportData.WriteStructureData(OutputFile)
        lblStatus.Text = "Working... please wait...writing pipe summary report"
        Application.DoEvents()
        PipeDepthReportData.WriteSummaryData(OutputFile)
        lblStatus.Text = "Working... please wait...writing structure summary report"
        Application.DoEvents()
        PipeDepthReportData.WriteStructureSummaryData(OutputFile)
    End Sub

    ''' <summary>
    ''' Puts all selected pipes into a single PipeRun named "Temp", converts it to import/export
    ''' items, and samples each item in list order.
    ''' </summary>
    Private Sub ProcessPipesWithoutNullCheck(ListOfPipeNames As String(), ListOfPipeHandles As String(), TopOrBottomOption As String, SteppingIncrement As Double, ByRef shouldAddPlanLabel As Boolean, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCover As Double, ByRef avgDepthLblStyleObjId As ObjectId, ByRef minCoverLblStyleObjId As ObjectId, doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument, ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)
        Dim pipeRunCount = 1
        Dim pipes As List(Of PipeRunPipe) = New List(Of PipeRunPipe)
        pipes = ListOfPipeHandles.Select(Function(p) New PipeRunPipe(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p))).ToList
        Dim PipeRun As PipeRun = New PipeRun("Temp")
        PipeRun.PipeRunPipeList = pipes
        Dim ImportExportItems As List(Of PipeImportExportItem) = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(PipeRun)
        'iterate through each selected pipe & record the depth info
        For Each impExpPipe As PipeImportExportItem In ImportExportItems
            ' The counter is shown against the number of selected pipes, which may differ from the
            ' number of items produced.
            lblStatus.Text = "Working... please wait..." & pipeRunCount.ToString & " of " & (UBound(ListOfPipeNames) + 1).ToString & "..." & impExpPipe.Name
            Application.DoEvents()
            ProcessSinglePipe(impExpPipe, CurrentSurface, SteppingIncrement, TopOrBottomOption, shouldAddPlanLabel, avgDepthLblStyleObjId, shouldAddMinCoverLabel, minCoverLblStyleObjId, minCover, placeMinCoverGeneralNote, placeMinCoverX)
            pipeRunCount = pipeRunCount + 1
        Next
    End Sub
    ''' <summary>
    ''' Sorts the selected pipes into runs and processes each run's import/export items.
    ''' NotLoadedPipes is passed to GetConnectedPipes for every processed item.
    ''' </summary>
    Private Sub ProcessPipesWithNullCheck(ListOfPipeNames() As String, ListOfPipeHandles As String(), TopOrBottomOption As String, SteppingIncrement As Double, ByRef shouldAddPlanLabel As Boolean, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCover As Double, ByRef avgDepthLblStyleObjId As ObjectId, ByRef minCoverLblStyleObjId As ObjectId, doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument, ByRef CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)
        Dim pipeRunCount = 1
        Dim pipes As List(Of PipeRunPipe) = New List(Of PipeRunPipe)
        pipes = ListOfPipeHandles.Select(Function(p) New PipeRunPipe(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p))).ToList
        Dim MyPipeRuns As List(Of PipeRun) = PipeRun.SortProvidedAeccPipesIntoRuns(pipes)
        Dim NotLoadedPipes As PipeImportExportProcessItems = PipeImportExportProcessItems.Get_Array_of_Not_Loaded_Pipes
        Dim ImportExportItems As List(Of PipeImportExportItem)
        ''iterate through all of the runs returned
        'compare all of the pipes returned by the run with the pipes that were selected by the user
        'if Exportpipes contains any of the selected pipes then  
        'Add all of the pipes to the DepthData report
        For Each Run As PipeRun In MyPipeRuns
            'now turn the runs back into importexportitems
            ImportExportItems = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(Run)
            Dim ExportPipes As New List(Of PipeRunPipe)
            Dim SelectedPipes As New List(Of PipeRunPipe)
            ' Both lists collect the pipe groups of every item in the current run.
            For Each ImportExportItem As PipeImportExportItem In ImportExportItems
                SelectedPipes.AddRange(ImportExportItem.ExportPipeGroup)
                ExportPipes.AddRange(ImportExportItem.ExportPipeGroup)
            Next

            'iterate through each selected pipe & record the depth info
            Try
                ' An exception ends the rest of the current run only; the outer loop goes on with
                ' the next run.
                For Each ImpExpPipe As PipeImportExportItem In ImportExportItems

                    'only process pipes that the user actually selected (the pipegroup is part of a selected networkrun)
                    If SelectedPipes.Contains(ImpExpPipe.ExportPipeGroup(0)) Then
                        'iterate through all the pipes that are contained within the run to get complete set of pipes
                        ImpExpPipe.GetConnectedPipes(SelectedPipes, True, NotLoadedPipes)
                        lblStatus.Text = "Working... please wait..." & pipeRunCount.ToString & " of " & (UBound(ListOfPipeNames) + 1).ToString & "..." & ImpExpPipe.Name
                        Application.DoEvents()
                        ProcessSinglePipe(ImpExpPipe, CurrentSurface, SteppingIncrement, TopOrBottomOption, shouldAddPlanLabel, avgDepthLblStyleObjId, shouldAddMinCoverLabel, minCoverLblStyleObjId, minCover, placeMinCoverGeneralNote, placeMinCoverX)
                        pipeRunCount = pipeRunCount + 1
                    End If
                Next
            Catch ex As Exception
                ' Exception messages are matched as exact text and mapped to user messages; any
                ' other text shows a generic error.
                If ex.Message = "Alignment Name Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different alignments.")
                ElseIf ex.Message = "Diameter Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
                ElseIf ex.Message = "Height Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different heights.")
                ElseIf ex.Message = "Wall Thickness Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
                ElseIf ex.Message = "Has Duplicate Area XData" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
                Else
                    Util.MessageBoxError("Error in command.")
                End If
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Samples one import/export item against the surface. Samples that hit the surface feed the
    ''' depth bins, running average and min/max, and may place minimum-cover marks. The item's
    ''' statistics, average-depth label and end structures are recorded afterwards.
    ''' </summary>
    Private Sub ProcessSinglePipe(CurrentPipe As PipeImportExportItem, CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, SteppingIncrement As Double, TopOrBottom As String, ByRef shouldAddPlanLabel As Boolean, ByRef genNoteLblStyleObjId As ObjectId, ByRef shouldAddMinCoverLabel As Boolean, ByRef genNoteLbelStyleMinCoverObjId As ObjectId, ByRef minCover As Double, placeMinCoverGeneralNote As Boolean, placeMinCoverX As Boolean)
        Dim currentPoint As Point3d
        Dim currentDepth As Double
        Dim PipeElevation As Double
        Dim AveragePipeDepth As Double = 0
        Dim SampleCount As Integer = 0
        Dim loc As Double = 0.0          'this is used to walk along the pipe and then describe the depth at the current location
        Dim step1 As Double
        Dim SurfaceElevation As Double
        Dim MinDepth As Double
        Dim MaxDepth As Double
        'Set depth parameters

        'for this currentPipe run determine where the containing box is
        If TopOrBottom = "TOP" Then
            ' TOP measures to the outside top of the pipe and BOTTOM to its inside bottom, both
            ' relative to the centerline. Example: an outer diameter of 0.6 gives +0.3, and an
            ' inner diameter of 0.5 gives -0.25.
            PipeElevation = (CurrentPipe.OuterDiameterOrWidth / 2)
        Else
            PipeElevation = (CurrentPipe.InnerDiameterOrWidth / 2) * (-1)
        End If

        Dim startG As String = ""
        Dim endG As String = ""

        Try
            ' Structure names fill the From and To columns; a missing structure leaves the field
            ' empty.
            If CurrentPipe.StartStructure IsNot Nothing Then
                startG = CurrentPipe.StartStructure.Name
            End If

            If CurrentPipe.EndStructure IsNot Nothing Then
                endG = CurrentPipe.EndStructure.Name
            End If

        Catch ex As InvalidCastException
            startG = ""
            endG = ""
        End Try

        ' The pipe is registered before sampling so AddData finds its row with size and material
        ' filled in. Size is the inner diameter as text, and material comes from the group's first
        ' pipe.
        PipeDepthReportData.AddPipeData(CurrentPipe.Name, CStr(CurrentPipe.InnerDiameterOrWidth), startG, endG, GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj), CurrentPipe.Length3D)

        ' MinDepth starts high so the first sample that hits the surface replaces it.
        MinDepth = 9999999
        MaxDepth = 0
        Dim NETPipe As Autodesk.Civil.DatabaseServices.Pipe

        ' Every pipe in the group is sampled, and all samples are counted under the one item name.
        For Each ImpExpGroupPipe As PipeRunPipe In CurrentPipe.ExportPipeGroup
            'set location increment to 1
            step1 = SteppingIncrement / ImpExpGroupPipe.pipeAeccObj.Length3D
            loc = 0.0

            'used to compute the object coordinate of the end grid that I do not have
            Dim Coord(2) As Double

            NETPipe = ImpExpGroupPipe.pipeAeccObj.GetNETPipe()

            While loc < 1  'loop until we reach the end of the pipe 
                'Grab 3D point on the centerline of the pipe
                currentPoint = NETPipe.GetPointAtParam(loc)   'station of the current point
                ' The reference elevation is the centerline Z plus the top or bottom offset chosen
                ' above.
                currentDepth = currentPoint(2) + PipeElevation    'elevation of the current point

                'get the average surface elevation at the current point
                Try
                    ' A point outside the surface makes the lookup fail, and the sentinel -99999
                    ' marks the sample as a miss.
                    SurfaceElevation = CurrentSurface.FindElevationAtXY(currentPoint(0), currentPoint(1))
                Catch ex As Exception
                    SurfaceElevation = -99999
                End Try
                ' The -90000 threshold separates the sentinel from any real elevation.
                If SurfaceElevation > -90000 Then
                    'surfaceelevation found (we did not go outside of the surface)
                    currentDepth = SurfaceElevation - currentDepth      'current depth

                    If currentDepth > 50 Then
                        currentDepth = currentDepth
                    End If
                    Coord(0) = currentPoint.Coordinate(0)
                    Coord(1) = currentPoint.Coordinate(1) + 10
                    Coord(2) = currentPoint.Coordinate(2)

                    'we found a surface point so set the depth
                    AveragePipeDepth = AveragePipeDepth + currentDepth      'keep track of the average pipe depth
                    SampleCount = SampleCount + 1
                    PipeDepthReportData.AddData(CurrentPipe.Name, CStr(CurrentPipe.InnerDiameterOrWidth), GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj), currentDepth)

                    ' if (current depth < min cover) place a "X" at this location with rotation set to same orientation as pipe
                    If shouldAddMinCoverLabel Then
                        ' Only depths strictly below the minimum cover are marked. Example: with a
                        ' minimum of 1.0, a depth of 0.95 produces a note reading "0.950".
                        If currentDepth < minCover Then
                            Dim coverDlgFormat As String = Format(currentDepth, "0.000")

                            If placeMinCoverGeneralNote Then
                                CreateGeneralNoteLabel(genNoteLbelStyleMinCoverObjId, coverDlgFormat, New Point3d(currentPoint.Coordinate(0), currentPoint.Coordinate(1), currentPoint.Coordinate(2)))
                            End If

                            If placeMinCoverX Then
                                Dim ucsCoordSystem As Autodesk.AutoCAD.Geometry.CoordinateSystem3d = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
                                Dim firstDerivative As Autodesk.AutoCAD.Geometry.Vector3d = NETPipe.GetSecondDerivative(loc)
                                ' The angle runs from the world X axis to the current UCS X axis
                                ' about Z, so the X follows the UCS rotation; in the world UCS it
                                ' is 0.
                                Dim pipeRotationAngle As Double = Vector3d.XAxis.GetAngleTo(ucsCoordSystem.Xaxis, Vector3d.ZAxis)

                                ' The text height is 1.25 times the outer diameter, for example
                                ' 0.6 gives 0.75.
                                CreateXText(New Point3d(currentPoint.Coordinate(0), currentPoint.Coordinate(1), currentPoint.Coordinate(2)), NETPipe.OuterDiameterOrWidth, pipeRotationAngle)
                            End If
                        End If
                    End If
                    If currentDepth < MinDepth Then
                        MinDepth = currentDepth
                    End If
                    If currentDepth > MaxDepth Then
                        MaxDepth = currentDepth
                    End If

                Else
                    'did not find a surface point (ignore this depth computation)
                    SampleCount = SampleCount
                End If
                loc = loc + step1
            End While
        Next ImpExpGroupPipe

        ' If no sample hit the surface, the average is left empty and min and max are both 0.
        Dim temp As String = ""
        If SampleCount > 0 Then
            temp = Format(AveragePipeDepth / SampleCount, "0.000")
        Else
            MinDepth = 0
        End If
        ' The statistics are written after all pipes in the group are sampled, so min, max and
        ' average cover the whole item.
        PipeDepthReportData.UpdatePipeStatistics(CurrentPipe.Name, temp, MinDepth, MaxDepth)
        'create general note label for the average depth

        If shouldAddPlanLabel And SampleCount > 0 Then
            ' The average-depth label sits at parameter 0.5 of the group's first pipe and shows
            ' the same three-decimal average as the report.
            CreateGeneralNoteLabel(CurrentPipe, genNoteLblStyleObjId, 0.5, temp)
        End If

        'go through the pipe connections and process start / end structure
        PipeDepthReportData.ProcessStructure(CurrentPipe, AveragePipeDepth / SampleCount)

    End Sub

    ''' <summary>
    ''' Finds the point at the given parameter on the item's first pipe, then places the label there
    ''' through the point-based overload.
    ''' </summary>
    Private Shared Sub CreateGeneralNoteLabel(CurrentPipe As PipeImportExportItem, genNoteLblStyleObjId As ObjectId, lblLocationParam As Double, lblOverride As String)
        Dim NETPipe As Autodesk.Civil.DatabaseServices.Pipe = CurrentPipe.FirstPipe.pipeAeccObj.GetNETPipe()
        Dim lblGNLocation As Point3d = NETPipe.GetPointAtParam(lblLocationParam)

        CreateGeneralNoteLabel(genNoteLblStyleObjId, lblOverride, lblGNLocation)
    End Sub

    Private Shared Sub CreateGeneralNoteLabel(genNoteLblStyleObjId As ObjectId, lblOverride As String, lblPt As Point3d)
        ' GetObject on an ObjectId uses the top transaction, which cmdOk_Click has open while the
        ' report runs.
        Dim newLblObjId As ObjectId = NoteLabel.Create(lblPt, genNoteLblStyleObjId, ObjectId.Null)
        Dim genNoteLabel As NoteLabel = newLblObjId.GetObject(OpenMode.ForWrite)
        Dim ids As ObjectIdCollection = genNoteLabel.GetTextComponentIds()

        ' Only the first text component receives the override; a style with no text components
        ' leaves the label with no override.
        If ids.Count > 0 Then
            genNoteLabel.SetTextComponentOverride(ids(0), lblOverride)
        End If
    End Sub


    ''' <summary>
    ''' Places a single "X" text at a sample point, sized from the pipe and turned by the given
    ''' angle, and commits it through the builder object.
    ''' </summary>
    Private Shared Sub CreateXText(lblPt As Point3d, pipeDiameterOrWidth As Double, pipeRotation As Double)
        Dim currentWorkingDb As Database = HostApplicationServices.WorkingDatabase

        Using curSpaceBldr As New CompBldrCurSpace(currentWorkingDb)
            curSpaceBldr.Start()

            Dim newLabel As New DBText()
            newLabel.Position = lblPt
            newLabel.Rotation = pipeRotation
            newLabel.Height = pipeDiameterOrWidth * 1.25
            ' With MiddleCenter justification the text is positioned by its alignment point, so
            ' setting it to the sample point centers the X on that point.
            newLabel.Justify = AttachmentPoint.MiddleCenter
            newLabel.AlignmentPoint = lblPt

            newLabel.TextString = "X"

            curSpaceBldr.AddToDb(newLabel)
            curSpaceBldr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the tag of the first part data field named MATERIAL or MAT in any letter case, or an
    ''' empty string when neither exists.
    ''' </summary>
    Private Function GetPipePartDataMaterial(ByVal currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        For counter As Integer = 0 To currentpipe.PartDataRecord.Count - 1
            Dim pdrName As String = currentpipe.PartDataRecord.Item(counter).Name
            If pdrName.ToUpper = "MATERIAL" Or pdrName.ToUpper = "MAT" Then
                Return currentpipe.PartDataRecord.Item(counter).Tag.ToString
            End If
        Next
        Return ""
    End Function
    Private Sub debugline(ByVal startpt() As Double, ByVal endpt() As Double)
        Dim pPoints(5) As Double
        Dim Actpoly As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
        pPoints(0) = startpt(0)
        pPoints(1) = startpt(1)
        pPoints(2) = startpt(2)
        pPoints(3) = endpt(0)
        pPoints(4) = endpt(1)
        pPoints(5) = endpt(2)
        Dim ThisDb As Autodesk.AECC.Interop.Land.AeccDatabase
        ThisDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Actpoly = ThisDb.ModelSpace.Add3DPoly(pPoints)
    End Sub
    ''' <summary>
    ''' The file name changes only when the dialog returns OK; cancelling keeps the current path.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim SaveFile As New SaveFileDialog

        SaveFile.Filter = "Pipe Export CSV File(*.csv)|*.csv"

        SaveFile.Title = "Please specify your export file:"
        SaveFile.DefaultExt = ".csv"
        If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtFileName.Text = SaveFile.FileName
        End If
        SaveFile.Dispose()
        SaveFile = Nothing
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim myDB As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            Dim hpath As String
            ' FindFile searches the host's support paths for the help file; if it raises an
            ' AutoCAD runtime exception, no help is shown.
            hpath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", myDB, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, hpath, "pipe-depth.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The average-depth style list can be used only while average-depth labels are requested.
    ''' </summary>
    Private Sub CheckBoxPlaceAvgDepthOnPlan_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPlaceAvgDepthOnPlan.CheckedChanged
        ComboBoxGeneralNoteLabels.Enabled = CheckBoxPlaceAvgDepthOnPlan.Checked
    End Sub

    ''' <summary>
    ''' All minimum-cover inputs follow the one checkbox, so they cannot be edited while the check
    ''' is off.
    ''' </summary>
    Private Sub CheckBoxShowMinCoverNotMet_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowMinCoverNotMet.CheckedChanged
        TextBoxMinCover.Enabled = CheckBoxShowMinCoverNotMet.Checked
        ComboBoxGeneralNoteLabelsMinCover.Enabled = CheckBoxShowMinCoverNotMet.Checked
        CheckBoxUseMinCoverX.Enabled = CheckBoxShowMinCoverNotMet.Checked
        CheckBoxUseMinCoverGeneralNoteLabel.Enabled = CheckBoxShowMinCoverNotMet.Checked
    End Sub
End Class
