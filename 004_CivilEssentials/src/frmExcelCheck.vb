' Tests Excel automation from a form: clicking cmdCheck lets the user pick a workbook, opens it
' read-only in a new visible Excel instance, finds the target worksheet and reads one cell,
' logging each step to lstStatus. When a step fails, it logs a message, quits Excel and stops. The
' Excel objects are kept in fields and overwritten on each run.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmExcelCheck

    ''' <summary>
    ''' These hold the Excel objects of the most recent check and are replaced each time TestExcel
    ''' runs.
    ''' </summary>
    Private ExcelApplication As Excel.Application
    Private ExcelWorkBook As Excel.Workbook
    Private ExcelWorkSheet As Excel.Worksheet
    Private TemplateRange As Excel.Range
    Private ExcelSheets As Excel.Sheets

    Private Sub frmExcelCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub TestExcel()
        Dim strFileName As String
        Dim dlgOpen As New OpenFileDialog()

        dlgOpen.Filter = "Excel Files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        dlgOpen.FilterIndex = 1
        dlgOpen.RestoreDirectory = True
        dlgOpen.Title = "Select Excel file to connect to"

        If dlgOpen.ShowDialog() = DialogResult.OK Then
            strFileName = dlgOpen.FileName

            ' A cancelled dialog or a file that no longer exists ends the method without any
            ' message.
            If System.IO.File.Exists(strFileName) Then
                lstStatus.Items.Clear()

                Dim strCell, strValue As String

                Try
                    ExcelApplication = New Excel.Application()
                    lstStatus.Items.Add("Excel Application Object Created")
                Catch ex As Exception
                    lstStatus.Items.Add("Could not create new excel application")
                    Exit Sub
                End Try

                ExcelApplication.Visible = True

                Try
                    ' Opens the file read-only, with links not updated and without adding it to
                    ' the recent-files list; any failure is turned into Nothing so that the check
                    ' below reports it.
                    ExcelWorkBook = ExcelApplication.Workbooks.Open(strFileName, 0, True, 5, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, System.Reflection.Missing.Value, System.Reflection.Missing.Value, True, False, System.Reflection.Missing.Value, False, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Catch ex As Exception
                    ExcelWorkBook = Nothing
                End Try

                If ExcelWorkBook Is Nothing Then
                    lstStatus.Items.Add("ERROR: Could not open selected Excel Workbook")
                    ExcelApplication.Quit()
                    Exit Sub
                End If

                lstStatus.Items.Add("Opened Excel Workbook")

                ExcelSheets = ExcelWorkBook.Sheets

                Try
                    ' Excel sheet indexes start at 1, so when the named sheet is missing the first
                    ' sheet is tried; TryCast yields Nothing if that sheet is not a worksheet,
                    ' which the next check reports.
                    ExcelWorkSheet = CType(ExcelSheets("Cultec Calculation Sheet"), Excel.Worksheet)
                Catch ex As Exception
                    ExcelWorkSheet = TryCast(ExcelSheets(1), Excel.Worksheet)
                End Try

                If ExcelWorkSheet Is Nothing Then
                    lstStatus.Items.Add("Could not get first worksheet")
                    ExcelApplication.Quit()
                    Exit Sub
                End If

                lstStatus.Items.Add("Obtained First worksheet")

                strCell = "A59"

                Try
                    strValue = CStr(ExcelWorkSheet.Range(strCell).Value)
                Catch ex As Exception
                    lstStatus.Items.Add("Could not read cell: " & strCell)
                    ExcelApplication.Quit()
                    Exit Sub
                End Try

                lstStatus.Items.Add("Value of cell: " & strCell & " is " & strValue)
                lstStatus.Items.Add("Test completed - passed")

                ExcelApplication.Quit()
            End If
        End If
    End Sub

    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        TestExcel()
    End Sub

End Class
