' Lets the user pair source tables with one column each, choose a set of destination tables and
' optionally give attribute text. That state goes in and out as a nested ResultBuffer through
' Args. The setter parses the input into three in-memory containers, and each button handler edits
' those containers and then calls FillLists to rebuild all four list boxes. Args must be assigned
' before the form loads, because the Load handler's FillLists reads the containers that only the
' setter creates. The getter writes the state back only after OK was pressed.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmAddFromTo
    ''' <summary>
    ''' Set to "OK" only by cmdOK_Click and never cleared, so the Args getter returns Nothing until
    ''' OK has been pressed on this instance.
    ''' </summary>
    Private CloseMethod As String

    ''' <summary>
    ''' The whole "tablesandcolumns" group from the input; FillColumns looks up each table's columns
    ''' in it by table name.
    ''' </summary>
    Private BufferOfTablesAndColumns As ResultBuffer
    ''' <summary>
    ''' Table names read at nesting depth 2 of that group; the pool from which both the source-table
    ''' list and the available-destination list are drawn.
    ''' </summary>
    Private ListOfTableNames As ArrayList
    ''' <summary>
    ''' VB Collection of SelectedItem keyed by table name, so it holds at most one column per table
    ''' and is indexed from 1.
    ''' </summary>
    Private SourceTablesColumnsSelected As Collection
    ''' <summary>
    ''' Destination names in the order added; names supplied by the setter are kept even if absent
    ''' from ListOfTableNames.
    ''' </summary>
    Private DestinationTablesSelected As ArrayList


    Public Structure SelectedItem
        Dim TableName As String
        Dim ColumnName As String
    End Structure

    Public Property Args() As ResultBuffer
        Get
            Dim RetBuff As New ResultBuffer
            If CloseMethod = "OK" Then
                'OK was pressed so give what is selected
                Dim SL As New TypedValue(5016, -1)
                Dim EL As New TypedValue(5017, -1)

                'The source Tables and Columns
                RetBuff.Add(SL)
                ' Layout is marker, group name, marker, then marker, table, column, closing per
                ' pair, then two closings; one pair yields 9 entries.
                RetBuff.Add(New TypedValue(5005, "sourcetablescolumnsselected"))
                RetBuff.Add(SL)

                Dim Temp As SelectedItem
                For I = 1 To Me.SourceTablesColumnsSelected.Count
                    RetBuff.Add(SL)
                    Temp = CType(SourceTablesColumnsSelected(I), SelectedItem)
                    RetBuff.Add(New TypedValue(5005, Temp.TableName))
                    RetBuff.Add(New TypedValue(5005, Temp.ColumnName))
                    RetBuff.Add(EL)
                Next
                RetBuff.Add(EL)
                RetBuff.Add(EL)


                RetBuff.Add(SL)
                RetBuff.Add(New TypedValue(5005, "destinationtablesselected"))
                RetBuff.Add(SL)
                ' Destination names go in as plain text with no per-name markers, matching the
                ' setter, which takes every text entry of this group.
                For I = 0 To DestinationTablesSelected.Count - 1
                    RetBuff.Add(New TypedValue(5005, Me.DestinationTablesSelected(I)))
                Next
                RetBuff.Add(EL)
                RetBuff.Add(EL)

                ' The ATTRIBUTES group is written only when the box is checked; the setter treats
                ' its absence as unchecked.
                If Me.chkUseAttributes.Checked Then
                    RetBuff.Add(SL)
                    RetBuff.Add(New TypedValue(5005, "ATTRIBUTES"))
                    RetBuff.Add(New TypedValue(5005, Me.txtAttribute.Text))
                    RetBuff.Add(EL)
                End If

                Return RetBuff

            End If

            ' Reached when OK was never pressed, e.g. after Cancel.
            Return Nothing

        End Get
        Set(value As ResultBuffer)
            ' New containers discard all earlier state, so assigning Args again replaces rather
            ' than merges.
            ListOfTableNames = New ArrayList
            SourceTablesColumnsSelected = New Collection
            DestinationTablesSelected = New ArrayList

            ' The first value of the ATTRIBUTES group becomes the text, and the group's presence
            ' alone checks the box.
            Dim rb As ResultBuffer = ceResultBuffer.GetGroup(value, "ATTRIBUTES")
            If rb IsNot Nothing Then
                Me.txtAttribute.Text = rb.AsArray(0).Value
                Me.chkUseAttributes.Checked = True
                Me.txtAttribute.Enabled = True
            Else
                Me.chkUseAttributes.Checked = False
                Me.txtAttribute.Text = ""
                Me.txtAttribute.Enabled = False

            End If

            BufferOfTablesAndColumns = ceResultBuffer.GetGroup(value, "tablesandcolumns")
            Dim I As Integer
            Dim LevelCount As Integer = 0
            Dim Temp As SelectedItem
            ' Depth is adjusted before the text test, so only text inside exactly two open markers
            ' becomes a table name; text at any other depth is skipped.
            For I = 0 To UBound(BufferOfTablesAndColumns.AsArray)
                If BufferOfTablesAndColumns.AsArray(I).TypeCode = 5016 Then
                    LevelCount += 1
                End If
                If BufferOfTablesAndColumns.AsArray(I).TypeCode = 5017 Then
                    LevelCount -= 1
                End If
                If BufferOfTablesAndColumns.AsArray(I).TypeCode = 5005 And LevelCount = 2 Then
                    ListOfTableNames.Add(BufferOfTablesAndColumns.AsArray(I).Value)
                End If
            Next

            rb = ceResultBuffer.GetGroup(value, "sourcetablescolumnsselected")
            Temp = New SelectedItem
            I = 1
            ' Reads four-entry windows (marker, table, column, closing) from index 1 in steps of
            ' 4; with UBound 5, only I=1 is read (I+3=4<5), then I=5 fails the test.
            Do While rb IsNot Nothing AndAlso I + 3 < UBound(rb.AsArray)
                If rb.AsArray(I).TypeCode = 5016 And rb.AsArray(I + 3).TypeCode = 5017 Then
                    Temp.TableName = rb.AsArray(I + 1).Value
                    Temp.ColumnName = rb.AsArray(I + 2).Value
                    ' Keyed by table name, so a second pair for the same table throws an
                    ' ArgumentException from the Collection.
                    SourceTablesColumnsSelected.Add(Temp, rb.AsArray(I + 1).Value)
                End If
                I += 4
            Loop

            rb = ceResultBuffer.GetGroup(value, "destinationtablesselected")
            If rb IsNot Nothing Then
                For I = 0 To UBound(rb.AsArray)
                    If rb.AsArray(I).TypeCode = 5005 Then
                        DestinationTablesSelected.Add(rb.AsArray(I).Value)
                    End If
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the column list for one table, keeping the previous column selection when that
    ''' column still exists, otherwise selecting the first.
    ''' </summary>
    Private Sub FillColumns(TableName As String)
        Dim FromSelected As String = lstSrcColumns.SelectedItem

        lstSrcColumns.Items.Clear()

        ' Every text entry in the table's group counts as a column; a table with no group leaves
        ' the list empty.
        Dim ColumnsInTable As ResultBuffer = ceResultBuffer.GetGroup(BufferOfTablesAndColumns, TableName)
        If ColumnsInTable IsNot Nothing Then
            For I = 0 To UBound(ColumnsInTable.AsArray)
                If ColumnsInTable.AsArray(I).TypeCode = 5005 Then
                    lstSrcColumns.Items.Add(ColumnsInTable.AsArray(I).Value)
                End If
            Next
        End If

        If lstSrcColumns.Items.Count > 0 Then
            If FromSelected Is Nothing Then
                lstSrcColumns.SelectedIndex = 0
            ElseIf lstSrcColumns.Items.Contains(FromSelected) Then
                lstSrcColumns.SelectedItem = FromSelected
            Else
                lstSrcColumns.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the four list boxes from the containers, trying to keep each list's previous
    ''' selection.
    ''' </summary>
    Private Sub FillLists()
        Dim TempString As String
        Dim TempIndex As Integer
        Dim I As Integer

        TempString = CType(lstToSearch.SelectedItem, String)
        TempIndex = lstToSearch.SelectedIndex

        lstToSearch.Items.Clear()

        Dim Temp As SelectedItem
        Temp = New SelectedItem

        'Fill Search items
        For I = 1 To SourceTablesColumnsSelected.Count
            Temp = CType(SourceTablesColumnsSelected(I), SelectedItem)
            lstToSearch.Items.Add(Temp.TableName & " - " & Temp.ColumnName)
        Next

        ' Restore order: same text if still listed; else the same index when it lies in
        ' 1..Count-2; else the last item if the old index was positive; else the first. E.g. old
        ' index 3 with 3 items left selects index 2.
        If lstToSearch.Items.Count > 0 Then
            If TempString Is Nothing Then
                lstToSearch.SelectedIndex = 0
            ElseIf lstToSearch.Items.Contains(TempString) Then
                lstToSearch.SelectedItem = TempString
            ElseIf TempIndex > 0 And TempIndex < lstToSearch.Items.Count - 1 Then
                lstToSearch.SelectedIndex = TempIndex
            ElseIf TempIndex > 0 Then
                lstToSearch.SelectedIndex = lstToSearch.Items.Count - 1
            Else
                lstToSearch.SelectedIndex = 0
            End If
        End If

        'Fill Source Tables
        TempString = CType(lstSrcTables.SelectedItem, String)
        TempIndex = lstSrcTables.SelectedIndex

        lstSrcTables.Items.Clear()

        For I = 0 To ListOfTableNames.Count - 1
            ' Contains tests the Collection key, so tables that already have a column drop out of
            ' this list; cmdSrcAdd therefore cannot add a duplicate key.
            If SourceTablesColumnsSelected.Contains(ListOfTableNames(I)) = False Then
                lstSrcTables.Items.Add(ListOfTableNames(I))
            End If
        Next

        If lstSrcTables.Items.Count > 0 Then

            If TempString Is Nothing Then

                ' Changing the selection fires lstSrcTables_SelectedIndexChanged, which refills
                ' the column list through FillColumns.
                lstSrcTables.SelectedIndex = 0

            ElseIf lstSrcTables.Items.Contains(TempString) Then

                lstSrcTables.SelectedItem = TempString

            ElseIf TempIndex > 0 And TempIndex < lstSrcTables.Items.Count - 1 Then

                lstSrcTables.SelectedIndex = TempIndex

            ElseIf TempIndex > 0 Then

                lstSrcTables.SelectedIndex = lstSrcTables.Items.Count - 1

            Else

                lstSrcTables.SelectedIndex = 0

            End If

        Else

            ' With no source tables left nothing gets selected to refill the columns, so they are
            ' cleared here.
            lstSrcColumns.Items.Clear()
        End If

        'Fill Destination Tables
        TempString = CType(lstDestTablesSelected.SelectedItem, String)
        TempIndex = lstDestTablesSelected.SelectedIndex

        lstDestTablesSelected.Items.Clear()

        For I = 0 To DestinationTablesSelected.Count - 1
            lstDestTablesSelected.Items.Add(Me.DestinationTablesSelected(I))
        Next

        If lstDestTablesSelected.Items.Count > 0 Then
            If TempString Is Nothing Then
                lstDestTablesSelected.SelectedIndex = 0
            ElseIf lstDestTablesSelected.Items.Contains(TempString) Then
                lstDestTablesSelected.SelectedItem = TempString
            ElseIf TempIndex > 0 And TempIndex < lstDestTablesSelected.Items.Count - 1 Then
                lstDestTablesSelected.SelectedIndex = TempIndex
            ElseIf TempIndex > 0 Then
                lstDestTablesSelected.SelectedIndex = lstDestTablesSelected.Items.Count - 1
            Else
                lstDestTablesSelected.SelectedIndex = 0
            End If
        End If
        'fill available

        TempString = CType(lstDestTablesAvail.SelectedItem, String)
        TempIndex = lstDestTablesAvail.SelectedIndex

        lstDestTablesAvail.Items.Clear()
        For I = 0 To ListOfTableNames.Count - 1
            ' Available destinations are the pool minus those already chosen, so the two
            ' destination lists never share a name from the pool.
            If Me.DestinationTablesSelected.Contains(ListOfTableNames(I)) = False Then
                lstDestTablesAvail.Items.Add(ListOfTableNames(I))
            End If
        Next

        If lstDestTablesAvail.Items.Count > 0 Then
            If TempString Is Nothing Then
                lstDestTablesAvail.SelectedIndex = 0
            ElseIf lstDestTablesAvail.Items.Contains(TempString) Then
                lstDestTablesAvail.SelectedItem = TempString
            ElseIf TempIndex > 0 And TempIndex < lstDestTablesAvail.Items.Count - 1 Then
                lstDestTablesAvail.SelectedIndex = TempIndex
            ElseIf TempIndex > 0 Then
                lstDestTablesAvail.SelectedIndex = lstDestTablesAvail.Items.Count - 1
            Else
                lstDestTablesAvail.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub frmAddFromTo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Depends on Args having been assigned first.
        FillLists()
    End Sub

    Private Sub chkUseAttributes_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseAttributes.CheckedChanged
        Me.txtAttribute.Enabled = Me.chkUseAttributes.Checked
    End Sub

    Private Sub lstSrcTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSrcTables.SelectedIndexChanged
        FillColumns(lstSrcTables.SelectedItem)
    End Sub

    Private Sub cmdSrcAdd_Click(sender As Object, e As EventArgs) Handles cmdSrcAdd.Click
        Dim Temp As New SelectedItem
        ' Both a table and a column must be selected; the pair is keyed by the table name.
        If Me.lstSrcColumns.SelectedIndex >= 0 And Me.lstSrcTables.SelectedIndex >= 0 Then
            Temp.ColumnName = lstSrcColumns.SelectedItem
            Temp.TableName = lstSrcTables.SelectedItem
            SourceTablesColumnsSelected.Add(Temp, lstSrcTables.SelectedItem)
            FillLists()
        End If

    End Sub

    Private Sub cmdSrcRemove_Click(sender As Object, e As EventArgs) Handles cmdSrcRemove.Click
        If lstToSearch.SelectedIndex >= 0 Then
            Dim TempStr As String
            TempStr = lstToSearch.SelectedItem
            ' Recovers the table name, which is the Collection key, from the entry whose
            ' "Table - Column" text is selected (the list is sorted, so its index is no guide).
            For Each Temp As SelectedItem In SourceTablesColumnsSelected
                If Temp.TableName & " - " & Temp.ColumnName = lstToSearch.SelectedItem Then TempStr = Temp.TableName
            Next

            ' Removal is by key, i.e. the table name found above.
            SourceTablesColumnsSelected.Remove(TempStr)

            FillLists()
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        CloseMethod = "OK"
        ' Hidden rather than closed, so the caller can still read Args from the instance.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' CloseMethod is left as it was.
        Me.Hide()
    End Sub

    Private Sub cmdDestAdd_Click(sender As Object, e As EventArgs) Handles cmdDestAdd.Click
        If Me.lstDestTablesAvail.SelectedItem IsNot Nothing Then
            ' FillLists runs even if nothing was added, so the lists are refreshed regardless.
            Me.DestinationTablesSelected.Add(Me.lstDestTablesAvail.SelectedItem)
        End If
        FillLists()
    End Sub

    Private Sub cmdDestRemove_Click(sender As Object, e As EventArgs) Handles cmdDestRemove.Click
        If Me.lstDestTablesSelected.SelectedItem IsNot Nothing Then
            Dim TempStr As String
            TempStr = CStr(Me.lstDestTablesSelected.SelectedItem)
            ' ArrayList.Remove deletes only the first matching name.
            Me.DestinationTablesSelected.Remove(TempStr)
        End If
        FillLists()
    End Sub

    Private Sub cmdDestSelectAll_Click(sender As Object, e As EventArgs) Handles cmdDestSelectAll.Click
        Dim I As Integer = 0
        Dim TempStr As String
        ' Only names shown as available are added, and FillLists has already excluded chosen ones,
        ' so no duplicates arise.
        For I = 0 To lstDestTablesAvail.Items.Count - 1
            TempStr = CStr(lstDestTablesAvail.Items(I))
            DestinationTablesSelected.Add(TempStr)
        Next
        FillLists()
    End Sub

    Private Sub cmdDestRemoveAll_Click(sender As Object, e As EventArgs) Handles cmdDestRemoveAll.Click
        ' Every chosen destination is dropped, and FillLists then shows the whole pool as
        ' available.
        Me.DestinationTablesSelected.Clear()
        FillLists()
    End Sub
End Class
