' Loads lot line templates from the civilessentials.xml settings file found on the AutoCAD search
' path and works out the order in which a template's rows must be calculated. The constructor
' reads the file and then builds the list of template names. If either step fails, InError and
' ErrorMessage report it and that list stays unset. Applytemplate stores front and back of lot
' offsets, elevations and points from a ResultBuffer and filters the shared SettingsView to the
' chosen template. It then calls FillInTemplateDependancy before CreateProcessOrder, because the
' order is built from the Dependancy1 and Dependancy2 values the first call writes into the rows.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class LotLineDesigner
    Dim CivilEssentialsXMLFile As String
    Dim SettingsDataSet As DataSet
    Dim SettingsTable As DataTable
    Dim SettingsView As DataView
    ''' <summary>
    ''' Set when the file cannot be read or has no lotlinedesigner table; in that case
    ''' ListOfTemplates stays Nothing, so check this flag first.
    ''' </summary>
    Public InError As Boolean = False
    Public ErrorMessage As String
    Public ListOfTemplates As ArrayList
    ''' <summary>
    ''' Front and back of lot values are set only from the groups present in Applytemplate's
    ''' arguments, so a value missing from one call keeps what an earlier call stored.
    ''' </summary>
    Dim FrontOfLotOffsetFromCL As Double
    Dim FrontOfLotExistingElev As Double
    Dim FrontOfLotPoint2d As Point2d
    Dim BackOfLotOffsetFromCL As Double
    Dim BackOfLotExistingElev As Double
    Dim BackOfLotPoint2d As Point2d

    Public Sub New()

        LoadSettingsFromFile()

        If Not InError Then
            ListOfTemplates = CreateListofTemplates()
        End If

    End Sub

    Private Sub LoadSettingsFromFile()
        SettingsDataSet = New DataSet
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths; a missing file and unreadable XML both
            ' land in the Catch, which reports the file as not found.
            CivilEssentialsXMLFile = HostApplicationServices.Current.FindFile("civilessentials.xml", db, FindFileHint.Default)
            SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
        Catch ex As Exception
            InError = True
            ErrorMessage = "CivilEssentials.xml file could not be found"
            Exit Sub
        End Try
        SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
        If SettingsTable Is Nothing Then
            InError = True
            ErrorMessage = "Lot Line Designer Templates not found in settings file"
        Else
            SettingsView = SettingsTable.DefaultView
            ' These columns are not in the file. ProcessOrder is filled by CreateProcessOrder and
            ' the two dependency columns by FillInTemplateDependancy; a dependency left DBNull
            ' counts as none.
            SettingsTable.Columns.Add("ProcessOrder", Type.GetType("System.Int32"))
            SettingsTable.Columns.Add("Dependancy1", Type.GetType("System.Int32"))
            SettingsTable.Columns.Add("Dependancy2", Type.GetType("System.Int32"))
        End If

    End Sub

    Private Function CreateListofTemplates() As ArrayList
        Dim result As New ArrayList
        Dim i As Integer
        Dim AggregateState As String = ""

        result.Clear()

        ' Only consecutive rows are compared, so a template's rows must sit together in the file;
        ' for names A, A, B, A the list is A, B, A.
        For i = 0 To SettingsTable.Rows.Count - 1
            If SettingsTable.Rows(i).Item("SettingName") <> AggregateState Then
                result.Add(SettingsTable.Rows(i).Item("SettingName"))
                AggregateState = SettingsTable.Rows(i).Item("SettingName")
            End If
        Next
        Return result
    End Function

    Public Function Applytemplate(args As ResultBuffer) As ResultBuffer
        Dim result As New ResultBuffer()
        Dim igroup As ResultBuffer
        Dim tagroup As ResultBuffer
        Dim templatetoapply As String
        Dim processorder As ArrayList
        Dim i As Integer

        ' Each value is the first item of a named subgroup; Offset and Elevation are converted to
        ' Double and Point must already hold a Point2d.
        igroup = ceResultBuffer.GetGroup(args, "FrontOfLot")
        If igroup IsNot Nothing Then
            'Offset
            tagroup = ceResultBuffer.GetGroup(igroup, "Offset")
            If tagroup IsNot Nothing Then
                FrontOfLotOffsetFromCL = CType(tagroup.AsArray()(0).Value, Double)
            End If
            'Elevation
            tagroup = ceResultBuffer.GetGroup(igroup, "Elevation")
            If tagroup IsNot Nothing Then
                FrontOfLotExistingElev = CType(tagroup.AsArray()(0).Value, Double)
            End If
            'Point
            tagroup = ceResultBuffer.GetGroup(igroup, "Point")
            If tagroup IsNot Nothing Then
                FrontOfLotPoint2d = DirectCast(tagroup.AsArray()(0).Value, Point2d)
            End If
        End If

        igroup = ceResultBuffer.GetGroup(args, "BackOfLot")
        If igroup IsNot Nothing Then
            'Offset
            tagroup = ceResultBuffer.GetGroup(igroup, "Offset")
            If tagroup IsNot Nothing Then
                BackOfLotOffsetFromCL = CType(tagroup.AsArray()(0).Value, Double)
            End If
            'Elevation
            tagroup = ceResultBuffer.GetGroup(igroup, "Elevation")
            If tagroup IsNot Nothing Then
                BackOfLotExistingElev = CType(tagroup.AsArray()(0).Value, Double)
            End If
            'Point
            tagroup = ceResultBuffer.GetGroup(igroup, "Point")
            If tagroup IsNot Nothing Then
                BackOfLotPoint2d = DirectCast(tagroup.AsArray()(0).Value, Point2d)
            End If

        End If


        igroup = ceResultBuffer.GetGroup(args, "SurfaceName")
        igroup = ceResultBuffer.GetGroup(args, "BackOfLot")
        igroup = ceResultBuffer.GetGroup(args, "TemplateToApply")
        If igroup IsNot Nothing Then
            templatetoapply = CStr(igroup.AsArray()(0).Value)
            ' Single quotes are doubled for DataView filter syntax, so Type 'A' becomes
            ' SettingName = 'Type ''A'''. The filter limits every later pass over SettingsView to
            ' that template's rows; without TemplateToApply any earlier filter stays.
            SettingsView.RowFilter = "SettingName = '" & templatetoapply.Replace("'", "''") & "'"
        End If

        'get the point group
        igroup = ceResultBuffer.GetGroup(args, "LotPoints")
        If igroup IsNot Nothing Then


        End If

        FillInTemplateDependancy()
        processorder = CreateProcessOrder()
        For i = 0 To processorder.Count

        Next


        Return result
    End Function

    ''' <summary>
    ''' Dependencies are stored as 1-based positions in the filtered view, with -1 where the anchor
    ''' row was not found.
    ''' </summary>
    Private Sub FillInTemplateDependancy()
        Dim i As Integer
        Dim FrontOfLot As Integer = -1
        Dim BackOfLot As Integer = -1
        Dim CurrentTemplate As DataRowView = Nothing

        ' Counting from 1 makes FrontOfLot and BackOfLot 1-based positions; when several anchor
        ' rows have offset 0, the last one wins.
        For i = 1 To SettingsView.Count
            CurrentTemplate = SettingsView(i - 1)
            If CurrentTemplate("Anchor") = "Front of Lot" Then
                If CurrentTemplate("Offset") = 0 Then
                    FrontOfLot = i

                End If
            End If

            If CurrentTemplate("Anchor") = "Back of Lot (backwards)" Then
                If CurrentTemplate("Offset") = 0 Then
                    BackOfLot = i

                End If
            End If
        Next

        For i = 0 To SettingsView.Count - 1
            CurrentTemplate = SettingsView(i)
            If CurrentTemplate("Anchor") = "Alignment / Profile" Then
            ElseIf CurrentTemplate("Anchor") = "Front of Lot" Then
                CurrentTemplate("Dependancy1") = FrontOfLot
                If FrontOfLot = -1 Then
                End If
            ElseIf CurrentTemplate("Anchor") = "Previous Point" Then
                ' Because i is this row's 0-based index, it is also the 1-based position of the
                ' row before it; the first row gets 0, which CreateProcessOrder ignores.
                CurrentTemplate("Dependancy1") = i
                If i < 2 Then
                End If
            ElseIf CurrentTemplate("Anchor") = "Next Point (backwards)" Then
                ' i + 2 is the 1-based position of the next row; with five rows the last one, i =
                ' 4, gets 6, which is past the end, so -1.
                CurrentTemplate("Dependancy1") = If(i + 2 > SettingsView.Count, -1, i + 2)
                If i > SettingsView.Count - 1 Then
                End If
            ElseIf CurrentTemplate("Anchor") = "Back of Lot (backwards)" Then
                CurrentTemplate("Dependancy1") = BackOfLot
                If BackOfLot = -1 Then
                End If
            ElseIf CurrentTemplate("Anchor") = "Calculate by Intersect by Grade" Then
                CurrentTemplate("Dependancy1") = i
                CurrentTemplate("Dependancy2") = If(i + 2 > SettingsView.Count, -1, i + 2)

                If i < 2 Or i > SettingsView.Count - 1 Then
                End If
            End If

            ' These branches run after the Anchor branches, so a RefType that sets Dependancy2
            ' replaces what a Calculate by Intersect by Grade anchor stored there.
            If CurrentTemplate("RefType") = "Slope/Delta from Profile/Centerline" Then
                'do nothing right now
            ElseIf CurrentTemplate("RefType") = "Slope/Delta from Front of Lot" Then
                CurrentTemplate("Dependancy2") = FrontOfLot
                If FrontOfLot = -1 Then
                End If
            ElseIf CurrentTemplate("RefType") = "Slope/Delta from Previous" Then
                CurrentTemplate("Dependancy2") = i
                If i < 2 Then
                End If
            ElseIf CurrentTemplate("RefType") = "Slope/Delta to Next Point" Then
                CurrentTemplate("Dependancy2") = If(i + 2 > SettingsView.Count, -1, i + 2)
                If i > SettingsView.Count - 1 Then
                End If
            ElseIf CurrentTemplate("RefType") = "Slope/Delta to Back of Lot" Then
                CurrentTemplate("Dependancy2") = BackOfLot
                If BackOfLot = -1 Then
                End If
            ElseIf CurrentTemplate("RefType") = "Delta from Surface" Then
                'Do nothing
            End If

        Next

    End Sub


    ''' <summary>
    ''' Repeats passes over the view, giving each row whose positive dependencies already have a
    ''' ProcessOrder the next number and appending its 0-based index, until a pass schedules
    ''' nothing. Here -1 and 0 both count as no dependency. If row 0 depends on position 2 and row 1
    ''' has none, pass one numbers row 1, pass two numbers row 0 and pass three stops, giving 1, 0.
    ''' Rows in a cycle keep -1 and are left out.
    ''' </summary>
    Private Function CreateProcessOrder() As ArrayList
        Dim i As Integer
        For i = 0 To SettingsView.Count - 1
            SettingsView(i)("ProcessOrder") = -1
        Next
        Dim result As New ArrayList

        Dim OK As Boolean
        Dim UnProcessedObjects As Boolean = True
        Dim j As Integer = 1
        While UnProcessedObjects
            UnProcessedObjects = False
            For i = 0 To SettingsView.Count - 1
                If SettingsView(i)("ProcessOrder") = -1 Then
                    OK = True
                    Dim DependancyIndex As Integer
                    If Not IsDBNull(SettingsView(i)("Dependancy1")) AndAlso SettingsView(i)("Dependancy1") > 0 Then
                        DependancyIndex = CInt(SettingsView(i)("Dependancy1")) - 1
                        If SettingsView(DependancyIndex)("ProcessOrder") = -1 Then
                            OK = False
                        End If
                    End If
                    If Not IsDBNull(SettingsView(i)("Dependancy2")) AndAlso SettingsView(i)("Dependancy2") > 0 Then
                        DependancyIndex = CInt(SettingsView(i)("Dependancy2")) - 1
                        If SettingsView(DependancyIndex)("ProcessOrder") = -1 Then
                            OK = False
                        End If
                    End If

                    If OK Then
                        SettingsView(i)("ProcessOrder") = j
                        result.Add(i)
                        UnProcessedObjects = True
                        j = j + 1
                    End If
                End If
            Next
        End While


        Return result
    End Function

End Class
