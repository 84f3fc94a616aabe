' Shows a dialog that gathers options for drawing lines from a text file and point data, and
' passes them back to the caller in a ResultBuffer. When the form loads, it pre-fills the file and
' point number boxes from the caller's qGL_Data. It also lists the drawing's point groups, leaving
' out "_All Points". The option handlers switch which inputs are enabled. OK replaces qGL_RetVal
' with the chosen values in a fixed order, and Cancel closes with the Nil placeholder set at load
' still in place. Text comparison means the "_All Points" check ignores case.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmFromDesc
    ''' <summary>
    ''' Result read by the caller after the form closes: a single Nil if the user cancels, or the
    ''' ordered values written by cmdOK_Click.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input pairs from the caller, set before the form loads; only the "txtfile" and "pointnumber"
    ''' entries are read.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Public qOK As Boolean = False
    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim bFolderExists As Boolean = True
        Dim qFdialog As New OpenFileDialog
        ' If the typed path's folder is missing, the user gets a message and no file dialog. A
        ' bare file name gives an empty directory, so it takes that branch too.
        If txtFile.Text <> "" Then
            Dim strPath As String = txtFile.Text
            Dim sDirectory As String = System.IO.Path.GetDirectoryName(strPath)
            Dim sFileName As String = System.IO.Path.GetFileName(strPath)

            If Not System.IO.Directory.Exists(sDirectory) Then
                MsgBox("Directory doesn't exist")
                bFolderExists = False
            Else
                qFdialog.InitialDirectory = sDirectory
            End If
        Else
            qFdialog.InitialDirectory = "c:\"
        End If
        If bFolderExists Then
            qFdialog.Filter = "Debug Log Files (*.txt)|*.txt|All Files (*.*)|*.*"
            If qFdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then txtFile.Text = qFdialog.FileName
        End If
    End Sub

    Private Sub rbUseAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUseAll.CheckedChanged
        ' Each handler acts only when its own control becomes checked, so whichever option was
        ' last checked decides what is enabled. Only point-number sorting enables the number box,
        ' and only the point-group option enables the list.
        If rbUseAll.Checked Then
            txtPtNo.Enabled = False
            ListBox1.Enabled = False
        End If
    End Sub

    Private Sub chksortPtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksortPtNo.CheckedChanged
        If chksortPtNo.Checked Then
            txtPtNo.Enabled = True
            ListBox1.Enabled = False
        End If
    End Sub

    Private Sub chkSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelect.CheckedChanged
        If chkSelect.Checked Then
            txtPtNo.Enabled = False
            ListBox1.Enabled = False
        End If
    End Sub

    Private Sub rbPointGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPointGroup.CheckedChanged
        If rbPointGroup.Checked Then
            txtPtNo.Enabled = False
            ListBox1.Enabled = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim CurDB As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile throws if the help file cannot be found; the exception is caught and
            ' ignored, so no help appears.
            Dim myFileName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", CurDB, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, myFileName, "F_Desc.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Private Sub frmFromDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'sets tempstorage as wceFilter output
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim mItems As New ArrayList
        mItems.Clear()

        mItems = solleRen_CleanAssoc(qGL_Data, "txtfile")

        ' Only the first value for each key is used, and an empty or Nothing result leaves the box
        ' as designed.
        If mItems.Count > 0 AndAlso mItems(0) IsNot Nothing Then
            txtFile.Text = mItems(0).ToString
        End If
        mItems.Clear()
        mItems = solleRen_CleanAssoc(qGL_Data, "pointnumber")
        If mItems.Count > 0 AndAlso mItems(0) IsNot Nothing Then
            txtPtNo.Text = mItems(0).ToString
        End If
        mItems.Clear()

        'begin process to load existing point groups
        'if there are no point groups, don't bother populating the list
        Dim PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups = ceApp.AeccCOMApp.ActiveDocument.PointGroups

        If PointGroups.Count > 0 Then
            Dim Pts() As String = Nothing
            ' The array starts at the full group count and shrinks by one slot for each "_All
            ' Points" it skips. For example, 5 groups including "_All Points" leave 4 names, with
            ' no empty slot.
            ReDim Pts(0 To PointGroups.Count - 1)
            Dim indexPt As Integer = 0
            Dim I As Integer
            For I = 0 To PointGroups.Count - 1
                If PointGroups.Item(I).Name <> "_All Points" Then
                    Pts(indexPt) = PointGroups.Item(I).Name
                    indexPt += 1
                Else
                    Array.Resize(Pts, Pts.Length - 1)
                End If
            Next
            ListBox1.Items.AddRange(Pts)
            ' The first group is preselected so the list has a value to return on OK.
            If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The Nil placeholder buffer is disposed and replaced, so only the OK values are returned.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The caller reads these values by position: file path, line type, sort-by-number flag,
        ' point number text, select flag, point-group flag, group name.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtFile.Text))
        Dim LineType As String '2dpline, 3dpline, featureLine
        If rb2dPline.Checked Then
            LineType = "2D"
        ElseIf rb3dPline.Checked Then
            LineType = "3D"
        ElseIf rbFeatureLine.Checked Then
            LineType = "FEATURELINE"
        End If

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, LineType))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chksortPtNo.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPtNo.Text))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkSelect.Checked)))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(rbPointGroup.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, ListBox1.SelectedItem))
        Me.Close()
    End Sub
End Class
