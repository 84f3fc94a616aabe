' A Windows Forms dialog collects the inputs for a lot remainder calculation and returns them to
' its caller in the public ResultBuffer RetBuff. The caller can prefill the form with
' LoadDataOnForm, which reads the same tagged groups that FormDataToResultBuffer writes:
' neworexisting, excelfilename, frontage and lotfronts. Each button that closes the form replaces
' RetBuff with a new buffer whose first entry is a returncode of ok, pick or cancel. The ok and
' pick paths then append the form data. Option Compare Text makes the string comparisons here
' ignore case, so a stored value of "NewExcel" still matches "newexcel".
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotRemainder
    ''' <summary>
    ''' The caller reads this after the form closes, and each exit path rebuilds it, so data from an
    ''' earlier close does not carry over.
    ''' </summary>
    Public RetBuff As ResultBuffer

    Private Sub lot_remainder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This sets a default so that closing the window without using a button still reports
        ' cancel.
        RetBuff = New ResultBuffer
        ceResultBuffer.AddStringToResult(RetBuff, "returncode", "cancel")
    End Sub

    ''' <summary>
    ''' Every group is optional, and a missing group leaves its control as designed. Only the first
    ''' value of each group is read, except for lotfronts, where each element becomes its own grid
    ''' row.
    ''' </summary>
    Public Sub LoadDataOnForm(ByVal InputData As ResultBuffer)
        Dim InputGroup As ResultBuffer

        InputGroup = ceResultBuffer.GetGroup(InputData, "neworexisting")
        If Not InputGroup Is Nothing Then
            ' Any value other than newexcel selects the existing-file option.
            If InputGroup.AsArray()(0).Value = "newexcel" Then
                rbnewexcel.Checked = True
                rbexistingexcel.Checked = False
            Else
                rbnewexcel.Checked = False
                rbexistingexcel.Checked = True
            End If
        End If

        InputGroup = ceResultBuffer.GetGroup(InputData, "excelfilename")
        If Not InputGroup Is Nothing Then
            txtExcelFile.Text = CStr(InputGroup.AsArray()(0).Value)
        End If

        InputGroup = ceResultBuffer.GetGroup(InputData, "frontage")
        If Not InputGroup Is Nothing Then
            frontage.Text = InputGroup.AsArray()(0).Value.ToString
        End If

        Dim a, b As Integer
        Dim tempBuff As ResultBuffer

        InputGroup = ceResultBuffer.GetGroup(InputData, "lotfronts")
        If Not InputGroup Is Nothing Then

            ' Each lotfronts element adds one grid row holding the text of its first value, and
            ' null elements are skipped.
            For a = 0 To ceResultBuffer.ListLength(InputGroup) - 1

                tempBuff = ceResultBuffer.Nth(InputGroup, a)
                If Not tempBuff Is Nothing Then

                    b = dglots.Rows.Add()
                    dglots.Rows(b).Cells(0).Value = tempBuff.AsArray()(0).Value.ToString

                End If

            Next

        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim i, RowCount As Integer
        RowCount = 0


        If Not IsNumeric(frontage.Text) Then
            MsgBox("Frontage Distance To Process must be numeric")
            Exit Sub
        End If

        ' A new workbook needs no file name, so the name is only required for the existing-file
        ' option.
        If rbexistingexcel.Checked And txtExcelFile.Text.Trim = "" Then
            MsgBox("If using an existing Excel file, you must specify the excel file name")
            Exit Sub
        End If

        If rbexistingexcel.Checked And txtExcelFile.Text.Trim <> "" And Not System.IO.File.Exists(txtExcelFile.Text) Then
            MsgBox("The excel file does not exist. Please make sure the file exists")
            Exit Sub
        End If

        If dglots.Rows.Count < 1 Then
            MsgBox("You have not entered any lot frontages to use in the calculation. Please enter some.")
            Exit Sub
        End If

        ' make sure they have at least one line entered
        For i = 0 To dglots.Rows.Count - 1
            ' Only rows whose first cell is numeric are counted. FormDataToResultBuffer drops
            ' blank or text rows in the same way, so this check ensures that at least one usable
            ' frontage is returned.
            If Not dglots.Rows(i).Cells(0).Value Is Nothing Then
                If IsNumeric(dglots.Rows(i).Cells(0).Value) Then
                    RowCount += 1
                End If
            End If
        Next

        If RowCount < 1 Then
            MsgBox("You have not entered any lot frontages to use in the calculation. Please enter some.")
            Exit Sub
        End If


        ' The new buffer replaces the cancel default. Returncode is written first and the form
        ' data follows.
        RetBuff = New ResultBuffer
        ceResultBuffer.AddStringToResult(RetBuff, "returncode", "ok")

        Call FormDataToResultBuffer()

        Me.Close()
    End Sub

    Private Sub FormDataToResultBuffer()
        Dim a As Integer
        Dim b As Double
        Dim tempBuff As ResultBuffer

        If rbnewexcel.Checked = True Then
            ' For a new workbook no excelfilename group is written at all.
            ceResultBuffer.AddStringToResult(RetBuff, "neworexisting", "newexcel")
        Else
            ceResultBuffer.AddStringToResult(RetBuff, "neworexisting", "existingexcel")
            ceResultBuffer.AddStringToResult(RetBuff, "excelfilename", txtExcelFile.Text)
        End If
        ' OK has already validated frontage, but the pick path has not, so a non-numeric entry is
        ' stored as 0.
        If IsNumeric(frontage.Text) Then
            ceResultBuffer.AddDoubleToResult(RetBuff, "frontage", frontage.Text)
        Else
            ceResultBuffer.AddDoubleToResult(RetBuff, "frontage", 0)
        End If


        tempBuff = New ResultBuffer

        ' Numeric cells become Doubles in grid order, so rows "50", "abc" and "62.5" yield 50 and
        ' 62.5.
        For a = 0 To dglots.Rows.Count - 1
            If Not dglots.Rows(a).Cells(0).Value Is Nothing Then
                If IsNumeric(dglots.Rows(a).Cells(0).Value) Then
                    b = dglots.Rows(a).Cells(0).Value
                    tempBuff.Add(New TypedValue(LispDataType.Double, b))
                End If
            End If
        Next

        ceResultBuffer.AddResultBufferToResult(RetBuff, "lotfronts", tempBuff)

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        dglots.Rows.Add()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' A row is removed only when the current row is not the last row in the grid.
        If dglots.CurrentRow.Index < dglots.Rows.Count - 1 Then dglots.Rows.RemoveAt(dglots.CurrentRow.Index)
    End Sub

    Private Sub RadioButtonChange()
        ' Both the file box and the browse button are usable only for the existing-file option,
        ' and both radio handlers share this routine.
        txtExcelFile.Enabled = rbexistingexcel.Checked
        cmdFileSelect.Enabled = rbexistingexcel.Checked
    End Sub

    Private Sub rbnewexcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnewexcel.CheckedChanged
        Call RadioButtonChange()
    End Sub

    Private Sub rbexistingexcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbexistingexcel.CheckedChanged
        Call RadioButtonChange()
    End Sub

    Private Sub cmdPickDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickDistance.Click
        ' Pick skips OK's validation and saves the current entries under the same keys that
        ' LoadDataOnForm reads.
        RetBuff = New ResultBuffer
        ceResultBuffer.AddStringToResult(RetBuff, "returncode", "pick")

        Call FormDataToResultBuffer()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RetBuff = New ResultBuffer
        ceResultBuffer.AddStringToResult(RetBuff, "returncode", "cancel")
        Me.Close()
    End Sub

    Private Sub cmdFileSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileSelect.Click
        ' The dialog opens at the current text, and the box changes only if the user confirms with
        ' OK.
        OpenExcelFileDialog.FileName = txtExcelFile.Text
        If OpenExcelFileDialog.ShowDialog = DialogResult.OK Then txtExcelFile.Text = OpenExcelFileDialog.FileName

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim acCurDb As Database = ceDatabase.GetCurDwg()
        Dim sHelpFilePath As String

        Try
            ' FindFile searches the host's file search paths for the help file. Any exception from
            ' finding or showing it is swallowed, so Help then does nothing.
            sHelpFilePath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)

            Help.ShowHelp(Me.cmdHelp, sHelpFilePath, "lotremainder.htm")
        Catch ex As System.Exception
        End Try
    End Sub
End Class
