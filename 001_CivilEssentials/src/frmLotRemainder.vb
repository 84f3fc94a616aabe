' Dialog that gathers settings for a lot-remainder calculation and returns them to the caller as a
' ResultBuffer of named groups. The caller fills the controls with LoadDataOnForm, shows the form,
' and reads RetBuff after it closes. RetBuff begins with a "returncode" group of "cancel", "ok" or
' "pick". For ok and pick, FormDataToResultBuffer then appends the Excel choice, the frontage
' distance and the list of numeric lot frontages.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmLotRemainder
    ''' <summary>
    ''' Result read by the caller after the form closes; each button handler replaces it with a new
    ''' buffer rather than adding to the old one.
    ''' </summary>
    Public RetBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

    ''' <summary>
    ''' Sets a cancel result up front, so closing the window without pressing a button still reports
    ''' cancel.
    ''' </summary>
    Private Sub lot_remainder_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RetBuff = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AddStringToResult(RetBuff, "returncode", "cancel")
    End Sub


    ''' <summary>
    ''' Each group is optional, and a missing group leaves that control as it is. Only the first
    ''' value of each group is read.
    ''' </summary>
    Public Sub LoadDataOnForm(ByVal InputData As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        Dim objResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim typedValueArray As Autodesk.AutoCAD.DatabaseServices.TypedValue()

        objResBuff = ceResultBuffer.GetGroup(InputData, "neworexisting")
        If objResBuff IsNot Nothing Then
            typedValueArray = objResBuff.AsArray()
            ' Any value other than "newexcel" selects the existing-file option.
            If typedValueArray(0).Value = "newexcel" Then
                rbnewexcel.Checked = True
                rbexistingexcel.Checked = False
            Else
                rbnewexcel.Checked = False
                rbexistingexcel.Checked = True
            End If
        End If

        objResBuff = ceResultBuffer.GetGroup(InputData, "excelfilename")
        If objResBuff IsNot Nothing Then
            typedValueArray = objResBuff.AsArray()
            txtExcelFile.Text = typedValueArray(0).Value
        End If

        objResBuff = ceResultBuffer.GetGroup(InputData, "frontage")
        If objResBuff IsNot Nothing Then
            typedValueArray = objResBuff.AsArray()
            frontage.Text = typedValueArray(0).Value.ToString
        End If

        Dim i, j As Integer
        Dim templist As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        objResBuff = ceResultBuffer.GetGroup(InputData, "lotfronts")
        If objResBuff IsNot Nothing Then


            ' "lotfronts" is a nested list. Each element fetched by Nth becomes one appended grid
            ' row, holding its first value as text; rows already in the grid are kept.
            Dim numlots As Integer = (ceResultBuffer.ListLength(objResBuff))
            For i = 0 To numlots - 1
                templist = ceResultBuffer.Nth(objResBuff, i)
                If templist IsNot Nothing Then
                    typedValueArray = templist.AsArray()
                    j = dglots.Rows.Add
                    dglots.Rows(j).Cells(0).Value = typedValueArray(0).Value.ToString
                End If

            Next i

        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a message and returns with the form still
    ''' open and RetBuff unchanged.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
        Dim i As Integer
        Dim numgoodlots As Integer = 0
        If Not IsNumeric(frontage.Text) Then
            MsgBox("Frontage Distance To Process must be numeric")
            Exit Sub
        End If
        If rbexistingexcel.Checked And txtExcelFile.Text.Trim = "" Then
            MsgBox("If using an existing Excel file, you must specify the excel file name")
            Exit Sub
        End If
        If rbexistingexcel.Checked And txtExcelFile.Text.Trim <> "" And Not System.IO.File.Exists(txtExcelFile.Text) Then
            MsgBox("The excel file does not exist. Please make sure the file exists")
            Exit Sub
        End If

        If Me.dglots.Rows.Count < 1 Then
            MsgBox("You have not entered any lot frontages to use in the calculation. Please enter some.")
            Exit Sub
        End If
        ' Only non-empty numeric cells count. For example, rows "50", "" and "abc" give one good
        ' lot, so OK proceeds; the blank and text rows are later dropped by
        ' FormDataToResultBuffer.
        For i = 0 To dglots.Rows.Count - 1
            If Not IsNothing(dglots.Rows(i).Cells(0).Value) Then
                If IsNumeric(dglots.Rows(i).Cells(0).Value) Then
                    numgoodlots = numgoodlots + 1
                End If
            End If
        Next
        If numgoodlots < 1 Then
            MsgBox("You have not entered any lot frontages to use in the calculation. Please enter some.")
            Exit Sub
        End If


        ' A fresh buffer drops the cancel code set on load, so "ok" is the only return code.
        RetBuff = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AddStringToResult(RetBuff, "returncode", "ok")

        FormDataToResultBuffer()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends to the current RetBuff, so the caller must already have reset it and added the
    ''' return code. The file name is written only for the existing-file option.
    ''' </summary>
    Private Sub FormDataToResultBuffer()

        If rbnewexcel.Checked Then
            AddStringToResult(RetBuff, "neworexisting", "newexcel")
        Else
            AddStringToResult(RetBuff, "neworexisting", "existingexcel")
            AddStringToResult(RetBuff, "excelfilename", txtExcelFile.Text)
        End If
        If IsNumeric(frontage.Text) Then
            AddDoubleToResult(RetBuff, "frontage", CDbl(frontage.Text))
        Else
            ' Reached only from the pick button, since OK has already rejected a non-numeric
            ' frontage.
            AddDoubleToResult(RetBuff, "frontage", 0.0)
        End If


        Dim i As Integer
        Dim rbfronts As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer


        For i = 0 To dglots.Rows.Count - 1
            If Not IsNothing(dglots.Rows(i).Cells(0).Value) Then
                If IsNumeric(dglots.Rows(i).Cells(0).Value) Then
                    Dim afront As Double
                    afront = dglots.Rows(i).Cells(0).Value
                    ' Every valid frontage is stored as a double under the same group code 5001,
                    ' and the list is nested under "lotfronts".
                    rbfronts.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, afront))
                End If
            End If

        Next i
        AddResultBufferToResult(RetBuff, "lotfronts", rbfronts)

    End Sub


    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Me.dglots.Rows.Add()

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
        ' The row at the last index is never removed. With three rows, rows 0 and 1 can be deleted
        ' but row 2 cannot.
        If dglots.CurrentRow.Index < dglots.Rows.Count - 1 Then
            dglots.Rows.RemoveAt(dglots.CurrentRow.Index)
        End If
    End Sub

    ''' <summary>
    ''' Shared by both radio handlers, so the file box and browse button are enabled only while the
    ''' existing-file option is checked.
    ''' </summary>
    Private Sub RadioButtonChange()
        If rbexistingexcel.Checked = True Then
            txtExcelFile.Enabled = True
            cmdFileSelect.Enabled = True
        Else
            txtExcelFile.Enabled = False
            cmdFileSelect.Enabled = False
        End If
    End Sub

    Private Sub rbnewexcel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbnewexcel.CheckedChanged
        RadioButtonChange()
    End Sub

    Private Sub rbexistingexcel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbexistingexcel.CheckedChanged
        RadioButtonChange()
    End Sub


    ''' <summary>
    ''' Returns the current settings with a "pick" code and skips all of cmdOk's checks, so the
    ''' frontage may be written as 0.0 and the lot list may be empty.
    ''' </summary>
    Private Sub cmdPickDistance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPickDistance.Click
        RetBuff = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AddStringToResult(RetBuff, "returncode", "pick")
        FormDataToResultBuffer()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        RetBuff = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AddStringToResult(RetBuff, "returncode", "cancel")
        Me.Close()
    End Sub

    Private Sub cmdFileSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFileSelect.Click

        ' Starts the dialog at the typed path; the text box changes only when the user confirms
        ' with OK.
        OpenExcelFileDialog.FileName = txtExcelFile.Text
        If OpenExcelFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtExcelFile.Text = OpenExcelFileDialog.FileName
        End If

    End Sub


    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database
        db = GetCurDwg()

        Dim strme As String
        Try
            ' Looks up the help file through the host's file search for the current drawing. Any
            ' exception is swallowed, so a missing help file just does nothing.
            strme = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, strme, "lotremainder.htm")
        Catch ex As System.Exception
        End Try
    End Sub


End Class
