' Lets a user pick source table-column pairs and destination tables from a list of tables and
' columns passed in as an AutoCAD ResultBuffer, and returns the choices in the same nested-list
' style. The caller sets Args first, which rebuilds the internal lists and the attribute controls
' from named groups. The Load handler then calls FillLists, which rebuilds all four list boxes
' from that state. Each add or remove button changes SourceTablesColumnsSelected or
' DestinationTablesSelected and calls FillLists again, and choosing a source table refills the
' column list through FillColumns. OK records the close method and hides the form so Args can then
' be read; Option Compare Text makes = and <> string tests here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmAddFromTo
    ''' <summary>
    ''' Holds one table-column choice. Because it is a structure, it is copied when boxed into the
    ''' Collection, so one variable can be reused for successive adds without altering earlier
    ''' entries.
    ''' </summary>
    Public Structure SelectedItem
        Public TableName As String
        Public ColumnName As String
    End Structure


    ''' <summary>
    ''' Only cmdOK_Click sets this, to "OK". The Args getter returns Nothing for any other value,
    ''' including the initial Nothing.
    ''' </summary>
    Private CloseMethod As String
    ''' <summary>
    ''' Holds the table names read from the "tablesandcolumns" group and feeds both lists of
    ''' available tables.
    ''' </summary>
    Private ListOfTableNames As System.Collections.ArrayList
    ''' <summary>
    ''' A one-based VB Collection of SelectedItem keyed by table name, so each table contributes at
    ''' most one column and a second add for the same table raises an error.
    ''' </summary>
    Private SourceTablesColumnsSelected As Collection
    ''' <summary>
    ''' Destination table names, kept in the order they were added.
    ''' </summary>
    Private DestinationTablesSelected As System.Collections.ArrayList

    ''' <summary>
    ''' Reading builds the output buffer from the current choices. Writing loads the input and must
    ''' happen before the form loads.
    ''' </summary>
    Public Property Args() As ResultBuffer
        Get
            Args = New ResultBuffer
            ' The early return discards the new buffer; Nothing tells the caller the user did not
            ' confirm.
            If CloseMethod <> "OK" Then Return Nothing
            ' 5016 and 5017 are the AutoCAD LISP list-begin and list-end type codes and 5005 marks
            ' text, so the buffer reads as nested lists.
            Dim OpenGroup As TypedValue = New TypedValue(5016, -1)
            Dim CloseGroup As TypedValue = New TypedValue(5017, -1)

            ' For one pair A/X and destination B, the output is ("sourcetablescolumnsselected" ((A
            ' X))) ("destinationtablesselected" (B)). A third group, ("ATTRIBUTES" text), follows
            ' only when the checkbox is checked.
            Args.Add(OpenGroup)
            Args.Add(New TypedValue(5005, "sourcetablescolumnsselected"))

            Args.Add(OpenGroup)
            ' Collection indices start at 1, hence 1 to Count.
            For I = 1 To SourceTablesColumnsSelected.Count
                Args.Add(OpenGroup)
                Dim Item As SelectedItem = SourceTablesColumnsSelected.Item(I)
                Args.Add(New TypedValue(5005, Item.TableName))
                Args.Add(New TypedValue(5005, Item.ColumnName))
                Args.Add(CloseGroup)
            Next
            Args.Add(CloseGroup)

            Args.Add(CloseGroup)

            Args.Add(OpenGroup)
            Args.Add(New TypedValue(5005, "destinationtablesselected"))
            Args.Add(OpenGroup)
            For I = 0 To Me.DestinationTablesSelected.Count - 1
                Args.Add(New TypedValue(5005, (Me.DestinationTablesSelected.Item(I))))
            Next
            Args.Add(CloseGroup)

            Args.Add(CloseGroup)

            ' The attribute group is written only when the box is checked, which matches the
            ' setter: it checks the box only when that group is present.
            If chkUseAttributes.Checked Then
                Args.Add(OpenGroup)
                Args.Add(New TypedValue(5005, "ATTRIBUTES"))
                Args.Add(New TypedValue(5005, txtAttribute.Text))
                Args.Add(CloseGroup)
            End If

        End Get
        Set(ByVal Value As ResultBuffer)
            ' Every write replaces all three lists, so earlier selections are dropped, not merged.
            ListOfTableNames = New System.Collections.ArrayList
            SourceTablesColumnsSelected = New Collection
            DestinationTablesSelected = New System.Collections.ArrayList

            Dim atts As ResultBuffer = ceResultBuffer.GetGroup(Value, "ATTRIBUTES")
            If atts IsNot Nothing Then
                ' Takes the first element of the group as the attribute text.
                txtAttribute.Text = atts.AsArray(0).Value
                chkUseAttributes.Checked = True
                txtAttribute.Enabled = True
            Else
                chkUseAttributes.Checked = False
                txtAttribute.Text = ""
                txtAttribute.Enabled = False
            End If

            ' Kept in a field because FillColumns later looks up each table's column group in it.
            BufferOfTablesAndColumns = ceResultBuffer.GetGroup(Value, "tablesandcolumns")
            Dim I As Integer
            ' Counts list depth. Only text found exactly two lists deep becomes a table name; for
            ' (("A" ("X"))), "A" sits at level 2 and is kept, while "X" sits at level 3 and is
            ' skipped.
            Dim Level = 0
            For I = 0 To UBound(BufferOfTablesAndColumns.AsArray())
                If BufferOfTablesAndColumns.AsArray(I).TypeCode = 5016 Then
                    Level += 1
                End If
                If BufferOfTablesAndColumns.AsArray(I).TypeCode = 5017 Then
                    Level -= 1
                End If
                If (BufferOfTablesAndColumns.AsArray(I).TypeCode = 5005) And (Level = 2) Then
                    Me.ListOfTableNames.Add(BufferOfTablesAndColumns.AsArray(I).Value)
                End If
            Next

            Dim bufTables = ceResultBuffer.GetGroup(Value, "sourcetablescolumnsselected")
            Dim Item As SelectedItem = Nothing
            For I = 1 To If(bufTables Is Nothing, 0, UBound(bufTables.AsArray) - 4) Step 4
                ' A block is read only when it is bracketed by list-begin and list-end; any other
                ' block is skipped.
                If (bufTables.AsArray(I).TypeCode = 5016) And (bufTables.AsArray(I + 3).TypeCode = 5017) Then
                    Item.TableName = bufTables.AsArray(I + 1).Value
                    Item.ColumnName = bufTables.AsArray(I + 2).Value
                    ' Keyed by table name, so two input pairs naming the same table raise an
                    ' error.
                    Me.SourceTablesColumnsSelected.Add(Item, bufTables.AsArray(I + 1).Value)
                End If
            Next

            bufTables = ceResultBuffer.GetGroup(Value, "destinationtablesselected")
            If bufTables IsNot Nothing Then
                ' Every text item in the group is taken, at any depth.
                For I = 0 To UBound(bufTables.AsArray())
                    If bufTables.AsArray(I).TypeCode = 5005 Then
                        Me.DestinationTablesSelected.Add(bufTables.AsArray(I).Value)
                    End If
                Next
            End If

        End Set

    End Property

    Private BufferOfTablesAndColumns As ResultBuffer


    ''' <summary>
    ''' Rebuilds the column list from the group named TableName. The previously selected column is
    ''' kept if the new table also has it; otherwise the first column is selected.
    ''' </summary>
    Private Sub FillColumns(TableName As String)
        Dim Selected As String = lstSrcColumns.SelectedItem
        lstSrcColumns.Items.Clear()
        Dim TempBuf As ResultBuffer = ceResultBuffer.GetGroup(BufferOfTablesAndColumns, TableName)
        ' A table with no group leaves the column list empty.
        If TempBuf Is Nothing Then Exit Sub
        For I = 0 To UBound(TempBuf.AsArray())
            If TempBuf.AsArray(I).TypeCode = 5005 Then
                lstSrcColumns.Items.Add(TempBuf.AsArray(I).Value)
            End If
        Next
        If lstSrcColumns.Items.Count <= 0 Then Exit Sub
        If Selected Is Nothing Then
            lstSrcColumns.SelectedIndex = 0
            Exit Sub
        End If
        If lstSrcColumns.Items.Contains(Selected) Then
            lstSrcColumns.SelectedItem = Selected
        Else
            lstSrcColumns.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each list keeps its selected text if that text is still present. Failing that, the old index
    ''' is kept when it lies strictly between 0 and Count-1, moves to the last item when it is
    ''' larger, and resets to 0 when it was 0 or -1.
    ''' </summary>
    Private Sub FillLists()
        'This Sub works on all the lists....

        Dim I As Integer, Index As Integer
        Dim Item As frmAddFromTo.SelectedItem

        'List named lstToSearch
        Dim Selected As String = lstToSearch.SelectedItem
        Index = lstToSearch.SelectedIndex
        lstToSearch.Items.Clear()
        Item = Nothing
        For I = 1 To Me.SourceTablesColumnsSelected.Count
            Item = Me.SourceTablesColumnsSelected.Item(I)
            lstToSearch.Items.Add(Item.TableName & " - " & Item.ColumnName)
        Next

        If lstToSearch.Items.Count > 0 Then
            If Selected Is Nothing Then
                lstToSearch.SelectedIndex = 0
            Else
                If lstToSearch.Items.Contains(Selected) Then
                    lstToSearch.SelectedItem = Selected
                Else
                    ' Removing index 1 of 4 entries leaves 3; 1 < 2, so index 1 is kept and
                    ' selects the entry that moved up. Removing index 3 of 4 fails that test, so
                    ' the last item, index 2, is selected.
                    If (Index > 0) And (Index < (lstToSearch.Items.Count - 1)) Then
                        lstToSearch.SelectedIndex = Index
                    ElseIf (Index > 0) Then
                        lstToSearch.SelectedIndex = lstToSearch.Items.Count - 1
                    Else
                        lstToSearch.SelectedIndex = 0
                    End If
                End If
            End If
        End If

        'List named lstSrcTables
        Selected = lstSrcTables.SelectedItem
        Index = lstSrcTables.SelectedIndex
        lstSrcTables.Items.Clear()
        For I = 0 To ListOfTableNames.Count - 1
            ' Contains tests the Collection key, the table name. Tables that already have a chosen
            ' column are therefore hidden and cannot be added twice.
            If Not Me.SourceTablesColumnsSelected.Contains(ListOfTableNames.Item(I)) Then
                lstSrcTables.Items.Add(Me.ListOfTableNames.Item(I))
            End If
        Next
        If lstSrcTables.Items.Count > 0 Then
            If Selected Is Nothing Then
                ' Setting the selection raises lstSrcTables_SelectedIndexChanged, which refills
                ' the column list for the selected table.
                lstSrcTables.SelectedIndex = 0
            Else
                If lstSrcTables.Items.Contains(Selected) Then
                    lstSrcTables.SelectedItem = Selected
                Else
                    If (Index > 0) And (Index < (lstSrcTables.Items.Count - 1)) Then
                        lstSrcTables.SelectedIndex = Index
                    ElseIf (Index > 0) Then
                        lstSrcTables.SelectedIndex = lstSrcTables.Items.Count - 1
                    Else
                        lstSrcTables.SelectedIndex = 0
                    End If
                End If
            End If
        Else
            ' With no source tables offered, the columns of a previous table are not left showing.
            lstSrcColumns.Items.Clear()
        End If

        'List named lstDestTablesSelected
        Selected = lstDestTablesSelected.SelectedItem
        Index = lstDestTablesSelected.SelectedIndex
        lstDestTablesSelected.Items.Clear()
        For I = 0 To DestinationTablesSelected.Count - 1
            lstDestTablesSelected.Items.Add(Me.DestinationTablesSelected.Item(I))
        Next
        If lstDestTablesSelected.Items.Count > 0 Then
            If Selected Is Nothing Then
                lstDestTablesSelected.SelectedIndex = 0
            Else
                If lstDestTablesSelected.Items.Contains(Selected) Then
                    lstDestTablesSelected.SelectedItem = Selected
                Else
                    If (Index > 0) And (Index < (lstDestTablesSelected.Items.Count - 1)) Then
                        lstDestTablesSelected.SelectedIndex = Index
                    ElseIf (Index > 0) Then
                        lstDestTablesSelected.SelectedIndex = lstDestTablesSelected.Items.Count - 1
                    Else
                        lstDestTablesSelected.SelectedIndex = 0
                    End If
                End If
            End If
        End If

        'List named lstDestTablesAvail
        Selected = lstDestTablesAvail.SelectedItem
        Index = lstDestTablesAvail.SelectedIndex
        lstDestTablesAvail.Items.Clear()
        For I = 0 To ListOfTableNames.Count - 1
            ' Tables already chosen are hidden, which keeps DestinationTablesSelected free of
            ' duplicates when it is filled through these buttons.
            If Not Me.DestinationTablesSelected.Contains(Me.ListOfTableNames.Item(I)) Then
                lstDestTablesAvail.Items.Add(Me.ListOfTableNames.Item(I))
            End If
        Next
        If lstDestTablesAvail.Items.Count > 0 Then
            If Selected Is Nothing Then
                lstDestTablesAvail.SelectedIndex = 0
            Else
                If lstDestTablesAvail.Items.Contains(Selected) Then
                    lstDestTablesAvail.SelectedItem = Selected
                Else
                    If (Index > 0) And (Index < (lstDestTablesAvail.Items.Count - 1)) Then
                        lstDestTablesAvail.SelectedIndex = Index
                    ElseIf (Index > 0) Then
                        lstDestTablesAvail.SelectedIndex = lstDestTablesAvail.Items.Count - 1
                    Else
                        lstDestTablesAvail.SelectedIndex = 0
                    End If
                End If
            End If
        End If


    End Sub

    Private Sub frmAddFromTo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' FillLists reads the lists created by the Args setter, so Args must be set before the
        ' form is shown.
        FillLists()
    End Sub

    Private Sub chkUseAttributes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseAttributes.CheckedChanged
        txtAttribute.Enabled = chkUseAttributes.Checked
    End Sub

    Private Sub lstSrcTables_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstSrcTables.SelectedIndexChanged
        ' SelectedItem is Nothing when the list has no selection.
        FillColumns(lstSrcTables.SelectedItem)
    End Sub

    Private Sub cmdSrcAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdSrcAdd.Click

        Dim Item As frmAddFromTo.SelectedItem = Nothing
        ' Both a table and one of its columns must be selected.
        If (lstSrcColumns.SelectedIndex >= 0) And (lstSrcTables.SelectedIndex >= 0) Then
            Item.ColumnName = lstSrcColumns.SelectedItem
            Item.TableName = lstSrcTables.SelectedItem
            Me.SourceTablesColumnsSelected.Add(Item, lstSrcTables.SelectedItem)
            FillLists()
        End If
    End Sub

    Private Sub cmdSrcRemove_Click(sender As System.Object, e As System.EventArgs) Handles cmdSrcRemove.Click
        If lstToSearch.SelectedIndex >= 0 Then
            Dim Entry As String = lstToSearch.SelectedItem
            ' The collection key is the table of the entry whose "Table - Column" text (built in
            ' FillLists) is selected; a table name may hold a hyphen.
            For Each Item As SelectedItem In Me.SourceTablesColumnsSelected
                ' Under Option Compare Text this match ignores case.
                If Item.TableName & " - " & Item.ColumnName = lstToSearch.SelectedItem Then Entry = Item.TableName
            Next
            Me.SourceTablesColumnsSelected.Remove(Entry)
            FillLists()
        End If
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' Hide rather than Close keeps the form and its state alive, so the caller can read Args
        ' afterwards.
        CloseMethod = "OK"
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        ' CloseMethod is not set here, so Args yields the choices only if OK has set it.
        Me.Hide()
    End Sub

    Private Sub cmdDestAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdDestAdd.Click
        ' With nothing selected, the jump skips the add, but the lists are still refreshed.
        If lstDestTablesAvail.SelectedItem Is Nothing Then GoTo Carry_On
        Me.DestinationTablesSelected.Add(lstDestTablesAvail.SelectedItem)
Carry_On:
        FillLists()
    End Sub

    Private Sub cmdDestRemove_Click(sender As System.Object, e As System.EventArgs) Handles cmdDestRemove.Click
        If lstDestTablesSelected.SelectedItem Is Nothing Then GoTo end_it
        Dim X As String = lstDestTablesSelected.SelectedItem
        ' ArrayList.Remove drops the first matching entry.
        Me.DestinationTablesSelected.Remove(X)
end_it:
        FillLists()
    End Sub

    Private Sub cmdDestSelectAll_Click(sender As System.Object, e As System.EventArgs) Handles cmdDestSelectAll.Click
        Dim I = 0
        ' The available list already excludes chosen tables, so every item added here is new.
        For I = 0 To Me.lstDestTablesAvail.Items.Count - 1
            Dim X As String = Me.lstDestTablesAvail.Items(I)
            Me.DestinationTablesSelected.Add(X)
        Next
        FillLists()
    End Sub

    Private Sub cmdDestRemoveAll_Click(sender As System.Object, e As System.EventArgs) Handles cmdDestRemoveAll.Click
        ' Every table then reappears in the available list on the refresh.
        Me.DestinationTablesSelected.Clear()
        FillLists()
    End Sub
End Class
