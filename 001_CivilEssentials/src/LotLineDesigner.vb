' Loads lot line templates from civilessentials.xml, found on the host's support search path, into
' a DataSet and exposes the distinct template names through ListOfTemplates. Applytemplate reads
' front-of-lot and back-of-lot offsets, elevations and points and the chosen template name from a
' ResultBuffer. It then narrows the shared SettingsView to that template's rows.
' FillInTemplateDependancy writes into each visible row the 1-based view positions of the rows it
' relies on, and CreateProcessOrder turns those links into an order in which rows can be computed.
' Construction must leave InError False before Applytemplate is used, since SettingsView and the
' added columns exist only after a successful load.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AeccLand = Autodesk.AECC.Interop.Land
Imports AeccRoadway = Autodesk.AECC.Interop.Roadway

Public Class LotLineDesigner
  Dim CivilEssentialsXMLFile As String
  Dim SettingsDataSet As DataSet
  ''' <summary>
  ''' SettingsTable is the lotlinedesigner table of SettingsDataSet and SettingsView is its
  ''' DefaultView. A RowFilter set on the view therefore changes which rows every later view loop
  ''' sees.
  ''' </summary>
  Dim SettingsTable As DataTable
  Dim SettingsView As DataView

  ''' <summary>
  ''' LoadSettingsFromFile reports problems by setting InError and ErrorMessage rather than
  ''' throwing, so callers must check InError after construction.
  ''' </summary>
  Public InError As Boolean = False
  Public ErrorMessage As String
  Public ListOfTemplates As ArrayList

#Region "Class Variables"
  ''' <summary>
  ''' Filled by Applytemplate from the args groups. When a group or item is absent, the value from
  ''' an earlier call stays in place.
  ''' </summary>
  Private FrontOfLotOffsetFromCL As Double
  Private FrontOfLotExistingElev As Double
  Private FrontOfLotPoint2d As Point2d
  Private BackOfLotOffsetFromCL As Double
  Private BackOfLotExistingElev As Double
  Private BackOfLotPoint2d As Point2d

#End Region


  ''' <summary>
  ''' The template list is built only after a successful load, because CreateListofTemplates reads
  ''' SettingsTable, which stays Nothing when the file or table is missing.
  ''' </summary>
  Public Sub New()
    LoadSettingsFromFile()
    If Not InError Then
      ListOfTemplates = CreateListofTemplates()
    End If
  End Sub
  Private Sub LoadSettingsFromFile()
    SettingsDataSet = New DataSet
    Dim DB As Database = ceDatabase.GetCurDwg
    Try
      ' FindFile searches the host's support paths relative to the current drawing. Any exception
      ' from finding or reading the XML is reported as the file not being found.
      CivilEssentialsXMLFile =
            HostApplicationServices.Current.FindFile("civilessentials.xml",
                                                     DB,
                                                     FindFileHint.Default)
      SettingsDataSet.ReadXml(CivilEssentialsXMLFile)
    Catch ex As System.Exception
      'new addition to display friendly error message when file cannot be found
      InError = True
      ErrorMessage = "CivilEssentials.xml file could not be found"
      Exit Sub
    End Try

    SettingsTable = SettingsDataSet.Tables("lotlinedesigner")
    If SettingsTable Is Nothing Then
      InError = True
      ErrorMessage = "Lot Line Designer Templates not found in settings file"
      Exit Sub
    Else
      SettingsView = SettingsTable.DefaultView
      ' These columns are not in the XML. They are added at load time to hold the per-row results
      ' of FillInTemplateDependancy and CreateProcessOrder for whichever template is filtered.
      SettingsTable.Columns.Add("ProcessOrder", Type.GetType("System.Int32"))
      SettingsTable.Columns.Add("Dependancy1", Type.GetType("System.Int32"))
      SettingsTable.Columns.Add("Dependancy2", Type.GetType("System.Int32"))
    End If
  End Sub
  ''' <summary>
  ''' Adds a name each time SettingName differs from the previous row's, so rows of one template
  ''' must be contiguous: names A, A, B, B give A, B, while A, B, A lists A twice.
  ''' </summary>
  Private Function CreateListofTemplates() As ArrayList
    Dim TemplateList As New ArrayList
    Dim RowCount As Integer
    Dim CurTemplateName As String = ""
    TemplateList.Clear()
    For RowCount = 0 To SettingsTable.Rows.Count - 1
      If SettingsTable.Rows(RowCount).Item("SettingName") <> CurTemplateName Then
        TemplateList.Add(SettingsTable.Rows(RowCount).Item("SettingName"))
        CurTemplateName = SettingsTable.Rows(RowCount).Item("SettingName")
      End If
    Next
    Return TemplateList
  End Function

  Public Function Applytemplate(ByVal args As ResultBuffer) As ResultBuffer
    Dim rb As New ResultBuffer
    Dim ParameterGroup As ResultBuffer
    Dim Index As Integer
    Dim TempPoint3d As Point3d
    Dim CurrentTemplate As String

#Region "Unpack ResultBuffer Parameter List"
    ' Offset, Elevation and Point are each read from the first value of their own subgroup, and
    ' only when that subgroup exists.
    ParameterGroup = ceResultBuffer.GetGroup(args, "FrontOfLot")
    If ParameterGroup IsNot Nothing Then
      If ceResultBuffer.GetGroup(ParameterGroup, "Offset") IsNot Nothing Then
        FrontOfLotOffsetFromCL = ceResultBuffer.GetGroup(ParameterGroup, "Offset").AsArray(0).Value
      End If
      If ceResultBuffer.GetGroup(ParameterGroup, "Elevation") IsNot Nothing Then
        FrontOfLotExistingElev = ceResultBuffer.GetGroup(ParameterGroup, "Elevation").AsArray(0).Value
      End If
      If ceResultBuffer.GetGroup(ParameterGroup, "Point") IsNot Nothing Then
        FrontOfLotPoint2d = ceResultBuffer.GetGroup(ParameterGroup, "Point").AsArray(0).Value
      End If
    End If

    ParameterGroup = ceResultBuffer.GetGroup(args, "BackOfLot")
    If ParameterGroup IsNot Nothing Then
      If ceResultBuffer.GetGroup(ParameterGroup, "Offset") IsNot Nothing Then
        BackOfLotOffsetFromCL = ceResultBuffer.GetGroup(ParameterGroup, "Offset").AsArray(0).Value
      End If
      If ceResultBuffer.GetGroup(ParameterGroup, "Elevation") IsNot Nothing Then
        BackOfLotExistingElev = ceResultBuffer.GetGroup(ParameterGroup, "Elevation").AsArray(0).Value
      End If
      If ceResultBuffer.GetGroup(ParameterGroup, "Point") IsNot Nothing Then
        BackOfLotPoint2d = ceResultBuffer.GetGroup(ParameterGroup, "Point").AsArray(0).Value
      End If
    End If

    ParameterGroup = ceResultBuffer.GetGroup(args, "SurfaceName")

    ParameterGroup = ceResultBuffer.GetGroup(args, "BackOfLot")

    ParameterGroup = ceResultBuffer.GetGroup(args, "TemplateToApply")
    If ParameterGroup IsNot Nothing Then
      CurrentTemplate = ParameterGroup.AsArray(0).Value
      ' Single quotes are doubled so a name such as Lot's End stays inside the filter literal. The
      ' filter limits SettingsView to that template's rows for the dependency and ordering steps.
      SettingsView.RowFilter = "SettingName = '" & CStr(CurrentTemplate).Replace("'", "''") & "'"
    End If

    ParameterGroup = ceResultBuffer.GetGroup(args, "LotPoints")

#End Region


#Region "Handle Dependancies"
    'fills out the dependancey fields into the datatable
    'that will be used to ensure that the points are built is the 
    'right order
    FillInTemplateDependancy()

    Dim PointCount As Integer
    ' CreateProcessOrder must run after FillInTemplateDependancy, because it reads Dependancy1 and
    ' Dependancy2; the loop bound is evaluated once.
    For PointCount = 0 To CreateProcessOrder.Count

    Next
#End Region

    Return rb
  End Function

  ''' <summary>
  ''' Dependencies are stored as 1-based positions in the filtered view, with -1 meaning the
  ''' referenced row does not exist. CreateProcessOrder subtracts 1 to turn them back into view
  ''' indices.
  ''' </summary>
  Private Sub FillInTemplateDependancy()
    'lets pre-process the dataview to populate the right dependancies
    'these need to be cleared out every time the template is changed.
    'store a quick reference to the table rows for both
    'front and back of lot points
    Dim RowCount As Integer
    Dim FrontOfLotRow As Integer = -1
    Dim BackOfLotRow As Integer = -1
    Dim DataViewRow As DataRowView = Nothing

    ' This loop is 1-based, so the stored value is already a row number, and when several rows
    ' match, the last one wins. Example: a front-of-lot row at view index 2 gives FrontOfLotRow =
    ' 3.
    For RowCount = 1 To SettingsView.Count
      DataViewRow = SettingsView.Item(RowCount - 1)
      If DataViewRow.Item("Anchor") = "Front of Lot" Then
        If DataViewRow.Item("Offset") = 0 Then
          FrontOfLotRow = RowCount
        End If
      End If
      If DataViewRow.Item("Anchor") = "Back of Lot (backwards)" Then
        If DataViewRow.Item("Offset") = 0 Then
          BackOfLotRow = RowCount
        End If
      End If
    Next

    ' This loop is 0-based, so RowCount itself is the 1-based number of the previous row and
    ' RowCount + 2 is that of the next. Example: at index 4 the previous row is 4 and the next is
    ' 6, or -1 when 6 exceeds the view count.
    For RowCount = 0 To SettingsView.Count - 1
      DataViewRow = SettingsView.Item(RowCount)
      ' Alignment / Profile rows get no Dependancy1 here. A row whose Anchor matches no branch
      ' keeps whatever the column already held, which is DBNull until first written.
      If Not DataViewRow.Item("Anchor") = "Alignment / Profile" Then
        If DataViewRow.Item("Anchor") = "Front of Lot" Then
          DataViewRow.Item("Dependancy1") = FrontOfLotRow
          If FrontOfLotRow = -1 Then
          End If
        ElseIf DataViewRow.Item("Anchor") = "Previous Point" Then
          DataViewRow.Item("Dependancy1") = RowCount
          If RowCount < 2 Then
          End If
        ElseIf DataViewRow.Item("Anchor") = "Next Point (backwards)" Then
          DataViewRow.Item("Dependancy1") = If(RowCount + 2 > SettingsView.Count, -1, RowCount + 2)
          If RowCount > SettingsView.Count - 1 Then
          End If
        ElseIf DataViewRow.Item("Anchor") = "Back of Lot (backwards)" Then
          DataViewRow.Item("Dependancy1") = BackOfLotRow
          If BackOfLotRow = -1 Then
          End If
        ElseIf DataViewRow.Item("Anchor") = "Calculate by Intersect by Grade" Then
          ' Intersect-by-grade rows depend on both neighbours. The RefType block below may
          ' overwrite Dependancy2 when the row's RefType matches one of its branches.
          DataViewRow.Item("Dependancy1") = RowCount
          DataViewRow.Item("Dependancy2") = If(RowCount + 2 > SettingsView.Count, -1, RowCount + 2)
          If RowCount < 2 Or RowCount > SettingsView.Count - 1 Then

          End If
        End If

      End If

      ' Dependancy2 is chosen from the row's RefType using the same numbering rules as
      ' Dependancy1.
      If Not DataViewRow.Item("RefType") = "Slope/Delta from Profile/Centerline" Then
        If DataViewRow.Item("RefType") = "Slope/Delta from Front of Lot" Then
          DataViewRow.Item("Dependancy2") = FrontOfLotRow
          If FrontOfLotRow = -1 Then
          End If
        ElseIf DataViewRow.Item("RefType") = "Slope/Delta from Previous" Then
          DataViewRow.Item("Dependancy2") = RowCount
          If RowCount < 2 Then
          End If
        ElseIf DataViewRow.Item("RefType") = "Slope/Delta to Next Point" Then
          DataViewRow.Item("Dependancy2") = If(RowCount + 2 > SettingsView.Count, -1, RowCount + 2)
          If RowCount > SettingsView.Count - 1 Then
          End If
        ElseIf DataViewRow.Item("RefType") = "Slope/Delta to Back of Lot" Then
          DataViewRow.Item("Dependancy2") = BackOfLotRow
          If BackOfLotRow = -1 Then
          End If
        ElseIf DataViewRow.Item("RefType") = "Delta from Surface" Then

        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Repeated sweeps give a topological order: a row is taken once every positive dependency
  ''' already has an order. The loop stops after a sweep that takes nothing.
  ''' </summary>
  Private Function CreateProcessOrder() As ArrayList
    Dim PointCount As Integer
    For PointCount = 0 To SettingsView.Count - 1
      ' Clearing to -1 first matters because ProcessOrder persists in the table from one template
      ' to the next.
      SettingsView.Item(PointCount).Item("ProcessOrder") = -1
    Next
    Dim ProcessList As ArrayList = New ArrayList
    Dim GoodToProcess As Boolean
    Dim RepeatLoop As Boolean = True
    Dim ProcessOrder As Integer = 1
    Dim ProcessPointNumber As Integer
    While RepeatLoop
      RepeatLoop = False
      For PointCount = 0 To SettingsView.Count - 1
        If SettingsView.Item(PointCount).Item("ProcessOrder") = -1 Then
          GoodToProcess = True
          ' DBNull, 0 and -1 all count as no dependency, so a row whose referenced row is missing
          ' is processed without waiting.
          If Not IsDBNull(SettingsView.Item(PointCount).Item("Dependancy1")) AndAlso SettingsView.Item(PointCount).Item("Dependancy1") > 0 Then
            ProcessPointNumber = CInt(SettingsView.Item(PointCount).Item("Dependancy1")) - 1
            If SettingsView.Item(ProcessPointNumber).Item("ProcessOrder") = -1 Then
              GoodToProcess = False
            End If

          End If
          If Not IsDBNull(SettingsView.Item(PointCount).Item("Dependancy2")) AndAlso SettingsView.Item(PointCount).Item("Dependancy2") > 0 Then
            ProcessPointNumber = CInt(SettingsView.Item(PointCount).Item("Dependancy2")) - 1
            If SettingsView.Item(ProcessPointNumber).Item("ProcessOrder") = -1 Then
              GoodToProcess = False
            End If
          End If
          If GoodToProcess Then
            ' Example: row 0 depends on row 2 (1-based, so index 1), and rows 1 and 2 have none.
            ' The first sweep gives rows 1 and 2 orders 1 and 2, the second gives row 0 order 3,
            ' so ProcessList is 1, 2, 0.
            SettingsView.Item(PointCount).Item("ProcessOrder") = ProcessOrder
            ProcessList.Add(PointCount)
            RepeatLoop = True
            ProcessOrder = ProcessOrder + 1
          End If
        End If
      Next

    End While
    ' Returns 0-based view indices in processing order. Rows caught in a dependency cycle keep
    ' ProcessOrder -1 and are left out.
    Return (ProcessList)

  End Function

End Class
