Option Compare Text

Imports System.ComponentModel
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Option Compare Text makes every string "=" here case-insensitive, so anchor choices and template
''' names match regardless of case. For example, saving under "lot a" replaces the rows of "Lot A".
''' </summary>
Public Class frmLotLineDesigner


    ' frmLotLineDesigner, a form of Civil Essentials
    ' The purpose of this program is to allow the user to define templates that can be used
    '   to layout lot lines.  This feature should help people layout lot lines faster based on standard frontage/lotline
    '   criteria from cities/states/provinces/counties. It does not try to replicate full logic seen in program like Geopak.

    Dim CivilEssentialsXMLFile As String ' variable that will store the file name where settings are stored (civilessentials.xml)
    Dim SettingsDataSet As DataSet ' the location where settings and templates are stored
    Dim SettingsTable As DataTable ' the table where settings and templates are stored (I probably don't need this but this is how I have done it in the past)
    Dim args As ResultBuffer ' variable used to transfer data from Autolisp program to this form
    Dim WorkingOnSaveAs As Boolean ' true while a Save As is selecting the new template in the listbox

    Public Property DataWindowInfo() As ResultBuffer
        Get
            Return args
        End Get
        Set(ByVal Value As ResultBuffer)
            args = Value
        End Set
    End Property

    Public ReturnCode As String ' return value for the program (either OK or EXIT)

    Private Sub frmLotLineDesigner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Event will accept values from the XML file and hide the form
        ReturnCode = "OK"
        ' Hide rather than Close keeps the form and ReturnCode available to the code that showed
        ' it.
        Me.Hide()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Event will reject the values from the XML file and hide the form
        ReturnCode = "EXIT"
        Me.Hide()
    End Sub

    Private Sub frmLotLineDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Upon the initial load, the program loads the saved templates from the XML file into the template list.
        Call LoadSettingsFromFile()
    End Sub

    Private Sub cmdAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddRow.Click

        Dim InsertRowNumber As Integer

        If Me.DataGridView1.RowCount > 0 Then
            ' this adds a row below the current row

            InsertRowNumber = Me.DataGridView1.CurrentRow.Index + 1
            ' Insert shifts every row below down by one, so numbering is rewritten from the insert
            ' point to the end.
            Me.DataGridView1.Rows.Insert(InsertRowNumber, 1)
            For i = InsertRowNumber To Me.DataGridView1.RowCount - 1
                Me.DataGridView1.Rows(i).Cells("RowNum").Value = i + 1
            Next
            ' Focus goes to the Point Name column, so the later lock check reads Anchor and
            ' RefType from the row itself.
            Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(InsertRowNumber).Cells(1)
        Else
            ' this adds a row if there are no existing rows (first row)
            Me.DataGridView1.Rows.Add()
            Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(0).Cells(1)
            ' Grid column names are matched without regard to case, so "rownum" finds the RowNum
            ' column.
            Me.DataGridView1.Rows(0).Cells("rownum").Value = 1

        End If

        ' InsertRowNumber stays 0 only when the grid was empty, so only a first row defaults to
        ' Front of Lot; inserted rows default to Previous Point.
        If InsertRowNumber = 0 Then
            Me.DataGridView1.Rows(InsertRowNumber).Cells("Anchor").Value = "Front of Lot"
        Else
            Me.DataGridView1.Rows(InsertRowNumber).Cells("Anchor").Value = "Previous Point"
        End If

        ' set the default values for all rows/columns
        Me.DataGridView1.Rows(InsertRowNumber).Cells("Offset").Value = 0
        Me.DataGridView1.Rows(InsertRowNumber).Cells("GradeBefore").Value = 0
        Me.DataGridView1.Rows(InsertRowNumber).Cells("DeltaBefore").Value = 0
        Me.DataGridView1.Rows(InsertRowNumber).Cells("GradeAfter").Value = 0
        Me.DataGridView1.Rows(InsertRowNumber).Cells("DeltaAfter").Value = 0
        Me.DataGridView1.Rows(InsertRowNumber).Cells("Orientation").Value = ""
        Me.DataGridView1.Rows(InsertRowNumber).Cells("RawDescription").Value = ""


        ' With no sender, this relies on the current cell being in the Point Name column (set
        ' above). Both values are then read from the row, and the new row's cells are locked to
        ' match its default anchor.
        combobox_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing
        ' this event is part of the wierdness of DataGridView that stems from how a combobox is handled.
        ' Normally one would just add the changed event to he combobox box, but in this case, it was much easier to handle in the event

        If (DataGridView1.CurrentCell.OwningColumn.Name = "Anchor") Then
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If combo IsNot Nothing Then
                ' DataGridView reuses one editing control across cells. Removing before adding
                ' keeps the handler attached once, so it does not fire repeatedly.
                RemoveHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
            End If
        End If

        If (DataGridView1.CurrentCell.OwningColumn.Name = "RefType") Then
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf combobox_SelectedIndexChanged
            End If
        End If

    End Sub

    Private Sub combobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim combo As ComboBox

        ' This part of the event checks to see if this is being called from the DataGridView event, because otherwise sender will be nothing
        If sender IsNot Nothing Then
            combo = CType(sender, ComboBox)
        End If
        ' combo is now the combobox that triggered the event

        ' ------------------------------------------------------------
        ' Set the anchorValue and refTypeValue variables
        ' ------------------------------------------------------------

        Dim anchorValue, refTypeValue As String
        ' the current cell index 2 means that the user is in the Anchor column and the event was called by the User Changing the combobox
        ' Anchor is index column #2
        If DataGridView1.CurrentCell.ColumnIndex = 2 Then
            ' While the combobox is being edited the cell value is not yet committed, so the new
            ' choice is read from the editing control.
            If combo.SelectedIndex > -1 Then
                anchorValue = (combo.Items(combo.SelectedIndex))
            Else
                anchorValue = DataGridView1.CurrentRow.Cells("Anchor").Value
                If anchorValue Is Nothing Then
                    anchorValue = ""
                End If
            End If
            refTypeValue = DataGridView1.CurrentRow.Cells("RefType").Value
            If refTypeValue Is Nothing Then
                refTypeValue = ""
            End If
            ' the current cell index 4 means that the user is in the reftype colummn and the event was called by the User Changing the combobox
            ' RefTtype is index column #4
        ElseIf DataGridView1.CurrentCell.ColumnIndex = 4 Then
            anchorValue = DataGridView1.CurrentRow.Cells("Anchor").Value
            If anchorValue Is Nothing Then
                anchorValue = ""
            End If
            If combo.SelectedIndex > -1 Then
                refTypeValue = combo.Items(combo.SelectedIndex)
            Else
                refTypeValue = DataGridView1.CurrentRow.Cells("RefType").Value
                If refTypeValue Is Nothing Then
                    refTypeValue = ""
                End If
            End If

            ' otherwise both values are read from the current row
        Else
            anchorValue = DataGridView1.CurrentRow.Cells("Anchor").Value
            If anchorValue Is Nothing Then
                anchorValue = ""
            End If
            refTypeValue = DataGridView1.CurrentRow.Cells("RefType").Value
            If refTypeValue Is Nothing Then
                refTypeValue = ""
            End If
        End If
        ' anchorValue and refTypeValue are now defined

        ' ------------------------------------------------------------
        ' modify the columns based on the Anchor and RefType choice
        ' ------------------------------------------------------------

        If anchorValue = "Next Point (backwards)" Or anchorValue = "Back of Lot (backwards)" Then
            ' these Anchor Point options dictate that the Elevation information for this point 
            ' is derived from the point that comes after it.
            DisableCell("GradeBefore")
            DisableCell("DeltaBefore")

            ' Delta from Surface locks the grade cell on whichever side this anchor takes its
            ' elevation from.
            If refTypeValue = "Delta from Surface" Then
                DisableCell("GradeAfter")
            Else
                EnableCell("GradeAfter")
            End If
            EnableCell("DeltaAfter")
            EnableCell("RefType")
            EnableCell("Offset")

        ElseIf anchorValue = "Alignment / Profile" Or anchorValue = "Front of Lot" Or anchorValue = "Previous Point" Then
            ' these Anchor Point options dictate that the Elevation information for this point 
            ' is derived from the point that comes before it.
            If refTypeValue = "Delta from Surface" Then
                DisableCell("GradeBefore")
            Else
                EnableCell("GradeBefore")
            End If

            EnableCell("DeltaBefore")
            DisableCell("GradeAfter")
            DisableCell("DeltaAfter")
            EnableCell("RefType")
            EnableCell("Offset")

        ElseIf anchorValue = "Calculate by Intersect by Grade" Then
            ' this Anchor points dictates that the Elevation information for this point 
            ' is calculated by intersecting the two grading planes before and after the point.
            ' This point always results in the same elevations as both before and after point.
            EnableCell("GradeBefore")
            DisableCell("DeltaBefore")
            EnableCell("GradeAfter")
            DisableCell("DeltaAfter")

            ' this makes sure that whatever Elevation Reference was chosen BEFORE the anchor was set to calculate by intersect
            ' is removed and thus leaves the cell blank
            DataGridView1.CurrentRow.Cells("RefType").Value = ""

            DisableCell("RefType")
            DisableCell("Offset")

        Else
            ' this option should never trigger, but still left here because future things could be added
            DisableCell("GradeBefore")
            DisableCell("DeltaBefore")
            DisableCell("GradeAfter")
            DisableCell("DeltaAfter")
            DisableCell("RefType")
            DisableCell("Offset")
        End If

    End Sub

    ''' <summary>
    ''' DisableCell and EnableCell act on CurrentRow, so the current cell must be on the target row
    ''' before they are called.
    ''' </summary>
    Private Sub DisableCell(ByVal CellName As String)
        ' this subroutine disables the cell by changing the cell ReadOnly state
        ' and by changing background color to darker gray
        DataGridView1.CurrentRow.Cells(CellName).ReadOnly = True
        ' Matching fore and back colors hides a locked value without clearing it, so the value is
        ' still stored when the template is saved.
        DataGridView1.CurrentRow.Cells(CellName).Style.BackColor = Color.LightGray
        DataGridView1.CurrentRow.Cells(CellName).Style.ForeColor = Color.LightGray
    End Sub

    Private Sub EnableCell(ByVal CellName As String)
        ' this subroutine enables the cell by changing the cell ReadOnly state
        ' and by changing background color to white
        DataGridView1.CurrentRow.Cells(CellName).ReadOnly = False
        DataGridView1.CurrentRow.Cells(CellName).Style.BackColor = Color.White
        DataGridView1.CurrentRow.Cells(CellName).Style.ForeColor = Color.Black
    End Sub

    Private Sub cmdDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteRow.Click

        If Me.DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Me.DataGridView1.Rows.Remove(Me.DataGridView1.CurrentRow)
        ' Every remaining row is renumbered from 1, so numbers stay consecutive after a removal
        ' anywhere.
        For i = 0 To Me.DataGridView1.RowCount - 1
            Me.DataGridView1.Rows(i).Cells("rownum").Value = i + 1
        Next
    End Sub

    Private Sub lstSelectedTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSelectedTemplate.SelectedIndexChanged
        ' this event enables the save button if the listbox has a vaild selected template;
        ' also loads the template into the datagridview table if it is NOT called during a save as command

        If lstSelectedTemplate.SelectedIndex > -1 Then
            cmdSave.Enabled = True
        Else
            cmdSave.Enabled = False
        End If

        If WorkingOnSaveAs = False Then
            ' load this template into the datagridview table

            Call LoadTemplatefromDataSetToDataGridView(lstSelectedTemplate.Text)
        End If

    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        ' this event will save the current name of the Selected Template if the new name is something other than blank
        ' it will prevent duplicate names
        Dim frmGetString = New frmLotLineDesignerSaveAs
        Dim NewIndex As Integer

        frmGetString.ShowDialog()

        ' A template is added only when the dialog's ReturnCode is True; cancelling leaves the
        ' list and the file unchanged.
        If frmGetString.ReturnCode = True Then
            NewIndex = lstSelectedTemplate.Items.Add(frmGetString.TemplateName)
            WorkingOnSaveAs = True
            ' Setting SelectedIndex raises SelectedIndexChanged at once. The flag stops that
            ' handler from loading the new template, which has no rows yet and would clear the
            ' grid before its rows are saved.
            lstSelectedTemplate.SelectedIndex = NewIndex
            WorkingOnSaveAs = False
            Call SaveCurrentSettingsFromDataGridViewToDataSet(lstSelectedTemplate.Text)

            ' Save the Dataset to the XML File
            Call SaveSettingsToFile(CivilEssentialsXMLFile)
        End If

    End Sub


    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' this event will save the template back into the in-memory dataset if the button is active
        Call SaveCurrentSettingsFromDataGridViewToDataSet(lstSelectedTemplate.Text)

        ' Save the Dataset to the XML File
        Call SaveSettingsToFile(CivilEssentialsXMLFile)
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' this event will delete the template out of the in-memory dataset and then save the XML file
        For i As Integer = SettingsTable.Rows.Count - 1 To 0 Step -1
            ' Rows are scanned downward for the same reason as in the save routine, and the name
            ' match ignores case.
            If SettingsTable.Rows(i)("SettingName") = lstSelectedTemplate.Text Then
                SettingsTable.Rows.RemoveAt(i)
            End If
        Next
        Call SaveSettingsToFile(CivilEssentialsXMLFile)
        lstSelectedTemplate.Items.Remove(lstSelectedTemplate.Text)
        DataGridView1.Rows.Clear()


    End Sub

    Private Sub LoadSettingsFromFile()
        ' This function loads the predefined plugin-settings and fills the template list

        ' Make new Dataset
        SettingsDataSet = New DataSet

        ' Create a variable of the current drawing's database object.
        Dim db As Database = ceDatabase.GetCurDwg

        ' Find file with HostApp
        Try
            ' Any failure to find or read the file lands in the Catch, which only sets the path.
            ' The dataset stays empty and the file is first written there by a save.
            CivilEssentialsXMLFile = _
                HostApplicationServices.Current.FindFile("civilessentials.xml", db, FindFileHint.Default)
            SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
        Catch ex As Exception
            'file will be in current application directory
            Dim AppPath() As String
            AppPath = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Substring(8).Split("/")
            CivilEssentialsXMLFile = AppPath(0)
            For i As Integer = 1 To AppPath.Length - 2
                CivilEssentialsXMLFile = CivilEssentialsXMLFile & "/" & AppPath(i)
            Next
            CivilEssentialsXMLFile = CivilEssentialsXMLFile & "/" & "civilessentials.xml"
        End Try

        ' Get Table
        SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        ' Check if table exists
        If SettingsTable Is Nothing Then
            ' create table skelleton
            SettingsDataSet.Tables.Add("lotlinedesigner")
            SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
            SettingsTable.Columns.Add("SettingName", System.Type.GetType("System.String"))
            ' Row numbers, offsets, grades and deltas are stored as Decimal; the grid's integer
            ' defaults are converted when a row is saved.
            SettingsTable.Columns.Add("rownum", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("PointName", System.Type.GetType("System.String"))
            SettingsTable.Columns.Add("Anchor", System.Type.GetType("System.String"))
            SettingsTable.Columns.Add("Offset", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("RefType", System.Type.GetType("System.String"))
            SettingsTable.Columns.Add("GradeBefore", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("DeltaBefore", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("GradeAfter", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("DeltaAfter", System.Type.GetType("System.Decimal"))
            SettingsTable.Columns.Add("Orientation", System.Type.GetType("System.String"))
            SettingsTable.Columns.Add("RawDescription", System.Type.GetType("System.String"))

            SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        End If

        Dim SettingName As String
        SettingName = ""
        lstSelectedTemplate.Items.Clear()
        For i As Integer = 0 To SettingsTable.Rows.Count - 1
            ' Check if is not already in
            If SettingsTable.Rows(i)("SettingName") <> SettingName Then
                lstSelectedTemplate.Items.Add(SettingsTable.Rows(i)("SettingName"))
                SettingName = SettingsTable.Rows(i)("SettingName")
            End If
        Next
    End Sub

    Private Sub SaveSettingsToFile(ByVal SettingFileName As String)
        ' This function saves the settings table to the file provided
        SettingsDataSet.WriteXml(SettingFileName)
    End Sub

    Private Sub SaveCurrentSettingsFromDataGridViewToDataSet(ByVal SettingName As String)
        ' This function will save the in-memory dataset using the provided SettingsTable Variable

        ' Identify Setting to be refreshed
        For i As Integer = SettingsTable.Rows.Count - 1 To 0 Step -1
            If SettingsTable.Rows(i)("SettingName") = SettingName Then
                ' Delete old setting
                SettingsTable.Rows.RemoveAt(i)
            End If
        Next

        ' Insert New Values
        Dim NewRow As DataRow
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            NewRow = SettingsTable.NewRow
            With DataGridView1.Rows(i)
                ' The name comes from the listbox text, not the SettingName argument; both call
                ' sites pass that same text.
                NewRow("SettingName") = lstSelectedTemplate.Text
                NewRow("rownum") = .Cells("rownum").Value
                NewRow("PointName") = .Cells("PointName").Value
                NewRow("Anchor") = .Cells("Anchor").Value
                NewRow("Offset") = .Cells("Offset").Value
                NewRow("RefType") = .Cells("RefType").Value
                NewRow("GradeBefore") = .Cells("GradeBefore").Value
                NewRow("DeltaBefore") = .Cells("DeltaBefore").Value
                NewRow("GradeAfter") = .Cells("GradeAfter").Value
                NewRow("DeltaAfter") = .Cells("DeltaAfter").Value
                NewRow("Orientation") = .Cells("Orientation").Value
                NewRow("RawDescription") = .Cells("RawDescription").Value

            End With
            SettingsTable.Rows.Add(NewRow)
        Next

    End Sub

    Private Sub LoadTemplatefromDataSetToDataGridView(ByVal settingname As String)

        DataGridView1.Rows.Clear()

        Dim rowindex As Integer

        For i As Integer = 0 To SettingsTable.Rows.Count - 1
            ' find the first row instance of the rows that have this setting name
            ' and continue for all rows that match the setting name (allow for points up to End point count)

            ' Check if is in file
            If SettingsTable.Rows(i)("SettingName") = settingname Then
                rowindex = DataGridView1.Rows.Add()
                DataGridView1.Rows(rowindex).Cells("rownum").Value = SettingsTable.Rows(i)("rownum")
                DataGridView1.Rows(rowindex).Cells("PointName").Value = SettingsTable.Rows(i)("PointName")
                DataGridView1.Rows(rowindex).Cells("anchor").Value = SettingsTable.Rows(i)("anchor")
                DataGridView1.Rows(rowindex).Cells("Offset").Value = SettingsTable.Rows(i)("Offset")
                DataGridView1.Rows(rowindex).Cells("RefType").Value = SettingsTable.Rows(i)("RefType")
                DataGridView1.Rows(rowindex).Cells("GradeBefore").Value = SettingsTable.Rows(i)("GradeBefore")
                DataGridView1.Rows(rowindex).Cells("DeltaBefore").Value = SettingsTable.Rows(i)("DeltaBefore")
                DataGridView1.Rows(rowindex).Cells("GradeAfter").Value = SettingsTable.Rows(i)("GradeAfter")
                DataGridView1.Rows(rowindex).Cells("DeltaAfter").Value = SettingsTable.Rows(i)("DeltaAfter")
                DataGridView1.Rows(rowindex).Cells("Orientation").Value = SettingsTable.Rows(i)("Orientation")
                DataGridView1.Rows(rowindex).Cells("RawDescription").Value = SettingsTable.Rows(i)("RawDescription")
                ' Moving the current cell to this row lets the lock rules apply to the row just
                ' loaded.
                DataGridView1.CurrentCell = DataGridView1.Rows(rowindex).Cells("PointName")

                combobox_SelectedIndexChanged(Nothing, Nothing)
            End If
        Next

    End Sub
End Class
