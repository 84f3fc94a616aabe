' Dialog that maps each field of an object data table to one of a list of imported data field
' names, and saves or loads that mapping as a tab-separated text file. The constructor binds a
' combo box to the passed table dictionary, and LoadInitialValues picks a table. That selection
' change rebuilds the grid and prefills it from the passed mappings. OK and Save read the grid
' into a new FieldMappingToOBD in NewMappedValues. Load rewrites the passed mappings and
' reselects, so the grid rebuilds from the file's contents.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.IO
Public Class frmFieldMappingToOBD

    ''' <summary>
    ''' ByRef only lets the caller's variable be reassigned; the form keeps a reference to the same
    ''' object, so Load changes the caller's mappings directly.
    ''' </summary>
    Public Sub New(ByRef passedDataValues As FieldMappingToOBD)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PassedValuesForForm = passedDataValues

        ComboBoxObjectData.DisplayMember = "Key"
        ComboBoxObjectData.ValueMember = "Value"
        ' Each combo item is a KeyValuePair, so the list shows table names while SelectedItem
        ' still carries the field list used by the grid's drop-down column.
        ComboBoxObjectData.DataSource = New BindingSource(passedDataValues.ObjectDataInDrawing, Nothing)
        LoadInitialValues()

    End Sub

    ''' <summary>
    ''' Finds the default table's position by counting keys in enumeration order, relying on the
    ''' BindingSource listing them in that same order. Under Option Compare Text the match ignores
    ''' case, so keys A, B, C with default "b" give x = 1.
    ''' </summary>
    Private Sub LoadInitialValues()
        Dim foundValue As Boolean = False
        Dim x As Integer = 0

        For Each p As KeyValuePair(Of String, List(Of String)) In PassedValuesForForm.ObjectDataInDrawing
            If p.Key = PassedValuesForForm.DefaultObjectDataTableName Then
                foundValue = True
                Exit For
            Else
                x += 1
            End If
        Next

        If foundValue = True Then
            ' Setting the index raises SelectedIndexChanged, which builds the grid.
            ComboBoxObjectData.SelectedIndex = x
            Exit Sub
        End If

        ' If the drawing has no tables, there is no first item to select.
        If ComboBoxObjectData.Items.Count > 0 Then
            ComboBoxObjectData.SelectedIndex = 0
        End If

    End Sub


    Public Property PassedValuesForForm As FieldMappingToOBD

    Public Property NewMappedValues As FieldMappingToOBD

    ''' <summary>
    ''' Rebuilds the grid on every selection. Row names come from the default table's fields, while
    ''' the drop-down choices come from the selected item's list.
    ''' </summary>
    Private Sub ComboBoxObjectData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxObjectData.SelectedIndexChanged
        If ComboBoxObjectData.SelectedIndex > -1 Then

            Dim obdtFields As KeyValuePair(Of String, List(Of String))

            obdtFields = CType(ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String)))

            DataGridViewObjectDataFields.Columns.Clear()
            DataGridViewObjectDataFields.Columns.Add("Field", "Field")
            Me.DataGridViewObjectDataFields.Columns(0).ReadOnly = True

            For Each obdtField As String In PassedValuesForForm.DefaultObjectDataTable.Fields

                DataGridViewObjectDataFields.Rows.Add(New Object() {obdtField, Nothing})

            Next

            Dim cb As New DataGridViewComboBoxColumn()

            cb.DataPropertyName = "ImportedDataFields"
            cb.Name = "ImportedDataFields"
            cb.HeaderText = "Imported Data Field"
            cb.DropDownWidth = 100
            cb.Width = 100
            cb.FlatStyle = FlatStyle.Flat

            ' The source is a plain list of strings, so empty ValueMember and DisplayMember make
            ' each string both the shown text and the stored cell value.
            cb.DataSource = obdtFields.Value
            cb.ValueMember = ""
            cb.DisplayMember = ""
            cb.SortMode = DataGridViewColumnSortMode.Automatic
            cb.ReadOnly = False

            DataGridViewObjectDataFields.Columns.Insert(1, cb)


            DataGridViewObjectDataFields.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridViewObjectDataFields.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            ' Prefills saved choices; failures on a row are swallowed, so that row is just left
            ' blank.
            For Each row As DataGridViewRow In DataGridViewObjectDataFields.Rows
                Try
                    Dim obdtFieldName As String = row.Cells(0).Value.ToString
                    Dim dataFieldImported As String = PassedValuesForForm.GetMappingValue(obdtFieldName)
                    If Not String.IsNullOrEmpty(dataFieldImported) Then
                        row.Cells(1).Value = dataFieldImported
                    End If

                Catch ex As Exception

                End Try
            Next

        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modal dialog; NewMappedValues then holds the result.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        'Apply Data
        GetFormValues()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Replaces NewMappedValues on each call, taking the table name from the current combo item and
    ''' one mapping per grid row.
    ''' </summary>
    Private Sub GetFormValues()
        NewMappedValues = New FieldMappingToOBD
        NewMappedValues.DefaultObjectDataTableName = CType(Me.ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String))).Key

        For Each row As DataGridViewRow In Me.DataGridViewObjectDataFields.Rows
            Dim newFieldMapping As New FieldObjectDataMapping

            If row.Cells(0).Value IsNot Nothing Then
                newFieldMapping.FieldName = CStr(row.Cells(0).Value)
            End If

            If row.Cells(0).Value IsNot Nothing Then
                newFieldMapping.DataTableFieldName = CStr(row.Cells(1).Value)
            End If
            NewMappedValues.MappingsList.Add(newFieldMapping)
        Next

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Any failure to locate or open the help file is ignored.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim curDwg As Database = ceDatabase.GetCurDwg
        Try
            Dim _CEhelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, _CEhelpFile, "tut_pipe_2excel.htm")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handling DataError at all suppresses the grid's default error dialog, such as for a cell
    ''' value that is not in its drop-down list.
    ''' </summary>
    Private Sub DataGridViewObjectDataFields_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridViewObjectDataFields.DataError
    End Sub

    ''' <summary>
    ''' File format: the first line is the table name, then one line per mapping with the field name
    ''' and the imported field name separated by a tab.
    ''' </summary>
    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click
        Try
            Me.SaveFileDialogOBDMapping = New SaveFileDialog()
            SaveFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
            SaveFileDialogOBDMapping.FilterIndex = 1
            SaveFileDialogOBDMapping.RestoreDirectory = True

            If SaveFileDialogOBDMapping.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Saving also overwrites NewMappedValues, just as OK does.
                GetFormValues()

                Using sw As New StreamWriter(SaveFileDialogOBDMapping.FileName)
                    sw.WriteLine(NewMappedValues.DefaultObjectDataTableName)
                    For Each fivp As FieldObjectDataMapping In NewMappedValues.MappingsList
                        sw.WriteLine(fivp.FieldName & vbTab & fivp.DataTableFieldName)
                    Next

                End Using
            End If

        Catch ex As Exception
            MessageBox.Show("Cannot save file. Original error: " & ex.Message)

        End Try

    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Me.OpenFileDialogOBDMapping = New OpenFileDialog()

        OpenFileDialogOBDMapping.InitialDirectory = ""
        OpenFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
        OpenFileDialogOBDMapping.FilterIndex = 1
        OpenFileDialogOBDMapping.RestoreDirectory = True

        If OpenFileDialogOBDMapping.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                'Clear Mappings...
                Using sr As New StreamReader(OpenFileDialogOBDMapping.FileName)
                    Dim line As String
                    Dim firstline As Boolean = True
                    ' The old mappings are cleared before reading, so if reading fails partway,
                    ' only the lines already read remain.
                    Me.PassedValuesForForm.MappingsList.Clear()

                    line = sr.ReadLine()
                    ' Read lines from the file until the end 
                    ' of the file is reached. 
                    While line IsNot Nothing
                        'store in dataobject
                        If firstline = True Then
                            Me.PassedValuesForForm.DefaultObjectDataTableName = line
                            firstline = False
                        Else
                            Dim parts As String()
                            ' Lines with no tab are skipped, and anything after a second tab is
                            ' ignored.
                            parts = line.Split(ControlChars.Tab)

                            If parts.Length > 1 Then
                                Dim newField As New FieldObjectDataMapping
                                newField.FieldName = parts(0)
                                newField.DataTableFieldName = parts(1)
                                PassedValuesForForm.MappingsList.Add(newField)

                            End If

                        End If

                        line = sr.ReadLine()


                    End While
                End Using
                'Reload frm

                Me.ComboBoxObjectData.SelectedIndex = -1
                ' With the index already reset to -1, reselecting always counts as a change, so
                ' the grid is rebuilt with the loaded mappings even when the same table is chosen
                ' again.
                LoadInitialValues()

            Catch ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try

        End If

    End Sub
End Class
