' Edits a table of station and width rows for an alignment and hands it back to the caller as a
' nested LISP-style ResultBuffer. The caller fills qGL_Data before the form loads; Load reads the
' alignment handle and the increment from it and seeds one row each for the alignment's start and
' end stations with width 0. Add, Update and Delete rebuild the ListView through the get-content,
' sort and fill helpers, so rows stay ordered by station as a number. Rows can be saved to and
' loaded from space-separated ".in" files. Only OK replaces qGL_RetVal with the table; closing any
' other way leaves the value set in Load.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.IO

Public Class frmTaper
    ''' <summary>
    ''' Result read by the caller after the form closes; Load puts a single nil value (5019) here,
    ''' and OK replaces it with the full list.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Association data supplied by the caller; it must be set before Load runs, because Load looks
    ''' up its keys there.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Private qGL_CurAln As Autodesk.AECC.Interop.Land.AeccAlignment
    Private qGL_FileIn As String
    Private qGL_FileOut As String
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' The help file is searched for on the host's file search paths; any exception is
        ' swallowed, so a missing help file does nothing.
        Dim acCurDb As Database = ceDatabase.GetCurDwg
        Try
            Dim qllt_sHelpfile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, qllt_sHelpfile, "Taper.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmTaper_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starting with nil means Cancel or closing the window returns nil, not an empty buffer.
        qGL_RetVal.Add(New TypedValue(5019))
        Dim qLL_Filt As New ArrayList
        qLL_Filt.Clear()
        ' Only the first value found under "cur_aln" is used; it is a handle string resolved to
        ' the alignment object.
        qLL_Filt = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cur_aln")
        If qLL_Filt.Count > 0 Then
            If qLL_Filt(0) IsNot Nothing Then
                qGL_CurAln = qM_PickAndConvert.solleRen_GetDbObjByHex(qLL_Filt(0).ToString).AcadObject
            End If
        End If
        ' The alignment must have been found, since its start and end stations seed the first two
        ' rows, both with width 0.
        Dim li_sa(1) As String
        li_sa(0) = Math.Round(qGL_CurAln.StartingStation, 2).ToString
        li_sa(1) = "0"
        ListBox1.Items.Add(New ListViewItem(li_sa))
        li_sa(0) = Math.Round(qGL_CurAln.EndingStation, 2).ToString
        ListBox1.Items.Add(New ListViewItem(li_sa))

        qLL_Filt.Clear()
        qLL_Filt = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmTaperIncrement")
        If qLL_Filt.Count > 0 Then
            If qLL_Filt(0) IsNot Nothing Then
                txtTaperIncrement2.Value = qLL_Filt(0)
            End If
        End If
        qLL_Filt.Clear()
        qLL_Filt = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileIn")
        If qLL_Filt.Count > 0 Then
            If qLL_Filt(0) IsNot Nothing Then
                qGL_FileIn = qLL_Filt(0)
            End If
        End If
        qLL_Filt.Clear()
        qLL_Filt = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "FileOut")
        If qLL_Filt.Count > 0 Then
            If qLL_Filt(0) IsNot Nothing Then
                qGL_FileOut = qLL_Filt(0)
            End If
        End If
        qLL_Filt.Clear()
        ' An empty label makes Save and Load propose a ".in" file named after the current drawing,
        ' in its folder.
        lblFileName.Text = ""
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim lsa_new(1) As String
        ' Stations are compared as text after rounding to two decimals, so 100.004 becomes "100"
        ' and counts as a duplicate of an existing "100" row.
        lsa_new(0) = Math.Round(txtStation.Value, 2).ToString
        lsa_new(1) = Math.Round(txtWidth.Value, 2).ToString
        Dim lsa_content As List(Of String()) = qF_GetContentOfListView(ListBox1)
        Dim lb_del As Boolean = True
        For Each member As String() In lsa_content
            If member(0) = lsa_new(0) Then
                lb_del = False
                MsgBox("This station exists, please change station")
            End If
        Next
        If lb_del = True Then
            ListBox1.Items.Add(New ListViewItem(lsa_new))
            ' The new row is appended at the end, so the whole list is re-read and sorted to put
            ' it in station order.
            qF_RefillAndDgtSort(ListBox1)
        End If
    End Sub
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        If ListBox1.SelectedIndices.Count > 0 Then
            Dim lsa_new(1) As String
            lsa_new(0) = Math.Round(txtStation.Value, 2).ToString
            lsa_new(1) = Math.Round(txtWidth.Value, 2).ToString
            Dim lsa_content As List(Of String()) = qF_GetContentOfListView(ListBox1)
            Dim lb_del As Boolean = True
            For Each member As String() In lsa_content
                ' The selected row's own station is excluded, so a row can keep its station while
                ' only its width changes; the lb_del test limits the message to one.
                If member(0) = lsa_new(0) And member(0) <> ListBox1.SelectedItems(0).Text And lb_del = True Then
                    If lb_del = True Then
                        MsgBox("This station exists, please change station")
                    End If
                    lb_del = False
                End If
            Next

            If lb_del = True Then
                Dim li_index As Integer = ListBox1.SelectedIndices(0)
                ' The selected index matches the content list because the content is read in
                ' ListView item order.
                lsa_content(li_index) = lsa_new
                ' The edited station may now belong elsewhere, so the list is re-sorted before the
                ' view is refilled.
                qF_SortLsOfStrBy1membAsdigit(lsa_content)
                ListBox1.Items.Clear()
                qF_FillUpListView(lsa_content, ListBox1)
            End If
        Else
            MsgBox("Please select string")
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim name As String = lblFileName.Text
        Dim ext As String = ".in"
        If name = "" Then
            ' A drawing road.dwg gives the default name road.in in the drawing's folder.
            name = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & _
                            Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & _
                            ext
        End If

        Dim dlg As SaveFileDialog = New SaveFileDialog()
        dlg.InitialDirectory = System.IO.Path.GetDirectoryName(name)
        dlg.FileName = name
        dlg.Title = "Save File"
        dlg.Filter = ext & "  file|*" & ext
        If dlg.ShowDialog() = DialogResult.OK Then
            lblFileName.Text = dlg.FileName
            name = dlg.FileName
            Dim lsa_content As List(Of String()) = qF_GetContentOfListView(ListBox1)
            Dim outputFile As StreamWriter
            outputFile = File.CreateText(name)
            ' Each row is written as its column values joined by single spaces, for example "150
            ' 3.5", which is the format cmdLoad splits on.
            For Each member As String() In lsa_content
                Dim ls_str As String = ""
                For li_i As Integer = 0 To member.Length - 1
                    ls_str = ls_str & " " & member(li_i)
                Next
                ls_str = ls_str.Trim(" ")
                outputFile.WriteLine(ls_str)
            Next
            outputFile.Close()
        End If

        dlg.Dispose()
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim name As String = lblFileName.Text
        Dim ext As String = ".in"
        If name = "" Then
            name = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & _
                            Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & _
                            ext
        End If

        Dim dlg As OpenFileDialog = New OpenFileDialog()
        dlg.InitialDirectory = System.IO.Path.GetDirectoryName(name)
        dlg.FileName = name
        dlg.Title = "Load File"
        dlg.Filter = ext & "  file|*" & ext
        If dlg.ShowDialog() = DialogResult.OK Then
            lblFileName.Text = dlg.FileName
            name = dlg.FileName

            ' Read the file and display it line by line.
            Dim fileContent() As String = File.ReadAllLines(name)
            Dim lsa_content As New List(Of String())
            For Each Line As String In fileContent
                ' Every line with at least two values becomes a row with as many values as there
                ' are spaces plus one.
                ' Sorting converts the first value to Double, so non-numeric text there raises an
                ' exception.
                Dim lsa_new() As String = Line.Split(" ")
                ' Blank lines and lines with a single value are skipped.
                If lsa_new.Length > 1 Then lsa_content.Add(lsa_new)
            Next
            ' A file with no usable line leaves the current table unchanged.
            If lsa_content.Count > 0 Then
                qF_SortLsOfStrBy1membAsdigit(lsa_content)
                ListBox1.Items.Clear()
                qF_FillUpListView(lsa_content, ListBox1)
            End If
        End If

        dlg.Dispose()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If ListBox1.SelectedIndices.Count > 0 Then
            Dim li_index As Integer = ListBox1.SelectedIndices(0)
            Dim lsa_content As List(Of String()) = qF_GetContentOfListView(ListBox1)
            ' The selected index is removed from content read in view order; the remaining rows
            ' are already sorted, so no re-sort is needed.
            lsa_content.RemoveAt(li_index)
            ListBox1.Items.Clear()
            qF_FillUpListView(lsa_content, ListBox1)
        Else
            MsgBox("Please select string")
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedItems.Count > 0 Then
            ' The selected row's values are copied back into the inputs so Update can edit them.
            txtStation.Value = CDbl(ListBox1.SelectedItems(0).SubItems(0).Text)
            txtWidth.Value = CDbl(ListBox1.SelectedItems(0).SubItems(1).Text)
        End If
    End Sub

    Private Function qF_GetContentOfListView(ByVal q_ListView As ListView) As List(Of String())
        Dim lsa_RetVal As New List(Of String())
        ' Each row gets one string per ListView column, so every item must have a subitem for each
        ' column.
        Dim li_Ub As Integer = q_ListView.Columns.Count - 1
        For li_i As Integer = 0 To q_ListView.Items.Count - 1 'Rows
            'columns
            Dim lsa_NewMember(li_Ub) As String
            For li_j As Integer = 0 To li_Ub
                lsa_NewMember(li_j) = q_ListView.Items.Item(li_i).SubItems(li_j).Text
            Next
            lsa_RetVal.Add(lsa_NewMember)
        Next
        Return lsa_RetVal
    End Function
    ''' <summary>
    ''' Sorts ascending by the first value as a Double, with two full nested passes that swap
    ''' whenever the outer element is smaller. For 3,1,2, pass one changes nothing, pass two gives
    ''' 1,3,2 and pass three gives 1,2,3. This costs n² comparisons.
    ''' </summary>
    Private Sub qF_SortLsOfStrBy1membAsdigit(ByRef q_RetVal As List(Of String()))
        For li_i As Integer = 0 To q_RetVal.Count - 1
            For li_j As Integer = 0 To q_RetVal.Count - 1
                If CType(q_RetVal(li_i)(0), Double) < CType(q_RetVal(li_j)(0), Double) Then
                    Dim lsa_Temp() As String = q_RetVal(li_i)
                    q_RetVal(li_i) = q_RetVal(li_j)
                    q_RetVal(li_j) = lsa_Temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends without clearing; callers clear the ListView first.
    ''' </summary>
    Private Sub qF_FillUpListView(ByRef q_RetVal As List(Of String()), ByRef q_ListView As ListView)
        For li_i As Integer = 0 To q_RetVal.Count - 1
            Dim member As String() = q_RetVal(li_i)
            q_ListView.Items.Add(New ListViewItem(member))
        Next
    End Sub

    Private Sub qF_RefillAndDgtSort(ByRef q_ListView As ListView)
        Dim lsa_holder As List(Of String()) = qF_GetContentOfListView(q_ListView)
        qF_SortLsOfStrBy1membAsdigit(lsa_holder)
        q_ListView.Items.Clear()
        qF_FillUpListView(lsa_holder, q_ListView)
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The old buffer, including the nil value added in Load, is discarded before the result is
        ' rebuilt.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        Dim lsa_content As List(Of String()) = qF_GetContentOfListView(ListBox1)
        ' 5016 and 5017 are the LISP list-begin and list-end codes. The result is
        ' (("frmTaperIncrement" inc) ("frmTaperList" (station width 0.0) ...)): an outer list
        ' holding the increment pair and the station list.
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "frmTaperIncrement"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtTaperIncrement2.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "frmTaperList"))
        For Each member As String() In lsa_content
            qGL_RetVal.Add(New TypedValue(5016, -1))
            qGL_RetVal.Add(New TypedValue(5001, CDbl(member(0))))
            qGL_RetVal.Add(New TypedValue(5001, CDbl(member(1))))
            ' Every row gets a third value of 0.0 after its station and width.
            qGL_RetVal.Add(New TypedValue(5001, 0.0))
            qGL_RetVal.Add(New TypedValue(5017, -1))
        Next
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        Me.Close()
    End Sub
End Class
