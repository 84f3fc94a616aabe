' Edits lot line point rows in a grid and stores them as named templates in the lotlinedesigner
' table of an XML settings file. On load, the file is found and read into a DataSet, and the
' template list is filled from its SettingName column. Choosing a template copies its rows into
' the grid, while Save, Save As and Delete rewrite that template's rows in the table and write the
' whole DataSet back to the same path. Each row's Anchor and RefType choices decide which numeric
' cells can be edited, through a handler that works only on the grid's current row, so callers
' move the current cell before calling it. OK and Exit hide the form after setting ReturnCode for
' the caller.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotLineDesigner
    ''' <summary>
    ''' Path resolved in LoadSettingsFromFile and reused by every save and delete, so all writes go
    ''' to the file that was read or to the fallback path beside the assembly.
    ''' </summary>
    Dim CivilEssentialsXMLFile As String
    ''' <summary>
    ''' Holds every table read from the file, not just the template table, so WriteXml writes the
    ''' other tables back together with the template rows.
    ''' </summary>
    Dim SettingsDataSet As DataSet
    ''' <summary>
    ''' One row per grid row, tagged with SettingName; a template is all the rows that share that
    ''' name.
    ''' </summary>
    Dim SettingsTable As DataTable
    Private args As ResultBuffer
    Property DataWindowInfo() As ResultBuffer
        Get
            Return args
        End Get
        Set(ByVal value As ResultBuffer)
            args = value
        End Set
    End Property

    ''' <summary>
    ''' Set to "OK" or "EXIT" just before the form hides, so the caller can read it from the form
    ''' instance, which still exists after Hide.
    ''' </summary>
    Public ReturnCode As String

    Private Sub frmLotLineDesigner_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ReturnCode = "OK"
        Me.Hide()
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ReturnCode = "EXIT"
        Me.Hide()
    End Sub

    Private Sub frmLotLineDesigner_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadSettingsFromFile()

    End Sub

    ''' <summary>
    ''' Inserts a default row below the current row, or as the first row of an empty grid, renumbers
    ''' the rows after it, and then applies the enable/disable rules to it.
    ''' </summary>
    Private Sub cmdAddRow_Click(sender As Object, e As EventArgs) Handles cmdAddRow.Click

        Dim current_row As Integer


        If DataGridView1.RowCount > 0 Then
            current_row = Me.DataGridView1.CurrentRow.Index + 1
            Me.DataGridView1.Rows.Insert(current_row, 1)
            ' RowNum is 1-based and renumbered from the insert point on: with three rows and the
            ' second current (index 1), the new row goes in at index 2, and rows 2 and 3 get 3 and
            ' 4.
            For i = current_row To DataGridView1.RowCount - 1
                Me.DataGridView1.Rows(i).Cells("RowNum").Value = i + 1
            Next
            ' The handler called at the end works on CurrentRow, so the new row must become
            ' current here.
            Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(current_row).Cells(1)
        Else
            Me.DataGridView1.Rows.Add()
            Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(0).Cells(1)

            'add text in cell you want to edit and set focus
            Me.DataGridView1.Rows(0).Cells("rownum").Value = 1
        End If

        ' current_row is 0 only in the empty-grid branch, because an insert always lands at index
        ' 1 or later; so only the first row of a new grid anchors to the front of the lot.
        If current_row = 0 Then
            Me.DataGridView1.Rows(current_row).Cells("Anchor").Value = "Front of Lot"
        Else
            Me.DataGridView1.Rows(current_row).Cells("Anchor").Value = "Previous Point"
        End If
        Me.DataGridView1.Rows(current_row).Cells("Offset").Value = 0
        Me.DataGridView1.Rows(current_row).Cells("GradeBefore").Value = 0
        Me.DataGridView1.Rows(current_row).Cells("DeltaBefore").Value = 0
        Me.DataGridView1.Rows(current_row).Cells("GradeAfter").Value = 0
        Me.DataGridView1.Rows(current_row).Cells("DeltaAfter").Value = 0
        Me.DataGridView1.Rows(current_row).Cells("Orientation").Value = ""
        Me.DataGridView1.Rows(current_row).Cells("RawDescription").Value = ""
        ' With sender Nothing and the current cell in column 1, the handler takes its last branch
        ' and reads both Anchor and RefType from the row itself.
        combobox_SelectedIndexChanged(Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Only the Anchor and RefType editors get the handler, so a pick in either dropdown updates
    ''' the row's editable cells straight away.
    ''' </summary>
    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing
        If Me.DataGridView1.CurrentCell.OwningColumn.Name = "Anchor" Then
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If Not (combo Is Nothing) Then
                ' Remove an existing event-handler, if present, to avoid 
                ' adding multiple handlers when the editing control is reused.
                RemoveHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged

                ' Add the event handler. 
                AddHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
            End If
        End If

        If Me.DataGridView1.CurrentCell.OwningColumn.Name = "RefType" Then
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If Not (combo Is Nothing) Then
                ' Remove an existing event-handler, if present, to avoid 
                ' adding multiple handlers when the editing control is reused.
                RemoveHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged

                ' Add the event handler. 
                AddHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
            End If
        End If


    End Sub
    ''' <summary>
    ''' Sets which cells of the current row can be edited, based on its Anchor and RefType text. The
    ''' value of the combo being edited is read from the combo, because the cell has not been
    ''' updated yet; the other value is read from its cell, with Nothing treated as empty.
    ''' </summary>
    Private Sub combobox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim box As ComboBox
        If sender IsNot Nothing Then
            box = CType(sender, ComboBox)
        End If

        Dim selbox, selrefbox As String
        ' Columns 2 and 4 are taken to be Anchor and RefType by position, while the rest of the
        ' method finds those cells by name.
        If Me.DataGridView1.CurrentCell.ColumnIndex = 2 Then
            If box.SelectedIndex > -1 Then
                selbox = CStr(box.Items(box.SelectedIndex))
            Else
                selbox = CType(Me.DataGridView1.CurrentRow.Cells("Anchor").Value, String)
                If selbox Is Nothing Then selbox = ""
            End If
            selrefbox = CType(Me.DataGridView1.CurrentRow.Cells("RefType").Value, String)
            If selrefbox Is Nothing Then selrefbox = ""
        ElseIf Me.DataGridView1.CurrentCell.ColumnIndex = 4 Then
            selbox = CType(Me.DataGridView1.CurrentRow.Cells("Anchor").Value, String)
            If selbox Is Nothing Then selbox = ""
            If box.SelectedIndex > -1 Then
                selrefbox = CStr(box.Items(box.SelectedIndex))
            Else
                selrefbox = CType(Me.DataGridView1.CurrentRow.Cells("RefType").Value, String)
                If selrefbox Is Nothing Then selrefbox = ""
            End If
        Else
            selbox = CType(Me.DataGridView1.CurrentRow.Cells("Anchor").Value, String)
            If selbox Is Nothing Then selbox = ""
            selrefbox = CType(Me.DataGridView1.CurrentRow.Cells("RefType").Value, String)
            If selrefbox Is Nothing Then selrefbox = ""
        End If


        ' Backward anchors use only the After fields. "Delta from Surface" locks the grade on that
        ' side and leaves the delta open.
        If selbox = "Next Point (backwards)" Or selbox = "Back of Lot (backwards)" Then
            DisableCell("GradeBefore")
            DisableCell("DeltaBefore")
            If selrefbox = "Delta from Surface" Then
                DisableCell("GradeAfter")
            Else
                EnableCell("GradeAfter")
            End If
            EnableCell("DeltaAfter")
            EnableCell("RefType")
            EnableCell("Offset")
        ElseIf selbox = "Alignment / Profile" Or selbox = "Front of Lot" Or selbox = "Previous Point" Then
            If selrefbox = "Delta from Surface" Then
                DisableCell("GradeBefore")
            Else
                EnableCell("GradeBefore")
            End If
            EnableCell("DeltaBefore")
            DisableCell("GradeAfter")
            DisableCell("DeltaAfter")
            EnableCell("RefType")
            EnableCell("Offset")
        ElseIf selbox = "Calculate by Intersect by Grade" Then
            EnableCell("GradeBefore")
            DisableCell("DeltaBefore")
            EnableCell("GradeAfter")
            DisableCell("DeltaAfter")
            Me.DataGridView1.CurrentRow.Cells("RefType").Value = ""
            DisableCell("RefType")
            DisableCell("Offset")
        Else
            DisableCell("GradeBefore")
            DisableCell("DeltaBefore")
            DisableCell("GradeAfter")
            DisableCell("DeltaAfter")
            DisableCell("RefType")
            DisableCell("Offset")
        End If
    End Sub

    ''' <summary>
    ''' Matching the fore and back colors hides the value without clearing it, so a locked cell
    ''' keeps its number, and Save still copies it.
    ''' </summary>
    Private Sub DisableCell(CellName As String)
        Me.DataGridView1.CurrentRow.Cells(CellName).ReadOnly = True
        Me.DataGridView1.CurrentRow.Cells(CellName).Style.BackColor = Color.LightGray
        Me.DataGridView1.CurrentRow.Cells(CellName).Style.ForeColor = Color.LightGray
    End Sub

    Private Sub EnableCell(CellName As String)
        Me.DataGridView1.CurrentRow.Cells(CellName).ReadOnly = False
        Me.DataGridView1.CurrentRow.Cells(CellName).Style.BackColor = Color.White
        Me.DataGridView1.CurrentRow.Cells(CellName).Style.ForeColor = Color.Black
    End Sub


    ''' <summary>
    ''' After the removal, every row is renumbered from 1 so that RowNum stays contiguous.
    ''' </summary>
    Private Sub cmdDeleteRow_Click(sender As Object, e As EventArgs) Handles cmdDeleteRow.Click
        If Me.DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Me.DataGridView1.Rows.Remove(Me.DataGridView1.CurrentRow)
        For i = 0 To DataGridView1.RowCount - 1
            Me.DataGridView1.Rows(i).Cells("rownum").Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Save needs a selected template to know which name to write under.
    ''' </summary>
    Private Sub lstSelectedTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSelectedTemplate.SelectedIndexChanged
        If lstSelectedTemplate.SelectedIndex > -1 Then
            Me.cmdSave.Enabled = True
        Else
            Me.cmdSave.Enabled = False
        End If

        ' WorkingOnSaveAs skips the load when Save As selects its new name: that name has no rows
        ' yet, so loading would clear the grid before it could be saved.
        If WorkingOnSaveAs = False Then LoadTemplatefromDataSetToDataGridView(Me.lstSelectedTemplate.Text)

    End Sub

    ''' <summary>
    ''' Adds the name from the dialog to the list, selects it, then saves the grid rows under it and
    ''' writes the file. If the name is already listed, a second list entry is added, and the table
    ''' rows for that name are replaced.
    ''' </summary>
    Private Sub cmdSaveAs_Click(sender As Object, e As EventArgs) Handles cmdSaveAs.Click
        Dim templateform As New frmLotLineDesignerSaveAs
        templateform.ShowDialog()

        If templateform.ReturnCode = True Then
            Dim iDx As Integer = Me.lstSelectedTemplate.Items.Add(templateform.TemplateName)
            WorkingOnSaveAs = True
            Me.lstSelectedTemplate.SelectedIndex = iDx
            WorkingOnSaveAs = False

            SaveCurrentSettingsFromDataGridViewToDataSet(Me.lstSelectedTemplate.Text)
            SaveSettingsToFile(CivilEssentialsXMLFile)
        End If
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveCurrentSettingsFromDataGridViewToDataSet(Me.lstSelectedTemplate.Text)
        SaveSettingsToFile(CivilEssentialsXMLFile)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Walking backward keeps the remaining indices valid when Delete removes a row from the
        ' collection at once, as it does for rows that were never accepted.
        For jj = SettingsTable.Rows.Count - 1 To 0 Step -1

            If SettingsTable.Rows(jj)("SettingName") = Me.lstSelectedTemplate.Text Then
                SettingsTable.Rows(jj).Delete()
            End If
        Next
        ' AcceptChanges drops the rows marked as deleted, so later loops and the written file no
        ' longer see them.
        SettingsTable.AcceptChanges()
        SaveSettingsToFile(CivilEssentialsXMLFile)
        Me.lstSelectedTemplate.Items.Remove(Me.lstSelectedTemplate.Text)
        Me.DataGridView1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' If finding or reading the file throws, the path falls back to the assembly's folder and the
    ''' DataSet stays empty, so a new table is created and the first save writes the file there.
    ''' </summary>
    Private Sub LoadSettingsFromFile()
        SettingsDataSet = New DataSet
        Dim iDx As Integer
        Dim cdb As Database = ceDatabase.GetCurDwg()
        Try
            CivilEssentialsXMLFile = HostApplicationServices.Current.FindFile("civilessentials.xml", cdb, FindFileHint.Default)
            SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
        Catch ex As Exception
            Dim CodeBase As String = Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
            Dim CodeBaseSubstring As String = CodeBase.Substring(8)
            Dim CodeBaseSplit() As String = CodeBaseSubstring.Split("/")
            CivilEssentialsXMLFile = CodeBaseSplit(0)
            ' Rejoins every segment except the last one, which is the assembly file name; the
            ' example gives "C:/Apps/CE/civilessentials.xml".
            For iDx = 1 To CodeBaseSplit.Length - 2
                CivilEssentialsXMLFile = CivilEssentialsXMLFile & "/" & CodeBaseSplit(iDx)
            Next
            CivilEssentialsXMLFile = CivilEssentialsXMLFile & "/civilessentials.xml"

        End Try


        SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        ' Creates the table with the grid's columns when the file lacks it; rownum, Offset and the
        ' grade and delta fields are Decimal.
        If SettingsTable Is Nothing Then
            SettingsDataSet.Tables.Add("lotlinedesigner")
            SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
            SettingsTable.Columns.Add("SettingName", Type.GetType("System.String"))
            SettingsTable.Columns.Add("rownum", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("PointName", Type.GetType("System.String"))
            SettingsTable.Columns.Add("Anchor", Type.GetType("System.String"))
            SettingsTable.Columns.Add("Offset", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("RefType", Type.GetType("System.String"))
            SettingsTable.Columns.Add("GradeBefore", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("DeltaBefore", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("GradeAfter", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("DeltaAfter", Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("Orientation", Type.GetType("System.String"))
            SettingsTable.Columns.Add("RawDescription", Type.GetType("System.String"))
            SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        End If
        ' A name is added each time it differs from the previous row's name, so a template is
        ' listed only once while its rows are contiguous. Save appends a template's rows together
        ' at the end, which keeps them contiguous; names A, A, B give the list A, B.
        Dim LastSettingName As String = ""
        Me.lstSelectedTemplate.Items.Clear()
        For ii = 0 To SettingsTable.Rows.Count - 1
            If SettingsTable.Rows(ii)("SettingName") <> LastSettingName Then
                Me.lstSelectedTemplate.Items.Add(SettingsTable.Rows(ii)("SettingName"))
                LastSettingName = SettingsTable.Rows(ii)("SettingName")
            End If
        Next

    End Sub


    Private Sub SaveSettingsToFile(SettingFileName As String)
        SettingsDataSet.WriteXml(SettingFileName)
    End Sub

    Private WorkingOnSaveAs As Boolean  'used to turn off the load from file when the selection index is set in save as


    ''' <summary>
    ''' Replaces a template's rows: the existing rows for the name are deleted and accepted, then
    ''' one row is appended for each grid row. SettingName is taken from the list's text rather than
    ''' the parameter; both callers pass that same text.
    ''' </summary>
    Private Sub SaveCurrentSettingsFromDataGridViewToDataSet(SettingName As String)

        'Removes all records associated with the settingName assuming we are updating all of the records at once
        For jj = SettingsTable.Rows.Count - 1 To 0 Step -1

            If SettingsTable.Rows(jj)("SettingName") = SettingName Then
                SettingsTable.Rows(jj).Delete()
            End If
        Next
        ' Accepting before the appends means the new rows are the only ones left under this name.
        SettingsTable.AcceptChanges()

        'Go through each row in the data grid view and put it into the data table
        For ii = 0 To DataGridView1.Rows.Count - 1
            Dim newRow As DataRow = SettingsTable.NewRow()
            Dim currentDataGridRow As DataGridViewRow = DataGridView1.Rows(ii)
            newRow("SettingName") = Me.lstSelectedTemplate.Text
            newRow("rownum") = currentDataGridRow.Cells("rownum").Value
            newRow("PointName") = currentDataGridRow.Cells("PointName").Value
            newRow("Anchor") = currentDataGridRow.Cells("Anchor").Value
            newRow("Offset") = currentDataGridRow.Cells("Offset").Value
            newRow("RefType") = currentDataGridRow.Cells("RefType").Value
            newRow("GradeBefore") = currentDataGridRow.Cells("GradeBefore").Value
            newRow("DeltaBefore") = currentDataGridRow.Cells("DeltaBefore").Value
            newRow("GradeAfter") = currentDataGridRow.Cells("GradeAfter").Value
            newRow("DeltaAfter") = currentDataGridRow.Cells("DeltaAfter").Value
            newRow("Orientation") = currentDataGridRow.Cells("Orientation").Value
            newRow("RawDescription") = currentDataGridRow.Cells("RawDescription").Value
            SettingsTable.Rows.Add(newRow)
        Next
    End Sub

    ''' <summary>
    ''' Clears the grid and copies each table row with the given name into it, in table order,
    ''' keeping the stored rownum. An unknown or empty name leaves the grid empty.
    ''' </summary>
    Private Sub LoadTemplatefromDataSetToDataGridView(settingname As String)

        Me.DataGridView1.Rows.Clear()

        For ii = 0 To SettingsTable.Rows.Count - 1
            If SettingsTable.Rows(ii)("SettingName") = settingname Then
                Dim intRow As Integer = Me.DataGridView1.Rows.Add()
                Me.DataGridView1.Rows(intRow).Cells("rownum").Value = SettingsTable.Rows(ii)("rownum")
                Me.DataGridView1.Rows(intRow).Cells("PointName").Value = SettingsTable.Rows(ii)("PointName")
                Me.DataGridView1.Rows(intRow).Cells("anchor").Value = SettingsTable.Rows(ii)("anchor")
                Me.DataGridView1.Rows(intRow).Cells("Offset").Value = SettingsTable.Rows(ii)("Offset")
                Me.DataGridView1.Rows(intRow).Cells("RefType").Value = SettingsTable.Rows(ii)("RefType")
                Me.DataGridView1.Rows(intRow).Cells("GradeBefore").Value = SettingsTable.Rows(ii)("GradeBefore")
                Me.DataGridView1.Rows(intRow).Cells("DeltaBefore").Value = SettingsTable.Rows(ii)("DeltaBefore")
                Me.DataGridView1.Rows(intRow).Cells("GradeAfter").Value = SettingsTable.Rows(ii)("GradeAfter")
                Me.DataGridView1.Rows(intRow).Cells("DeltaAfter").Value = SettingsTable.Rows(ii)("DeltaAfter")
                Me.DataGridView1.Rows(intRow).Cells("Orientation").Value = SettingsTable.Rows(ii)("Orientation")
                Me.DataGridView1.Rows(intRow).Cells("RawDescription").Value = SettingsTable.Rows(ii)("RawDescription")
                ' Making the new row current lets the handler below lock that row's cells based on
                ' its loaded Anchor and RefType.
                Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(intRow).Cells("PointName")


                combobox_SelectedIndexChanged(Nothing, Nothing)
            End If
        Next
    End Sub
End Class
