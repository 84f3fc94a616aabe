' Tests Excel automation when the button is clicked. The user picks a workbook, and TestExcel
' starts Excel through COM interop, opens the file read-only, takes the sheet named "Cultec
' Calculation Sheet" or else the first sheet, and reads cell A59. Each step writes a line to
' lstStatus, so the list shows how far the test got, and Excel is quit on each handled failure and
' on success.
Option Strict Off
Imports Microsoft.Office.Interop.Excel
''' <summary>
''' Code to check that the actual Excel object in Civil Essentials is working correctly
''' </summary>
''' <remarks></remarks>
Public Class frmExcelCheck
    'http://www.codeproject.com/Tips/586339/Export-Data-to-Excel
    'check is Excel already opened
    '   http://www.codeproject.com/Answers/166833/VB-NET-How-I-can-check-Excel-is-already-running
    Private ExcelApplication As Application
    Private ExcelWorkBook As Workbook
    Private ExcelWorkSheet As Worksheet
    Private TemplateRange As Range
    Private ExcelSheets As Sheets

    Private Sub frmExcelCheck_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    Private Sub TestExcel()
        Dim fileName As String
        'http://stackoverflow.com/questions/11702130/excel-file-chooser
        'show open file dialog, allowing all
        'filters its e.g. Excel2003 files/excel 2007 and up files/all files - options
        Dim dlg As New OpenFileDialog() With {
                            .Filter = "Excel Files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*",
                            .FilterIndex = 1,
                            .RestoreDirectory = True,
                            .Title = "Select Excel file to connect to"}

        ' If the dialog is cancelled, or the chosen path no longer exists, the test ends without
        ' clearing or writing the status list.
        If (dlg.ShowDialog() = DialogResult.OK) Then
            fileName = dlg.FileName
            If IO.File.Exists(fileName) Then

                lstStatus.Items.Clear()

                'Start Excel
                Try
                    ExcelApplication = New ApplicationClass
                    lstStatus.Items.Add("Excel Application Object Created")
                Catch ex As Exception
                    lstStatus.Items.Add("Could not create new excel application")
                    Exit Sub
                End Try

                'Make Excel Visible
                ExcelApplication.Visible = True

                'Open the workbook
                Try
                    ' By position the arguments mean: no link updates, read-only,
                    ' IgnoreReadOnlyRecommended False, Windows origin, Editable True, Notify
                    ' False, and not added to recent files; omitted arguments keep Excel's
                    ' defaults.
                    ExcelWorkBook = ExcelApplication.Workbooks.Open(fileName, 0, True, 5, , , False, XlPlatform.xlWindows, , True, False, , False)
                Catch ex As Exception
                    ' Turning an exception into Nothing lets the single check below handle both a
                    ' thrown error and a null result.
                    ExcelWorkBook = Nothing
                End Try
                If ExcelWorkBook Is Nothing Then
                    lstStatus.Items.Add("ERROR: Could not open selected Excel Workbook")
                    ExcelApplication.Quit()
                    Exit Sub
                End If
                lstStatus.Items.Add("Opened Excel Workbook")

                'Get the worksheet by name, otherwise the first one
                ExcelSheets = ExcelWorkBook.Sheets
                Try
                    ' Looking up a missing sheet name throws, so the Catch falls back to index 1,
                    ' which is the first sheet because Excel collections start at one. TryCast
                    ' yields Nothing if that sheet is not a worksheet.
                    ExcelWorkSheet = CType(ExcelSheets("Cultec Calculation Sheet"), Worksheet)
                Catch ex As Exception
                    ExcelWorkSheet = TryCast(ExcelSheets(1), Worksheet)
                End Try

                If ExcelWorkSheet Is Nothing Then
                    lstStatus.Items.Add("Could not get first worksheet")
                    ExcelApplication.Quit()
                    Exit Sub
                End If
                lstStatus.Items.Add("Obtained First worksheet")

                Dim cellID As String = "A59"
                Dim cellValue As String
                Try
                    ' An empty cell's Value is Nothing, so in that case the log line below ends
                    ' after "is ".
                    cellValue = CType(ExcelWorkSheet.Range(cellID).Value, String)
                Catch ex As Exception
                    lstStatus.Items.Add("Could not read cell: " & cellID)
                    ExcelApplication.Quit()
                    Exit Sub
                End Try

                lstStatus.Items.Add("Value of cell: " & cellID & " is " & cellValue)
                lstStatus.Items.Add("Test completed - passed")
                ExcelApplication.Quit()

            End If
        End If


    End Sub


    Private Sub cmdCheck_Click(sender As Object, e As EventArgs) Handles cmdCheck.Click
        TestExcel()
    End Sub

End Class
