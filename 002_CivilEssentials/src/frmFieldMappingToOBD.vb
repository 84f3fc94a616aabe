' Lets the user pair each field of the default object data table with a field from one of the
' drawing's object data tables, and returns the pairs as a new mapping object. The constructor
' binds the combo box to the drawing's tables and selects the default table. Each selection
' rebuilds the grid: a read-only list of field names, plus a drop-down column of the selected
' table's fields, prefilled from existing mappings. OK and save both rebuild NewMappedValues from
' the grid. Load reads a saved file into PassedValuesForForm and selects its table again.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmFieldMappingToOBD
    Public Sub New(ByRef passedDataValues As FieldMappingToOBD)
        InitializeComponent()
        ' Must be assigned before the DataSource line, because binding can raise
        ' SelectedIndexChanged, whose handler reads PassedValuesForForm.
        Me.PassedValuesForForm = passedDataValues
        Me.ComboBoxObjectData.DisplayMember = "Key"
        Me.ComboBoxObjectData.ValueMember = "Value"
        Dim bs = New BindingSource(passedDataValues.ObjectDataInDrawing, Nothing)
        Me.ComboBoxObjectData.DataSource = bs
        Call LoadInitialValues() 'this bases the selection thing off the passed values.
    End Sub

    ''' <summary>
    ''' Counts the entries that come before the default table's name, so that count is the combo
    ''' index. With keys A, B, C and default B, the index is 1; an unknown name falls back to index
    ''' 0. This relies on the combo list and this loop having the same order, since both come from
    ''' ObjectDataInDrawing.
    ''' </summary>
    Private Sub LoadInitialValues()
        Dim foundDefaultTable As Boolean = False
        Dim i As Integer = 0
        For Each objectData As KeyValuePair(Of String, List(Of String)) In PassedValuesForForm.ObjectDataInDrawing
            If objectData.Key = PassedValuesForForm.DefaultObjectDataTableName Then
                foundDefaultTable = True
                Exit For
            Else
                i += 1
            End If
        Next
        If foundDefaultTable Then
            Me.ComboBoxObjectData.SelectedIndex = i
        Else
            Me.ComboBoxObjectData.SelectedIndex = 0  'will set to first one by default
        End If

    End Sub

    Public Property PassedValuesForForm As FieldMappingToOBD
    Public Property NewMappedValues As FieldMappingToOBD

    ''' <summary>
    ''' Rows always come from the default table's fields, whichever table is selected; the selected
    ''' table only supplies the drop-down choices.
    ''' </summary>
    Private Sub ComboBoxObjectData_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxObjectData.SelectedIndexChanged
        Dim selItem As KeyValuePair(Of String, List(Of String))
        ' The index is -1 while the selection is being reset, as during a load, so the grid is
        ' left as it is.
        If Me.ComboBoxObjectData.SelectedIndex > -1 Then
            selItem = CType(Me.ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String)))
            Me.DataGridViewObjectDataFields.Columns.Clear()
            Me.DataGridViewObjectDataFields.Columns.Add("Field", "Field")
            Me.DataGridViewObjectDataFields.Columns(0).ReadOnly = True
            For Each i In Me.PassedValuesForForm.DefaultObjectDataTable.Fields
                Me.DataGridViewObjectDataFields.Rows.Add(i, Nothing)
            Next

            Dim datagridviewOBD As New DataGridViewComboBoxColumn
            With datagridviewOBD
                .DataPropertyName = "ImportedDataFields"
                .Name = "ImportedDataFields"
                .HeaderText = "Imported Data Field"
                .DropDownWidth = 100
                .Width = 100
                .FlatStyle = FlatStyle.Flat
                ' The list items are plain strings, so the empty ValueMember and DisplayMember
                ' make each string both the shown text and the stored value.
                Dim bs = selItem.Value
                .DataSource = bs
                .ValueMember = ""
                .DisplayMember = ""
                .SortMode = DataGridViewColumnSortMode.Automatic
                .ReadOnly = False
            End With

            Me.DataGridViewObjectDataFields.Columns.Insert(1, datagridviewOBD)
            DataGridViewObjectDataFields.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Me.DataGridViewObjectDataFields.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


            'look for mapped values
            For Each datagridRow As DataGridViewRow In Me.DataGridViewObjectDataFields.Rows
                ' A row whose first cell is empty throws on ToString, and the Catch skips that
                ' row. A stored value missing from the drop-down list raises DataError instead,
                ' which the empty handler below absorbs.
                Try
                    Dim datagridviewOBDKey As String = datagridRow.Cells(0).Value.ToString
                    Dim datagridviewOBDValue As String = Me.PassedValuesForForm.GetMappingValue(datagridviewOBDKey)
                    If Not String.IsNullOrEmpty(datagridviewOBDValue) Then datagridRow.Cells(1).Value = datagridviewOBDValue
                Catch ex As Exception
                    ' do nothing
                End Try

            Next

        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal form; the caller then reads NewMappedValues.
    ''' </summary>
    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        GetFormValues()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Builds a fresh mapping object rather than editing PassedValuesForForm, with one entry per
    ''' grid row, even where the drop-down is still blank.
    ''' </summary>
    Private Sub GetFormValues()
        NewMappedValues = New FieldMappingToOBD()
        NewMappedValues.DefaultObjectDataTableName = CType(Me.ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String))).Key
        For Each datagridrow As DataGridViewRow In Me.DataGridViewObjectDataFields.Rows
            Dim newMapping = New FieldObjectDataMapping()
            If datagridrow.Cells(0).Value IsNot Nothing Then newMapping.FieldName = CType(datagridrow.Cells(0).Value, String)
            If datagridrow.Cells(0).Value IsNot Nothing Then newMapping.DataTableFieldName = CType(datagridrow.Cells(1).Value, String)
            NewMappedValues.MappingsList.Add(newMapping)

        Next
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        ' Searches for the help file through the host application's file search paths; any failure
        ' is ignored, so Help simply does nothing.
        Dim doc As Database = ceDatabase.GetCurDwg
        Try
            Dim helpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", doc, FindFileHint.Default)
            Windows.Forms.Help.ShowHelp(Me.cmdHelp, helpFile, "tut_pipe_2excel.htm")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Left empty so that DataGridView shows no error dialog when a cell value is not among its
    ''' drop-down items.
    ''' </summary>
    Private Sub DataGridViewObjectDataFields_DataError(sender As System.Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridViewObjectDataFields.DataError

    End Sub

    ''' <summary>
    ''' Writes the table name on the first line, then one line per mapping as field name, tab, table
    ''' field name; for example a line reading Diameter, tab, DIA.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveSelection.Click
        Try
            SaveFileDialogOBDMapping = New SaveFileDialog()
            SaveFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
            SaveFileDialogOBDMapping.FilterIndex = 1
            SaveFileDialogOBDMapping.RestoreDirectory = True
            If SaveFileDialogOBDMapping.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Call GetFormValues()
                Using s As New IO.StreamWriter(SaveFileDialogOBDMapping.FileName)
                    s.WriteLine(NewMappedValues.DefaultObjectDataTableName)
                    For Each tuple In NewMappedValues.MappingsList
                        s.WriteLine(tuple.FieldName + vbTab + tuple.DataTableFieldName)
                    Next
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot save file. Original error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the format written by save back into PassedValuesForForm and then refreshes the form
    ''' from it.
    ''' </summary>
    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click
        OpenFileDialogOBDMapping = New OpenFileDialog()
        OpenFileDialogOBDMapping.InitialDirectory = ""
        OpenFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
        OpenFileDialogOBDMapping.FilterIndex = 1
        OpenFileDialogOBDMapping.RestoreDirectory = True
        If OpenFileDialogOBDMapping.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Using s As New IO.StreamReader(OpenFileDialogOBDMapping.FileName)
                    Dim line As String
                    Dim firstRun As Boolean = True
                    ' Cleared first so the file's mappings replace the old ones instead of adding
                    ' to them.
                    PassedValuesForForm.MappingsList.Clear() 'remove the existing mappings that we have so they dont merge.
                    line = s.ReadLine()
                    Do While line IsNot Nothing
                        If firstRun Then
                            PassedValuesForForm.DefaultObjectDataTableName = line
                            firstRun = False
                        Else
                            Dim fields As String()
                            fields = line.Split(CChar(vbTab))
                            ' A line without a tab gives one part and is skipped, so blank or
                            ' damaged lines add no mapping.
                            If fields.Length > 1 Then
                                Dim fieldMapping As New FieldObjectDataMapping()
                                fieldMapping.FieldName = fields(0)
                                fieldMapping.DataTableFieldName = fields(1)
                                PassedValuesForForm.MappingsList.Add(fieldMapping)
                            End If
                        End If
                        line = s.ReadLine()
                    Loop
                End Using
                ' Going to -1 first ensures that SelectedIndexChanged fires again in
                ' LoadInitialValues, even if the loaded table is already selected, so the grid is
                ' refilled from the loaded mappings.
                Me.ComboBoxObjectData.SelectedIndex = -1 'reset the form.
                Call LoadInitialValues()
            Catch ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub
End Class
