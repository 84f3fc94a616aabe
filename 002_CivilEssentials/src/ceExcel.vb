' Drives an Excel instance through COM interop so AutoCAD-side code can open or create a workbook,
' find rows by cell contents, write ResultBuffer values across a row, read cells, and format
' ranges with merges, borders, alignment and column widths. An open or create method must run
' first. Each one starts its own Excel instance and stores the application, workbook and current
' worksheet in the class fields that every read, write, search and formatting method uses. Row
' searches walk down the sheet by A1-style address and give up after 25 consecutive empty rows,
' returning 0. Writes place each supported ResultBuffer value in successive columns of one row,
' and ExcelSaveAndClose saves, closes and quits the instance.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ceExcel
    Private IsFileOpen As Boolean
    Private ExcelFileName As String
    ''' <summary>
    ''' Application, workbook and worksheet are replaced by each open or create method and shared by
    ''' every other method, so calling a read, write or formatting method before an open or create
    ''' succeeds finds them Nothing.
    ''' </summary>
    Dim ExcelApplication As Excel.Application
    Dim ExcelWorkBook As Excel.Workbook
    ''' <summary>
    ''' Target of all reads, writes, searches and formatting: the workbook's active sheet after
    ''' opening or creating, or the named sheet after the two-argument ExcelOpen.
    ''' </summary>
    Dim ExcelWorkSheet As Excel.Worksheet

    ''' <summary>
    ''' Border styles chosen by ExcelBorders and ExcelBordersInterior; each of those two methods
    ''' handles only part of the list.
    ''' </summary>
    Enum ExcelMergeCellBorderType
        None = 0
        Underline = 1
        AroundLight = 2
        AroundMedium = 3
        AroundHeavy = 4
        InteriorLight = 5
        InteriorMedium = 6
        InteriorHeavy = 7
    End Enum

    ''' <summary>
    ''' None leaves the range's existing horizontal alignment untouched in ExcelAlign.
    ''' </summary>
    Enum ExcelMergeCellHAlignment
        None = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    ''' <summary>
    ''' None leaves the range's existing vertical alignment untouched in ExcelAlign.
    ''' </summary>
    Enum ExcelMergeCellVAlignment
        None = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    ''' <summary>
    ''' Opens the file through the one-argument overload, then makes the named sheet current.
    ''' Returns False if either step fails.
    ''' </summary>
    Public Function ExcelOpen(FileToOpen As String, Worksheet As String) As Boolean
        Dim ExcelWorkSheets As Excel.Sheets

        ExcelOpen = ExcelOpen(FileToOpen)
        If ExcelOpen = True Then

            ' Set worksheet and activte
            ExcelWorkSheets = ExcelWorkBook.Sheets
            Try
                ' Sheets.Item with a string looks the sheet up by name; an unknown name raises,
                ' and the Catch turns that into a False result.
                ExcelWorkSheet = ExcelWorkSheets.Item(Worksheet)
                ExcelWorkSheet.Activate()


            Catch ex As Exception
                ' Close(False) discards changes and the instance is quit, so the class fields must
                ' not be used after a False return until another open or create call.
                ExcelOpen = False
                ExcelWorkBook.Close(False)
                ExcelApplication.Quit()
            End Try

            Return ExcelOpen

        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Starts a new visible Excel instance with one blank workbook and makes its active sheet
    ''' current. Returns False with a message box if Excel cannot be started.
    ''' </summary>
    Public Function ExcelNew() As Boolean
        Dim ExcelWorkSheets As Excel.Sheets

        Try
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try


        If (ExcelApplication Is Nothing) Then
            MsgBox("ERROR: EXCEL couldn't be started!")
            Return False
        End If

        ExcelApplication.Visible = True
        ExcelWorkBook = ExcelApplication.Workbooks.Add
        ExcelWorkSheets = ExcelWorkBook.Sheets

        ExcelWorkSheet = ExcelWorkBook.ActiveSheet
        Return True

    End Function

    ''' <summary>
    ''' Requires a non-empty path to an existing file before Excel is started; otherwise it shows a
    ''' message and returns False.
    ''' </summary>
    Public Function ExcelOpen(FileToOpen As String) As Boolean

        Dim ExcelWorkSheets As Excel.Sheets
        If FileToOpen <> "" Then
            Dim ThisFileInfo As New System.IO.FileInfo(FileToOpen)
            If ThisFileInfo.Exists Then
                Try

                    ExcelApplication = New Excel.ApplicationClass
                    ' Macros in the opened workbook are forced off for this automation instance,
                    ' so workbook code does not run while the sheet is read or written.
                    ExcelApplication.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityForceDisable

                Catch ex As Exception
                    MsgBox("Unable to start excel")
                    Return False
                End Try


                If (ExcelApplication Is Nothing) Then
                    MsgBox("ERROR: EXCEL couldn't be started!")
                    Return False
                End If

                ExcelApplication.Visible = True
                Try
                    ' Positional Workbooks.Open arguments: ReadOnly False and Editable True open
                    ' the file for writing, Notify False, and AddToMru False keeps it off the
                    ' recent-files list.
                    ExcelWorkBook = ExcelApplication.Workbooks.Open(FileToOpen, 0, False, 5, , , False, , , True, False, , False)
                Catch ex As Exception
                    ' If Open throws, the new instance is quit and the exception is rethrown, so
                    ' callers get an exception here rather than a False return.
                    ExcelApplication.Quit()
                    Throw
                End Try

                If (ExcelWorkBook Is Nothing) Then
                    MsgBox("ERROR: Could not open selected Excel Workbook")
                    ExcelApplication.Quit()
                    Return False
                End If

                ExcelWorkSheets = ExcelWorkBook.Sheets


                ' The active sheet becomes current; the two-argument overload is the way to pick a
                ' sheet by name.
                ExcelWorkSheet = ExcelWorkBook.ActiveSheet

            Else
                MsgBox("You must select an exsisting Excel file before you continue")
                Return False
            End If
        Else
            MsgBox("You must select an exsisting Excel file before you continue")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Behaves like ExcelNew, except that visibility is set after the workbook is added.
    ''' </summary>
    Public Function ExcelCreateNew() As Boolean

        Try
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try

        ExcelWorkBook = ExcelApplication.Workbooks.Add


        ExcelWorkSheet = ExcelWorkBook.ActiveSheet

        ExcelApplication.Visible = True
        Return True

    End Function
    ''' <summary>
    ''' Adds a blank workbook and saves it at once under FileToCreate, so a later ExcelSaveAndClose
    ''' saves to that path. SaveAs errors are not caught here and reach the caller.
    ''' </summary>
    Public Function ExcelCreateNew(FileToCreate As String) As Boolean

        Try
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try

        ExcelWorkBook = ExcelApplication.Workbooks.Add

        ExcelWorkBook.SaveAs(FileToCreate)

        ExcelWorkSheet = ExcelWorkBook.ActiveSheet

        ExcelApplication.Visible = True
        Return True

    End Function
    ''' <summary>
    ''' Uses the stored workbook and application without checks, so it must follow a successful open
    ''' or create, and the fields are unusable afterwards.
    ''' </summary>
    Public Function ExcelSaveAndClose()
        ExcelWorkBook.Save()
        ExcelWorkBook.Close()
        ExcelApplication.Quit()
    End Function

    ''' <summary>
    ''' Single-column search that never appends; forwards with AddAtEnd False.
    ''' </summary>
    Public Function ExcelWrite(ColumntoCheck As String, ValueToCheck As String, ColumnToStart As String, ListOfValues As ResultBuffer) As Integer
        Return ExcelWrite(ColumntoCheck, ValueToCheck, ColumnToStart, ListOfValues, False)
    End Function
    ''' <summary>
    ''' Scans ColumntoCheck from row 1 for the first non-empty cell whose text contains ValueToCheck
    ''' (a case-sensitive substring), writes the buffer values across that row from ColumnToStart,
    ''' and returns the row. After 25 consecutive empty cells it stops; with AddAtEnd the values go
    ''' to the first of those empty rows, and the return is 0 whether or not anything was appended.
    ''' </summary>
    Public Function ExcelWrite(ColumntoCheck As String, ValueToCheck As String, ColumnToStart As String, ListOfValues As ResultBuffer, AddAtEnd As Boolean) As Integer
        Dim ThisCellRange As Excel.Range
        Dim CurrentRow As Integer = 1

        ThisCellRange = ExcelWorkSheet.Rows(CurrentRow)
        Dim StartColumn As String
        Dim CellValue As String
        Dim CheckColumnNumber As Integer
        Dim AlphabetLetters As String = "abcdefghijklmnopqrstuvwxyz"
        ' Only the first character of ColumnToStart is used, looked up in lowercase and then in
        ' uppercase, so the start column is one of A to Z; "c" or "C" gives 3. Any other character
        ' returns 0 before anything is read or written.
        CheckColumnNumber = AlphabetLetters.IndexOf(ColumnToStart(0)) + 1

        If CheckColumnNumber <= 0 Then
            AlphabetLetters = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            CheckColumnNumber = AlphabetLetters.IndexOf(ColumnToStart(0)) + 1
        End If

        If CheckColumnNumber <= 0 Then Return 0

        Dim LookingForRows As Boolean = True
        Dim EmptyCellCount As Integer = 0
        Dim FirstEmptyCell As Integer = -1
        While LookingForRows
            'Cell we are going to check for Value1ToCheck due to contents of Value2ToCheck
            StartColumn = ColumntoCheck & CStr(CurrentRow)

            ' The cell value is converted to String, so numeric cells are matched by their text.
            CellValue = ExcelWorkSheet.Range(StartColumn).Value

            If CellValue IsNot Nothing And CellValue <> "" Then
                ' A non-empty cell restarts the empty run, so FirstEmptyCell always marks where
                ' the current run of empties began.
                EmptyCellCount = 0
                FirstEmptyCell = -1
                If CellValue.Contains(ValueToCheck) Then
                    'We have a match, if value1tocheck contains value 2 to check

                    LookingForRows = False

                    'We found our rows so start with the provided column and start writing all the values at the provided rows


                    Dim TempX As Integer

                    ' Every buffer item takes its own column even when its type is not written, so
                    ' item n always lands n columns right of the start; starting at C, the third
                    ' item goes to E.
                    For TempX = 0 To UBound(ListOfValues.AsArray)

                        ThisCellRange = ExcelWorkSheet.Cells(CurrentRow, CheckColumnNumber)

                        If ListOfValues.AsArray(TempX).TypeCode = 5005 Or ListOfValues.AsArray(TempX).TypeCode = 5001 Or ListOfValues.AsArray(TempX).TypeCode = 5003 Or ListOfValues.AsArray(TempX).TypeCode = 5010 Or ListOfValues.AsArray(TempX).TypeCode = 5004 Then 'String, Integer, floating Point, Distance, Angle
                            ThisCellRange.Cells(1, 1).Value = ListOfValues.AsArray(TempX).Value
                        End If
                        CheckColumnNumber = CheckColumnNumber + 1
                    Next
                End If
            Else
                EmptyCellCount = EmptyCellCount + 1
                ' With data in rows 1 to 10 and rows 11 to 35 empty, the count reaches 25 at row
                ' 35 while FirstEmptyCell is 11, the row just below the data.
                If FirstEmptyCell = -1 Then FirstEmptyCell = CurrentRow

            End If

            If EmptyCellCount >= 25 Then
                If AddAtEnd Then
                    ' Appending writes into the first row of the empty run.
                    CurrentRow = FirstEmptyCell

                    Dim TempX As Integer

                    For TempX = 0 To UBound(ListOfValues.AsArray)

                        ThisCellRange = ExcelWorkSheet.Cells(CurrentRow, CheckColumnNumber)

                        If ListOfValues.AsArray(TempX).TypeCode = 5005 Or ListOfValues.AsArray(TempX).TypeCode = 5001 Or ListOfValues.AsArray(TempX).TypeCode = 5003 Or ListOfValues.AsArray(TempX).TypeCode = 5010 Or ListOfValues.AsArray(TempX).TypeCode = 5004 Then 'String, Integer, floating Point, Distance, Angle
                            ThisCellRange.Cells(1, 1).Value = ListOfValues.AsArray(TempX).Value
                        End If
                        CheckColumnNumber = CheckColumnNumber + 1
                    Next
                End If

                LookingForRows = False
                Return 0
            End If
            ' The row advances only while searching, so after a match CurrentRow still holds the
            ' matched row when the loop exits.
            If LookingForRows Then
                CurrentRow = CurrentRow + 1
            End If
        End While

        Return CurrentRow

    End Function

    ''' <summary>
    ''' Two-column search that never appends; forwards with AddAtEnd False.
    ''' </summary>
    Public Function ExcelWrite(Column1toCheck As String, Value1ToCheck As String, Column2toCheck As String, Value2ToCheck As String, ColumnToStart As String, ListOfValues As ResultBuffer) As Integer
        Return ExcelWrite(Column1toCheck, Value1ToCheck, Column2toCheck, Value2ToCheck, ColumnToStart, ListOfValues, False)
    End Function
    ''' <summary>
    ''' Works like the single-column search, but a row matches only when both checked cells are
    ''' non-empty and each contains its value. A row where either cell is empty counts toward the
    ''' 25-row empty run.
    ''' </summary>
    Public Function ExcelWrite(Column1toCheck As String, Value1ToCheck As String, Column2toCheck As String, Value2ToCheck As String, ColumnToStart As String, ListOfValues As ResultBuffer, AddAtEnd As Boolean) As Integer
        Dim ThisCellRange As Excel.Range
        Dim CurrentRow As Integer = 1

        ThisCellRange = ExcelWorkSheet.Rows(CurrentRow)
        Dim StartColumn As String
        Dim StartColumn2 As String
        Dim CellValue As String
        Dim Cell2Value As String
        Dim CheckColumnNumber As Integer

        ' ColumnToStart goes to LetterToNum unchanged, so it must be given in uppercase letters;
        ' multi-letter columns such as "AB" work here.
        CheckColumnNumber = LetterToNum(ColumnToStart)

        If CheckColumnNumber <= 0 Then Return 0


        Dim LookingForRows As Boolean = True
        Dim EmptyCellCount As Integer = 0
        Dim FirstEmptyCell As Integer = -1
        While LookingForRows
            'Cell we are going to check for Value1ToCheck due to contents of Value2ToCheck
            StartColumn = Column1toCheck & CStr(CurrentRow)
            StartColumn2 = Column2toCheck & CStr(CurrentRow)

            CellValue = ExcelWorkSheet.Range(StartColumn).Value
            Cell2Value = ExcelWorkSheet.Range(StartColumn2).Value

            ' Values read are strings, so a cell holding only spaces is non-empty and resets the
            ' empty run.
            If CellValue IsNot Nothing And CellValue <> "" And Cell2Value IsNot Nothing And Cell2Value <> "" Then
                EmptyCellCount = 0
                FirstEmptyCell = -1
                If CellValue.Contains(Value1ToCheck) And Cell2Value.Contains(Value2ToCheck) Then
                    'We have a match, if value1tocheck contains value 2 to check

                    LookingForRows = False

                    'We found our rows so start with the provided column and start writing all the values at the provided rows


                    Dim TempX As Integer

                    For TempX = 0 To UBound(ListOfValues.AsArray)

                        ThisCellRange = ExcelWorkSheet.Cells(CurrentRow, CheckColumnNumber)

                        If ListOfValues.AsArray(TempX).TypeCode = 5005 Or ListOfValues.AsArray(TempX).TypeCode = 5001 Or ListOfValues.AsArray(TempX).TypeCode = 5003 Or ListOfValues.AsArray(TempX).TypeCode = 5010 Or ListOfValues.AsArray(TempX).TypeCode = 5004 Then 'String, Integer, floating Point, Distance, Angle
                            ThisCellRange.Cells(1, 1).Value = ListOfValues.AsArray(TempX).Value
                        End If
                        CheckColumnNumber = CheckColumnNumber + 1
                    Next
                End If
            Else
                EmptyCellCount = EmptyCellCount + 1
                If FirstEmptyCell = -1 Then FirstEmptyCell = CurrentRow
            End If

            If EmptyCellCount >= 25 Then
                If AddAtEnd Then
                    ' As in the single-column form, the values are appended at the first row of
                    ' the empty run and 0 is returned.
                    CurrentRow = FirstEmptyCell

                    Dim TempX As Integer

                    For TempX = 0 To UBound(ListOfValues.AsArray)

                        ThisCellRange = ExcelWorkSheet.Cells(CurrentRow, CheckColumnNumber)

                        If ListOfValues.AsArray(TempX).TypeCode = 5005 Or ListOfValues.AsArray(TempX).TypeCode = 5001 Or ListOfValues.AsArray(TempX).TypeCode = 5003 Or ListOfValues.AsArray(TempX).TypeCode = 5010 Or ListOfValues.AsArray(TempX).TypeCode = 5004 Then 'String, Integer, floating Point, Distance, Angle
                            ThisCellRange.Cells(1, 1).Value = ListOfValues.AsArray(TempX).Value
                        End If
                        CheckColumnNumber = CheckColumnNumber + 1
                    Next
                End If

                LookingForRows = False
                Return 0
            End If
            If LookingForRows Then
                CurrentRow = CurrentRow + 1
            End If
        End While

        Return CurrentRow

    End Function

    ''' <summary>
    ''' Writes the buffer values across the given row from Column, with no search, and returns Row.
    ''' Returns 0 when the letters give a number below 1, such as an empty string.
    ''' </summary>
    Public Function ExcelWrite(Row As Integer, Column As String, ListOfValues As ResultBuffer) As Integer
        Dim ThisCellRange As Excel.Range
        Dim CurrentRow As Integer

        CurrentRow = Row

        ThisCellRange = ExcelWorkSheet.Rows(CurrentRow)

        Dim CheckColumnNumber As Integer

        ' Uppercased first, because LetterToNum maps each character to its code minus 64.
        CheckColumnNumber = LetterToNum(Column.ToUpper)

        If CheckColumnNumber <= 0 Then Return 0

        'We found our rows so start with the provided column and start writing all the values at the provided rows
        Dim TempX As Integer

        For TempX = 0 To UBound(ListOfValues.AsArray)

            ThisCellRange = ExcelWorkSheet.Cells(CurrentRow, CheckColumnNumber)

            If ListOfValues.AsArray(TempX).TypeCode = 5005 Or ListOfValues.AsArray(TempX).TypeCode = 5001 Or ListOfValues.AsArray(TempX).TypeCode = 5003 Or ListOfValues.AsArray(TempX).TypeCode = 5010 Or ListOfValues.AsArray(TempX).TypeCode = 5004 Then 'String, Integer, floating Point, Distance, Angle
                ThisCellRange.Cells(1, 1).Value = ListOfValues.AsArray(TempX).Value
            End If
            CheckColumnNumber = CheckColumnNumber + 1
        Next

        Return CurrentRow

    End Function

    ''' <summary>
    ''' Row and column are both 1-based numbers here, not letters.
    ''' </summary>
    Public Sub ExcelWriteString(Row As Integer, Column As Integer, valueToWrite As String)
        Dim thisCell As Excel.Range
        thisCell = ExcelWorkSheet.Cells(Row, Column)
        thisCell.Value = valueToWrite

    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to at most two letters. For 28: floor(27/26) = 1 gives 'A',
    ''' and 27 mod 26 = 1 gives 'B', so the result is "AB". Numbers of 26 and below take the
    ''' single-letter branch, so 3 gives "C".
    ''' </summary>
    Public Function NumToLetter(iCol As Integer) As String
        If iCol > 26 Then
            Return ChrW(Math.Floor((iCol - 1) / 26) + 64).ToString & ChrW(((iCol - 1) Mod 26) + 65).ToString
        Else

            Return ChrW(iCol + 64).ToString

        End If
    End Function

    ''' <summary>
    ''' Reads the letters as base-26 digits with A = 1, from right to left: "AB" gives 2·1 + 1·26 =
    ''' 28. Characters map by code minus 64, so only uppercase letters give column numbers, and an
    ''' empty string returns 0.
    ''' </summary>
    Public Function LetterToNum(colAdress As String) As Integer
        Dim columnNumber As Integer = 0
        Dim columnNumberPow As Integer
        Dim iChar As Integer

        Dim iNumChars(colAdress.Length - 1) As Integer

        For iChar = 0 To colAdress.Length - 1
            iNumChars(iChar) = Convert.ToInt32(colAdress.Chars(iChar)) - 64
        Next

        columnNumberPow = 1
        columnNumber = 0

        For iChar = iNumChars.Length - 1 To 0 Step -1
            columnNumber += iNumChars(iChar) * columnNumberPow
            columnNumberPow *= 26
        Next

        Return columnNumber
    End Function
    ''' <summary>
    ''' Same base-26 conversion, but it uppercases first and accumulates left to right: "ab" gives
    ''' 1, then 1·26 + 2 = 28.
    ''' </summary>
    Public Function LetterToNum2(columnLetter As String) As Integer
        columnLetter = columnLetter.ToUpper()
        Dim sum As Integer = 0
        For i As Integer = 0 To columnLetter.Length - 1
            sum *= 26
            Dim val1 = AscW("A"c)
            Dim val2 = AscW(columnLetter(i))
            sum += val2 - val1 + 1
        Next
        Return sum
    End Function


    ''' <summary>
    ''' Merges the 1-based rectangle from (rowStart, columnStart) to (rowEnd, columnEnd), then
    ''' applies the border and the alignment. When the merge spans more than one column, vertical
    ''' centring is set first as a default, and it stays unless cellVAlign is something other than
    ''' None.
    ''' </summary>
    Public Sub ExcelMergeCells(rowStart As Integer, rowEnd As Integer, columnStart As Integer, columnEnd As Integer, borderType As ExcelMergeCellBorderType, cellHAlign As ExcelMergeCellHAlignment, Optional cellVAlign As ExcelMergeCellVAlignment = ExcelMergeCellVAlignment.None)
        Dim MergeRange As Excel.Range
        MergeRange = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))

        MergeRange.Merge()

        If columnEnd > columnStart Then MergeRange.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        ' ExcelBorders already applies the alignment, so the ExcelAlign call that follows sets the
        ' same values again.
        ExcelBorders(MergeRange, borderType, cellHAlign, cellVAlign)
        ExcelAlign(MergeRange, cellHAlign, cellVAlign)

    End Sub

    ''' <summary>
    ''' Builds the range from numeric corners and hands it to the Range overload.
    ''' </summary>
    Public Sub ExcelBorders(rowStart As Integer, rowEnd As Integer, columnStart As Integer, columnEnd As Integer, borderType As ExcelMergeCellBorderType, alignHType As ExcelMergeCellHAlignment, Optional alignVType As ExcelMergeCellVAlignment = ExcelMergeCellVAlignment.None)
        'This assumes the range has already been merged.
        Dim AlignRange As Excel.Range
        AlignRange = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))

        ExcelBorders(AlignRange, borderType, alignHType, alignVType)
    End Sub

    ''' <summary>
    ''' Underline draws a thin bottom edge, and the three Around types call BorderAround at thin,
    ''' medium or thick weight. InteriorMedium sets continuous inside lines without setting a
    ''' weight. InteriorLight and InteriorHeavy match no case here, so they get only alignment;
    ''' ExcelBordersInterior handles them. Alignment is applied after the border in every case.
    ''' </summary>
    Public Sub ExcelBorders(rangeToUse As Excel.Range, borderType As ExcelMergeCellBorderType, alignHType As ExcelMergeCellHAlignment, alignVType As ExcelMergeCellVAlignment)
        'This assumes the range has already been merged.

        Select Case borderType
            Case ExcelMergeCellBorderType.None
                ' Do Nothing
            Case ExcelMergeCellBorderType.Underline
                rangeToUse.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
            Case ExcelMergeCellBorderType.AroundLight
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            Case ExcelMergeCellBorderType.AroundMedium
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlMedium)
            Case ExcelMergeCellBorderType.AroundHeavy
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThick)
            Case ExcelMergeCellBorderType.InteriorMedium
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
        End Select

        ExcelAlign(rangeToUse, alignHType, alignVType)

    End Sub
    ''' <summary>
    ''' Builds the range from numeric corners and hands it to the Range overload.
    ''' </summary>
    Public Sub ExcelBordersInterior(rowStart As Integer, rowEnd As Integer, columnStart As Integer, columnEnd As Integer, borderType As ExcelMergeCellBorderType, alignHType As ExcelMergeCellHAlignment, Optional alignVType As ExcelMergeCellVAlignment = ExcelMergeCellVAlignment.None)
        'This assumes the range has already been merged.
        Dim AlignRange As Excel.Range
        AlignRange = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))

        ExcelBordersInterior(AlignRange, borderType, alignHType, alignVType)
    End Sub
    ''' <summary>
    ''' Sets the inside horizontal and vertical lines to continuous, with a thin, medium or thick
    ''' weight for the three Interior types. Underline and the Around types draw nothing here and
    ''' only get alignment.
    ''' </summary>
    Public Sub ExcelBordersInterior(rangeToUse As Excel.Range, borderType As ExcelMergeCellBorderType, alignHType As ExcelMergeCellHAlignment, alignVType As ExcelMergeCellVAlignment)
        'This assumes the range has already been merged.

        Select Case borderType
            Case ExcelMergeCellBorderType.None
                ' Do Nothing
            Case ExcelMergeCellBorderType.InteriorLight
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
            Case ExcelMergeCellBorderType.InteriorMedium
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlMedium
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlMedium
            Case ExcelMergeCellBorderType.InteriorHeavy
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThick
                rangeToUse.Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThick
        End Select

        ExcelAlign(rangeToUse, alignHType, alignVType)

    End Sub

    ''' <summary>
    ''' Builds the range from numeric corners and hands it to the Range overload.
    ''' </summary>
    Public Sub ExcelAlign(rowStart As Integer, rowEnd As Integer, columnStart As Integer, columnEnd As Integer, alignHType As ExcelMergeCellHAlignment, alignVType As ExcelMergeCellVAlignment)
        'This assumes the range has already been merged.
        Dim AlignRange As Excel.Range
        AlignRange = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))

        ExcelAlign(AlignRange, alignHType, alignVType)
    End Sub

    ''' <summary>
    ''' None in either enum skips that property, which is how the vertical-centre default set by
    ''' ExcelMergeCells survives.
    ''' </summary>
    Public Sub ExcelAlign(rangeToUse As Excel.Range, alignHType As ExcelMergeCellHAlignment, alignVType As ExcelMergeCellVAlignment)
        'This assumes the range has already been merged.

        Select Case alignHType
            Case ExcelMergeCellHAlignment.None
                ' Do Nothing
            Case ExcelMergeCellHAlignment.Left
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Case ExcelMergeCellHAlignment.Center
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Case ExcelMergeCellHAlignment.Right
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        End Select


        Select Case alignVType
            Case ExcelMergeCellVAlignment.None
                ' Do Nothing
            Case ExcelMergeCellVAlignment.Top
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Case ExcelMergeCellVAlignment.Center
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Case ExcelMergeCellVAlignment.Bottom
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
        End Select
    End Sub
    ''' <summary>
    ''' The row 1 cells only serve to span the columns; setting ColumnWidth on the range gives every
    ''' column from columnStart to columnEnd the same width.
    ''' </summary>
    Public Sub ExcelColumnWidth(columnStart As Integer, columnEnd As Integer, columnWidth As Double)
        Dim AlignRange As Excel.Range
        AlignRange = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(1, columnStart), ExcelWorkSheet.Cells(1, columnEnd))
        AlignRange.ColumnWidth = columnWidth

    End Sub
    ''' <summary>
    ''' Search-only version of the two-column ExcelWrite. Returns the first row from 1 where both
    ''' cells are non-empty and contain their values, or 0 once 25 consecutive rows have at least
    ''' one of the two cells empty.
    ''' </summary>
    Public Function ExcelFindRow(Column1toCheck As String, Value1ToCheck As String, Column2toCheck As String, Value2ToCheck As String) As Integer
        Dim ThisCellRange As Excel.Range
        Dim CurrentRow As Integer = 1

        ThisCellRange = ExcelWorkSheet.Rows(CurrentRow)
        Dim StartColumn As String
        Dim StartColumn2 As String
        Dim CellValue As String
        Dim Cell2Value As String
        Dim LookingForRows As Boolean = True
        Dim EmptyCellCount As Integer = 0

        While LookingForRows
            StartColumn = Column1toCheck & CStr(CurrentRow)
            StartColumn2 = Column2toCheck & CStr(CurrentRow)

            CellValue = ExcelWorkSheet.Range(StartColumn).Value
            Cell2Value = ExcelWorkSheet.Range(StartColumn2).Value

            If CellValue IsNot Nothing And CellValue <> "" And Cell2Value IsNot Nothing And Cell2Value <> "" Then
                EmptyCellCount = 0
                If CellValue.Contains(Value1ToCheck) And Cell2Value.Contains(Value2ToCheck) Then
                    LookingForRows = False
                End If
            Else
                EmptyCellCount = EmptyCellCount + 1
            End If
            If EmptyCellCount >= 25 Then
                'No results
                LookingForRows = False
                Return 0
            End If
            If LookingForRows Then
                CurrentRow = CurrentRow + 1
            End If
        End While
        Return CurrentRow
    End Function


    ''' <summary>
    ''' Scans from ExcelStartRow for a row that passes every check in CheckBuffer. Returns that row,
    ''' or 0 after 25 consecutive rows whose checked cells are all empty. With ExactMatch the
    ''' trimmed, case-insensitive text must be equal; without it, the cell only has to contain the
    ''' value.
    ''' </summary>
    Public Function ExcelFindRow(ByVal ExcelStartRow As Integer, ByVal CheckBuffer As ResultBuffer, Optional ByVal ExactMatch As Boolean = True) As Integer

        Dim CheckRange As Excel.Range

        Dim CurrentRow As Integer = ExcelStartRow
        Dim TempRow As Integer = -1

        Dim ListLen As Integer = ceResultBuffer.ListLength(CheckBuffer)

        Dim LookingForRows As Boolean = True
        Dim EmptyCellCount As Integer = 0

        While LookingForRows
            Dim RowIsEmpty As Boolean = True
            Dim MatchesBuffer As Boolean = True

            Dim CheckLen As Integer = 0
            Dim ListSearching As Boolean = True
            While ListSearching
                Dim CellvalueToCompare As String
                Dim cellString As String
                Dim CellInfo As ResultBuffer = ceResultBuffer.Nth(CheckBuffer, CheckLen)

                ' Only entries of exactly four items whose second and third items have type code
                ' 5005 act as checks: the second gives the column letters and the third the
                ' expected text. Other entries are skipped, so a buffer with no such entry matches
                ' the first row scanned.
                If UBound(CellInfo.AsArray) = 3 Then
                    If CellInfo.AsArray(1).TypeCode = 5005 And CellInfo.AsArray(2).TypeCode = 5005 Then
                        Dim CellColumn As String = CStr(CellInfo.AsArray(1).Value)
                        Dim MatchingValue As String = CStr(CellInfo.AsArray(2).Value)
                        cellString = CellColumn & CStr(CurrentRow)
                        CellvalueToCompare = ExcelWorkSheet.Range(cellString).Value

                        If CellvalueToCompare IsNot Nothing And CellvalueToCompare <> "" Then

                            RowIsEmpty = False

                            CellvalueToCompare = CellvalueToCompare.Trim.ToUpper

                            ' And binds tighter than Or, so this reads as (not equal and exact) or
                            ' (not contained and not exact). With ExactMatch, " abc-1 " against
                            ' "ABC" fails because "ABC-1" differs; without it, the cell passes
                            ' because it contains "ABC".
                            If CellvalueToCompare <> MatchingValue.ToUpper.Trim And ExactMatch = True Or (Not CellvalueToCompare.ToUpper.Trim.Contains(MatchingValue.ToUpper.Trim) And ExactMatch = False) Then
                                'This is not a match.
                                MatchesBuffer = False
                                ListSearching = False
                            End If
                        Else
                            ' An empty checked cell fails the row but does not stop the inner
                            ' loop, so later checks can still mark the row non-empty and keep it
                            ' out of the empty-row count.
                            MatchesBuffer = False
                        End If
                    End If
                End If

                CheckLen = CheckLen + 1
                If CheckLen >= ListLen Then ListSearching = False
            End While

            If RowIsEmpty Then
                EmptyCellCount = EmptyCellCount + 1
            Else
                EmptyCellCount = 0
            End If

            If MatchesBuffer Then
                TempRow = CurrentRow
                LookingForRows = False
            End If

            ' The row advances even after a match, which is why the matched row is kept in
            ' TempRow.
            CurrentRow = CurrentRow + 1

            If EmptyCellCount >= 25 Then
                'No results
                LookingForRows = False
                Return 0
            End If
        End While

        Return TempRow

    End Function

    ''' <summary>
    ''' Joins the column letters and the row into an A1 address, so "B" and 7 give "B7". The value
    ''' comes back converted to String, and an empty cell gives Nothing.
    ''' </summary>
    Public Function ExcelRead(Column As String, Row As Integer) As String
        '
        'cells are passed to function as A1, B2, C3 or as columns and rows... and converted here for use
        '
        Dim StartColumn As String
        StartColumn = Column & CStr(Row)

        Return ExcelWorkSheet.Range(StartColumn).Value
    End Function

    ''' <summary>
    ''' Takes a full address such as "B7" and returns that cell's value converted to String.
    ''' </summary>
    Public Function ExcelRead(cellname As String) As String
        '
        'cells are passed to function as A1, B2, C3 or as columns and rows... and converted here for use
        '

        Return ExcelWorkSheet.Range(cellname).Value
    End Function
End Class
