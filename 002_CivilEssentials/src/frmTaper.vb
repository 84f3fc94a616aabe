' Runs a dialog that edits a taper table of station and width pairs for a Civil 3D alignment and
' returns it as a LISP-style ResultBuffer. The caller assigns qGL_Data before the form loads. Load
' then reads the alignment handle, the increment and the file names from it, and seeds the table
' with the alignment's start and end stations at width 0. Add, Update and file Load rebuild the
' ListView through shared read, sort and refill helpers so rows stay in ascending numeric station
' order, and Delete removes a row without re-sorting. Save writes the table as space-separated
' text, and OK serializes it with the increment into qGL_RetVal.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmTaper
    ''' <summary>
    ''' Public so the result can be read after the form closes. It holds a single Nil from Load
    ''' until OK replaces it, so Cancel or closing the window yields Nil.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Association data searched by key name in Load. It must be assigned before the form is shown,
    ''' because Load reads it immediately.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Alignment resolved from the hex handle stored under "cur_aln". Its StartingStation and
    ''' EndingStation seed the table.
    ''' </summary>
    Dim qGL_CurAln As Autodesk.AECC.Interop.Land.AeccAlignment
    Dim qGL_FileIn As String
    Dim qGL_FileOut As String

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        ' FindFile searches the host's support paths relative to the current drawing. If the help
        ' file is not found or cannot be shown, the empty Catch swallows the exception and nothing
        ' happens.
        Dim qLGL_DwgDatabase As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            Dim qLGL_LoadpathCHM As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qLGL_DwgDatabase, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, qLGL_LoadpathCHM, "Taper.htm")
        Catch qLG_Ex As Exception
        End Try
    End Sub
    Private Sub frmTaper_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qLL_TmpRetCode As New ArrayList
        qLL_TmpRetCode.Clear()
        ' solleRen_CleanAssoc returns the values stored under the given key. An empty list or a
        ' Nothing first entry leaves the matching field or control unchanged.
        qLL_TmpRetCode = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cur_aln")
        If qLL_TmpRetCode.Count > 0 Then
            If qLL_TmpRetCode(0) IsNot Nothing Then
                qGL_CurAln = qM_PickAndConvert.solleRen_GetDbObjByHex(qLL_TmpRetCode(0).ToString).AcadObject
            End If
        End If

        ' Each row is {station, width} as text, rounded to 2 decimals. A start station of 0 gives
        ' the row "0" and "0".
        Dim qLL_AlnStr(1) As String
        qLL_AlnStr(0) = Math.Round(qGL_CurAln.StartingStation, 2).ToString
        qLL_AlnStr(1) = "0"
        ListBox1.Items.Add(New ListViewItem(qLL_AlnStr))
        qLL_AlnStr(0) = Math.Round(qGL_CurAln.EndingStation, 2).ToString
        ListBox1.Items.Add(New ListViewItem(qLL_AlnStr))

        qLL_TmpRetCode.Clear()
        qLL_TmpRetCode = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmTaperIncrement")
        If qLL_TmpRetCode.Count > 0 Then
            If qLL_TmpRetCode(0) IsNot Nothing Then
                txtTaperIncrement2.Value = qLL_TmpRetCode(0)
            End If
        End If


        qLL_TmpRetCode.Clear()
        qLL_TmpRetCode = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileIn")
        If qLL_TmpRetCode.Count > 0 Then
            If qLL_TmpRetCode(0) IsNot Nothing Then
                qGL_FileIn = qLL_TmpRetCode(0)
            End If
        End If

        qLL_TmpRetCode.Clear()
        qLL_TmpRetCode = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileOut")
        If qLL_TmpRetCode.Count > 0 Then
            If qLL_TmpRetCode(0) IsNot Nothing Then
                qGL_FileOut = qLL_TmpRetCode(0)
            End If
        End If
        qLL_TmpRetCode.Clear()
        lblFileName.Text = ""
    End Sub


    ''' <summary>
    ''' Stations are compared as rounded text, not as numbers. For example, 12.345 rounds to "12.35"
    ''' and clashes with an existing "12.35" row. A row loaded from file as "12.350" would not
    ''' match.
    ''' </summary>
    Private Sub cmdAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdAdd.Click
        Dim qLL_ArOfStr(1) As String
        qLL_ArOfStr(0) = Math.Round(txtStation.Value, 2).ToString
        qLL_ArOfStr(1) = Math.Round(txtWidth.Value, 2).ToString
        Dim qLL_Res As List(Of String()) = qF_GetContentOfListView(ListBox1)
        Dim qLL_Add As Boolean = True
        For Each qLL_Row In qLL_Res
            If qLL_Row(0) = qLL_ArOfStr(0) Then
                qLL_Add = False
                MsgBox("This station exists, please change station")
            End If
        Next
        If qLL_Add Then
            ListBox1.Items.Add(New ListViewItem(qLL_ArOfStr))
            ' Re-sorts the whole view so the new row lands in numeric station order rather than at
            ' the end.
            qF_RefillAndDgtSort(ListBox1)
        End If

    End Sub

    Private Sub cmdUpdate_Click(sender As System.Object, e As System.EventArgs) Handles cmdUpdate.Click
        If ListBox1.SelectedIndices.Count > 0 Then
            Dim qLL_ArOfStr(1) As String
            qLL_ArOfStr(0) = Math.Round(txtStation.Value, 2).ToString
            qLL_ArOfStr(1) = Math.Round(txtWidth.Value, 2).ToString
            Dim qLL_Res As List(Of String()) = qF_GetContentOfListView(ListBox1)
            Dim qLL_Add As Boolean = True
            For Each qLL_Row In qLL_Res
                ' The selected row's own station is excluded, so a row can keep its station while
                ' only its width changes. Testing qLL_Add here means the message is shown at most
                ' once.
                If qLL_Row(0) = qLL_ArOfStr(0) And qLL_Row(0) <> ListBox1.SelectedItems.Item(0).Text And qLL_Add = True Then
                    If qLL_Add Then
                        MsgBox("This station exists, please change station")
                    End If
                    qLL_Add = False
                End If
            Next
            If qLL_Add Then
                ' qF_GetContentOfListView returns rows in view order, so the selected index
                ' addresses the same row in qLL_Res.
                Dim qLL_I As Integer = ListBox1.SelectedIndices.Item(0)
                qLL_Res.Item(qLL_I) = qLL_ArOfStr
                qF_SortLsOfStrBy1membAsdigit(qLL_Res)
                ListBox1.Items.Clear()
                qF_FillUpListView(qLL_Res, ListBox1)
            End If
        Else
            MsgBox("Please select string")
        End If
    End Sub
    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Dim qLL_TmpStr As String = lblFileName.Text
        Dim qLL_Ext As String = ".in"
        If qLL_TmpStr = "" Then
            ' The default file sits beside the drawing and shares its name, so Road.dwg gives
            ' Road.in in the drawing's folder.
            qLL_TmpStr = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString + System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) + qLL_Ext
        End If
        Dim qLL_SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog
        qLL_SaveFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(qLL_TmpStr)
        qLL_SaveFileDialog1.FileName = qLL_TmpStr
        qLL_SaveFileDialog1.Title = "Save File"
        ' Builds the filter ".in  file|*.in", so the dialog lists only .in files.
        qLL_SaveFileDialog1.Filter = qLL_Ext & "  file" + "|*" + qLL_Ext
        If qLL_SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFileName.Text = qLL_SaveFileDialog1.FileName
            qLL_TmpStr = qLL_SaveFileDialog1.FileName
            Dim qLL_Rez As List(Of String()) = qF_GetContentOfListView(ListBox1)
            Dim qLL_strWriter As System.IO.StreamWriter = System.IO.File.CreateText(qLL_TmpStr)
            For Each qLL_val As String() In qLL_Rez
                Dim qLL_Str As String = ""
                For qLL_I = 0 To qLL_val.Length - 1
                    ' Fields are joined with single spaces and the leading space is trimmed, so a
                    ' row becomes "100 3.5". This matches the Split on a space in cmdLoad_Click.
                    qLL_Str = qLL_Str + " " + qLL_val(qLL_I)
                Next
                qLL_Str = qLL_Str.Trim(" "c)
                qLL_strWriter.WriteLine(qLL_Str)
            Next
            qLL_strWriter.Close()
        End If


        If Not qLL_SaveFileDialog1 Is Nothing Then
            qLL_SaveFileDialog1.Dispose()
        End If

    End Sub
    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click
        Dim qLL_TmpStr As String = lblFileName.Text
        Dim qLL_Ext As String = ".in"
        If qLL_TmpStr = "" Then
            qLL_TmpStr = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString + System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) + qLL_Ext
        End If

        Dim qLL_LoadFileDialog1 As New System.Windows.Forms.OpenFileDialog
        qLL_LoadFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(qLL_TmpStr)
        qLL_LoadFileDialog1.FileName = qLL_TmpStr
        qLL_LoadFileDialog1.Title = "Load File"
        qLL_LoadFileDialog1.Filter = qLL_Ext & "  file" + "|*" + qLL_Ext
        If qLL_LoadFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFileName.Text = qLL_LoadFileDialog1.FileName
            qLL_TmpStr = qLL_LoadFileDialog1.FileName
            ' A non-numeric first field makes CDbl throw during the sort; a blank line or a row
            ' with only one field is skipped. Duplicate stations from the file are not checked.
            Dim strArr() As String = System.IO.File.ReadAllLines(qLL_TmpStr)
            Dim qLL_Rez As New List(Of String())
            For Each qLL_str As String In strArr
                Dim qSL_Array() As String = qLL_str.Split(" "c)
                ' Only fields separated by exactly one space line up. Extra spaces produce empty
                ' fields that shift the width column.
                If qSL_Array.Length > 1 Then qLL_Rez.Add(qSL_Array)
            Next
            ' An empty or all-invalid file leaves the current table untouched instead of clearing
            ' it.
            If qLL_Rez.Count > 0 Then
                qF_SortLsOfStrBy1membAsdigit(qLL_Rez)
                ListBox1.Items.Clear()
                qF_FillUpListView(qLL_Rez, ListBox1)
            End If
        End If
        If Not qLL_LoadFileDialog1 Is Nothing Then
            qLL_LoadFileDialog1.Dispose()
        End If
    End Sub

    Private Sub cmdDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelete.Click
        If ListBox1.SelectedIndices.Count > 0 Then
            Dim qLL_I As Integer = ListBox1.SelectedIndices.Item(0)
            Dim qLL_Res As List(Of String()) = qF_GetContentOfListView(ListBox1)
            ' Removing one row cannot break the ascending order, so no re-sort is needed before
            ' refilling.
            qLL_Res.RemoveAt(qLL_I)
            ListBox1.Items.Clear()
            qF_FillUpListView(qLL_Res, ListBox1)
        Else
            MsgBox("Please select string")
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedItems.Count > 0 Then
            ' Copies the selected row into the numeric inputs so that cmdUpdate_Click edits it.
            ' CDbl throws if the cell text is not a number.
            txtStation.Value = CDbl(ListBox1.SelectedItems.Item(0).SubItems(0).Text)
            txtWidth.Value = CDbl(ListBox1.SelectedItems.Item(0).SubItems(1).Text)
        End If
    End Sub

    Private Function qF_GetContentOfListView(ByVal q_ListView As ListView) As List(Of String())
        'This function reads content of ListView and puts it into a list of string arrays,
        'one array per row with one member per column
        qF_GetContentOfListView = New List(Of String())
        ' Array size follows the column count, so each row must have at least as many sub-items as
        ' the view has columns.
        Dim qLL_ColCount As Integer = q_ListView.Columns.Count - 1
        Dim qLL_RowsCount As Integer = q_ListView.Items.Count - 1
        Dim qLL_hI As Integer
        For qLL_hI = 0 To qLL_RowsCount
            Dim qLL_arOfStr(qLL_ColCount) As String
            For qLL_hJ As Integer = 0 To qLL_ColCount
                'getting value of list View cells and store it in array of Strings
                qLL_arOfStr(qLL_hJ) = q_ListView.Items.Item(qLL_hI).SubItems(qLL_hJ).Text
            Next qLL_hJ
            qF_GetContentOfListView.Add(qLL_arOfStr)
        Next qLL_hI
    End Function
    ''' <summary>
    ''' Compares every pair (i, j) over the whole list and swaps when item i is numerically below
    ''' item j, which leaves the list ascending. For example, 3,1,2 becomes 1,3,2 at i=1, then 1,2,3
    ''' at i=2. The cost is n squared comparisons, and equal stations keep no guaranteed order.
    ''' </summary>
    Private Sub qF_SortLsOfStrBy1membAsdigit(ByRef q_RetVal As List(Of String()))
        'this sub sorts lists of strings ,based on the first member of string 
        'sorting by increasing, if first member is number
        Dim qLL_hI As Integer
        Dim qLL_hJ As Integer
        Dim qLL_arOfStr() As String
        For qLL_hI = 0 To q_RetVal.Count - 1
            For qLL_hJ = 0 To q_RetVal.Count - 1
                ' CDbl parses the station text in the current culture, so a non-numeric first
                ' field aborts the sort with an exception.
                If CDbl(q_RetVal.Item(qLL_hI)(0)) < CDbl(q_RetVal.Item(qLL_hJ)(0)) Then
                    'swap string
                    qLL_arOfStr = q_RetVal.Item(qLL_hI)
                    q_RetVal.Item(qLL_hI) = q_RetVal.Item(qLL_hJ)
                    q_RetVal.Item(qLL_hJ) = qLL_arOfStr
                End If
            Next qLL_hJ
        Next qLL_hI
    End Sub
    Private Sub qF_FillUpListView(ByRef q_RetVal As List(Of String()), ByRef q_ListView As ListView)
        'This sub fills up list View with content of list of string arrays - q_RetVal
        For qLL_I As Integer = 0 To q_RetVal.Count - 1
            Dim qLL_ArrayOfStr As String() = q_RetVal.Item(qLL_I)
            q_ListView.Items.Add(New ListViewItem(qLL_ArrayOfStr))
        Next qLL_I
    End Sub

    ''' <summary>
    ''' ByRef is not needed for the result: the ListView is cleared and refilled in place.
    ''' </summary>
    Private Sub qF_RefillAndDgtSort(ByRef q_ListView As ListView)
        'this sub reads items from lIstView, sort it based on the first member  of string
        'sorting by increasing, if first member is number, 
        'and then fills up list View
        Dim qLL_RezListAfter As List(Of String()) = qF_GetContentOfListView(q_ListView)
        'then refill sorted string array into listiview by substituting values
        qF_SortLsOfStrBy1membAsdigit(qLL_RezListAfter)
        q_ListView.Items.Clear()
        qF_FillUpListView(qLL_RezListAfter, q_ListView)

    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' Discards the Nil placed there by Load before building the real result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        Dim qLL_Rez As List(Of String()) = qF_GetContentOfListView(ListBox1)
        ' Produces (("frmTaperIncrement" inc) ("frmTaperList" (st w 0.0) ...)), an association
        ' list keyed by text.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'open main list
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'open list of increment
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmTaperIncrement"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtTaperIncrement2.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'open list of stations
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmTaperList"))
        For Each qLL_ArOfStr In qLL_Rez
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'open list of values
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(qLL_ArOfStr(0))))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(qLL_ArOfStr(1))))
            ' Every station entry carries a fixed third value of 0.0 after station and width.
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0.0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Next qLL_ArOfStr
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list. ListBegin and ListEnd entries must stay balanced, or the LISP
        ' side receives a malformed list.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub


End Class
