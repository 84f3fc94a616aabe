' Lets the user build a table of station and width pairs along a Civil 3D alignment and returns it
' to the calling AutoLISP code as a ResultBuffer. The caller fills qGL_Data with association data
' before the form loads. The Load handler reads the alignment handle and a saved increment from
' that data, then seeds the table with the alignment's start and end stations. Add, Update, Delete
' and Load copy the ListView into a List of string arrays, change that list, sort it numerically
' by station and refill the view, so rows stay ordered by station. qGL_RetVal holds only nil until
' OK rebuilds it, so Cancel or closing the window hands back nil.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmTaper
    ''' <summary>
    ''' Result read by the caller after the form closes; Load puts a single nil in it and OK
    ''' replaces it with the increment and the table.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Alignment found from the handle stored under "cur_aln"; Load uses only its starting and
    ''' ending stations.
    ''' </summary>
    Private qGL_CurAln As Autodesk.AECC.Interop.Land.AeccAlignment
    ''' <summary>
    ''' Must be assigned before the form is shown, because Load reads the "cur_aln",
    ''' "frmTaperIncrement", "FileIn" and "FileOut" entries from it.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Private qGL_FileIn As String
    Private qGL_FileOut As String
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim dCurDwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            ' Looks up the help file on AutoCAD's search paths relative to the current drawing;
            ' any exception from the lookup or the help viewer is swallowed, so the button simply
            ' does nothing.
            Dim chm As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dCurDwg, FindFileHint.Default)
            Call System.Windows.Forms.Help.ShowHelp(cmdHelp, chm, "Taper.htm")
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub frmTaper_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Default result, so closing by any route other than OK returns nil.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim alFilteredData As New ArrayList
        alFilteredData.Clear()
        ' Only the first value found under each key is used; when a key is absent the related
        ' field or control keeps its current value.
        alFilteredData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cur_aln")
        If alFilteredData.Count > 0 Then
            If Not alFilteredData(0) Is Nothing Then
                qGL_CurAln = qM_PickAndConvert.solleRen_GetDbObjByHex(alFilteredData(0).ToString).AcadObject
            End If
        End If
        Dim saString1(1) As String
        ' Start and end stations are rounded to two decimals, and both rows get width 0 because
        ' saString1(1) is set only once.
        saString1(0) = Math.Round(CType(qGL_CurAln, Autodesk.AECC.Interop.Land.IAeccAlignment).StartingStation, 2).ToString
        saString1(1) = "0"
        Dim itString1 = New ListViewItem(saString1)
        ListBox1.Items.Add(itString1)
        saString1(0) = Math.Round(CType(qGL_CurAln, Autodesk.AECC.Interop.Land.IAeccAlignment).EndingStation, 2).ToString
        itString1 = New ListViewItem(saString1)
        ListBox1.Items.Add(itString1)

        alFilteredData.Clear()

        alFilteredData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmTaperIncrement")
        If alFilteredData.Count > 0 Then
            If Not alFilteredData(0) Is Nothing Then
                Me.txtTaperIncrement2.Value = alFilteredData(0)
            End If
        End If
        alFilteredData.Clear()


        alFilteredData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileIn")
        If alFilteredData.Count > 0 Then
            If Not alFilteredData(0) Is Nothing Then
                qGL_FileIn = alFilteredData(0)
            End If
        End If
        alFilteredData.Clear()

        alFilteredData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileOut")
        If alFilteredData.Count > 0 Then
            If Not alFilteredData(0) Is Nothing Then
                qGL_FileOut = alFilteredData(0)
            End If
        End If
        alFilteredData.Clear()
        ' An empty label makes Save and Load fall back to a default file name built from the
        ' drawing.
        lblFileName.Text = ""

    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Dim saString1(1) As String
        ' Rounding happens before conversion to text, so duplicate checks compare rounded strings;
        ' for example 12.004 and 12.001 both become "12" and count as the same station.
        saString1(0) = Math.Round(Me.txtStation.Value, 2).ToString
        saString1(1) = Math.Round(Me.txtWidth.Value, 2).ToString

        Dim qL_CurStr As String()
        qL_CurStr = saString1

        Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(ListBox1)
        Dim q_AddOk As Boolean = True

        ' Any existing row whose station text equals the new one blocks the add.
        For Each sFile In qL_ListLs
            If sFile(0) = qL_CurStr(0) Then
                q_AddOk = False
                MsgBox("This station exists, please change station")
            End If
        Next
        If q_AddOk = True Then
            Dim itString2 = New ListViewItem(qL_CurStr)
            ListBox1.Items.Add(itString2)
            ' Re-sorting after the append places the new row in station order.
            qF_RefillAndDgtSort(ListBox1)
        End If
    End Sub
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        If ListBox1.SelectedIndices.Count > 0 Then
            Dim saString1(1) As String
            saString1(0) = Math.Round(Me.txtStation.Value, 2).ToString
            saString1(1) = Math.Round(Me.txtWidth.Value, 2).ToString
            Dim qL_CurStr As String()
            qL_CurStr = saString1

            Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(ListBox1)
            Dim q_AddOk As Boolean = True
            For Each sFile In qL_ListLs
                ' A match is ignored when it is the selected row's own station, so a row can keep
                ' its station while its width changes; the q_AddOk test keeps the message from
                ' repeating after the first clash.
                If sFile(0) = qL_CurStr(0) And sFile(0) <> ListBox1.SelectedItems(0).Text And q_AddOk = True Then
                    If q_AddOk = True Then MsgBox("This station exists, please change station")
                    q_AddOk = False
                End If
            Next

            If q_AddOk = True Then
                ' The snapshot is in display order, so the selected index addresses the same row
                ' in the list.
                Dim indx As Integer = ListBox1.SelectedIndices(0)
                qL_ListLs(indx) = qL_CurStr
                qF_SortLsOfStrBy1membAsdigit(qL_ListLs)

                ListBox1.Items.Clear()
                qF_FillUpListView(qL_ListLs, ListBox1)
            End If
        Else
            MsgBox("Please select string")
        End If
    End Sub
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Dim fileName = lblFileName.Text
        Dim qL_FileExt As String = ".in"
        ' Without a current file, the default is the drawing's folder and name with the .in
        ' extension; for example Site.dwg gives Site.in in the same folder.
        If fileName = "" Then fileName = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & qL_FileExt


        Using fd As New SaveFileDialog

            'Set the dialog title
            fd.Title = "Save File"

            'Set the initial directory
            fd.InitialDirectory = System.IO.Path.GetDirectoryName(fileName)

            'Filter only the options file extension
            fd.Filter = qL_FileExt & "  file|*" & qL_FileExt

            'Preselect the current file
            fd.FileName = fileName

            If fd.ShowDialog = Windows.Forms.DialogResult.OK Then

                lblFileName.Text = fd.FileName

                Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(ListBox1)
                ' Each row is written as its fields joined by single spaces; for example station
                ' 10.5 and width 3 give "10.5 3", which the Load handler splits back into fields.
                Dim objWriter As New System.IO.StreamWriter(fd.FileName)
                For Each sFile In qL_ListLs
                    Dim StrW As String = ""
                    For i = 0 To sFile.Length - 1
                        StrW = StrW & " " & sFile(i)
                    Next
                    ' Removes the leading space that the concatenation puts before the first
                    ' field.
                    StrW = StrW.Trim(" "c)
                    objWriter.WriteLine(StrW)
                Next
                objWriter.Close()
            End If


        End Using
    End Sub


    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim qL_FileExt As String = ".in"
        Dim fileName = lblFileName.Text
        If fileName = "" Then fileName = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & qL_FileExt


        Using fd As New OpenFileDialog

            'Set the dialog title
            fd.Title = "Load File"

            'Set the initial directory
            fd.InitialDirectory = System.IO.Path.GetDirectoryName(fileName)

            'Filter only the options file extension
            fd.Filter = qL_FileExt & "  file|*" & qL_FileExt

            'Preselect the current file
            fd.FileName = fileName

            If fd.ShowDialog = Windows.Forms.DialogResult.OK Then

                lblFileName.Text = fd.FileName

                Dim filePath As String = fd.FileName
                Dim qL_FileAllLines = File.ReadAllLines(filePath)
                Dim qL_ListLs As New List(Of String())
                For Each sLine In qL_FileAllLines
                    ' Splits on single spaces to match the saved format. A blank line gives one
                    ' empty field, so rows with fewer than two fields are skipped.
                    Dim sArr As String() = sLine.Split(" ", StringSplitOptions.None)
                    If sArr.Length > 1 Then qL_ListLs.Add(sArr)
                Next
                ' A file with no usable rows leaves the current table untouched.
                If qL_ListLs.Count > 0 Then

                    qF_SortLsOfStrBy1membAsdigit(qL_ListLs)

                    ListBox1.Items.Clear()
                    qF_FillUpListView(qL_ListLs, ListBox1)
                End If
            End If
        End Using

    End Sub


    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click


        If ListBox1.SelectedIndices.Count > 0 Then
            Dim indx As Integer = ListBox1.SelectedIndices(0)
            Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(ListBox1)
            qL_ListLs.RemoveAt(indx)

            ListBox1.Items.Clear()
            qF_FillUpListView(qL_ListLs, ListBox1)
        Else
            MsgBox("Please select string")
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedItems.Count > 0 Then

            ' Copies the selected row into the input boxes, so Update starts from that row's
            ' current values.
            txtStation.Value = CDbl(ListBox1.SelectedItems(0).SubItems(0).Text)
            txtWidth.Value = CDbl(ListBox1.SelectedItems(0).SubItems(1).Text)
        End If
    End Sub
    ''' <summary>
    ''' Snapshots every item as a string array with one entry per column, in display order; the
    ''' editing handlers change this snapshot and then rebuild the view from it.
    ''' </summary>
    Private Function qF_GetContentOfListView(ByVal q_ListView As ListView) As List(Of String())
        Dim qL_ListLs As New List(Of String())

        Dim qL_LastI As Integer = q_ListView.Columns.Count - 1
        For i = 0 To q_ListView.Items.Count - 1
            Dim qL_ListSubItem(qL_LastI) As String
            For ind1 = 0 To qL_LastI
                qL_ListSubItem(ind1) = q_ListView.Items(i).SubItems(ind1).Text
            Next
            qL_ListLs.Add(qL_ListSubItem)

        Next
        Return qL_ListLs
    End Function
    ''' <summary>
    ''' Compares every pair and swaps when the station at i is below the one at j, which leaves the
    ''' list in ascending numeric order; for example 3,1,2 becomes 1,3,2 at i=1 and then 1,2,3 at
    ''' i=2. Comparing as numbers puts "9" before "10".
    ''' </summary>
    Private Sub qF_SortLsOfStrBy1membAsdigit(ByRef q_RetVal As List(Of String()))
        For i = 0 To q_RetVal.Count - 1
            For j = 0 To q_RetVal.Count - 1
                If CDbl(q_RetVal(i)(0)) < CDbl(q_RetVal(j)(0)) Then
                    Dim qL_TemStr As String() = q_RetVal(i)
                    q_RetVal(i) = q_RetVal(j)
                    q_RetVal(j) = qL_TemStr
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Appends without clearing, so callers clear the view first; each array's first entry becomes
    ''' the item text and the remaining entries become subitems.
    ''' </summary>
    Private Sub qF_FillUpListView(ByRef q_RetVal As List(Of String()), ByRef q_ListView As ListView)
        For Each qL_TemStr In q_RetVal

            Dim itString2 = New ListViewItem(qL_TemStr)
            q_ListView.Items.Add(itString2)
        Next
    End Sub
    ''' <summary>
    ''' Re-sorts the view in place through a snapshot, for use after a row is appended directly.
    ''' </summary>
    Private Sub qF_RefillAndDgtSort(ByRef q_ListView As ListView)
        Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(q_ListView)
        qF_SortLsOfStrBy1membAsdigit(qL_ListLs)
        q_ListView.Items.Clear()
        qF_FillUpListView(qL_ListLs, q_ListView)
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' The nil-only buffer is disposed and replaced, so the result holds only what is built
        ' below.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        Dim qL_ListLs As List(Of String()) = qF_GetContentOfListView(ListBox1)
        ' Builds an outer list holding ("frmTaperIncrement" increment) and ("frmTaperList"
        ' followed by one list per row); for example increment 5 with rows 0/0 and 100/3 gives
        ' (("frmTaperIncrement" 5.0) ("frmTaperList" (0.0 0.0 0.0) (100.0 3.0 0.0))).
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmTaperIncrement"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtTaperIncrement2.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmTaperList"))
        For Each qL_TemStr In qL_ListLs

            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(qL_TemStr(0))))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(qL_TemStr(1))))
            ' Every row carries 0.0 as its third value.
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0.0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        Next
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list opened first.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub

End Class
