' A settings dialog that trades data with AutoLISP as TypedValue lists. qGL_Data must be set
' before the form loads, because Load reads the keys "ext", "ext2", "PtNo", "chkZ", "chkMetric"
' and "chkUSFeet" from it to fill the controls, and it keeps the two extensions for the file
' pickers. qGL_RetVal holds a lone Nil until OK replaces it with a nested list of key/value pairs,
' so it is the result left once the form closes.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Public Class frmSDR
    ''' <summary>
    ''' Starts empty; Load adds the Nil that stands as the result if the form is closed without OK.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer = New ResultBuffer
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Extension without a leading dot, taken from the "ext" entry; it stays Nothing when no such
    ''' entry was supplied.
    ''' </summary>
    Dim qGL_ExtIn As String
    Dim qGL_ExtOut As String
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            ' Any exception from the file lookup or from showing help is swallowed, so the button
            ' then does nothing.
            Dim sPathName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, sPathName, "to_sdr")
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub frmSDR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This Nil is what remains in the buffer after Cancel or closing the window.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Nil)))
        Dim mGL_Resp As ArrayList = New ArrayList
        mGL_Resp.Clear()
        ' Only the first element returned for a key is used. Example: ext "sdr", DWGPREFIX
        ' "C:\Jobs\" and DWGNAME "Site.dwg" give "C:\Jobs\Site.sdr".
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ext")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            Dim fullFilePath As String = Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & CStr(mGL_Resp(0))
            txtFile.Text = fullFilePath
            qGL_ExtIn = mGL_Resp(0)
        End If
        mGL_Resp.Clear()
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ext2")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            Dim fullFilePath As String = Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & CStr(mGL_Resp(0))
            txtOutFile.Text = fullFilePath
            qGL_ExtOut = mGL_Resp(0)
        End If
        mGL_Resp.Clear()
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "PtNo")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            txtPtNo.Text = mGL_Resp(0)
        End If

        mGL_Resp.Clear()
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkZ")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            ' The stored value is converted to Boolean implicitly, so the entry must hold
            ' something that converts.
            chkZ.Checked = mGL_Resp(0)
        End If
        mGL_Resp.Clear()
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkMetric")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            ' Setting Checked here raises chkMetric_CheckedChanged, so a loaded true value
            ' disables chkUSFeet before its own value is loaded below.
            chkMetric.Checked = mGL_Resp(0)
        End If

        mGL_Resp.Clear()
        mGL_Resp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkUSFeet")
        If mGL_Resp.Count > 0 AndAlso mGL_Resp(0) IsNot Nothing Then
            chkUSFeet.Checked = mGL_Resp(0)
        End If

    End Sub

    Private Sub chkMetric_CheckedChanged(sender As Object, e As EventArgs) Handles chkMetric.CheckedChanged
        ' Metric and US feet are treated as exclusive: US feet can only be changed while Metric is
        ' cleared. The checkbox keeps whatever value it last had.
        chkUSFeet.Enabled = Not chkMetric.Checked
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click
        Dim filepath As String = txtFile.Text
        If filepath = "" Then
            ' An empty box falls back to the drawing's folder and name with the input extension.
            filepath = Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & qGL_ExtIn
        End If
        Dim fileFind As OpenFileDialog = New OpenFileDialog()
        fileFind.InitialDirectory = filepath
        fileFind.FileName = filepath
        fileFind.Filter = "In files(in)|*.in"
        fileFind.FilterIndex = 2
        fileFind.RestoreDirectory = True
        'LOOK FOR EXTENSION
        fileFind.Filter = "Fle In(" & qGL_ExtIn & ")|" & "*." & qGL_ExtIn
        ' The text box changes only when the user confirms. A cancelled dialog keeps the old path.
        If fileFind.ShowDialog() = DialogResult.OK Then
            txtFile.Text = fileFind.FileName
        End If
        fileFind.Dispose()
    End Sub

    Private Sub cmdOutFile_Click(sender As Object, e As EventArgs) Handles cmdOutFile.Click
        Dim maxValid As Boolean = True
        Dim SavefileFind As SaveFileDialog = New SaveFileDialog()
        Dim curOutFile As String = txtOutFile.Text
        If txtOutFile.Text <> "" Then
            Dim filename As String
            Dim directoryname As String
            directoryname = Path.GetDirectoryName(curOutFile)
            filename = Path.GetFileName(curOutFile)
            ' A typed path whose folder is missing stops here, the dialog is not shown, and the
            ' text stays as it was.
            If Directory.Exists(directoryname) = False Then
                MsgBox("Directory doesn't exist")
                maxValid = False
            Else
                SavefileFind.InitialDirectory = directoryname
            End If
        Else
            ' An empty box opens the dialog at c:\ and presets an empty file name.
            SavefileFind.InitialDirectory = "c:\"
        End If
        If maxValid = True Then 'This checks to see if we did not fail in directory checking above
            SavefileFind.Filter = "File Out(" & qGL_ExtOut & ")|" & "*." & qGL_ExtOut
            SavefileFind.FileName = curOutFile
            ' The dialog result is not checked, so the text box takes FileName whether the user
            ' saved or cancelled.
            SavefileFind.ShowDialog()
            txtOutFile.Text = SavefileFind.FileName
        End If
        SavefileFind.Dispose()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Releases the buffer holding the Nil before the answer list is built in a new one.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The outer list opens here. Each pair below is its own sublist, giving (("txtFile" path)
        ' ("txtOutFile" path) ("txtPtNo" text) ("chkZ" flag) ...). The keys differ from those read
        ' in Load.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtFile"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), CStr(txtFile.Text)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtOutFile"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), CStr(txtOutFile.Text)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtPtNo"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), CStr(txtPtNo.Text)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkZ"))
        ' solleRen_DxfBool turns the checkbox state into a TypedValue that is added as it is.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkZ.Checked)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkMetric"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkMetric.Checked)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), CInt(-1)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkUSFeet"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkUSFeet.Checked)))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))

        ' Closes the outer list opened first. The begin and end markers must stay balanced for the
        ' list to be well formed.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), CInt(-1)))

        ' Only this path leaves a list in qGL_RetVal; every other way of closing leaves the Nil.
        Me.Close()
    End Sub

End Class
