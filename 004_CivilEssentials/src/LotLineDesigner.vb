' Reads the lot line designer template rows from civilessentials.xml, found through AutoCAD's file
' search, and prepares one template at a time. The constructor loads the table and the list of
' template names. It must leave InError False before Applytemplate is called, because both error
' exits leave SettingsView unset. Applytemplate stores front and back of lot values and narrows
' SettingsView to one template. FillInTemplateDependancy then writes each row's dependencies as
' 1-based positions in that filtered view, and CreateProcessOrder orders the rows so each one
' follows the rows it depends on. Option Compare Text makes the string comparisons here ignore
' case.
Option Compare Text
Imports System.Data
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class LotLineDesigner

    ''' <summary>
    ''' SettingsView is the table's DefaultView; its RowFilter selects the template, and the
    ''' dependency positions and process order refer to rows in that filtered view.
    ''' </summary>
    Private CivilEssentialsXMLFile As String
    Private SettingsDataSet As DataSet
    Private SettingsTable As DataTable
    Private SettingsView As DataView

    ''' <summary>
    ''' InError and ErrorMessage report a load failure from the constructor, which does not throw
    ''' for a missing file or a missing table.
    ''' </summary>
    Public InError As Boolean
    Public ErrorMessage As String
    Public ListOfTemplates As ArrayList

    ''' <summary>
    ''' The front and back of lot fields are set only by Applytemplate, and only for keys present in
    ''' its argument, so an omitted key keeps the value from an earlier call on the same instance.
    ''' </summary>
    Private FrontOfLotOffsetFromCL As Double
    Private FrontOfLotExistingElev As Double
    Private FrontOfLotPoint2d As Point2d

    Private BackOfLotOffsetFromCL As Double
    Private BackOfLotExistingElev As Double
    Private BackOfLotPoint2d As Point2d

    ''' <summary>
    ''' The template list is built only when the settings loaded, so ListOfTemplates stays Nothing
    ''' after a failed load.
    ''' </summary>
    Public Sub New()
        InError = False
        LoadSettingsFromFile()
        If Not InError Then
            ListOfTemplates = CreateListofTemplates()
        End If

    End Sub
    Private Sub LoadSettingsFromFile()
        'Create and read the Settings from the file created by the settings program
        SettingsDataSet = New DataSet
        Dim SettingsDB As Database = ceDatabase.GetCurDwg
        Try


            ' FindFile searches AutoCAD's support paths for the current drawing; a failed search
            ' and an unreadable XML both land in the Catch, which records the error and stops
            ' loading.
            CivilEssentialsXMLFile = HostApplicationServices.Current.FindFile("civilessentials.xml", SettingsDB, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
        Catch ex As Exception
            InError = True
            ErrorMessage = "CivilEssentials.xml file could not be found"
            Exit Sub
        End Try

        'Retrieve the lot line designer settings table
        Me.SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        'If not found, set error message and exit initialization
        If SettingsTable Is Nothing Then
            InError = True
            ErrorMessage = "Lot Line Designer Templates not found in settings file"
            Exit Sub
        End If
        ' DefaultView is a live view over the table, so the columns added below and the values
        ' written through the view reach the same rows.
        Me.SettingsView = SettingsTable.DefaultView

        'Add Columns to the Settings table for Calculated values
        SettingsTable.Columns.Add("ProcessOrder", Type.GetType("System.Int32"))
        SettingsTable.Columns.Add("Dependancy1", Type.GetType("System.Int32"))
        SettingsTable.Columns.Add("Dependancy2", Type.GetType("System.Int32"))

    End Sub
    ''' <summary>
    ''' Names are taken in file order, and a name is added only when it differs from the row just
    ''' before it, so each template's rows are expected to be contiguous; a name that reappears
    ''' after a different one is listed again. The comparison ignores case, so "Lot A" followed by
    ''' "LOT A" yields one entry.
    ''' </summary>
    Private Function CreateListofTemplates() As ArrayList
        'Gather a list of the unique template names
        Dim LotLineTemplates As New ArrayList
        Dim IRows As Integer
        Dim PreviousName As String = ""
        LotLineTemplates.Clear()
        For IRows = 0 To SettingsTable.Rows.Count - 1
            'check if current row setting is different from previous, others are the same
            If SettingsTable.Rows(IRows).Item("SettingName") <> PreviousName Then
                LotLineTemplates.Add(SettingsTable.Rows(IRows).Item("SettingName"))
                PreviousName = SettingsTable.Rows(IRows).Item("SettingName")
            End If
        Next
        Return LotLineTemplates
    End Function

    ''' <summary>
    ''' Reads the FrontOfLot, BackOfLot and TemplateToApply groups through ceResultBuffer.GetGroup,
    ''' using the first value of each keyed sub-group, then rebuilds the dependencies and processing
    ''' order for the filtered template rows. Needs a constructor that completed without error.
    ''' </summary>
    Public Function Applytemplate(args As ResultBuffer) As ResultBuffer
        Dim answer As New ResultBuffer
        Dim arg As ResultBuffer = ceResultBuffer.GetGroup(args, "FrontOfLot")
        Dim IRows As Integer
        Dim LastProcessed As Integer

        If arg IsNot Nothing Then
            Dim KeyOffset As ResultBuffer = ceResultBuffer.GetGroup(arg, "Offset")
            If KeyOffset IsNot Nothing Then FrontOfLotOffsetFromCL = CDbl(KeyOffset.AsArray(0).Value)
            KeyOffset = ceResultBuffer.GetGroup(arg, "Elevation")
            If KeyOffset IsNot Nothing Then FrontOfLotExistingElev = CDbl(KeyOffset.AsArray(0).Value)
            KeyOffset = ceResultBuffer.GetGroup(arg, "Point")
            ' The Point value is assigned straight to a Point2d, so it must already hold a Point2d
            ' or the conversion throws.
            If KeyOffset IsNot Nothing Then FrontOfLotPoint2d = KeyOffset.AsArray(0).Value
        End If
        arg = ceResultBuffer.GetGroup(args, "BackOfLot")
        If arg IsNot Nothing Then
            Dim KeyOffset As ResultBuffer = ceResultBuffer.GetGroup(arg, "Offset")
            If KeyOffset IsNot Nothing Then BackOfLotOffsetFromCL = CDbl(KeyOffset.AsArray(0).Value)
            KeyOffset = ceResultBuffer.GetGroup(arg, "Elevation")
            If KeyOffset IsNot Nothing Then BackOfLotExistingElev = CDbl(KeyOffset.AsArray(0).Value)
            KeyOffset = ceResultBuffer.GetGroup(arg, "Point")
            If KeyOffset IsNot Nothing Then BackOfLotPoint2d = KeyOffset.AsArray(0).Value

        End If
        Dim SurfaceName As String
        arg = ceResultBuffer.GetGroup(args, "SurfaceName")
        arg = ceResultBuffer.GetGroup(args, "BackOfLot")
        arg = ceResultBuffer.GetGroup(args, "TemplateToApply")
        If arg IsNot Nothing Then
            SurfaceName = CStr(arg.AsArray(0).Value)
            ' Single quotes are doubled so the name forms a valid DataView filter literal: a
            ' template named Lot's Edge becomes SettingName = 'Lot''s Edge'. Without a
            ' TemplateToApply group, the filter from an earlier call stays in effect, or none at
            ' first.
            SettingsView.RowFilter = "SettingName = '" & SurfaceName.Replace("'", "''") & "'"
        End If
        arg = ceResultBuffer.GetGroup(args, "LotPoints")

        ' Dependencies must be filled in before the order is built, because CreateProcessOrder
        ' reads the Dependancy columns.
        FillInTemplateDependancy()

        Dim ProcessOrder As ArrayList = CreateProcessOrder()
        For IRows = 0 To ProcessOrder.Count

        Next

        Return answer
    End Function
    ''' <summary>
    ''' Writes into each filtered row the 1-based view position of the row its Anchor relies on
    ''' (Dependancy1) and of the row its RefType relies on (Dependancy2). A referenced row that does
    ''' not exist gives -1. Rows that match no case keep whatever those columns already held.
    ''' </summary>
    Private Sub FillInTemplateDependancy()
        Dim IRows As Integer
        Dim RowIndex As Integer = -1
        Dim FOLIndex As Integer = -1
        Dim BackOfLotIndex As Integer = -1
        Dim Currentdatarowview As DataRowView = Nothing

        ' This first pass counts positions from 1 and keeps the last Front of Lot and the last
        ' Back of Lot (backwards) row with Offset 0; with two such Front of Lot rows at positions
        ' 2 and 5, FOLIndex ends as 5.
        For IRows = 1 To SettingsView.Count
            Currentdatarowview = SettingsView.Item(IRows - 1)
            If Currentdatarowview.Item("Anchor") = "Front of Lot" Then
                If Currentdatarowview.Item("Offset") = 0 Then
                    FOLIndex = IRows
                End If
            End If
            If Currentdatarowview.Item("Anchor") = "Back of Lot (backwards)" Then
                If Currentdatarowview.Item("Offset") = 0 Then
                    BackOfLotIndex = IRows
                End If
            End If
        Next
        ' This second pass is 0-based, so IRows is the 1-based position of the previous row and
        ' IRows + 2 is that of the next row. For row 0, Previous Point gives 0, which
        ' CreateProcessOrder treats as no dependency.
        For IRows = 0 To SettingsView.Count - 1
            Currentdatarowview = SettingsView.Item(IRows)

            If Currentdatarowview.Item("Anchor") <> "Alignment / Profile" Then
                If Currentdatarowview.Item("Anchor") = "Front of Lot" Then
                    Currentdatarowview.Item("Dependancy1") = FOLIndex
                    If FOLIndex = -1 Then
                    End If
                ElseIf Currentdatarowview.Item("Anchor") = "Previous Point" Then
                    Currentdatarowview.Item("Dependancy1") = IRows
                    If IRows < 2 Then
                    End If
                ElseIf Currentdatarowview.Item("Anchor") = "Next Point (backwards)" Then
                    ' Next-row lookup with 5 rows: index 3 gets 5, and index 4 gets -1 because 6
                    ' exceeds the count.
                    Currentdatarowview.Item("Dependancy1") = If(IRows + 2 > SettingsView.Count, -1, IRows + 2)
                    If IRows > SettingsView.Count - 1 Then
                    End If
                ElseIf Currentdatarowview.Item("Anchor") = "Back of Lot (backwards)" Then
                    Currentdatarowview.Item("Dependancy1") = BackOfLotIndex
                    If BackOfLotIndex = -1 Then
                    End If

                ElseIf Currentdatarowview.Item("Anchor") = "Calculate by Intersect by Grade" Then
                    ' This anchor depends on both neighbours: the previous row in Dependancy1, and
                    ' the next row (or -1 at the end) in Dependancy2.
                    Currentdatarowview.Item("Dependancy1") = IRows
                    Currentdatarowview.Item("Dependancy2") = If(IRows + 2 > SettingsView.Count, -1, IRows + 2)
                    If IRows < 2 Or IRows > SettingsView.Count - 1 Then
                    End If
                End If
            End If



            ' The RefType block runs after the Anchor block, so a matching RefType overwrites any
            ' Dependancy2 set above.
            If Currentdatarowview.Item("RefType") <> "Slope/Delta from Profile/Centerline" Then
                If Currentdatarowview.Item("RefType") = "Slope/Delta from Front of Lot" Then
                    Currentdatarowview.Item("Dependancy2") = FOLIndex
                    If FOLIndex = -1 Then
                    End If
                ElseIf Currentdatarowview.Item("RefType") = "Slope/Delta from Previous" Then
                    Currentdatarowview.Item("Dependancy2") = IRows
                    If IRows < 2 Then
                    End If
                ElseIf Currentdatarowview.Item("RefType") = "Slope/Delta to Next Point" Then
                    Currentdatarowview.Item("Dependancy2") = If(IRows + 2 > SettingsView.Count, -1, IRows + 2)
                    If IRows > SettingsView.Count - 1 Then
                    End If
                ElseIf Currentdatarowview.Item("RefType") = "Slope/Delta to Back of Lot" Then
                    Currentdatarowview.Item("Dependancy2") = BackOfLotIndex
                    If BackOfLotIndex = -1 Then
                    End If
                ElseIf Currentdatarowview.Item("RefType") = "Delta from Surface" Then
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes repeated passes over the filtered rows. Each pass numbers any unnumbered row whose
    ''' positive dependencies are already numbered, until a pass numbers nothing. Returns 0-based
    ''' view indexes in processing order; rows in a cycle, or waiting on an unnumbered row, stay -1
    ''' and are left out. Example: row 0 depends on position 2 and row 1 has none; pass one numbers
    ''' row 1, pass two numbers row 0 and pass three numbers nothing, giving [1, 0].
    ''' </summary>
    Private Function CreateProcessOrder() As ArrayList
        'this will go thought the template settings to develop the processing order based on dependancies.
        Dim IRows As Integer

        For IRows = 0 To SettingsView.Count - 1
            ' Reset so that numbers from an earlier call do not count as already processed.
            SettingsView.Item(IRows).Item("ProcessOrder") = -1
        Next
        Dim ProcessOrder As New ArrayList
        Dim CanProcessRow As Boolean
        Dim ContinueProcessing As Boolean = True
        Dim NextProcessOrder As Integer = 1
        Dim LookupRow As Integer

        Do While ContinueProcessing = True
            ContinueProcessing = False
            For IRows = 0 To SettingsView.Count - 1
                If SettingsView.Item(IRows).Item("ProcessOrder") = -1 Then
                    CanProcessRow = True

                    ' Only positive values count, so DBNull, 0 and -1 impose no wait; the 1-based
                    ' position is turned back into a 0-based view index.
                    If Not IsDBNull(SettingsView.Item(IRows).Item("Dependancy1")) AndAlso SettingsView.Item(IRows).Item("Dependancy1") > 0 Then
                        LookupRow = CInt(SettingsView.Item(IRows).Item("Dependancy1")) - 1
                        If SettingsView.Item(LookupRow).Item("ProcessOrder") = -1 Then
                            'This row can't be worked on until the dependand rows have been processed
                            CanProcessRow = False
                        End If
                    End If
                    If Not IsDBNull(SettingsView.Item(IRows).Item("Dependancy2")) AndAlso SettingsView.Item(IRows).Item("Dependancy2") > 0 Then
                        LookupRow = CInt(SettingsView.Item(IRows).Item("Dependancy2")) - 1
                        If SettingsView.Item(LookupRow).Item("ProcessOrder") = -1 Then
                            'This row can't be worked on until the dependand rows have been processed
                            CanProcessRow = False
                        End If
                    End If
                    If CanProcessRow = True Then
                        'Process the row
                        SettingsView.Item(IRows).Item("ProcessOrder") = NextProcessOrder
                        ProcessOrder.Add(IRows)
                        ' Any row numbered in this pass triggers another pass, since it may
                        ' unblock rows already checked earlier in the loop.
                        ContinueProcessing = True
                        NextProcessOrder += 1
                    End If
                End If
            Next
        Loop
        Return ProcessOrder
    End Function
End Class
