' Wraps Excel COM automation for an AutoCAD add-in: one instance holds an Excel application,
' workbook and worksheet, set by one of the open or create methods, and every read, write, search
' and format method acts on that worksheet. One of those setup methods must succeed first, and
' ExcelSaveAndClose saves, closes and quits that Excel instance. The ExcelWrite overloads take
' their values from an AutoCAD ResultBuffer and place them in consecutive columns from a start
' column. The target row is either given directly or found by scanning one or two key columns down
' from row 1 until a match or until 25 blank rows in a row. Option Compare Text makes the = and <>
' string tests case-insensitive, but String.Contains, IndexOf and the TypeCode tests are not
' affected by it.
Option Compare Text

Imports Excel = Microsoft.Office.Interop.Excel

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class ceExcel

    Dim IsFileOpen As Boolean
    Dim ExcelFileName As String
    ''' <summary>
    ''' These three fields are set together by ExcelNew, ExcelOpen and ExcelCreateNew, and are then
    ''' shared by every other method; ExcelWorkSheet is dereferenced with no null check, so a
    ''' successful setup call has to come first.
    ''' </summary>
    Dim ExcelApplication As Excel.Application
    Dim ExcelWorkBook As Excel.Workbook
    Dim ExcelWorkSheet As Excel.Worksheet

    ''' <summary>
    ''' Opens the file, then selects the named sheet. If the sheet is missing it closes the workbook,
    ''' quits Excel and returns False.
    ''' </summary>
    Public Function ExcelOpen(ByVal FileToOpen As String, ByVal Worksheet As String) As Boolean
        ' Calls the single-argument overload, which starts Excel and opens the file; its result
        ' becomes the provisional return value.
        ExcelOpen = ExcelOpen(FileToOpen)
        If ExcelOpen Then
            Dim tempSheet As Excel.Sheets = ExcelWorkBook.Sheets
            Try
                ' Item throws when no sheet has that name. The catch then returns False, closes
                ' the workbook without saving and quits the Excel process the overload started.
                ExcelWorkSheet = tempSheet.Item(Worksheet)
                ExcelWorkSheet.Activate()
            Catch ex As Exception
                ExcelOpen = False
                ExcelWorkBook.Close(False)
                ExcelApplication.Quit()
            End Try
        End If
    End Function

    ''Returns false if it can't start Excel
    ''Sets class variables
    Public Function ExcelNew() As Boolean

        'Start up Excel
        Try
            ' Each call starts a new Excel process through COM. A failure to start arrives as an
            ' exception, which is turned into a message box and a False result.
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try

        'If Excel could'nt be started exit out
        If ExcelApplication Is Nothing Then MsgBox("ERROR: EXCEL couldn't be started!") : Return False

        ExcelApplication.Visible = True
        ' Adds a blank workbook and takes the sheet Excel makes active in it as the working sheet.
        ExcelWorkBook = ExcelApplication.Workbooks.Add()
        Dim tempSheet As Excel.Sheets = ExcelWorkBook.Sheets
        ExcelWorkSheet = ExcelWorkBook.ActiveSheet
        Return True
    End Function

    ''Returns false if it can't start Excel
    ''Sets class variables
    Public Function ExcelOpen(ByVal FileToOpen As String) As Boolean

        ' Under VB string comparison, Nothing compares equal to "", so a null path is caught here
        ' as well as an empty one.
        If FileToOpen = "" Then
            MsgBox("You must select an exsisting Excel file before you continue")
            Return False
        End If

        ' FileInfo.Exists is False for a missing file and also for a path that names a directory.
        If Not New IO.FileInfo(FileToOpen).Exists Then
            MsgBox("You must select an exsisting Excel file before you continue")
            Return False
        End If

        'Start up Excel
        Try
            ExcelApplication = New Excel.ApplicationClass
            ' Force-disabling automation security stops macros from running in any workbook opened
            ' through this instance.
            ExcelApplication.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityForceDisable
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try

        'If Excel could'nt be started exit out
        If ExcelApplication Is Nothing Then MsgBox("ERROR: EXCEL couldn't be started!") : Return False

        'Open the workbook
        ExcelApplication.Visible = True

        Try
            ' Positional Workbooks.Open arguments: links are not updated (0), the file opens
            ' read/write, the read-only recommendation is not ignored, Editable is True, Notify is
            ' False and the file is not added to the recent-files list. Omitted arguments are
            ' passed as Type.Missing.
            ExcelWorkBook = ExcelApplication.Workbooks.Open(FileToOpen, 0, False, 5, Type.Missing, Type.Missing, False, Type.Missing, Type.Missing, True, False, Type.Missing, False, Type.Missing, Type.Missing)
        Catch ex As Exception
            ' Quits the new Excel process and then rethrows, so an open failure reaches the caller
            ' as an exception rather than as a False result.
            ExcelApplication.Quit()
            Throw
        End Try

        If ExcelWorkBook Is Nothing Then
            MsgBox("ERROR: Could not open selected Excel Workbook")
            ExcelApplication.Quit()
            Return False
        End If

        Dim tempSheet As Excel.Sheets = ExcelWorkBook.Sheets
        ' The working sheet is whichever sheet was active when the workbook was last saved, not a
        ' chosen one.
        ExcelWorkSheet = ExcelWorkBook.ActiveSheet

        Return True

    End Function

    ''' <summary>
    ''' Like ExcelNew, but without the Nothing check, and the window is shown only after the
    ''' workbook exists.
    ''' </summary>
    Public Function ExcelCreateNew() As Boolean
        'Start up Excel
        Try
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try
        'Open the workbook, and make the first work sheet active
        ExcelWorkBook = ExcelApplication.Workbooks.Add()
        ExcelWorkSheet = ExcelWorkBook.ActiveSheet
        ExcelApplication.Visible = True
        Return True
    End Function


    Public Function ExcelCreateNew(ByVal FileToCreate As String) As Boolean
        'Start up Excel
        Try
            ExcelApplication = New Excel.ApplicationClass
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Return False
        End Try
        'Open the workbook, and make the first work sheet active
        ExcelWorkBook = ExcelApplication.Workbooks.Add()
        ' Saves the new workbook to the given path at once, so a later ExcelSaveAndClose saves to
        ' that file. Errors from SaveAs are not caught here.
        ExcelWorkBook.SaveAs(FileToCreate)
        ExcelWorkSheet = ExcelWorkBook.ActiveSheet
        ExcelApplication.Visible = True

        Return True

    End Function

    ''' <summary>
    ''' The order matters: saving before Close means Close has nothing unsaved left to ask about,
    ''' and Quit then ends the process. This Function has no return value, so it returns Nothing.
    ''' </summary>
    Public Function ExcelSaveAndClose()
        ExcelWorkBook.Save()
        ExcelWorkBook.Close()
        ExcelApplication.Quit()
    End Function


    Public Function ExcelWrite(ByVal ColumntoCheck As String, ByVal ValueToCheck As String, ByVal ColumnToStart As String, ByVal ListOfValues As ResultBuffer) As Integer
        ' Passes AddAtEnd False, so when no row matches, nothing is written and 0 is returned.
        Return ExcelWrite(ColumntoCheck, ValueToCheck, ColumnToStart, ListOfValues, False)
    End Function


    ''' <summary>
    ''' Scans ColumntoCheck from row 1. The first non-blank cell that contains ValueToCheck as a
    ''' case-sensitive substring gets the buffer written across its row, and that row number is
    ''' returned. After 25 consecutive blank cells the scan stops and returns 0. If AddAtEnd is set,
    ''' the values are first written at the first of those blank rows. Example: data in A1 to A10
    ''' and no match; rows 11 to 35 are blank, so the scan stops at 35 with StartBlank 11, writes to
    ''' row 11 and returns 0.
    ''' </summary>
    Public Function ExcelWrite(ByVal ColumntoCheck As String, ByVal ValueToCheck As String, ByVal ColumnToStart As String, ByVal ListOfValues As ResultBuffer, AddAtEnd As Boolean) As Integer
        Dim CheckValue, Cell As String
        Dim Row As New Integer
        Dim Column As New Integer
        Row = 1
        Dim rg As Excel.Range = ExcelWorkSheet.Rows.Item(Row)

        Cell = ""
        'Check what the column to start is
        Dim ColLetter As String = ColumnToStart
        ' Only the first character of ColumnToStart counts. For example, "c" gives index 2 + 1 =
        ' 3, and "AB" is read as column 1.
        Column = "abcdefghijklmnopqrstuvwxyz".IndexOf(ColLetter(0)) + 1
        'If this is zero the column is a capital, if not it will be a lowercase
        If Column <= 0 Then Column = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(ColLetter(0)) + 1
        ' A first character that is not a letter leaves Column at 0, and the method returns 0
        ' without scanning.
        If Column <= 0 Then Return 0

        Dim Cont As Boolean = True
        Dim BlanksHit As Integer = 0
        Dim StartBlank As Integer = -1
        Do While Cont
            Cell = ColumntoCheck & Row
            ' An empty cell gives Nothing. A numeric cell is converted to its text form, so 12 is
            ' tested as "12".
            CheckValue = ExcelWorkSheet.Range(Cell).Value
            If Not CheckValue Is Nothing And CheckValue <> "" Then
                BlanksHit = 0
                StartBlank = -1
                If CheckValue.Contains(ValueToCheck) Then
                    Cont = False
                    Dim i As Integer
                    ' Column moves forward for every buffer entry, even one that is skipped, so
                    ' entry i always lands in start column + i. For example, with a start of C and
                    ' three entries, the entries go to C, D and E.
                    For i = 0 To UBound(ListOfValues.AsArray())
                        rg = ExcelWorkSheet.Cells.Item(Row, Column)
                        ' Only entries with one of these five type codes are written; any other
                        ' entry leaves its cell untouched. The numeric TypeCode is compared to
                        ' these strings after VB's implicit conversion.
                        If ListOfValues.AsArray(i).TypeCode = "5005" Or ListOfValues.AsArray(i).TypeCode = "5001" Or ListOfValues.AsArray(i).TypeCode = "5003" Or ListOfValues.AsArray(i).TypeCode = "5010" Or ListOfValues.AsArray(i).TypeCode = "5004" Then
                            rg.Cells(1, 1).Value = ListOfValues.AsArray(i).Value
                        End If
                        Column = Column + 1
                    Next
                End If
            Else
                BlanksHit = BlanksHit + 1
                ' StartBlank marks the first row of the current blank run. Because it is reset on
                ' each non-blank cell, when the limit is reached it points to the start of the
                ' final run.
                If StartBlank = -1 Then StartBlank = Row
            End If
            'do a check here for 25 blanks in a row stop searching there if told to

            If BlanksHit >= 25 Then
                If AddAtEnd = True Then
                    ' The append goes into the first blank row after the data, not the row where
                    ' the scan stopped. The method still returns 0 after appending.
                    Row = StartBlank
                    Dim i As Integer
                    For i = 0 To UBound(ListOfValues.AsArray())
                        rg = ExcelWorkSheet.Cells.Item(Row, Column)
                        If ListOfValues.AsArray(i).TypeCode = "5005" Or ListOfValues.AsArray(i).TypeCode = "5001" Or ListOfValues.AsArray(i).TypeCode = "5003" Or ListOfValues.AsArray(i).TypeCode = "5010" Or ListOfValues.AsArray(i).TypeCode = "5004" Then
                            rg.Cells(1, 1).Value = ListOfValues.AsArray(i).Value
                        End If
                        Column = Column + 1
                    Next
                End If
                Cont = False
                Return 0


            End If
            ' After a match, Row is not advanced, so the loop ends with Row still on the matched
            ' row, which is then returned.
            If Cont = True Then Row = Row + 1
        Loop
        Return Row
    End Function


    Public Function ExcelWrite(ByVal Column1toCheck As String, ByVal Value1ToCheck As String, ByVal Column2toCheck As String, ByVal Value2ToCheck As String, ByVal ColumnToStart As String, ByVal ListOfValues As ResultBuffer) As Integer
        Return ExcelWrite(Column1toCheck, Value1ToCheck, Column2toCheck, Value2ToCheck, ColumnToStart, ListOfValues, False)
    End Function

    ''' <summary>
    ''' Works like the single-key scan, but a row counts as non-blank only when both key cells have
    ''' text. It matches only when both contain their values. A row with either key cell empty
    ''' counts toward the 25-blank limit.
    ''' </summary>
    Public Function ExcelWrite(ByVal Column1toCheck As String, ByVal Value1ToCheck As String, ByVal Column2toCheck As String, ByVal Value2ToCheck As String, ByVal ColumnToStart As String, ByVal ListOfValues As ResultBuffer, AddAtEnd As Boolean) As Integer
        Dim CheckValue1, CheckValue2, Cell1, Cell2 As String
        Dim Row As New Integer
        Dim Column As New Integer
        Row = 1
        Dim rg As Excel.Range = ExcelWorkSheet.Rows.Item(Row)

        Cell1 = ""
        Cell2 = ""

        ' The whole ColumnToStart string is converted here, so a start column such as "AB" (28)
        ' works. LetterToNum does not upper-case its input, though.
        Column = LetterToNum(ColumnToStart)
        If Column <= 0 Then Return 0

        Dim Cont As Boolean = True
        Dim BlanksHit As Integer = 0
        Dim StartBlank As Integer = -1
        Do While Cont
            Cell1 = Column1toCheck & Row
            Cell2 = Column2toCheck & Row
            CheckValue1 = ExcelWorkSheet.Range(Cell1).Value
            CheckValue2 = ExcelWorkSheet.Range(Cell2).Value


            ' A row where only one key cell is filled is treated as blank and cannot match.
            If Not CheckValue1 Is Nothing And CheckValue1 <> "" And Not CheckValue2 Is Nothing And CheckValue2 <> "" Then
                BlanksHit = 0
                StartBlank = -1
                If CheckValue1.Contains(Value1ToCheck) And CheckValue2.Contains(Value2ToCheck) Then
                    Cont = False
                    Dim i As Integer
                    For i = 0 To UBound(ListOfValues.AsArray())
                        rg = ExcelWorkSheet.Cells.Item(Row, Column)
                        If ListOfValues.AsArray(i).TypeCode = "5005" Or ListOfValues.AsArray(i).TypeCode = "5001" Or ListOfValues.AsArray(i).TypeCode = "5003" Or ListOfValues.AsArray(i).TypeCode = "5010" Or ListOfValues.AsArray(i).TypeCode = "5004" Then
                            rg.Cells(1, 1).Value = ListOfValues.AsArray(i).Value
                        End If
                        Column = Column + 1
                    Next
                End If
            Else
                BlanksHit = BlanksHit + 1
                If StartBlank = -1 Then StartBlank = Row
            End If

            If BlanksHit >= 25 Then
                If AddAtEnd = True Then
                    Row = StartBlank
                    Dim i As Integer
                    For i = 0 To UBound(ListOfValues.AsArray())
                        rg = ExcelWorkSheet.Cells.Item(Row, Column)
                        If ListOfValues.AsArray(i).TypeCode = "5005" Or ListOfValues.AsArray(i).TypeCode = "5001" Or ListOfValues.AsArray(i).TypeCode = "5003" Or ListOfValues.AsArray(i).TypeCode = "5010" Or ListOfValues.AsArray(i).TypeCode = "5004" Then
                            rg.Cells(1, 1).Value = ListOfValues.AsArray(i).Value
                        End If
                        Column = Column + 1
                    Next
                End If
                Cont = False
                Return 0

            End If
            If Cont = True Then Row = Row + 1
        Loop
        Return Row
    End Function

    ''' <summary>
    ''' Writes the buffer straight into the given row, with no search. The column letters are
    ''' upper-cased before conversion, so "b" becomes column 2. The method returns Row, or 0 if the
    ''' column does not convert to a positive number.
    ''' </summary>
    Public Function ExcelWrite(ByVal Row As Integer, ByVal Column As String, ByVal ListOfValues As ResultBuffer) As Integer


        Dim rg As Excel.Range
        Dim Cell As String
        Dim Col, Ro As New Integer
        Ro = Row
        rg = ExcelWorkSheet.Rows.Item(Ro)
        Col = LetterToNum(Column.ToUpper)
        If Col <= 0 Then Return 0
        Dim i As Integer
        For i = 0 To UBound(ListOfValues.AsArray())
            rg = ExcelWorkSheet.Cells.Item(Ro, Col)
            If ListOfValues.AsArray(i).TypeCode = "5005" Or ListOfValues.AsArray(i).TypeCode = "5001" Or ListOfValues.AsArray(i).TypeCode = "5003" Or ListOfValues.AsArray(i).TypeCode = "5010" Or ListOfValues.AsArray(i).TypeCode = "5004" Then
                rg.Cells(1, 1).Value = ListOfValues.AsArray(i).Value
            End If
            Col = Col + 1
        Next
        Return Ro

    End Function

    Public Sub ExcelWriteString(ByVal Row As Integer, ByVal Column As Integer, ByVal valueToWrite As String)
        Dim rg As Excel.Range
        ' Row and Column are 1-based numbers here, not a letter address.
        rg = ExcelWorkSheet.Cells.Item(Row, Column)
        rg.Value = valueToWrite

    End Sub

    ''' <summary>
    ''' Produces at most two letters, so results are valid for 1 to 702. For example, 28 gives
    ''' Int(27/26) + 64 = 65 ("A") and 27 Mod 26 + 65 = 66 ("B"), so "AB". 26 stays on the
    ''' single-letter branch as "Z". Values below 1 give a non-letter character.
    ''' </summary>
    Public Function NumToLetter(ByVal iCol As Integer) As String
        'Converts a number to a letter
        If iCol > 26 Then
            NumToLetter = ChrW(Int((iCol - 1) / 26) + 64).ToString & ChrW((iCol - 1) Mod 26 + 65).ToString
        Else
            NumToLetter = (ChrW(iCol + 64).ToString)
        End If
    End Function

    Public Function LetterToNum(ByVal colAdress As String) As Integer
        'Converts a letter to a number
        Dim i As Integer
        Dim num As Integer
        ' Maps each character to its code minus 64, so "A" to "Z" become 1 to 26. A lowercase
        ' letter gives a value above 26, and an empty string returns 0.
        Dim v = New Integer(colAdress.Length - 1) {}
        For i = 0 To colAdress.Length - 1
            v(i) = Convert.ToInt32(colAdress.Chars(i)) - 64
        Next
        ' Add the values with the most significant to the right
        Dim factor As Integer = 1
        num = 0
        ' Walks from the rightmost character with factors 1, 26, 676 and so on. For example, "AB"
        ' gives 2*1 + 1*26 = 28.
        For pos = v.Length - 1 To 0 Step -1
            num += v(pos) * factor
            factor *= 26
        Next
        Return num
    End Function

    ''' <summary>
    ''' Same result as LetterToNum for letters, computed left to right (sum*26 + letter) after
    ''' upper-casing. For example, "ab" gives 1, then 1*26 + 2 = 28.
    ''' </summary>
    Public Function LetterToNum2(ByVal columnLetter As String) As Integer
        columnLetter = columnLetter.ToUpper()
        Dim sum As Integer = 0
        For i = 0 To columnLetter.Length - 1
            sum *= 26
            Dim A = AscW("A"c)
            Dim letter = AscW(columnLetter(i))
            sum += (letter - A) + 1
        Next
        Return sum
    End Function

    ''' <summary>
    ''' ExcelBorders handles None, Underline, the three Around values and InteriorMedium.
    ''' ExcelBordersInterior handles None and the three Interior values. Any value a method does not
    ''' handle leaves that range's borders unchanged.
    ''' </summary>
    Public Enum ExcelMergeCellBorderType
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
    ''' None, here and in the vertical enum, leaves the existing alignment as it is.
    ''' </summary>
    Public Enum ExcelMergeCellHAlignment
        None = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum ExcelMergeCellVAlignment
        None = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum


    Public Sub ExcelMergeCells(ByVal rowStart As Integer, ByVal rowEnd As Integer, ByVal columnStart As Integer, ByVal columnEnd As Integer, ByVal borderType As ExcelMergeCellBorderType, ByVal cellHAlign As ExcelMergeCellHAlignment, ByVal cellVAlign As ExcelMergeCellVAlignment)

        ' The range runs from the (rowStart, columnStart) cell to the (rowEnd, columnEnd) cell,
        ' with 1-based indexes.
        Dim mergeRange As Excel.Range = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))
        mergeRange.Merge()
        ' A merge wider than one column is centred vertically by default. The ExcelAlign calls
        ' below replace this only when cellVAlign is not None.
        If columnEnd > columnStart Then mergeRange.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        ExcelBorders(mergeRange, borderType, cellHAlign, cellVAlign)
        ExcelAlign(mergeRange, cellHAlign, cellVAlign)

    End Sub

    Public Sub ExcelBorders(ByVal rowStart As Integer, ByVal rowEnd As Integer, ByVal columnStart As Integer, ByVal columnEnd As Integer, ByVal borderType As ExcelMergeCellBorderType, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)
        Dim mergeRange As Excel.Range = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))
        ExcelBorders(mergeRange, borderType, alignHType, alignVType)
    End Sub

    ''' <summary>
    ''' Underline draws a thin bottom edge. The Around values draw an outline of thin, medium or
    ''' thick weight in the automatic colour. InteriorMedium sets continuous inside lines but leaves
    ''' their weight as it is. Alignment is applied afterwards in every case.
    ''' </summary>
    Public Sub ExcelBorders(ByVal rangeToUse As Excel.Range, ByVal borderType As ExcelMergeCellBorderType, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)
        Select Case borderType
            Case Is = ExcelMergeCellBorderType.Underline
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
            Case Is = ExcelMergeCellBorderType.AroundLight
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
            Case Is = ExcelMergeCellBorderType.AroundMedium
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlMedium, Excel.XlColorIndex.xlColorIndexAutomatic)
            Case Is = ExcelMergeCellBorderType.AroundHeavy
                rangeToUse.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThick, Excel.XlColorIndex.xlColorIndexAutomatic)
            Case Is = ExcelMergeCellBorderType.InteriorMedium
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
            Case Is = ExcelMergeCellBorderType.None
        End Select
        ExcelAlign(rangeToUse, alignHType, alignVType)

    End Sub

    Public Sub ExcelBordersInterior(ByVal rowStart As Integer, ByVal rowEnd As Integer, ByVal columnStart As Integer, ByVal columnEnd As Integer, ByVal borderType As ExcelMergeCellBorderType, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)
        Dim mergeRange As Excel.Range = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))
        ExcelBordersInterior(mergeRange, borderType, alignHType, alignVType)
    End Sub

    ''' <summary>
    ''' Each Interior value sets both the inside horizontal and the inside vertical lines to
    ''' continuous, with thin, medium or thick weight. Alignment is then applied.
    ''' </summary>
    Public Sub ExcelBordersInterior(ByVal rangeToUse As Excel.Range, ByVal borderType As ExcelMergeCellBorderType, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)
        Select Case borderType
            Case Is = ExcelMergeCellBorderType.InteriorLight
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
            Case Is = ExcelMergeCellBorderType.InteriorMedium
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlMedium
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlMedium
            Case Is = ExcelMergeCellBorderType.InteriorHeavy
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThick
                rangeToUse.Borders.Item(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThick
            Case Is = ExcelMergeCellBorderType.None
        End Select
        ExcelAlign(rangeToUse, alignHType, alignVType)

    End Sub

    Public Sub ExcelAlign(ByVal rowStart As Integer, ByVal rowEnd As Integer, ByVal columnStart As Integer, ByVal columnEnd As Integer, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)
        Dim mergeRange As Excel.Range = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(rowStart, columnStart), ExcelWorkSheet.Cells(rowEnd, columnEnd))
        ExcelAlign(mergeRange, alignHType, alignVType)
    End Sub

    ''' <summary>
    ''' Horizontal and vertical alignment are set independently, so either can be None while the
    ''' other is applied.
    ''' </summary>
    Public Sub ExcelAlign(ByVal rangeToUse As Excel.Range, ByVal alignHType As ExcelMergeCellHAlignment, ByVal alignVType As ExcelMergeCellVAlignment)

        Select Case alignHType
            Case Is = ExcelMergeCellHAlignment.Left
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Case Is = ExcelMergeCellHAlignment.Center
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Case Is = ExcelMergeCellHAlignment.Right
                rangeToUse.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Case Is = ExcelMergeCellHAlignment.None
        End Select

        Select Case alignVType
            Case Is = ExcelMergeCellVAlignment.Top
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Case Is = ExcelMergeCellVAlignment.Center
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Case Is = ExcelMergeCellVAlignment.Bottom
                rangeToUse.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
            Case Is = ExcelMergeCellVAlignment.None
        End Select


    End Sub

    Public Sub ExcelColumnWidth(ByVal columnStart As Integer, ByVal columnEnd As Integer, ByVal columnWidth As Double)
        ' Uses the row-1 cells only to span the columns. Setting ColumnWidth on the range sets
        ' every column from columnStart to columnEnd, in Excel's character-width units.
        Dim mergeRange As Excel.Range = ExcelWorkSheet.Range(ExcelWorkSheet.Cells(1, columnStart), ExcelWorkSheet.Cells(1, columnEnd))
        mergeRange.ColumnWidth = columnWidth
    End Sub

    ''' <summary>
    ''' Uses the same two-key scan as the two-column ExcelWrite, but writes nothing. It returns the
    ''' first row where both cells contain their values, or 0 after 25 consecutive rows where either
    ''' cell is empty.
    ''' </summary>
    Public Function ExcelFindRow(ByVal Column1toCheck As String, ByVal Value1ToCheck As String, ByVal Column2toCheck As String, ByVal Value2ToCheck As String) As Integer
        Dim CheckValue1, CheckValue2, Cell1, Cell2 As String
        Dim Row As New Integer
        Row = 1
        Dim rg As Excel.Range = ExcelWorkSheet.Rows.Item(Row)

        Cell1 = ""
        Cell2 = ""
        Dim Cont As Boolean = True
        Dim BlanksHit As Integer = 0
        Do While Cont
            Cell1 = Column1toCheck & Row
            Cell2 = Column2toCheck & Row
            CheckValue1 = ExcelWorkSheet.Range(Cell1).Value
            CheckValue2 = ExcelWorkSheet.Range(Cell2).Value

            If Not CheckValue1 Is Nothing And CheckValue1 <> "" And Not CheckValue2 Is Nothing And CheckValue2 <> "" Then
                BlanksHit = 0
                If CheckValue1.Contains(Value1ToCheck) And CheckValue2.Contains(Value2ToCheck) Then
                    Cont = False
                End If
            Else
                BlanksHit = BlanksHit + 1
            End If

            'do a check here for 25 blanks in a row stop searching there if told to
            If BlanksHit >= 25 Then
                Cont = False
                Return 0
            End If

            If Cont = True Then Row = Row + 1
        Loop
        Return Row
    End Function

    ''' <summary>
    ''' Scans down from ExcelStartRow and applies every criterion in CheckBuffer to each row,
    ''' returning the first row where all of them hold. A criterion is used only if its array has
    ''' four entries (UBound 3) and entries 1 and 2 both have type code 5005. Entry 1 gives the
    ''' column letter and entry 2 the expected text. A row where every checked cell is blank counts
    ''' toward a 25-row limit, after which 0 is returned.
    ''' </summary>
    Public Function ExcelFindRow(ByVal ExcelStartRow As Integer, ByVal CheckBuffer As ResultBuffer, Optional ByVal ExactMatch As Boolean = True) As Integer
        Dim Value As String

        Dim Row As Integer
        Dim CurrBufferPosition As Integer = ExcelStartRow
        Dim FirstMatchRow As Integer = -1

        Dim Column As String
        Dim i As Integer = ceResultBuffer.ListLength(CheckBuffer)

        Dim BufferMarker As Boolean = True
        Dim ConsecutiveBlanks As Integer = 0

        While BufferMarker
            ' MatchThisLine stays True only while the checked cells are blank, so it marks an
            ' empty row. If no criterion has the expected shape, AllMatches stays True and
            ' ExcelStartRow itself is returned.
            Dim MatchThisLine As Boolean = True
            Dim AllMatches As Boolean = True
            Dim C As Integer = 0
            Dim CheckMarker As Boolean = True

            While CheckMarker

                Dim RowCheck As ResultBuffer
                RowCheck = ceResultBuffer.Nth(CheckBuffer, C)
                'This runs for all values in the row
                If UBound(RowCheck.AsArray()) = 3 Then
                    If RowCheck.AsArray(1).TypeCode = 5005 And RowCheck.AsArray(2).TypeCode = 5005 Then
                        'Set value to write to and compare against
                        Dim replacement1 As String = RowCheck.AsArray(1).Value
                        Dim replacement2 As String = RowCheck.AsArray(2).Value
                        Column = replacement1
                        Dim CoordCell As String
                        Row = CurrBufferPosition
                        CoordCell = Column & Row
                        Value = CStr(ExcelWorkSheet.Range(CoordCell).Value)


                        If Not Value Is Nothing And Value <> "" Then
                            MatchThisLine = False
                            ' Both sides are trimmed and upper-cased, so the comparison ignores
                            ' case and surrounding spaces. For example, " abc " equals "ABC" when
                            ' ExactMatch is set and contains "B" when it is not.
                            Value = Value.Trim.ToUpper

                            ' And binds tighter than Or, so this reads as: (not equal And
                            ' ExactMatch) Or (not contained And Not ExactMatch). On a mismatch,
                            ' the remaining criteria for the row are skipped.
                            If (Not Value = replacement2.ToUpper.Trim) And ExactMatch Or ((Not Value.ToUpper.Trim.Contains(replacement2.ToUpper.Trim)) And Not ExactMatch) Then

                                AllMatches = False
                                CheckMarker = False
                            End If

                        Else
                            ' A blank criterion cell means the row cannot match, but the loop goes
                            ' on, so later criterion cells can still mark the row as non-blank.
                            AllMatches = False
                        End If
                    End If
                End If
                C = C + 1
                ' i is the criterion count taken before the loop, so C runs from 0 to i - 1 unless
                ' a mismatch stops it early.
                If C >= i Then CheckMarker = False
            End While
            If MatchThisLine = True Then
                ConsecutiveBlanks = ConsecutiveBlanks + 1
            Else
                ConsecutiveBlanks = 0
            End If
            If AllMatches = True Then
                FirstMatchRow = CurrBufferPosition
                BufferMarker = False
            End If

            CurrBufferPosition = CurrBufferPosition + 1

            If ConsecutiveBlanks >= 25 Then
                BufferMarker = False
                Return 0
            End If

        End While
        Return FirstMatchRow

    End Function

    ''' <summary>
    ''' Builds an A1-style address from the letter and number, for example "C" and 5 give "C5". An
    ''' empty cell returns Nothing, and a numeric cell returns its text form.
    ''' </summary>
    Public Function ExcelRead(ByVal Column As String, ByVal Row As Integer) As String
        Dim cellname = Column & Row
        Return ExcelWorkSheet.Range(cellname).Value
    End Function


    ''' <summary>
    ''' Accepts any A1-style address string and returns that cell's value converted to String.
    ''' </summary>
    Public Function ExcelRead(ByVal cellname As String) As String
        Return ExcelWorkSheet.Range(cellname).Value
    End Function


End Class
