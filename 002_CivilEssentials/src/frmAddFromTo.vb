' Runs a dialog in which the user pairs source tables with one column each to search, and picks
' destination tables. All of it is exchanged with the caller as AutoLISP-style ResultBuffers. The
' caller must set Args before the form loads, because the setter creates the working lists and the
' Load handler renders them through FillLists. After OK, reading Args packs the choices back into
' tagged lists, while after Cancel it returns Nothing. Each add or remove handler edits the shared
' collections and then calls FillLists, which rebuilds the list boxes from them and tries to keep
' each previous selection.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmAddFromTo
    'This form will display a dialog box for ther user to select tables and columns 
    'that will be searched to find BlockID's
    '
    'It will retrieve from the arguments the list of tables and columns that are available 
    '   in the drawing and it will help the user select the sources and destination to look for the information needed.
    '
    'This will send back as Arguments what it did.
    '
    Public Property Args() As ResultBuffer
        Get
            ' After OK the getter builds up to three groups, each wrapped in its own list:
            ' ("sourcetablescolumnsselected" ((table column) ...)), ("destinationtablesselected"
            ' (table ...)) and, only when the checkbox is ticked, ("ATTRIBUTES" text).
            Dim buffertoreturn As New ResultBuffer
            ' CloseMethod is set only by cmdOK_Click, so after Cancel this returns Nothing.
            If CloseMethod = "OK" Then
                Dim tvstart As New TypedValue(LispDataType.ListBegin, -1)
                Dim tvend As New TypedValue(LispDataType.ListEnd, -1)
                buffertoreturn.Add(tvstart)
                buffertoreturn.Add(New TypedValue(LispDataType.Text, "sourcetablescolumnsselected"))
                Dim SelectedItems As SelectedItem
                buffertoreturn.Add(tvstart)
                ' Collection is 1-based, hence counting from 1 here while the ArrayList below
                ' counts from 0.
                For count = 1 To SourceTablesColumnsSelected.Count
                    buffertoreturn.Add(tvstart)
                    SelectedItems = SourceTablesColumnsSelected.Item(count)
                    buffertoreturn.Add(New TypedValue(LispDataType.Text, SelectedItems.TableName))
                    buffertoreturn.Add(New TypedValue(LispDataType.Text, SelectedItems.ColumnName))
                    buffertoreturn.Add(tvend)
                Next
                buffertoreturn.Add(tvend)
                buffertoreturn.Add(tvend)

                buffertoreturn.Add(tvstart)
                buffertoreturn.Add(New TypedValue(LispDataType.Text, "destinationtablesselected"))
                buffertoreturn.Add(tvstart)
                For count = 0 To DestinationTablesSelected.Count - 1
                    buffertoreturn.Add(New TypedValue(LispDataType.Text, DestinationTablesSelected.Item(count)))
                Next
                buffertoreturn.Add(tvend)
                buffertoreturn.Add(tvend)

                ' The attribute group is written whenever the box is ticked, even if the text is
                ' empty.
                If chkUseAttributes.Checked = True Then
                    buffertoreturn.Add(tvstart)
                    buffertoreturn.Add(New TypedValue(LispDataType.Text, "ATTRIBUTES"))
                    buffertoreturn.Add(New TypedValue(LispDataType.Text, txtAttribute.Text))
                    buffertoreturn.Add(tvend)
                End If

            Else
                buffertoreturn = Nothing
            End If
            Return buffertoreturn
        End Get
        Set(ByVal value As ResultBuffer)
            ' Every call replaces all working lists, so selection state starts empty before the
            ' groups in value are read; this must run before the form loads because FillLists
            ' reads these collections.
            Dim TmpBuffer As ResultBuffer
            ListOfTableNames = New ArrayList
            SourceTablesColumnsSelected = New Collection
            DestinationTablesSelected = New ArrayList

            ' The first element of the returned ATTRIBUTES group is taken as the attribute text; a
            ' present group ticks the box and enables the text field, an absent one clears and
            ' disables both.
            TmpBuffer = ceResultBuffer.GetGroup(value, "ATTRIBUTES")
            If TmpBuffer IsNot Nothing Then
                txtAttribute.Text = TmpBuffer.AsArray()(0).Value
                chkUseAttributes.Checked = True
                txtAttribute.Enabled = True
            Else
                chkUseAttributes.Checked = False
                txtAttribute.Text = ""
                txtAttribute.Enabled = False
            End If

            ' Kept in a field so FillColumns can later look up a table's columns in the same
            ' group.
            BufferOfTablesAndColumns = ceResultBuffer.GetGroup(value, "tablesandcolumns")
            Dim count As Integer
            ' Tracks list nesting depth while scanning the group.
            Dim OpenedParentheses As Object = 0
            Dim selecteditems As SelectedItem

            For count = 0 To UBound(BufferOfTablesAndColumns.AsArray)
                If BufferOfTablesAndColumns.AsArray()(count).TypeCode = LispDataType.ListBegin Then OpenedParentheses += 1
                If BufferOfTablesAndColumns.AsArray()(count).TypeCode = LispDataType.ListEnd Then OpenedParentheses -= 1

                ' Only text at depth 2 is taken as a table name. In the sequence ListBegin,
                ' ListBegin, "T1", ListBegin, "c1", ListEnd, ListEnd, ListEnd, "T1" sits at depth
                ' 2 and is collected, while "c1" at depth 3 is skipped.
                If BufferOfTablesAndColumns.AsArray()(count).TypeCode = LispDataType.Text And OpenedParentheses = 2 Then
                    ListOfTableNames.Add(BufferOfTablesAndColumns.AsArray()(count).Value)
                End If
            Next

            ' Pairs are read in fixed steps of four starting at index 1: ListBegin, table, column,
            ' ListEnd. For ListBegin, ListBegin, "T1", "c1", ListEnd, ListEnd (upper bound 5),
            ' count 1 passes since 4 < 5 and T1/c1 are read; count 5 ends the loop. A window of
            ' four that does not start with ListBegin and end with ListEnd is skipped without
            ' realigning.
            TmpBuffer = ceResultBuffer.GetGroup(value, "sourcetablescolumnsselected")
            selecteditems = Nothing
            count = 1
            Do While TmpBuffer IsNot Nothing AndAlso count + 3 < UBound(TmpBuffer.AsArray())
                If TmpBuffer.AsArray()(count).TypeCode = LispDataType.ListBegin And TmpBuffer.AsArray()(count + 3).TypeCode = LispDataType.ListEnd Then
                    ' SelectedItem is a structure, so reusing one variable is fine: each Add
                    ' stores its own copy.
                    selecteditems.TableName = TmpBuffer.AsArray()(count + 1).Value
                    selecteditems.ColumnName = TmpBuffer.AsArray()(count + 2).Value
                    ' The table name is the collection key; Collection.Add raises an error on a
                    ' duplicate key, so at most one column per table can be held.
                    SourceTablesColumnsSelected.Add(selecteditems, TmpBuffer.AsArray()(count + 1).Value)
                End If
                count += 4
            Loop

            ' Every text element of the destination group is taken, whatever its nesting.
            TmpBuffer = ceResultBuffer.GetGroup(value, "destinationtablesselected")
            If TmpBuffer IsNot Nothing Then
                For count = 0 To UBound(TmpBuffer.AsArray)
                    If TmpBuffer.AsArray()(count).TypeCode = LispDataType.Text Then
                        DestinationTablesSelected.Add(TmpBuffer.AsArray()(count).Value)
                    End If
                Next
            End If
        End Set

    End Property
    ''' <summary>
    ''' Refills the column list with every text value in the given table's group from
    ''' BufferOfTablesAndColumns. It then keeps the previously selected column if the new table has
    ''' it, else selects the first. If no group comes back, the list stays empty.
    ''' </summary>
    Private Sub FillColumns(ByVal TableName As String)
        Dim CurrentItem As String
        CurrentItem = lstSrcColumns.SelectedItem
        lstSrcColumns.Items.Clear()

        Dim TmpBuffer As ResultBuffer
        TmpBuffer = ceResultBuffer.GetGroup(BufferOfTablesAndColumns, TableName)
        If Not TmpBuffer Is Nothing Then
            For count = 0 To UBound(TmpBuffer.AsArray())
                If TmpBuffer.AsArray()(count).TypeCode = LispDataType.Text Then
                    lstSrcColumns.Items.Add(TmpBuffer.AsArray()(count).Value)
                End If
            Next

        End If
        If lstSrcColumns.Items.Count > 0 Then
            If CurrentItem Is Nothing Then
                lstSrcColumns.SelectedIndex = 0
            Else
                If lstSrcColumns.Items.Contains(CurrentItem) Then
                    lstSrcColumns.SelectedItem = CurrentItem
                Else
                    lstSrcColumns.SelectedIndex = 0
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds lstToSearch, lstSrcTables and both destination boxes from the working collections;
    ''' these boxes are filled nowhere else, so handlers change the collections and then call this.
    ''' </summary>
    Private Sub FillLists()
        Dim CurrentItem As String
        Dim count As Integer
        Dim CurIndex As Integer
        Dim id As SelectedItem

        CurrentItem = lstToSearch.SelectedItem
        CurIndex = lstToSearch.SelectedIndex

        lstToSearch.Items.Clear()
        id = Nothing
        For count = 1 To SourceTablesColumnsSelected.Count

            id = SourceTablesColumnsSelected.Item(count)
            lstToSearch.Items.Add(id.TableName & " - " & id.ColumnName)
        Next
        ' Selection restore, used for each box: same text if still present; else the old index if
        ' it is above 0 and below the last; else the last item if the old index was above 0; else
        ' the first. With five rows and row 2 removed, index 2 (the row that followed) is kept;
        ' with row 4 of five removed, 4 is past the new last (3), so row 3 is selected.
        If lstToSearch.Items.Count > 0 Then
            If CurrentItem Is Nothing Then
                lstToSearch.SelectedIndex = 0
            Else
                If lstToSearch.Items.Contains(CurrentItem) Then
                    lstToSearch.SelectedItem = CurrentItem
                ElseIf CurIndex > 0 And CurIndex < lstToSearch.Items.Count - 1 Then
                    lstToSearch.SelectedIndex = CurIndex
                ElseIf CurIndex > 0 Then
                    lstToSearch.SelectedIndex = lstToSearch.Items.Count - 1
                Else
                    lstToSearch.SelectedIndex = 0
                End If
            End If
        End If

        CurrentItem = lstSrcTables.SelectedItem
        CurIndex = lstSrcTables.SelectedIndex

        lstSrcTables.Items.Clear()
        For count = 0 To ListOfTableNames.Count - 1
            ' Collection.Contains checks keys, which are table names, so a table that already has
            ' a chosen column drops out of the source table list.
            If SourceTablesColumnsSelected.Contains(ListOfTableNames(count)) = False Then
                lstSrcTables.Items.Add(ListOfTableNames.Item(count))
            End If
        Next
        If lstSrcTables.Items.Count > 0 Then
            If CurrentItem Is Nothing Then
                lstSrcTables.SelectedIndex = 0
            Else
                If lstSrcTables.Items.Contains(CurrentItem) Then
                    lstSrcTables.SelectedItem = CurrentItem
                ElseIf CurIndex > 0 And CurIndex < lstSrcTables.Items.Count - 1 Then
                    lstSrcTables.SelectedIndex = CurIndex
                ElseIf CurIndex > 0 Then
                    lstSrcTables.SelectedIndex = lstSrcTables.Items.Count - 1
                Else
                    lstSrcTables.SelectedIndex = 0
                End If
            End If
        Else
            ' With no source tables left, the column list is emptied so it does not show columns
            ' of a table no longer offered.
            lstSrcColumns.Items.Clear()
        End If

        CurrentItem = lstDestTablesSelected.SelectedItem
        CurIndex = lstDestTablesSelected.SelectedIndex

        lstDestTablesSelected.Items.Clear()
        For count = 0 To DestinationTablesSelected.Count - 1
            lstDestTablesSelected.Items.Add(DestinationTablesSelected.Item(count))
        Next
        If lstDestTablesSelected.Items.Count > 0 Then
            If CurrentItem Is Nothing Then
                lstDestTablesSelected.SelectedIndex = 0
            Else
                If lstDestTablesSelected.Items.Contains(CurrentItem) Then
                    lstDestTablesSelected.SelectedItem = CurrentItem
                ElseIf CurIndex > 0 And CurIndex < lstDestTablesSelected.Items.Count - 1 Then
                    lstDestTablesSelected.SelectedIndex = CurIndex
                ElseIf CurIndex > 0 Then
                    lstDestTablesSelected.SelectedIndex = lstDestTablesSelected.Items.Count - 1
                Else
                    lstDestTablesSelected.SelectedIndex = 0
                End If
            End If
        End If


        CurrentItem = lstDestTablesAvail.SelectedItem
        CurIndex = lstDestTablesAvail.SelectedIndex

        lstDestTablesAvail.Items.Clear()
        For count = 0 To ListOfTableNames.Count - 1
            ' Available destinations are all known tables minus those already chosen, so each
            ' known table shows in exactly one of the two destination boxes.
            If DestinationTablesSelected.Contains(ListOfTableNames.Item(count)) = False Then
                lstDestTablesAvail.Items.Add(ListOfTableNames.Item(count))
            End If
        Next
        If lstDestTablesAvail.Items.Count > 0 Then
            If CurrentItem Is Nothing Then
                lstDestTablesAvail.SelectedIndex = 0
            Else
                If lstDestTablesAvail.Items.Contains(CurrentItem) Then
                    lstDestTablesAvail.SelectedItem = CurrentItem
                ElseIf CurIndex > 0 And CurIndex < lstDestTablesAvail.Items.Count - 1 Then
                    lstDestTablesAvail.SelectedIndex = CurIndex
                ElseIf CurIndex > 0 Then
                    lstDestTablesAvail.SelectedIndex = lstDestTablesAvail.Items.Count - 1
                Else
                    lstDestTablesAvail.SelectedIndex = 0
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Kept from the Args setter for the column lookups in FillColumns.
    ''' </summary>
    Private BufferOfTablesAndColumns As ResultBuffer
    ''' <summary>
    ''' Every table name found at depth 2 of tablesandcolumns; both "available" lists are filtered
    ''' from it.
    ''' </summary>
    Private ListOfTableNames As ArrayList
    ''' <summary>
    ''' Chosen source pairs keyed by table name, 1-based.
    ''' </summary>
    Private SourceTablesColumnsSelected As Collection
    Private DestinationTablesSelected As ArrayList
    ''' <summary>
    ''' Set to "OK" only by cmdOK_Click; the Args getter checks it.
    ''' </summary>
    Private CloseMethod As String

    Public Structure SelectedItem
        Public TableName As String
        Public ColumnName As String
    End Structure

    ''' <summary>
    ''' Args must already be set, or the collections FillLists reads are still Nothing.
    ''' </summary>
    Private Sub frmAddFromTo_Load(sender As Object, e As EventArgs) Handles Me.Load

        FillLists()

    End Sub

    ''' <summary>
    ''' The text field is editable only while the box is ticked, matching when the Args getter emits
    ''' the attribute group.
    ''' </summary>
    Private Sub chkUseAttributes_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseAttributes.CheckedChanged
        txtAttribute.Enabled = chkUseAttributes.Checked
    End Sub

    ''' <summary>
    ''' Changing the source table reloads its columns.
    ''' </summary>
    Private Sub lstSrcTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSrcTables.SelectedIndexChanged
        FillColumns(lstSrcTables.SelectedItem)
    End Sub

    Private Sub cmdSrcAdd_Click(sender As Object, e As EventArgs) Handles cmdSrcAdd.Click
        Dim SelectedItems As SelectedItem
        SelectedItems = Nothing
        ' Requires both a table and a column to be selected. FillLists then removes the table from
        ' lstSrcTables, so the same table cannot be added twice from here.
        If lstSrcColumns.SelectedIndex >= 0 And lstSrcTables.SelectedIndex >= 0 Then
            SelectedItems.ColumnName = lstSrcColumns.SelectedItem
            SelectedItems.TableName = lstSrcTables.SelectedItem
            SourceTablesColumnsSelected.Add(SelectedItems, lstSrcTables.SelectedItem)
            FillLists()
        End If
    End Sub

    ''' <summary>
    ''' Removing a pair by its table key puts that table back among the source tables on the next
    ''' FillLists.
    ''' </summary>
    Private Sub cmdSrcRemove_Click(sender As Object, e As EventArgs) Handles cmdSrcRemove.Click
        If lstToSearch.SelectedIndex >= 0 Then
            Dim tmp As String
            tmp = lstToSearch.SelectedItem
            ' Entries read "table - column"; the collection key is the table of the entry with
            ' that text (a table name may hold a hyphen).
            For Each id As SelectedItem In SourceTablesColumnsSelected
                If id.TableName & " - " & id.ColumnName = lstToSearch.SelectedItem Then tmp = id.TableName
            Next
            SourceTablesColumnsSelected.Remove(tmp)
            FillLists()
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        CloseMethod = "OK"
        ' Hide rather than Close keeps the form and its controls, so the caller can still read
        ' Args.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel leaves CloseMethod unset, so Args returns Nothing.
        Me.Hide()
    End Sub

    Private Sub cmdDestAdd_Click(sender As Object, e As EventArgs) Handles cmdDestAdd.Click
        If lstDestTablesAvail.SelectedItem IsNot Nothing Then
            ' FillLists then moves the chosen table from the available box to the selected box.
            DestinationTablesSelected.Add(lstDestTablesAvail.SelectedItem)
        End If

        FillLists()
    End Sub

    Private Sub cmdDestRemove_Click(sender As Object, e As EventArgs) Handles cmdDestRemove.Click
        If lstDestTablesSelected.SelectedItem IsNot Nothing Then
            Dim tmp As String
            tmp = lstDestTablesSelected.SelectedItem
            ' ArrayList.Remove drops the first matching entry.
            DestinationTablesSelected.Remove(tmp)
        End If

        FillLists()
    End Sub

    Private Sub cmdDestSelectAll_Click(sender As Object, e As EventArgs) Handles cmdDestSelectAll.Click
        Dim count As Integer = 0
        Dim tmp As String
        ' Only tables still in the available box are added, so nothing already selected is
        ' duplicated.
        For count = 0 To lstDestTablesAvail.Items.Count - 1
            tmp = lstDestTablesAvail.Items(count)
            DestinationTablesSelected.Add(tmp)
        Next
        FillLists()
    End Sub

    Private Sub cmdDestRemoveAll_Click(sender As Object, e As EventArgs) Handles cmdDestRemoveAll.Click
        ' After FillLists every known table is back in the available box.
        DestinationTablesSelected.Clear()
        FillLists()
    End Sub
End Class
