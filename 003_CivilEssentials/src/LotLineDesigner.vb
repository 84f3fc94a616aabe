Imports System.Data
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Public Class LotLineDesigner
    Private CivilEssentialsXMLFile As String
    Private SettingsDataSet As DataSet
    Private SettingsTable As DataTable
    Private SettingsView As DataView

    ''' <summary>
    ''' Set during construction when the settings file or its template table cannot be loaded, so
    ''' callers should check it before using the object.
    ''' </summary>
    Public InError As Boolean = False
    Public ErrorMessage As String
    ''' <summary>
    ''' Template names in table order, one per consecutive run of rows sharing a SettingName.
    ''' </summary>
    Public ListOfTemplates As ArrayList
    'Inputs provided externally to assist the script in automating a Lot Line
    Private FrontOfLotOffsetFromCL As Double
    Private FrontOfLotExistingElev As Double
    Private FrontOfLotPoint2d As Point2d
    Private BackOfLotOffsetFromCL As Double
    Private BackOfLotExistingElev As Double
    Private BackOfLotPoint2d As Point2d

    Public Sub New()
        LoadSettingsFromFile()
        If Not InError Then
            ListOfTemplates = CreateListofTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Fills SettingsDataSet, SettingsTable and SettingsView. On the first failure it sets InError
    ''' with a message and returns early, so the later fields may be left as Nothing.
    ''' </summary>
    Private Sub LoadSettingsFromFile()
        SettingsDataSet = New DataSet
        Dim dwg As Database
        dwg = ceDatabase.GetCurDwg
        Try
            '''Locate and load CivilEssentials settings
            CivilEssentialsXMLFile = HostApplicationServices.Current.FindFile("civilessentials.xml", dwg, FindFileHint.Default)
            SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
        Catch ex As System.Exception
            InError = True
            ErrorMessage = "CivilEssentials.xml file could not be found"
            Exit Sub
        End Try
        SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        If SettingsTable Is Nothing Then
            InError = True
            ErrorMessage = "Lot Line Designer Templates not found in settings file"
            Exit Sub
        End If
        ' Applytemplate filters this default view. Every row position used for dependencies is a
        ' position in this view, not in the table.
        SettingsView = SettingsTable.DefaultView
        ' These three columns are not in the XML. They are added once here and start as DBNull for
        ' every row, which CreateProcessOrder tests for. Adding them a second time would fail
        ' because the names already exist.
        SettingsTable.Columns.Add("ProcessOrder", Type.GetType("System.Int32"))
        SettingsTable.Columns.Add("Dependancy1", Type.GetType("System.Int32"))
        SettingsTable.Columns.Add("Dependancy2", Type.GetType("System.Int32"))
    End Sub

    ''' <summary>
    ''' Walks the rows once and adds a name whenever it differs from the previous row's name.
    ''' Templates must therefore be stored as contiguous rows, and a name that reappears after
    ''' another template is listed twice.
    ''' </summary>
    Private Function CreateListofTemplates() As ArrayList
        Dim TemplateList = New ArrayList
        Dim rowcount As Integer
        Dim GroupName As String = ""
        TemplateList.Clear()
        For rowcount = 0 To SettingsTable.Rows.Count - 1
            If SettingsTable.Rows(rowcount).Item("SettingName") <> GroupName Then
                TemplateList.Add(SettingsTable.Rows(rowcount).Item("SettingName"))
                GroupName = SettingsTable.Rows(rowcount).Item("SettingName")
            End If
        Next
        Return TemplateList
    End Function

    ''' <summary>
    ''' Reads named groups from the argument buffer, taking the first value of each sub-group. It
    ''' then selects the template, fills in dependencies and computes the processing order for the
    ''' rows in the filtered view.
    ''' </summary>
    Public Function Applytemplate(args As ResultBuffer) As ResultBuffer
        Dim resultBuffer = New ResultBuffer()
        Dim SubRb As ResultBuffer
        SubRb = ceResultBuffer.GetGroup(args, "FrontOfLot")
        If Not SubRb Is Nothing Then
            If Not ceResultBuffer.GetGroup(SubRb, "Offset") Is Nothing Then
                FrontOfLotOffsetFromCL = ceResultBuffer.GetGroup(SubRb, "Offset").AsArray()(0).Value
            End If
            If Not ceResultBuffer.GetGroup(SubRb, "Elevation") Is Nothing Then
                FrontOfLotExistingElev = ceResultBuffer.GetGroup(SubRb, "Elevation").AsArray()(0).Value
            End If
            If Not ceResultBuffer.GetGroup(SubRb, "Point") Is Nothing Then
                FrontOfLotPoint2d = ceResultBuffer.GetGroup(SubRb, "Point").AsArray()(0).Value
            End If
        End If
        SubRb = ceResultBuffer.GetGroup(args, "BackOfLot")
        If Not SubRb Is Nothing Then
            If Not ceResultBuffer.GetGroup(SubRb, "Offset") Is Nothing Then
                BackOfLotOffsetFromCL = ceResultBuffer.GetGroup(SubRb, "Offset").AsArray()(0).Value
            End If
            If Not ceResultBuffer.GetGroup(SubRb, "Elevation") Is Nothing Then
                BackOfLotExistingElev = ceResultBuffer.GetGroup(SubRb, "Elevation").AsArray()(0).Value
            End If
            If Not ceResultBuffer.GetGroup(SubRb, "Point") Is Nothing Then
                BackOfLotPoint2d = ceResultBuffer.GetGroup(SubRb, "Point").AsArray()(0).Value
            End If
        End If
        SubRb = ceResultBuffer.GetGroup(args, "SurfaceName")
        SubRb = ceResultBuffer.GetGroup(args, "BackOfLot")
        SubRb = ceResultBuffer.GetGroup(args, "TemplateToApply")
        If Not SubRb Is Nothing Then
            Dim TemplateToFind As String = SubRb.AsArray()(0).Value
            ' Single quotes are doubled because the RowFilter expression wraps the name in quotes;
            ' for example O'Hara becomes SettingName = 'O''Hara'. Without a TemplateToApply group
            ' the previous filter stays in effect, and a filter that was never set shows every
            ' row.
            SettingsView.RowFilter = "SettingName = '" & TemplateToFind.Replace("'", "''") & "'"
        End If

        SubRb = ceResultBuffer.GetGroup(args, "LotPoints")

        ' Must run before CreateProcessOrder, which reads the dependency columns this method
        ' fills.
        FillInTemplateDependancy()

        Dim ProcessOrder = CreateProcessOrder()

        Dim ProcessOrderIndex As Integer
        For ProcessOrderIndex = 0 To ProcessOrder.Count

        Next

        Return resultBuffer

    End Function

    ''' <summary>
    ''' Writes Dependancy1 (what the row's position is anchored to) and Dependancy2 (what its slope
    ''' or delta is measured from) as 1-based view positions. A value of -1 or 0 means no
    ''' dependency.
    ''' </summary>
    Private Sub FillInTemplateDependancy()
        Dim SettingsIndex As Integer
        Dim FrontOfLotRow As Integer = -1
        Dim BackOfLotRow As Integer = -1
        Dim CurrentRow As DataRowView = Nothing
        ' This loop counts from 1 so the stored value is already a 1-based position. If several
        ' rows qualify, the last one wins; if none does, -1 remains.
        For SettingsIndex = 1 To SettingsView.Count
            CurrentRow = SettingsView.Item(SettingsIndex - 1)
            If CurrentRow.Item("Anchor") = "Front of Lot" AndAlso CurrentRow.Item("Offset") = 0 Then
                FrontOfLotRow = SettingsIndex
            End If
            If CurrentRow.Item("Anchor") = "Back of Lot (backwards)" AndAlso CurrentRow.Item("Offset") = 0 Then
                BackOfLotRow = SettingsIndex
            End If
        Next

        For SettingsIndex = 0 To SettingsView.Count - 1
            CurrentRow = SettingsView.Item(SettingsIndex)
            If CurrentRow.Item("Anchor") <> "Alignment / Profile" Then
                If CurrentRow.Item("Anchor") = "Front of Lot" Then
                    CurrentRow.Item("Dependancy1") = FrontOfLotRow
                ElseIf CurrentRow.Item("Anchor") = "Previous Point" Then
                    ' The current row's 0-based index equals the previous row's 1-based position.
                    ' The first row therefore gets 0, which CreateProcessOrder treats as no
                    ' dependency.
                    CurrentRow.Item("Dependancy1") = SettingsIndex
                ElseIf CurrentRow.Item("Anchor") = "Next Point (backwards)" Then
                    ' SettingsIndex + 2 is the 1-based position of the next row. With 5 rows,
                    ' index 3 gives 5 (the last row), and index 4 gives 6, which exceeds the
                    ' count, so -1 is stored.
                    CurrentRow.Item("Dependancy1") = If(SettingsIndex + 2 > SettingsView.Count, -1, SettingsIndex + 2)
                ElseIf CurrentRow.Item("Anchor") = "Back of Lot (backwards)" Then
                    CurrentRow.Item("Dependancy1") = BackOfLotRow
                ElseIf CurrentRow.Item("Anchor") = "Calculate by Intersect by Grade" Then
                    CurrentRow.Item("Dependancy1") = SettingsIndex
                    CurrentRow.Item("Dependancy2") = If(SettingsIndex + 2 > SettingsView.Count, -1, SettingsIndex + 2)
                End If
            End If
            ' This block runs after the anchor block, so for an intersect-by-grade row a matching
            ' RefType replaces the Dependancy2 set above.
            If CurrentRow.Item("RefType") <> "Slope/Delta from Profile/Centerline" Then
                If CurrentRow.Item("RefType") = "Slope/Delta from Front of Lot" Then
                    CurrentRow.Item("Dependancy2") = FrontOfLotRow
                ElseIf CurrentRow.Item("RefType") = "Slope/Delta from Previous" Then
                    CurrentRow.Item("Dependancy2") = SettingsIndex
                ElseIf CurrentRow.Item("RefType") = "Slope/Delta to Next Point" Then
                    CurrentRow.Item("Dependancy2") = If(SettingsIndex + 2 > SettingsView.Count, -1, SettingsIndex + 2)
                ElseIf CurrentRow.Item("RefType") = "Slope/Delta to Back of Lot" Then
                    CurrentRow.Item("Dependancy2") = BackOfLotRow
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 0-based view indices in an order where each row follows the rows named in its
    ''' dependencies, and stamps each row with a 1-based ProcessOrder number. Rows left at -1 are
    ''' not in the list.
    ''' </summary>
    Private Function CreateProcessOrder() As ArrayList
        Dim SettingsIndex As Integer

        ' Resets every row so that results from an earlier call do not count as already processed.
        For SettingsIndex = 0 To SettingsView.Count - 1
            SettingsView.Item(SettingsIndex).Item("ProcessOrder") = -1
        Next

        Dim ProcessOrder = New ArrayList()

        Dim iteration = 1
        Dim ProcessedAtLeastOne = True
        Dim ProcessedThisOne As Boolean
        Dim SettingsRowIndex As Integer
        ' Repeats passes over the view until a pass assigns nothing. A row is assigned once both
        ' of its positive dependencies have a ProcessOrder, and rows assigned earlier in the same
        ' pass count. Example: row 0 depends on position 2 and row 1 has none. Pass one assigns
        ' row 1, pass two assigns row 0, and pass three assigns nothing, giving [1, 0]. Rows in a
        ' dependency cycle never qualify, so the loop still ends.
        While ProcessedAtLeastOne
            ProcessedAtLeastOne = False
            For SettingsIndex = 0 To SettingsView.Count - 1
                If SettingsView.Item(SettingsIndex).Item("ProcessOrder") = -1 Then
                    ProcessedThisOne = True
                    If Not IsDBNull(SettingsView.Item(SettingsIndex).Item("Dependancy1")) AndAlso SettingsView.Item(SettingsIndex).Item("Dependancy1") > 0 Then
                        ' Dependency values are 1-based, so 1 is subtracted to index the view.
                        SettingsRowIndex = CInt(SettingsView.Item(SettingsIndex).Item("Dependancy1")) - 1
                        If SettingsView.Item(SettingsRowIndex).Item("ProcessOrder") = -1 Then
                            ProcessedThisOne = False
                        End If
                    End If
                    If Not IsDBNull(SettingsView.Item(SettingsIndex).Item("Dependancy2")) AndAlso SettingsView.Item(SettingsIndex).Item("Dependancy2") > 0 Then
                        SettingsRowIndex = CInt(SettingsView.Item(SettingsIndex).Item("Dependancy2")) - 1
                        If SettingsView.Item(SettingsRowIndex).Item("ProcessOrder") = -1 Then
                            ProcessedThisOne = False
                        End If
                    End If
                    If ProcessedThisOne Then
                        SettingsView.Item(SettingsIndex).Item("ProcessOrder") = iteration
                        ProcessOrder.Add(SettingsIndex)
                        ProcessedAtLeastOne = True
                        iteration += 1
                    End If
                End If
            Next

        End While
        Return ProcessOrder
    End Function


End Class
