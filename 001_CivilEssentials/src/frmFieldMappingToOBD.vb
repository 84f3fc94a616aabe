' A Windows Forms dialog lets the user pick an object data table from the drawing and map each
' field of a default object data table to one of the chosen table's fields. The constructor binds
' the combo box to the name and field-list pairs, then LoadInitialValues picks the table named by
' DefaultObjectDataTableName. Each selection change rebuilds the grid with a read-only column of
' default fields and a drop-down column of the chosen table's fields, prefilled from the existing
' mappings. OK and Save both read the grid back through GetFormValues into NewMappedValues. Load
' parses a tab-separated file into PassedValuesForForm and then reselects the table so the grid
' refreshes.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmFieldMappingToOBD

#Region "Constructors"
    Public Sub New(ByRef passedDataValues As FieldMappingToOBD)

        ' This call is required by the designer.
        InitializeComponent()
        ' The property is assigned before DataSource is set because binding can select the first
        ' item and raise SelectedIndexChanged, which reads PassedValuesForForm.
        PassedValuesForForm = passedDataValues
        ComboBoxObjectData.DisplayMember = "Key"
        ComboBoxObjectData.ValueMember = "Value"
        ' Each item is a key/value pair, so the combo shows the table name and carries that
        ' table's list of field names.
        ComboBoxObjectData.DataSource = New BindingSource(passedDataValues.ObjectDataInDrawing, Nothing)

        LoadInitialValues()

    End Sub

    Private Sub LoadInitialValues()
        'set the values selected
        Dim ObjectDataTableExist As Boolean = False
        ' j counts the pairs enumerated before the match, which matches the combo index because
        ' both follow the same order; if the default name is the third key, j ends at 2. With no
        ' match the first table is selected.
        Dim j As Integer = 0
        For Each i As KeyValuePair(Of String, List(Of String)) In PassedValuesForForm.ObjectDataInDrawing
            If i.Key = PassedValuesForForm.DefaultObjectDataTableName Then
                ObjectDataTableExist = True
                Exit For
            End If
            j += 1
        Next
        If ObjectDataTableExist Then
            ComboBoxObjectData.SelectedIndex = j
        Else
            ComboBoxObjectData.SelectedIndex = 0
        End If

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Input mappings; cmdLoad_Click replaces its mapping list and default table name in place.
    ''' </summary>
    Public Property PassedValuesForForm As FieldMappingToOBD
    ''' <summary>
    ''' Stays Nothing until OK or Save calls GetFormValues.
    ''' </summary>
    Public Property NewMappedValues As FieldMappingToOBD
#End Region

#Region "Form Items"

    Private Sub ComboBoxObjectData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxObjectData.SelectedIndexChanged
        ' An index of -1 occurs when cmdLoad_Click clears the selection, and the grid is not
        ' rebuilt for it.
        If ComboBoxObjectData.SelectedIndex > -1 Then

            Dim Pair As KeyValuePair(Of String, List(Of String)) = CType(ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String)))
            DataGridViewObjectDataFields.Columns.Clear()
            DataGridViewObjectDataFields.Columns.Add("Field", "Field")
            DataGridViewObjectDataFields.Columns.Item(0).ReadOnly = True

            ' Add the list of default fields
            For Each fld In PassedValuesForForm.DefaultObjectDataTable.Fields
                ' Rows are added while only the Field column exists; the drop-down column inserted
                ' at index 1 below gives every existing row its second cell.
                DataGridViewObjectDataFields.Rows.Add(fld, Nothing)
            Next

            ' Add the combo box for fields on drawing
            Dim NewComboColLine As New DataGridViewComboBoxColumn
            NewComboColLine.DataPropertyName = "ImportedDataFields"
            NewComboColLine.Name = "ImportedDataFields"
            NewComboColLine.HeaderText = "Imported Data Field"
            NewComboColLine.DropDownWidth = 100
            NewComboColLine.Width = 100
            NewComboColLine.FlatStyle = FlatStyle.Flat
            NewComboColLine.DataSource = Pair.Value
            ' Empty members make the drop-down show and store the field-name strings themselves.
            NewComboColLine.ValueMember = ""
            NewComboColLine.DisplayMember = ""
            NewComboColLine.SortMode = DataGridViewColumnSortMode.Automatic
            NewComboColLine.ReadOnly = False
            DataGridViewObjectDataFields.Columns.Insert(1, NewComboColLine)
            DataGridViewObjectDataFields.Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridViewObjectDataFields.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            'and add the mapped values
            For Each row As DataGridViewRow In DataGridViewObjectDataFields.Rows
                ' A row whose first cell is empty throws at ToString, and the exception is
                ' swallowed so that row just stays unmapped.
                Try
                    Dim ObjectDataTableFieldName As String = row.Cells.Item(0).Value.ToString
                    Dim FieldName As String = PassedValuesForForm.GetMappingValue(ObjectDataTableFieldName)
                    ' Only a non-empty mapped name is written, so unmapped fields keep a blank
                    ' drop-down.
                    If Not String.IsNullOrEmpty(FieldName) Then
                        row.Cells.Item(1).Value = FieldName
                    End If
                Catch ex As Exception

                End Try
            Next

        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        GetFormValues()
        ' Setting DialogResult closes the modal dialog; the caller then reads NewMappedValues.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub GetFormValues()
        NewMappedValues = New FieldMappingToOBD
        NewMappedValues.DefaultObjectDataTableName = CType(ComboBoxObjectData.SelectedItem, KeyValuePair(Of String, List(Of String))).Key
        For Each row As DataGridViewRow In DataGridViewObjectDataFields.Rows
            ' One mapping is produced per grid row, even when the drop-down was left blank.
            Dim NewMapping As New FieldObjectDataMapping
            If row.Cells.Item(0).Value IsNot Nothing Then
                NewMapping.FieldName = CStr(row.Cells.Item(0).Value)
            End If
            If row.Cells.Item(0).Value IsNot Nothing Then
                NewMapping.DataTableFieldName = CStr(row.Cells.Item(1).Value)
            End If
            NewMappedValues.MappingsList.Add(NewMapping)
        Next
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim currentDrawingDatabase As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host application's support paths and throws if the help file
            ' is missing, so in that case Help silently does nothing.
            Dim helpPath As String = HostApplicationServices.Current.FindFile(
                        "Civil3dEssentials.chm", currentDrawingDatabase, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(cmdHelp, helpPath, "tut_pipe_2excel.htm")
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub


    ''' <summary>
    ''' Swallowing grid data errors keeps a mapped name that is absent from the selected table's
    ''' field list from raising the grid's default error dialog.
    ''' </summary>
    Private Sub DataGridViewObjectDataFields_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridViewObjectDataFields.DataError
        'do nothing here
    End Sub

    Private Sub cmdSaveSelection_Click(sender As Object, e As EventArgs) Handles cmdSaveSelection.Click

        Try
            SaveFileDialogOBDMapping = New SaveFileDialog()
            SaveFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
            SaveFileDialogOBDMapping.FilterIndex = 1
            SaveFileDialogOBDMapping.RestoreDirectory = True
            If SaveFileDialogOBDMapping.ShowDialog() = DialogResult.OK Then
                GetFormValues()
                Using OBDMappingStream As StreamWriter = New StreamWriter(SaveFileDialogOBDMapping.FileName)
                    ' File layout: the first line holds the table name, and each later line holds
                    ' a default field, a tab and the table field, e.g. "DIAMETER<tab>PIPE_DIA".
                    OBDMappingStream.WriteLine(NewMappedValues.DefaultObjectDataTableName)
                    For Each mapping In NewMappedValues.MappingsList
                        OBDMappingStream.WriteLine(mapping.FieldName & vbTab & mapping.DataTableFieldName)
                    Next
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot save file. Original error: " & ex.Message)
        End Try
    End Sub


    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        OpenFileDialogOBDMapping = New OpenFileDialog()
        OpenFileDialogOBDMapping.InitialDirectory = ""
        OpenFileDialogOBDMapping.Filter = "obdm files (*.obdm)|*.obdm|All files (*.*)|*.*"
        OpenFileDialogOBDMapping.FilterIndex = 1
        OpenFileDialogOBDMapping.RestoreDirectory = True
        If OpenFileDialogOBDMapping.ShowDialog() = DialogResult.OK Then

            Try

                Using OBDMappingStream As StreamReader = New StreamReader(OpenFileDialogOBDMapping.FileName)
                    Dim ReadingDefaultValue As Boolean = True
                    Dim CurrentLine As String
                    ' The loaded file replaces the current mappings rather than merging with them.
                    PassedValuesForForm.MappingsList.Clear()
                    CurrentLine = OBDMappingStream.ReadLine()
                    Do Until CurrentLine Is Nothing
                        If ReadingDefaultValue Then
                            PassedValuesForForm.DefaultObjectDataTableName = CurrentLine
                            ReadingDefaultValue = False
                        Else
                            Dim splittedLine() As String = CurrentLine.Split(vbTab, StringSplitOptions.None)
                            ' Lines without a tab are skipped, and any text after a second tab is
                            ' ignored.
                            If splittedLine.Length > 1 Then
                                Dim NewMapping As New FieldObjectDataMapping
                                NewMapping.FieldName = splittedLine(0)
                                NewMapping.DataTableFieldName = splittedLine(1)
                                PassedValuesForForm.MappingsList.Add(NewMapping)
                            End If
                        End If
                        CurrentLine = OBDMappingStream.ReadLine
                    Loop
                End Using

                ' Clearing the selection first guarantees that LoadInitialValues changes the
                ' index, even to the same table, so the grid is rebuilt with the newly loaded
                ' mappings.
                ComboBoxObjectData.SelectedIndex = -1
                LoadInitialValues()

            Catch ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub


#End Region


End Class
