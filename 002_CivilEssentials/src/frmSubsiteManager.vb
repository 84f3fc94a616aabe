' Manages a list of subsite boundary polylines in the active AutoCAD drawing. Polylines are
' gathered by layer or by picking, and each one becomes a grid row holding name, area, group, grid
' size, cut and fill factors, topsoil, pregrade and entity handle. The list is saved to and loaded
' from a tab-separated .asc file next to the drawing. The handle in the last column links a row to
' its polyline, and saving also writes the name and handle into the polyline's xdata, so a later
' load can find the polyline by name when the handle no longer resolves. SubsiteHandles and
' SubsiteNames mirror the grid to skip repeats and to number new names, and IsDirty drives the
' save prompt on close.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Text
Imports System.IO

Friend Class frmSubsiteManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' COM handles to AutoCAD and its active drawing, assigned in Form1_Load. Every handle lookup,
    ''' selection set and layer read below goes through doc, so the form closes itself if either
    ''' assignment fails.
    ''' </summary>
    Public acad As AcadApplication
    Public doc As AcadDocument
    ''' <summary>
    ''' Column indexes of dgSubsites. The order matches the values passed to Rows.Add in
    ''' cmdSelect_Click and the nine tab-separated fields of the .asc file, so moving a column also
    ''' changes the file layout.
    ''' </summary>
    Private Const NAME_COL As Integer = 0
    Private Const AREA_COL As Integer = 1
    Private Const GROUP_COL As Integer = 2
    Private Const GRID_SIZE_COL As Integer = 3
    Private Const CUT_FACTOR_COL As Integer = 4
    Private Const FILL_FACTOR_COL As Integer = 5
    Private Const TOPSOIL_COL As Integer = 6
    Private Const PREGRADE_COL As Integer = 7
    Private Const HANDLE_COL As Integer = 8

    ''' <summary>
    ''' Handles of polylines already listed in the grid. cmdSelect_Click checks this list to skip
    ''' polylines that are already present, and the add and remove helpers keep it in step with the
    ''' rows.
    ''' </summary>
    Public SubsiteHandles As List(Of String)
    Public SubsiteNames As List(Of String)
    ''' <summary>
    ''' Number appended to the default name prefix for the next new subsite. It is seeded from the
    ''' Start Count default and advanced after each row cmdSelect_Click adds.
    ''' </summary>
    Public NextNameInt As Integer
    ''' <summary>
    ''' Set by every grid edit, row add, row removal or clear. It is reset by a finished load, by a
    ''' save whose file write succeeds, and at the end of Form1_Load.
    ''' </summary>
    Private IsDirty As Boolean


    ''' <summary>
    ''' Prompts for LWPOLYLINE or POLYLINE picks with the managed editor, converts each picked
    ''' ObjectId to its COM AcadEntity, and adds them to the COM selection set passed in. A
    ''' cancelled or failed prompt returns sset unchanged; it is freshly created by Get_SubAreas, so
    ''' cmdSelect_Click sees zero items.
    ''' </summary>
    Private Function Get_SubAreas2(ByRef sset As AcadSelectionSet) As AcadSelectionSet

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim filList(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' DXF group 0 filters on entity type, so only lightweight and old-style polylines can be
        ' picked.
        filList(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "LWPOLYLINE,POLYLINE")
        Dim sf As New Autodesk.AutoCAD.EditorInput.SelectionFilter(filList)
        Dim pso As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()

        pso.MessageForAdding = "Select Subsites:"
        pso.AllowDuplicates = True

        Dim psr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection(pso, sf)

        If (psr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            Return sset
        End If

        Dim i As Integer = 0
        Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = psr.Value

        Dim idA As Autodesk.AutoCAD.DatabaseServices.ObjectId() = ss.GetObjectIds()
        ' Grown one slot per picked id with ReDim Preserve, so AddItems receives exactly as many
        ' entities as were picked.
        Dim idArray2() As Autodesk.AutoCAD.Interop.Common.AcadEntity

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager
        tm = db.TransactionManager

        Dim myT As Autodesk.AutoCAD.DatabaseServices.Transaction
        myT = tm.StartTransaction

        Try
            Try
                For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In idA
                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = tm.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)
                    ' ObjectIdToObject takes the COM object id, which comes from the managed id's
                    ' OldIdPtr. This bridges the managed pick to the COM selection set used by the
                    ' rest of the form.
                    Dim ac3entity As Autodesk.AutoCAD.Interop.Common.AcadEntity = doc.ObjectIdToObject(CLng(ent.ObjectId.OldIdPtr))

                    ReDim Preserve idArray2(i)
                    idArray2(i) = ac3entity
                    i = i + 1
                Next
                ' If any conversion throws, AddItems is never reached, so none of the picked
                ' entities are added and the user is told instead.
                sset.AddItems(idArray2)
            Catch ex As Exception
                MsgBox("Error - there was a problem with one of the lines that was selected for your subsites")
            End Try
        Finally
            ' The transaction only opens objects for read. It is committed and disposed in the
            ' Finally whether or not the conversion succeeded.
            myT.Commit()
            myT.Dispose()
        End Try

        Return sset

    End Function

    ''' <summary>
    ''' Builds the "subsites" selection set. When select-by-layer is checked, it takes every
    ''' polyline on the named layer; otherwise it uses an interactive pick through Get_SubAreas2.
    ''' </summary>
    Private Function Get_SubAreas(ByRef layername As String) As AcadSelectionSet

        Dim sset As AcadSelectionSet
        Dim groupCode(1) As Short
        Dim filterValue(1) As Object

        ' A selection set name can exist only once in a drawing, so any earlier "subsites" set is
        ' deleted first. The error raised when none exists is ignored.
        Try
            doc.SelectionSets.Item("subsites").Delete()
        Catch ex As Exception
        End Try

        sset = doc.SelectionSets.Add("subsites")

        If rbSelectByLayer.Checked Then
            ' Group 8 filters by layer and group 0 by entity type, so acSelectionSetAll returns
            ' every LWPOLYLINE or POLYLINE on that layer without user input.
            groupCode(0) = 8
            filterValue(0) = layername
            groupCode(1) = 0
            filterValue(1) = "LWPOLYLINE,POLYLINE"
            sset.Select(AcSelect.acSelectionSetAll, , , groupCode, filterValue)
        Else
            sset = Get_SubAreas2(sset)
        End If

        Return sset

    End Function

    ''' <summary>
    ''' Turns highlighting on or off, per mode, for each polyline whose handle is in the grid.
    ''' Handles that no longer resolve in the drawing are passed over using On Error Resume Next and
    ''' Err.Number.
    ''' </summary>
    Private Sub HighlightSubs(ByRef mode As Boolean)
        Dim acadent As AcadEntity
        Dim idx As Integer
        Dim subhandle As String

        For idx = 0 To Me.dgSubsites.Rows.Count - 1
            subhandle = CStr(Me.dgSubsites.Rows(idx).Cells(HANDLE_COL).Value)
            On Error Resume Next
            acadent = doc.HandleToObject(subhandle)
            If Err.Number = 0 Then
                acadent.Highlight(mode)
            End If
            Err.Clear()
            Err.Clear()
            On Error GoTo 0
        Next 'idx

    End Sub
    ''' <summary>
    ''' Scans every polyline on every layer and returns the handle of the first one whose
    ''' DirtDemon xdata carries this name, or "" when none does. Index 0 of the xdata is the
    ''' application name, so the subsite name is at index 1.
    ''' </summary>
    Private Function Get_SubHandle(ByRef mysubname As String) As String

        Dim sset As AcadSelectionSet
        Dim AcadEnt As AcadEntity
        Dim groupCode(1) As Short
        Dim filterValue(1) As Object
        Dim data As Object = Nothing
        Dim appName As Object = Nothing

        Dim xdataGroupCodes(2) As Short
        Dim xdataValues(2) As Object


        ' Layer "*" with the type filter selects every polyline in the drawing, which is then
        ' searched by the name stored in its xdata.
        groupCode(0) = 8
        filterValue(0) = "*"
        groupCode(1) = 0
        filterValue(1) = "LWPOLYLINE,POLYLINE"

        xdataGroupCodes(0) = 1001
        xdataValues(0) = "DirtDemon"

        On Error Resume Next
        doc.SelectionSets.Item("subsites").Delete()
        Err.Clear()
        Err.Clear()
        On Error GoTo 0

        sset = doc.SelectionSets.Add("subsites")

        sset.Select(AcSelect.acSelectionSetAll, , , groupCode, filterValue)

        If sset.Count > 0 Then
            For Each AcadEnt In sset
                AcadEnt.GetXData("DirtDemon", appName, data)
                If Not IsNothing(data) Then
                    Dim tempname As String = data(1)
                    If tempname = mysubname Then
                        Dim myhandle As String = AcadEnt.Handle
                        Return myhandle
                    End If
                End If
            Next AcadEnt
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Walks every polyline that carries xdata under the app name at index 0 and rewrites the
    ''' stored handle wherever it differs from the entity's current handle. The name is kept, so
    ''' Get_SubHandle and handle lookups agree again.
    ''' </summary>
    Private Sub cmdResetHandles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetHandles.Click
        Dim sset As AcadSelectionSet
        Dim AcadEnt As AcadEntity
        Dim groupCode(1) As Short
        Dim filterValue(1) As Object
        Dim data As Object = Nothing
        Dim appName As Object = Nothing

        Dim xdataGroupCodes(2) As Short
        Dim xdataValues(2) As Object

        ' Same all-layer polyline filter as Get_SubHandle, so only polylines are checked.
        groupCode(0) = 8
        filterValue(0) = "*"
        groupCode(1) = 0
        filterValue(1) = "LWPOLYLINE,POLYLINE"

        xdataGroupCodes(0) = 1001
        xdataValues(0) = "DirtDemon"

        On Error Resume Next
        doc.SelectionSets.Item("subsites").Delete()
        Err.Clear()
        Err.Clear()
        On Error GoTo 0

        sset = doc.SelectionSets.Add("subsites")

        sset.Select(AcSelect.acSelectionSetAll, , , groupCode, filterValue)

        If sset.Count > 0 Then
            For Each AcadEnt In sset
                AcadEnt.GetXData("DirtDemon", appName, data)
                If Not IsNothing(data) Then
                    ' Index 2 of the xdata holds the handle SaveForm wrote. Only entities whose
                    ' stored handle differs are rewritten, leaving matching ones untouched.
                    If AcadEnt.Handle <> data(2) Then
                        xdataGroupCodes(1) = 1000
                        xdataValues(1) = data(1)
                        xdataGroupCodes(2) = 1000
                        xdataValues(2) = AcadEnt.Handle
                        ' SetXData replaces the whole xdata group for that app name, so the name
                        ' from index 1 is written back along with the new handle, in the same
                        ' layout SaveForm uses.
                        AcadEnt.SetXData(xdataGroupCodes, xdataValues)
                        AcadEnt.Update()
                    End If
                End If
            Next AcadEnt
        End If

    End Sub
    ''' <summary>
    ''' Replaces the last four characters of the drawing path with "-", the suffix and ".asc". For
    ''' example, Site.dwg with suffix Subsites gives Site-Subsites.asc. A path of four characters or
    ''' fewer leaves the return value as Nothing.
    ''' </summary>
    Private Function Set_defaultXLS(ByRef dwgpath As String, ByRef suffix As String) As String
        Dim strNewPath As String
        Dim pathlen As Integer

        pathlen = Len(dwgpath)
        If pathlen > 4 Then
            strNewPath = Mid(dwgpath, 1, pathlen - 4)
            strNewPath = strNewPath & "-" & suffix & ".asc"
            Set_defaultXLS = strNewPath
        End If
    End Function

    ''' <summary>
    ''' Empties the grid and the handle list so the next selection starts fresh. SubsiteNames is
    ''' left as it is, so names used before the clear still count as taken in CheckNameAvailability.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        Me.dgSubsites.Rows.Clear()
        Me.SubsiteHandles.Clear()
        Me.IsDirty = True
    End Sub


    ''' <summary>
    ''' Points both dialogs at the drawing's folder and at the list last loaded or saved (shown in
    ''' status panel 2), or at the default name when there is none. It then loads the chosen file
    ''' and gives the save dialog the same name, so a later Save writes back to it.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoad.Click

        Try
            cd1Open.Title = "Load Subsite List"
            cd1Save.Title = "Load Subsite List"

            cd1Open.InitialDirectory = doc.GetVariable("DWGPREFIX")
            cd1Save.InitialDirectory = doc.GetVariable("DWGPREFIX")
            cd1Open.DefaultExt = "asc"
            cd1Save.DefaultExt = "asc"
            cd1Open.Filter = "ASCII *.asc|*.asc"
            cd1Save.Filter = "ASCII *.asc|*.asc"

            If Me._StatusBar1_Panel2.Text = "" Then
                cd1Open.FileName = Set_defaultXLS(doc.FullName, "Subsites")
                cd1Save.FileName = Set_defaultXLS(doc.FullName, "Subsites")
            Else
                cd1Open.FileName = Me._StatusBar1_Panel2.Text
                cd1Save.FileName = Me._StatusBar1_Panel2.Text
            End If

            If cd1Open.ShowDialog = Windows.Forms.DialogResult.OK Then
                cd1Save.FileName = cd1Open.FileName
                Load_An_ASC_File(cd1Save.FileName)
            End If
        Catch ex As Exception
            MsgBox("Error loading subsite list" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the grid with the rows from a tab-separated file, then refreshes each row's area
    ''' from its polyline. When a stored handle fails, Get_SubHandle searches by the name kept in
    ''' xdata and the handle cell is updated. Rows that still cannot be matched are coloured, and
    ''' the missing-subsite label is shown.
    ''' </summary>
    Private Sub Load_An_ASC_File(ByVal FileName As String)
        Dim astrArray() As String = Nothing
        Dim acadent As AcadEntity
        Dim subname As String
        Dim handle As String
        Dim myarea As Double
        Dim i As Integer

        Dim mLine As String

        Me.dgSubsites.Rows.Clear()
        ' Only the handle list is cleared; SubsiteNames keeps earlier entries, and AddName adds
        ' the loaded names to them.
        Me.SubsiteHandles.Clear()

        Using fileReader As New System.IO.StreamReader(FileName)
            Dim dgvRow As DataGridViewRow

            While Not fileReader.EndOfStream
                mLine = fileReader.ReadLine()
                ' ReadLine also ends a line at a lone carriage return, so the Cr-terminated rows
                ' SaveForm writes come back one per line. UBound 8 means exactly nine fields; any
                ' other count is reported, one message per bad line, and that line is skipped.
                astrArray = mLine.Split(ControlChars.Tab)
                If UBound(astrArray) <> 8 Then
                    MsgBox("Invalid Line in File")
                Else
                    ' The nine strings fill the cells in column order, from NAME_COL to
                    ' HANDLE_COL.
                    Me.dgSubsites.Rows.Add(astrArray)
                    dgvRow = Me.dgSubsites.Rows(Me.dgSubsites.Rows.Count - 1)
                    AddHandle(dgvRow)
                    AddName(dgvRow)
                End If
            End While

        End Using

        cd1Open.FileName = FileName
        _StatusBar1_Panel2.Text = cd1Open.FileName
        cd1Save.FileName = cd1Open.FileName

        i = 1
        For i = 0 To Me.dgSubsites.RowCount - 1

            subname = CStr(Me.dgSubsites.Rows(i).Cells(NAME_COL).Value)
            handle = CStr(Me.dgSubsites.Rows(i).Cells(HANDLE_COL).Value)

            Try
                ' HandleToObject throws when the handle is not in this drawing, which sends the
                ' row to the name-based search in the Catch.
                acadent = doc.HandleToObject(handle)
                myarea = acadent.Area
                ' Area is rounded to one decimal place here, so 1234.567 becomes 1234.6.
                Me.dgSubsites.Rows(i).Cells(AREA_COL).Value = System.Math.Round(myarea, 1)
            Catch ex As Exception
                handle = Get_SubHandle(subname)
                If handle <> "" Then
                    Me.dgSubsites.Rows(i).Cells(HANDLE_COL).Value = handle
                    acadent = doc.HandleToObject(handle)
                    myarea = acadent.Area
                    Me.dgSubsites.Rows(i).Cells(AREA_COL).Value = System.Math.Round(myarea, 1)
                Else
                    ' The row style is set first to Aquamarine and then to Blue, so the row ends
                    ' up Blue. Showing the missing label hides the not-closed label;
                    ' cmdSelect_Click does the reverse.
                    Dim tempCellStyle = dgSubsites.Rows(i).DefaultCellStyle
                    tempCellStyle.BackColor = Color.Aquamarine
                    dgSubsites.Rows(i).DefaultCellStyle.ApplyStyle(tempCellStyle)
                    Me.dgSubsites.Rows(i).DefaultCellStyle.BackColor = Color.Blue
                    lblSubsitemissing.Visible = True
                    Me.lblNotClosed.Visible = False
                End If
            End Try

        Next

        ' Reset after the fill, because each added row and each changed area cell sets IsDirty
        ' through the grid events.
        IsDirty = False

    End Sub

    ''' <summary>
    ''' Ensures a text style L80 exists, using simplex.shx with height 1 and width factor 1. It then
    ''' adds a table style under keyname to the acad_tablestyle dictionary, with top-to-bottom flow,
    ''' cell margins of 1, and L80 text for title, header and data rows.
    ''' </summary>
    Private Sub CreateTableStyle(ByRef keyname As String, ByRef desc As String)

        On Error Resume Next
        Dim stylesObj As AcadTextStyles = doc.TextStyles
        Dim styleObj As AcadTextStyle

        ' Adding a style that already exists raises an error. The error is cleared so the existing
        ' L80 style is fetched and reset below.
        stylesObj.Add("L80")
        If Err.Number <> 0 Then
            Err.Clear()
            Err.Clear()
        End If
        On Error GoTo 0

        styleObj = stylesObj.Item("L80")
        styleObj.fontFile = "simplex.shx"
        styleObj.Height = 1
        styleObj.Width = 1

        Dim dictObj As AcadDictionaries = doc.Database.Dictionaries
        Dim tableStylesDicObj As AcadDictionary = dictObj.Item("acad_tablestyle")
        Dim name As String = "AcDbTableStyle"
        Dim tblObject As AcadTableStyle
        ' AddObject creates an AcDbTableStyle entry under keyname in the table style dictionary.
        tblObject = tableStylesDicObj.AddObject(keyname, name)
        tblObject.Name = keyname
        tblObject.Description = desc

        tblObject.FlowDirection = AcTableDirection.acTableTopToBottom
        tblObject.VertCellMargin = 1
        tblObject.HorzCellMargin = 1
        tblObject.BitFlags = 1
        tblObject.SetTextStyle(AcRowType.acTitleRow, "L80")
        tblObject.SetTextStyle(AcRowType.acHeaderRow, "L80")
        tblObject.SetTextStyle(AcRowType.acDataRow, "L80")
        tblObject.SetAlignment(AcRowType.acTitleRow, AcCellAlignment.acTopLeft)
        tblObject.SetAlignment(AcRowType.acHeaderRow, AcCellAlignment.acMiddleCenter)
        tblObject.SetAlignment(AcRowType.acDataRow, AcCellAlignment.acMiddleCenter)

    End Sub

    ''' <summary>
    ''' Moves the current row down one place by removing it and inserting it again at index + 1; the
    ''' last row cannot move down. The current cell is set again afterwards so the focus follows the
    ''' moved row.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
        Dim currrow As Integer
        Dim currowObj As DataGridViewRow
        Dim currcellObj As DataGridViewCell

        If Me.dgSubsites.CurrentRow IsNot Nothing AndAlso Me.dgSubsites.CurrentRow.Index < Me.dgSubsites.RowCount - 1 Then
            currrow = Me.dgSubsites.CurrentRow.Index
            currowObj = Me.dgSubsites.CurrentRow
            currcellObj = Me.dgSubsites.CurrentCell
            Me.dgSubsites.Rows.Remove(currowObj)
            Me.dgSubsites.Rows.Insert(currrow + 1, currowObj)
            Me.dgSubsites.CurrentCell = currcellObj
        End If

    End Sub
    ''' <summary>
    ''' Mirror of cmdMoveDown_Click: the row is reinserted at index - 1, and the first row cannot
    ''' move up.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
        Dim currrow As Integer
        Dim currowObj As DataGridViewRow
        Dim currcellObj As DataGridViewCell

        If Me.dgSubsites.CurrentRow IsNot Nothing AndAlso Me.dgSubsites.CurrentRow.Index > 0 Then
            currrow = Me.dgSubsites.CurrentRow.Index
            currowObj = Me.dgSubsites.CurrentRow
            currcellObj = Me.dgSubsites.CurrentCell
            Me.dgSubsites.Rows.Remove(currowObj)
            Me.dgSubsites.Rows.Insert(currrow - 1, currowObj)
            Me.dgSubsites.CurrentCell = currcellObj
        End If

    End Sub

    ''' <summary>
    ''' Removes every selected row, or the current row when none is selected. Each row's handle and
    ''' name are dropped from the tracking lists first, so its polyline can be picked again and its
    ''' name reused.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click

        If Me.dgSubsites.RowCount < 1 Then
            Exit Sub
        End If

        Dim i As Short
        Dim dgvRow As DataGridViewRow

        If Me.dgSubsites.SelectedRows.Count > 0 Then
            ' Going from the last selected row backward keeps the remaining indexes into
            ' SelectedRows valid while rows are removed.
            For i = Me.dgSubsites.SelectedRows.Count - 1 To 0 Step -1
                dgvRow = Me.dgSubsites.SelectedRows(i)
                RemoveHandle(dgvRow)
                RemoveName(dgvRow)
                Me.dgSubsites.Rows.Remove(dgvRow)
            Next
        Else
            dgvRow = Me.dgSubsites.CurrentRow
            RemoveHandle(dgvRow)
            RemoveName(dgvRow)
            Me.dgSubsites.Rows.Remove(dgvRow)
        End If

        IsDirty = True

    End Sub

    Private Sub RemoveHandle(ByVal dgvToRemove As DataGridViewRow)
        Dim handle As String
        handle = CStr(dgvToRemove.Cells(HANDLE_COL).Value)
        If Me.SubsiteHandles.Contains(handle) Then
            Me.SubsiteHandles.Remove(handle)
        End If
    End Sub
    ''' <summary>
    ''' The Contains check keeps each handle in the list at most once.
    ''' </summary>
    Private Sub AddHandle(ByVal dgvToAdd As DataGridViewRow)
        Dim handle As String
        handle = CStr(dgvToAdd.Cells(HANDLE_COL).Value)
        If Not Me.SubsiteHandles.Contains(handle) Then
            Me.SubsiteHandles.Add(handle)
        End If
    End Sub

    ''' <summary>
    ''' Returns the prefix with NextNameInt appended, raising NextNameInt until that name is not in
    ''' SubsiteNames. For example, prefix SUB with NextNameInt 3, where SUB3 is taken and SUB4 is
    ''' free, returns SUB4 and leaves NextNameInt at 4. The name is not recorded here; the caller
    ''' does that through AddName.
    ''' </summary>
    Private Function CheckNameAvailability(ByVal proposedName As String) As String
        If Not Me.SubsiteNames.Contains(proposedName & NextNameInt) Then

            Return proposedName & CStr(NextNameInt)
        Else
            NextNameInt += 1
            Return CheckNameAvailability(proposedName)
        End If
    End Function

    ''' <summary>
    ''' String overload with the same rule as the row overload: each name is stored once.
    ''' </summary>
    Private Sub AddName(ByVal name As String)
        If Not Me.SubsiteNames.Contains(name) Then
            Me.SubsiteNames.Add(name)
        End If
    End Sub

    Private Sub AddName(ByVal dgvToAdd As DataGridViewRow)
        Dim name As String
        name = CStr(dgvToAdd.Cells(NAME_COL).Value)
        If Not Me.SubsiteNames.Contains(name) Then
            Me.SubsiteNames.Add(name)
        End If
    End Sub

    Private Sub RemoveName(ByVal dgvToRemove As DataGridViewRow)
        Dim name As String
        name = CStr(dgvToRemove.Cells(NAME_COL).Value)
        If Me.SubsiteNames.Contains(name) Then
            Me.SubsiteNames.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Saves straight to the file name already held by the save dialog, set by a load or an earlier
    ''' save. It asks for a name only when there is none.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        If cd1Save.FileName <> "" Then
            SaveForm()
        Else
            SaveASForm()
        End If

    End Sub
    ''' <summary>
    ''' Resets both dialogs to the drawing folder and the default list name. The list is written
    ''' only if the user confirms a file.
    ''' </summary>
    Private Sub SaveASForm()
        cd1Open.Title = "Save Subsite List"
        cd1Save.Title = "Save Subsite List"

        cd1Open.InitialDirectory = doc.GetVariable("DWGPREFIX")
        cd1Save.InitialDirectory = doc.GetVariable("DWGPREFIX")
        cd1Open.DefaultExt = "asc"
        cd1Save.DefaultExt = "asc"
        cd1Open.Filter = "ASCII *.asc|*.asc"
        cd1Save.Filter = "ASCII *.asc|*.asc"
        cd1Open.FileName = Set_defaultXLS(doc.FullName, "Subsites")
        cd1Save.FileName = Set_defaultXLS(doc.FullName, "Subsites")

        If cd1Save.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveForm()
        End If
    End Sub

    ''' <summary>
    ''' First stamps each row's polyline with xdata holding the name and handle, then writes every
    ''' row to the file named in cd1Save. That xdata is what Get_SubHandle and cmdResetHandles_Click
    ''' read back later.
    ''' </summary>
    Private Sub SaveForm()
        Dim i As Integer
        Dim subname As String
        Dim handle As String
        Dim acadent As AcadEntity
        Dim groupCode(2) As Short
        Dim filterValue(2) As Object

        ' Group 1001 carries the xdata application name; the two 1000 entries below hold the
        ' subsite name and the handle as strings.
        groupCode(0) = 1001
        filterValue(0) = "DirtDemon"

        For i = 0 To Me.dgSubsites.RowCount - 1

            subname = CStr(Me.dgSubsites.Rows(i).Cells(NAME_COL).Value())
            handle = CStr(Me.dgSubsites.Rows(i).Cells(HANDLE_COL).Value())

            groupCode(1) = 1000
            filterValue(1) = subname
            groupCode(2) = 1000
            filterValue(2) = handle

            ' A handle that no longer resolves throws and is skipped for xdata only; that row is
            ' still written to the file below.
            Try
                acadent = doc.HandleToObject(handle)
                acadent.SetXData(groupCode, filterValue)
            Catch ex As Exception
            End Try

        Next

        Try
            cd1Open.FileName = cd1Save.FileName
            If cd1Open.FileName <> "" Then
                Dim fname As String
                Using fileWriter = New System.IO.StreamWriter(cd1Save.FileName)
                    For Each dgvRow As DataGridViewRow In Me.dgSubsites.Rows
                        ' Fields are joined by tabs in column order, and each row ends with a
                        ' carriage return alone, giving the nine-field lines Load_An_ASC_File
                        ' expects.
                        fname = dgvRow.Cells(NAME_COL).Value & ControlChars.Tab

                        fname = fname & dgvRow.Cells(AREA_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(GROUP_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(GRID_SIZE_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(CUT_FACTOR_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(FILL_FACTOR_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(TOPSOIL_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(PREGRADE_COL).Value & ControlChars.Tab
                        fname = fname & dgvRow.Cells(HANDLE_COL).Value & ControlChars.Cr

                        fileWriter.Write(fname)
                    Next
                End Using
                _StatusBar1_Panel2.Text = cd1Open.FileName
            End If
        Catch ex As Exception
            ' On a write error IsDirty stays set, which keeps the form open when this save came
            ' from the close prompt.
            MsgBox("Error saving subsite list" & vbCrLf & ex.Message)
            Exit Sub
        End Try

        IsDirty = False

    End Sub


    ''' <summary>
    ''' Copies the current cell's text through the txtclip box and also directly to the clipboard. A
    ''' missing or empty current cell does nothing.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click

        If Me.dgSubsites.CurrentCell Is Nothing OrElse Convert.ToString(Me.dgSubsites.CurrentCell.Value) = "" Then
            Exit Sub
        End If

        txtclip.Text = Me.dgSubsites.CurrentCell.Value
        txtclip.Copy()
        My.Computer.Clipboard.SetText(Me.dgSubsites.CurrentCell.Value)

    End Sub

    ''' <summary>
    ''' Reads the clipboard back through txtclip. That text is written into the current column of
    ''' each selected row, and then into each selected cell.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click

        Dim idx As Integer = 1
        txtclip.Clear()
        txtclip.Paste()

        For idx = 0 To Me.dgSubsites.SelectedRows.Count - 1
            Me.dgSubsites.SelectedRows(idx).Cells(Me.dgSubsites.CurrentCell.ColumnIndex).Value = txtclip.Text
        Next

        For idx = 0 To Me.dgSubsites.SelectedCells.Count - 1
            Me.dgSubsites.SelectedCells(idx).Value = txtclip.Text
        Next
        Exit Sub

    End Sub


    ''' <summary>
    ''' For each row, inserts the subtag block at the centre of the polyline's bounding box on layer
    ''' C-AREA-IDEN and fills its first three attributes with name, topsoil and pregrade. The
    ''' block's handle is stored in the polyline's Subsite_Labelling xdata. A label recorded by an
    ''' earlier run is deleted first, so running again replaces labels instead of stacking them.
    ''' Rows that fail at any step are counted and reported at the end.
    ''' </summary>
    Private Sub cmdLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLabel.Click

        Dim myent As AcadEntity
        Dim lowerleft, topright As Object
        lowerleft = Nothing
        topright = Nothing
        Dim mid(2) As Double
        doc.ObjectSnapMode = False
        Dim acadBlkRef As AcadBlockReference
        Dim attributes As Object
        Dim acadLayerobj As AcadLayers
        Dim handle As String
        Dim i As Integer
        Dim lname As String = "C-AREA-IDEN"
        Dim failedCount As Integer = 0

        Try
            ' Adding a layer that already exists raises an error, which is ignored.
            acadLayerobj = doc.Layers
            acadLayerobj.Add(lname)
        Catch ex As Exception
        End Try

        pbar1.Value = 0
        ' One progress step per grid row, advanced whether the row succeeds or fails.
        pbar1.Maximum = Me.dgSubsites.RowCount

        _StatusBar1_Panel1.Text = "Setting Subsite Blocks..."
        i = 1
        For i = 0 To Me.dgSubsites.RowCount - 1

            handle = CStr(Me.dgSubsites.Rows(i).Cells(HANDLE_COL).Value)

            Try
                myent = doc.HandleToObject(handle)
                Dim oAppName = Nothing
                Dim oXdata = Nothing
                myent.GetXData("Subsite_Labelling", oAppName, oXdata)

                If Not IsNothing(oXdata) Then
                    Try
                        ' oXdata(1) is the handle of the label inserted last time. If that label
                        ' is already gone, the lookup throws and is ignored.
                        Dim oldentity As AcadEntity = doc.HandleToObject(oXdata(1))
                        oldentity.Delete()
                    Catch exLabel As Exception
                    End Try
                End If

                myent.GetBoundingBox(lowerleft, topright)
                ' Midpoint of the bounding-box corners with Z forced to 0. For example, corners
                ' (0,0) and (10,4) place the block at (5,2,0).
                [mid](0) = (lowerleft(0) + topright(0)) * 0.5
                [mid](1) = (lowerleft(1) + topright(1)) * 0.5
                [mid](2) = 0

                Dim myDbObj As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
                ' The block drawing is found through the AutoCAD support search path for the
                ' current database.
                Dim m_blockName = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("subtag.dwg", myDbObj, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)

                acadBlkRef = doc.ModelSpace.InsertBlock(mid, m_blockName, 1, 1, 1, 0, Type.Missing)
                acadBlkRef.Layer = lname
                attributes = acadBlkRef.GetAttributes()
                attributes(0).TextString = Me.dgSubsites.Rows(i).Cells(NAME_COL).Value
                ' Topsoil and pregrade must convert to numbers and are shown with two decimals, so
                ' -0.300 becomes -0.30. A non-numeric cell throws and the row counts as failed.
                attributes(1).TextString = Format(CDbl(Me.dgSubsites.Rows(i).Cells(TOPSOIL_COL).Value), "0.00")
                attributes(2).TextString = Format(CDbl(Me.dgSubsites.Rows(i).Cells(PREGRADE_COL).Value), "0.00")
                acadBlkRef.Update()

                Dim sgCode(1) As Short
                Dim sVal(1) As Object
                sgCode(0) = 1001
                sVal(0) = "Subsite_Labelling"
                sgCode(1) = 1000
                sVal(1) = acadBlkRef.Handle
                ' Replaces the Subsite_Labelling xdata with the new block's handle, which the next
                ' run will delete.
                myent.SetXData(sgCode, sVal)
                myent.Update()

            Catch ex As Exception
                failedCount += 1
            End Try

            pbar1.Value += 1

        Next

        _StatusBar1_Panel1.Text = ""
        pbar1.Value = 0
        If failedCount > 0 Then
            MsgBox(CStr(failedCount) & " subsite label(s) could not be placed.", MsgBoxStyle.Exclamation, "DirtDemon 3D Message")
        Else
            MsgBox("Done Settings Subsite Labels!", MsgBoxStyle.Information, "DirtDemon 3D Message")
        End If


    End Sub

    ''' <summary>
    ''' Writes the value column of each defaults row, one line per row in order, to DDVDefaults.ini
    ''' in the settings folder. Load_Defaults reads the lines back by position.
    ''' </summary>
    Private Sub cmdSaveSubDefaults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveSubDefaults.Click

        _StatusBar1_Panel1.Text = "Defaults Saved..."

        Using fileWriter = New System.IO.StreamWriter(GetDefaultSettingsPath() & "\DDVDefaults.ini")
            For Each dgvRow As DataGridViewRow In Me.dgDefault.Rows
                fileWriter.WriteLine(String.Format("{0}", dgvRow.Cells(1).Value))
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Checks that the numeric defaults are valid, gathers polylines through Get_SubAreas, and adds
    ''' a row for each one not already listed. Each row gets an auto-numbered name, the default
    ''' group, topsoil and pregrade, a fixed grid size of 3, and cut and fill factors of 1. Unless
    ''' append is checked, the grid and handle list are cleared first.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click

        Dim sset As AcadSelectionSet
        Dim idx As Integer = 0
        Dim ValidEntity As Boolean
        Dim Closed As Boolean = False
        Dim acadent As AcadEntity
        Dim cylinder As Acad3DPolyline
        Dim pline As AcadLWPolyline
        Dim pline2 As AcadPolyline
        Dim myarea As Double

        ' The rows of dgDefault are fixed by Form1_Load: 0 Start Count, 1 Name, 2 Group, 3
        ' Topsoil, 4 Pregrade. Column 1 holds the values.
        If Not IsNumeric(Me.dgDefault.Rows(0).Cells(1).Value) Then
            MsgBox("Default Settings : Start Count must be numeric")
            Exit Sub
        End If


        If Not IsNumeric(Me.dgDefault.Rows(3).Cells(1).Value) Then
            MsgBox("Default Settings : Topsoil must be numeric")
            Exit Sub
        End If


        If Not IsNumeric(Me.dgDefault.Rows(4).Cells(1).Value) Then
            MsgBox("Default Settings : Pregrade must be numeric")
            Exit Sub
        End If
        Dim sname As String = Me.dgDefault.Rows(1).Cells(1).Value
        Dim sgroup As String = Me.dgDefault.Rows(2).Cells(1).Value
        Dim sgrid As Double = 3
        Dim scutfactor As Double = 1
        Dim sfillfactor As Double = 1
        Dim stopsoildepth As Double = Me.dgDefault.Rows(3).Cells(1).Value
        Dim spregrade As Double = Me.dgDefault.Rows(4).Cells(1).Value
        Dim suffix As String

        Dim layerName As String = Me.lstLayers.Text
        sset = Get_SubAreas(layerName)

        ' An empty set, from an empty layer or a cancelled pick, ends here without touching the
        ' grid.
        If sset.Count = 0 Then
            _StatusBar1_Panel1.Text = "No Subsites Found!"
            Exit Sub
        End If

        If Me.chkAppendList.CheckState = CheckState.Unchecked Then
            Me.dgSubsites.Rows.Clear()
            Me.SubsiteHandles.Clear()
        End If

        For idx = 0 To sset.Count - 1
            acadent = sset.Item(idx)
            ValidEntity = False
            ' Polylines already in the grid are skipped, so selecting again with append checked
            ' only adds new ones.
            If Me.SubsiteHandles.Contains(sset.Item(idx).Handle) Then
                Continue For
            End If

            Me.SubsiteHandles.Add(sset.Item(idx).Handle)

            ' The DXF type POLYLINE covers both 2D and 3D polylines, which arrive as different COM
            ' types. Each type supplies its own area and closed state, and a 3D polyline is given
            ' area 0.
            If TypeOf acadent Is AcadLWPolyline Then
                pline = acadent
                myarea = pline.Area()
                suffix = pline.Handle
                ValidEntity = True
                Closed = pline.Closed()
            End If

            If TypeOf acadent Is AcadPolyline Then
                pline2 = acadent
                myarea = pline2.Area()
                suffix = pline2.Handle
                ValidEntity = True
                Closed = pline2.Closed()
            End If

            If TypeOf acadent Is Acad3DPolyline Then
                cylinder = acadent
                myarea = 0
                suffix = cylinder.Handle
                ValidEntity = True
                Closed = cylinder.Closed()
            End If

            If ValidEntity Then
                Dim uniqueName As String = CheckNameAvailability(sname)
                Dim testString = uniqueName & ControlChars.Tab
                testString = testString & Format(myarea, "0.00") & ControlChars.Tab & sgroup & ControlChars.Tab
                testString = testString & Format(sgrid, "0.00") & ControlChars.Tab & Format(scutfactor, "0.00") & ControlChars.Tab & Format(sfillfactor, "0.00") & ControlChars.Tab
                testString = testString & Format(stopsoildepth, "0.000") & ControlChars.Tab & Format(spregrade, "0.000") & ControlChars.Tab & suffix

                ' Area is shown with two decimals and topsoil and pregrade with three, so -0.3
                ' becomes -0.300. The handle goes last as the row's link to its polyline.
                Me.dgSubsites.Rows.Add(uniqueName, Format(myarea, "0.00"), sgroup, Format(sgrid, "0.00"), Format(scutfactor, "0.00"), Format(sfillfactor, "0.00"), Format(stopsoildepth, "0.000"), Format(spregrade, "0.000"), suffix)
                Dim dgvRow = Me.dgSubsites.Rows(Me.dgSubsites.Rows.Count - 1)
                AddHandle(dgvRow)
                AddName(dgvRow)

                ' An open polyline's row turns yellow, and the not-closed label replaces the
                ' missing-subsite label.
                If Not Closed Then
                    dgvRow.DefaultCellStyle.BackColor = Color.Yellow
                    Me.lblNotClosed.Visible = True
                    Me.lblSubsitemissing.Visible = False
                End If
                ' Raised after each added row, so the next CheckNameAvailability call starts one
                ' past the name just used.
                Me.NextNameInt += 1
            End If

        Next idx

        _StatusBar1_Panel1.Text = "Number of Subsites = " & CStr(Me.dgSubsites.RowCount)
        IsDirty = True

    End Sub

    Private Sub frmSubsiteManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If IsDirty Then
            ' Yes saves then closes (or stays open if nothing was saved), No closes without saving,
            ' Cancel keeps the form open.
            Select Case MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, "Save Changes")
                Case MsgBoxResult.Yes
                    ' cmdSave_Click is reused, so a list without a file name goes through the
                    ' save-as dialog.
                    cmdSave_Click(sender, e)
                    If IsDirty Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Creates the tracking lists and attaches to AutoCAD and its active drawing. It then fills the
    ''' layer list and the five defaults rows, and loads the drawing's default .asc list if one
    ''' exists. Finally it applies saved defaults and seeds NextNameInt from Start Count.
    ''' </summary>
    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        SubsiteHandles = New List(Of String)
        SubsiteNames = New List(Of String)

        Try
            Me.acad = ceApp.AcadCOMApp
        Catch ex As Exception
            MsgBox("Error Getting Autocad Session " & vbCrLf & ex.Message)
            Me.Close()
            Exit Sub
        End Try

        Try
            Me.doc = acad.ActiveDocument
        Catch ex As Exception
            MsgBox("Error Getting Autocad Active document " & vbCrLf & ex.Message)
            Me.Close()
            Exit Sub
        End Try

        ' The form is shown before the layer load, so the status text and progress bar can be seen
        ' while it runs.
        Me.Show()

        _StatusBar1_Panel1.Text = "Loading Layers...Please wait"

        Load_Layers(Me.lstLayers)
        ' These five rows, in this order, are what cmdSelect_Click, Load_Defaults and
        ' cmdSaveSubDefaults_Click index by position.
        Me.dgDefault.Rows.Add("Start Count", "1")
        Me.dgDefault.Rows.Add("Name", "SUB")
        Me.dgDefault.Rows.Add("Group", "SINGLE")
        Me.dgDefault.Rows.Add("Topsoil", "-0.300")
        Me.dgDefault.Rows.Add("Pregrade", "-0.650")

        Dim ascfilename As String = Set_defaultXLS(doc.FullName, "Subsites")

        If File.Exists(ascfilename) Then
            Load_An_ASC_File(CStr(ascfilename))
        End If

        ' Also covers the case where no list file exists, since the defaults rows added above were
        ' never saved.
        IsDirty = False

        Load_Defaults()


        Me._StatusBar1_Panel1.Text = ""
        Me.Refresh()

        ' Read after Load_Defaults, so a saved Start Count replaces the built-in 1.
        If IsNumeric(Me.dgDefault.Rows(0).Cells(1).Value) Then
            Me.NextNameInt = Me.dgDefault.Rows(0).Cells(1).Value
        End If
    End Sub
    ''' <summary>
    ''' Copies each line of DDVDefaults.ini into the value column of the defaults row with the same
    ''' index. Lines beyond the row count are ignored, and rows with no line keep their built-in
    ''' values.
    ''' </summary>
    Private Sub Load_Defaults()
        Dim i As Integer = 0
        Dim tempstr As String

        If File.Exists(GetDefaultSettingsPath() & "\DDVDefaults.ini") Then
            Using fileReader As New System.IO.StreamReader(GetDefaultSettingsPath() & "\DDVDefaults.ini")
                While Not fileReader.EndOfStream
                    tempstr = fileReader.ReadLine()
                    If i < Me.dgDefault.RowCount Then
                        Me.dgDefault.Rows(i).Cells(1).Value = tempstr
                    End If
                    i = i + 1
                End While
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Fills the combo with every layer name that contains no "|", which leaves out layers from
    ''' external references. The combo text is then set to the active layer.
    ''' </summary>
    Private Sub Load_Layers(ByRef lst As ComboBox)

        Dim layerobj As AcadLayers
        Dim mylayer As AcadLayer

        layerobj = doc.Layers
        If layerobj Is Nothing Then
            MsgBox("Warning - internal error. Layers is Nothing. Please contact support")
        End If

        pbar1.Value = 0
        ' The maximum counts every layer, but only the layers that are listed advance the bar.
        pbar1.Maximum = layerobj.Count

        For Each mylayer In layerobj
            If InStr(1, mylayer.Name, "|", CompareMethod.Text) = 0 Then
                _StatusBar1_Panel1.Text = "Loading Layers..." & mylayer.Name
                lst.Items.Add(mylayer.Name)
                pbar1.Value = pbar1.Value + 1
            End If
            lst.Text = doc.ActiveLayer.Name

        Next mylayer

        pbar1.Value = 0

    End Sub

    ''' <summary>
    ''' Disables copy and paste when the area column is clicked, since that column is filled from
    ''' the polyline. With zoom-to checked, it zooms to the clicked row's polyline. A header click
    ''' gives row index -1, which throws and is absorbed by the Catch.
    ''' </summary>
    Private Sub dgSubsites_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSubsites.CellClick
        Dim columnindex As Integer
        Dim b As String

        Try
            columnindex = e.ColumnIndex

            Select Case columnindex
                Case AREA_COL
                    Me.cmdCopy.Enabled = False
                    Me.cmdPaste.Enabled = False
                Case Else
                    Me.cmdCopy.Enabled = True
                    Me.cmdPaste.Enabled = True
            End Select

            If Me.chkZoomTo.CheckState = CheckState.Checked Then
                With Me.dgSubsites.Rows(e.RowIndex).Cells(HANDLE_COL)
                    b = CStr(.Value)
                    Zoom_Subsite(b)
                    .Value = b
                End With
            End If

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Looks up the handle, highlights the entity and zooms the view to its bounding box. A handle
    ''' that no longer resolves does nothing.
    ''' </summary>
    Private Sub Zoom_Subsite(ByRef handle As String)

        Dim adent As AcadEntity
        Dim lowerleft As Object = Nothing
        Dim topright As Object = Nothing

        On Error Resume Next
        adent = doc.HandleToObject(handle)
        If Err.Number = 0 Then
            adent.GetBoundingBox(lowerleft, topright)
            adent.Highlight(True) 'show it bright color
            acad.ZoomWindow(lowerleft, topright)
        End If
        Err.Clear()
        Err.Clear()
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, so FormClosing and its save prompt do not run here and
    ''' the grid is kept.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim myDbObj As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            ' The help file is found on the AutoCAD support search path and opened at the subsite
            ' manager topic.
            Dim strFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", myDbObj, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(cmdHelp, strFile, "subsite_manager.htm")
        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Bubble-sorts rows by the name column. Whenever a row compares greater than the next, it is
    ''' moved one place down, and passes repeat until one makes no move; Sorted is true while a pass
    ''' still moved a row. Names compare as text, so SUB10 sorts before SUB2.
    ''' </summary>
    Private Sub cmdSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSort.Click

        Dim Sorted As Boolean = True
        Dim currowObj As DataGridViewRow
        Dim i As Integer
        Dim currcellObj As DataGridViewCell

        While Sorted = True
            Sorted = False
            For i = 0 To Me.dgSubsites.RowCount - 2
                If Me.dgSubsites.Rows(i).Cells(0).Value > Me.dgSubsites.Rows(i + 1).Cells(0).Value Then
                    Sorted = True
                    currowObj = Me.dgSubsites.Rows(i)
                    Me.dgSubsites.Rows.Remove(currowObj)
                    Me.dgSubsites.Rows.Insert(i + 1, currowObj)
                    Me.dgSubsites.CurrentCell = currcellObj
                End If
            Next
        End While
    End Sub
    ''' <summary>
    ''' Keeps NextNameInt in step when Start Count is edited; non-numeric entries are ignored until
    ''' corrected.
    ''' </summary>
    Private Sub dgDefault_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgDefault.CellValueChanged
        If e.RowIndex = 0 Then
            If IsNumeric(Me.dgDefault.Rows(0).Cells(1).Value) Then
                Me.NextNameInt = Me.dgDefault.Rows(0).Cells(1).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler and the three below set IsDirty, so any edit, row add or row removal counts as
    ''' unsaved until a load or save resets it.
    ''' </summary>
    Private Sub dgSubsites_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgSubsites.CellEndEdit
        Me.IsDirty = True
    End Sub

    Private Sub dgSubsites_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgSubsites.CellValueChanged
        Me.IsDirty = True
    End Sub

    Private Sub dgSubsites_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgSubsites.RowsAdded
        Me.IsDirty = True
    End Sub

    Private Sub dgSubsites_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgSubsites.RowsRemoved
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Always asks for a file name, unlike cmdSave_Click, which reuses the current one.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SaveASForm()
    End Sub

    ''' <summary>
    ''' Returns the folder holding menusettings.ini as found on the AutoCAD support search path.
    ''' DDVDefaults.ini is read from and written to that folder.
    ''' </summary>
    Private Function GetDefaultSettingsPath() As String
        Dim myDbObj As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Dim strFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("menusettings.ini", myDbObj, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Dim dirPath = Path.GetDirectoryName(strFile)
        Return dirPath
    End Function
End Class
