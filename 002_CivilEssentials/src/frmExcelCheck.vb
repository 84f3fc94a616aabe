' A test form whose button runs TestExcel. The user picks a workbook file, Excel is started
' through COM interop and made visible, the workbook is opened, a worksheet is chosen, and the
' value of cell A59 is written to the lstStatus list. Each step appends a status line. Every
' handled failure after Excel starts calls Quit before returning, and so does the successful end.
' The Excel objects live in form fields, so each click overwrites the references left by the
' previous run.
#Region "Namespaces"
Imports Microsoft.Office.Interop

#End Region

''' <summary>
''' This is just a very basic form to help test Excel is being cleaned up
''' properly when a drawing closes
''' </summary>
''' <remarks></remarks>
Public Class frmExcelCheck
    Dim ExcelApplication As Excel.Application
    Dim ExcelWorkBook As Excel.Workbook
    Dim ExcelWorkSheet As Excel.Worksheet
    Dim TemplateRange As Excel.Range
    Dim ExcelSheets As Excel.Sheets

    Private Sub frmExcelCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Nothing happens unless the dialog returns OK and the chosen path exists. The status list is
    ''' cleared only then, so a cancelled dialog keeps the last run's messages.
    ''' </summary>
    Private Sub TestExcel()

        Dim strExcelFileName As String
        Dim ExcelFile As New Windows.Forms.OpenFileDialog

        ExcelFile.Filter = "Excel Files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        ExcelFile.FilterIndex = 1
        ExcelFile.RestoreDirectory = True
        ExcelFile.Title = "Select Excel file to connect to"

        If ExcelFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

            strExcelFileName = ExcelFile.FileName

            If System.IO.File.Exists(strExcelFileName) Then

                lstStatus.Items.Clear()

                ' If Excel cannot be created, the method returns without calling Quit, since no
                ' instance exists.
                Try
                    'Look up excel object
                    ExcelApplication = New Excel.ApplicationClass
                    lstStatus.Items.Add("Excel Application Object Created")

                Catch ex As Exception
                    lstStatus.Items.Add("Could not create new excel application")
                    Exit Sub
                End Try

                'Show the workbook to the user (our appllication will be windowed
                ExcelApplication.Visible = True

                ' Set to False here, so the Open branch below runs; the other branch would use a
                ' new blank workbook instead of the chosen file.
                Dim UseNewWorkBook As Boolean
                UseNewWorkBook = False

                If UseNewWorkBook Then

                    'Get new worksheet
                    ExcelWorkBook = ExcelApplication.Workbooks.Add

                    If ExcelWorkBook Is Nothing Then
                        lstStatus.Items.Add("Could not get first workbook")
                        ExcelApplication.Quit()
                        Exit Sub
                    Else
                        lstStatus.Items.Add("Obtained First Workbook")
                    End If

                    ExcelSheets = ExcelWorkBook.Sheets
                    ExcelWorkSheet = ExcelSheets.Item(1)

                    If ExcelWorkSheet Is Nothing Then
                        lstStatus.Items.Add("Could not get first worksheet")
                        ExcelApplication.Quit()
                        Exit Sub
                    Else
                        lstStatus.Items.Add("Obtained First worksheet")
                    End If
                Else
                    'Get new worksheet
                    Try
                        ' Opens the chosen file read-only with UpdateLinks 0, so external links
                        ' are not refreshed. Any exception becomes Nothing, so the single check
                        ' below handles every open failure.
                        ExcelWorkBook = ExcelApplication.Workbooks.Open(strExcelFileName, _
                                                                            0, _
                                                                            True, _
                                                                            5)
                    Catch ex As Exception
                        ExcelWorkBook = Nothing
                    End Try

                    If ExcelWorkBook Is Nothing Then
                        lstStatus.Items.Add("ERROR: Could not open selected Excel Workbook")
                        ExcelApplication.Quit()
                        Exit Sub
                    Else
                        lstStatus.Items.Add("Opened Excel Workbook")
                    End If

                    ExcelSheets = ExcelWorkBook.Sheets

                    Try
                        ' Item throws when no sheet has that name, and the first sheet is used
                        ' instead. TryCast yields Nothing if that sheet is not a worksheet, and
                        ' the next check reports that.
                        ExcelWorkSheet = ExcelSheets.Item("Cultec Calculation Sheet")

                    Catch ex As Exception
                        ExcelWorkSheet = TryCast(ExcelSheets.Item(1), Excel.Worksheet)
                    End Try

                    If ExcelWorkSheet Is Nothing Then
                        lstStatus.Items.Add("Could not get first worksheet")
                        ExcelApplication.Quit()
                        Exit Sub
                    Else
                        lstStatus.Items.Add("Obtained First worksheet")
                    End If

                End If

                Dim CellName As String
                CellName = "A59"
                Dim CellValue As String

                Try
                    ' Range.Value returns an Object. A blank cell gives Nothing, which the & below
                    ' shows as empty text.
                    CellValue = ExcelWorkSheet.Range(CellName).Value
                Catch ex As Exception
                    lstStatus.Items.Add("Could not read cell: " & CellName)
                    ExcelApplication.Quit()
                    Exit Sub
                End Try

                lstStatus.Items.Add("Value of cell: " & CellName & " is " & CellValue)

                lstStatus.Items.Add("Test completed - passed")

                ExcelApplication.Quit()

            End If

        End If
    End Sub

    Private Sub cmdCheck_Click(sender As Object, e As EventArgs) Handles cmdCheck.Click
        TestExcel()
    End Sub

End Class
