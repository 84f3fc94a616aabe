' Manages a grid of subsites, each a polyline in the active AutoCAD drawing, stored as a row of
' name, area, group, grid size, cut and fill factors, topsoil, pregrade and entity handle. Rows
' come from a layer-wide or on-screen selection (cmdSelect_Click through Get_SubAreas) or from a
' tab-separated .asc file beside the drawing. SaveForm writes them back to that file and also
' stamps each polyline with xdata holding its name and handle, so Get_SubHandle can find the
' polyline by name when a stored handle no longer resolves. SubsiteHandles and SubsiteNames shadow
' the grid to block duplicate entities and names, and NextNameInt numbers generated names. IsDirty
' is set by grid events, cleared after a load or save, and drives the save prompt on closing.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.IO

Partial Friend Class frmSubsiteManager
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' COM application and active document, both set in Form1_Load; most methods reach the drawing
    ''' only through doc, so they cannot work until that load step succeeds.
    ''' </summary>
    Public acad As AcadApplication
    Public doc As AcadDocument
    ''' <summary>
    ''' Grid column positions in the same order as the nine .asc file fields. The code below uses
    ''' literal indexes such as 0 for name, 1 for area and 8 for handle, which must stay in step
    ''' with these values.
    ''' </summary>
    Const NAME_COL As Integer = 0
    Const AREA_COL As Integer = 1
    Const GROUP_COL As Integer = 2
    Const GRID_SIZE_COL As Integer = 3
    Const CUT_FACTOR_COL As Integer = 4
    Const FILL_FACTOR_COL As Integer = 5
    Const TOPSOIL_COL As Integer = 6
    Const PREGRADE_COL As Integer = 7
    Const HANDLE_COL As Integer = 8

    'Tracks list of subsite handles to avoid duplicates
    Public SubsiteHandles As List(Of String)
    ''' <summary>
    ''' Names currently given to grid rows. CheckNameAvailability consults it so generated names
    ''' skip names already taken; AddName adds entries and RemoveName drops them.
    ''' </summary>
    Public SubsiteNames As List(Of String)
    ''' <summary>
    ''' Number appended to the default name for the next generated subsite. It is seeded from the
    ''' Start Count default row, raised past names already taken, and raised again after each row is
    ''' added.
    ''' </summary>
    Public NextNameInt As Integer
    ''' <summary>
    ''' True when the grid differs from what was last loaded or saved. The grid's row and cell
    ''' events set it, and Load_An_ASC_File and SaveForm clear it as their last step.
    ''' </summary>
    Private IsDirty As Boolean

    ''' <summary>
    ''' Lets the user pick polylines on screen through the .NET editor, then turns each picked
    ''' ObjectId into its COM entity through OldIdPtr so the entities can be added to the COM
    ''' selection set passed in. If the pick is cancelled, the set comes back unchanged. The same
    ''' entity may appear twice in the pick; cmdSelect_Click later skips repeats by handle.
    ''' </summary>
    Private Function Get_SubAreas2(ByRef sset As AcadSelectionSet) As AcadSelectionSet
        Dim subName As String
        Dim resbuf As Object
        Dim ents() As AcadEntity

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Dim filterlist(0) As TypedValue

        filterlist(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE,POLYLINE")
        Dim filter As New SelectionFilter(filterlist)

        Dim opts As New PromptSelectionOptions()

        Dim promptResult As PromptSelectionResult
        opts.MessageForAdding = "Select Subsites:"
        opts.AllowDuplicates = True
        promptResult = ed.GetSelection(opts, filter)
        If promptResult.Status <> PromptStatus.OK Then
            Return sset
        End If

        Dim iCount As Integer = 0
        Dim IdArray() As ObjectId = promptResult.Value.GetObjectIds()

        Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acTransMgr.StartTransaction()

        Try

            Dim CivDocObjID As ObjectId

            For Each CivDocObjID In IdArray

                ' The entity is opened read-only only to reach its ObjectId; the third argument
                ' lets erased objects open as well.
                Dim acEnt As Entity = acTransMgr.GetObject(CivDocObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)

                Dim acadEnt As AcadEntity = doc.ObjectIdToObject(acEnt.ObjectId.OldIdPtr)
                ' The array grows by one slot per entity, so the array handed to AddItems holds
                ' exactly the picked entities in pick order.
                ReDim Preserve ents(iCount)
                ents(iCount) = acadEnt
                iCount = iCount + 1
            Next

            sset.AddItems(ents)

        Catch ex As System.Exception

            MsgBox("Error - there was a problem with one of the lines that was selected for your subsites")

        Finally
            ' The transaction only reads objects, so it is committed and disposed in Finally
            ' whether or not a conversion raised an error.
            acTrans.Commit()
            acTrans.Dispose()
        End Try

        Return sset
    End Function

    ''' <summary>
    ''' Builds the "subsites" selection set. When select-by-layer is chosen, the set holds every
    ''' polyline on the layer named by layername (group 8 filters by layer, group 0 by entity type);
    ''' otherwise it comes from an on-screen pick. Any earlier set of that name is deleted first
    ''' because Add raises an error for a name already in use, and the empty Catch absorbs the error
    ''' raised when no such set exists.
    ''' </summary>
    Private Function Get_SubAreas(ByRef layername As String) As AcadSelectionSet
        Dim i As Integer

        Dim dxfCodes(1) As Short
        Dim dxfData(1) As Object
        Dim mSelectionSet As AcadSelectionSet

        Try
            doc.SelectionSets.Item("subsites").Delete()
        Catch ex As System.Exception
        End Try

        mSelectionSet = doc.SelectionSets.Add("subsites")

        If rbSelectByLayer.Checked = True Then
            dxfCodes(0) = 8
            dxfData(0) = layername

            dxfCodes(1) = 0
            dxfData(1) = "LWPOLYLINE,POLYLINE"

            ' acSelectionSetAll with the two filter arrays scans the whole drawing without
            ' prompting the user.
            mSelectionSet.Select(AcSelect.acSelectionSetAll, , , dxfCodes, dxfData)
        Else
            mSelectionSet = Get_SubAreas2(mSelectionSet)
        End If

        Return mSelectionSet
    End Function

    ''' <summary>
    ''' Turns highlighting on or off for each grid row's entity, reading the handle from column 8.
    ''' Errors are checked and cleared per row, so a handle that no longer resolves skips only its
    ''' own row.
    ''' </summary>
    Private Sub HighlightSubs(ByRef mode As Boolean)
        Dim currentobj As AcadEntity
        Dim i As Integer = 1
        Dim handle As String

        For i = 0 To dgSubsites.Rows.Count - 1
            handle = dgSubsites.Rows(i).Cells(8).Value
            On Error Resume Next
            currentobj = doc.HandleToObject(handle)

            If Err.Number = 0 Then
                currentobj.Highlight(mode)
            End If
            Err.Clear()
            Err.Clear()
            On Error GoTo 0

        Next

    End Sub

    ''' <summary>
    ''' Scans every polyline in the drawing for "DirtDemon" extended data whose name item
    ''' equals mysubname. The first match wins, and "" means no match. The cost grows with the
    ''' number of polylines in the drawing.
    ''' </summary>
    Private Function Get_SubHandle(ByRef mysubname As String) As String
        Dim mysub As AcadEntity
        Dim i As Integer
        Dim j As Integer

        Dim dxfCodes(1) As Short
        Dim dxfData(1) As Object

        Dim mSelectionSet As AcadSelectionSet
        Dim modelSize As Object = Nothing
        Dim xData As Object = Nothing

        Dim xcode2(2) As Short
        Dim xdata2 As Object
        Dim xcode3(2) As Short
        Dim xdata3(2) As Object

        Dim element As Object = Nothing
        'get subsites

        'delete subsites selection set
        dxfCodes(0) = 8
        ' A layer filter of "*" together with the type filter matches polylines on every layer.
        dxfData(0) = "*"
        dxfCodes(1) = 0
        dxfData(1) = "LWPOLYLINE,POLYLINE"
        xcode3(0) = 1001
        xdata3(0) = "DirtDemon"

        On Error Resume Next
        Call doc.SelectionSets.Item("subsites").Delete()
        Err.Clear()
        Err.Clear()
        On Error GoTo 0

        ' The "subsites" name is shared with Get_SubAreas and cmdResetHandles, so calling this
        ' function replaces whatever set those built.
        mSelectionSet = doc.SelectionSets.Add("subsites")

        Call mSelectionSet.Select(AcSelect.acSelectionSetAll, , , dxfCodes, dxfData)

        If mSelectionSet.Count > 0 Then

            For Each mysub In mSelectionSet
                ' GetXData leaves xData as Nothing when the entity carries no data under this
                ' application name. Item 1 is the stored name and item 2 the stored handle, in the
                ' order SaveForm writes them.
                mysub.GetXData("DirtDemon", modelSize, xData)
                If IsNothing(xData) = False Then
                    Dim myname As String = xData(1)
                    If myname = mysubname Then
                        Dim myresult As String = mysub.Handle
                        Return myresult
                    End If
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Rewrites the stored handle in each polyline's "DirtDemon" data when it differs from
    ''' the entity's current handle. The name item is kept, so a later lookup by name in
    ''' Get_SubHandle still matches.
    ''' </summary>
    Private Sub cmdResetHandles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetHandles.Click
        Dim i As Integer
        Dim j As Integer

        Dim dxfCodes(1) As Short
        Dim dxfData(1) As Object
        Dim mSelectionSet As AcadSelectionSet
        Dim mysub As AcadEntity
        Dim modelSize As Object = Nothing
        Dim xData As Object = Nothing

        Dim xcode2(2) As Short
        Dim xdata2 As Object
        Dim xcode3(2) As Short
        Dim xdata3(2) As Object

        Dim element As Object = Nothing
        'get subsites

        'delete subsites selection set
        dxfCodes(0) = 8
        dxfData(0) = "*"
        dxfCodes(1) = 0
        dxfData(1) = "LWPOLYLINE,POLYLINE"
        xcode3(0) = 1001
        ' Item 0 of the record is the application name; SetXData below needs it first so the
        ' replacement data is filed under the same application.
        xdata3(0) = "DirtDemon"

        On Error Resume Next
        Call doc.SelectionSets.Item("subsites").Delete()
        Err.Clear()
        Err.Clear()
        On Error GoTo 0

        mSelectionSet = doc.SelectionSets.Add("subsites")

        Call mSelectionSet.Select(AcSelect.acSelectionSetAll, , , dxfCodes, dxfData)
        If mSelectionSet.Count > 0 Then
            For Each mysub In mSelectionSet
                mysub.GetXData("DirtDemon", modelSize, xData)
                If IsNothing(xData) = False Then

                    'if the subsite handle is wrong we need to fix it - can use both the subsitename and handle to identify
                    If mysub.Handle <> xData(2) Then
                        xcode3(1) = 1000
                        ' The whole record is rebuilt: the stored name is kept in item 1 and the
                        ' live handle goes into item 2, because SetXData replaces all data the
                        ' entity holds under that application.
                        xdata3(1) = xData(1)
                        xcode3(2) = 1000
                        xdata3(2) = mysub.Handle
                        Call mysub.SetXData(xcode3, xdata3)
                        Call mysub.Update()

                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Derives the subsite list path from the drawing path by dropping its last four characters,
    ''' the extension, and appending "-" plus suffix plus ".asc". For example, jobs\site.dwg with
    ''' suffix Subsites gives jobs\site-Subsites.asc. A path of four characters or fewer falls
    ''' through and returns Nothing.
    ''' </summary>
    Private Function Set_defaultXLS(ByRef dwgpath As String, ByRef suffix As String) As String
        Dim mylen As Integer
        mylen = Len(dwgpath)
        If mylen > 4 Then
            Set_defaultXLS = Mid(dwgpath, 1, mylen - 4) & "-" & suffix & ".asc"
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Empties both the grid and the handle list, so the same polylines can be selected again. The
    ''' list is marked dirty so closing asks whether to save the now-empty list.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        dgSubsites.Rows.Clear()
        SubsiteHandles.Clear()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Points both file dialogs at .asc files in the drawing's folder. The proposed name is the
    ''' file last loaded or saved, which is kept in the status bar panel, or else the name derived
    ''' from the drawing. The chosen name is copied into the save dialog so a later Save writes back
    ''' to the same file.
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

            If Me._StatusBar1_Panel2.Text = vbNullString Then
                cd1Open.FileName = Set_defaultXLS(doc.FullName, "Subsites")
                cd1Save.FileName = Set_defaultXLS(doc.FullName, "Subsites")
            Else
                cd1Open.FileName = Me._StatusBar1_Panel2.Text
                cd1Save.FileName = Me._StatusBar1_Panel2.Text
            End If

            If cd1Open.ShowDialog() = Windows.Forms.DialogResult.OK Then
                cd1Save.FileName = cd1Open.FileName
                Load_An_ASC_File(cd1Save.FileName)
            End If
        Catch ex As System.Exception
            MsgBox("Error loading subsite list" & vbCrLf & ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid with one row for each tab-separated line that has exactly nine fields,
    ''' then checks each row against the drawing. A row whose handle resolves gets its area
    ''' refreshed, rounded to one decimal. Otherwise the polyline is looked up by its stored name
    ''' through Get_SubHandle; if it is found, the row takes the new handle, and if not, the row is
    ''' coloured and the unmatched-subsite label is shown.
    ''' </summary>
    Private Sub Load_An_ASC_File(FileName As String)
        Dim isub As String
        Dim handle As String
        Dim asub As Double
        Dim i As Integer
        Dim sarray As String() = Nothing

        'Clear Existing list
        dgSubsites.Rows.Clear()
        SubsiteHandles.Clear()

        Using r As StreamReader = New StreamReader(FileName)

            Do While Not r.EndOfStream

                ' vbTab is passed as a single character, so each tab starts a new field and empty
                ' fields are kept.
                sarray = r.ReadLine.Split(vbTab)

                ' UBound 8 means nine fields. A line with more or fewer fields is reported and
                ' skipped, and reading continues with the next line.
                If UBound(sarray) <> 8 Then
                    MsgBox("Invalid Line in File")
                Else
                    dgSubsites.Rows.Add(
                        sarray(0), sarray(1), sarray(2),
                        sarray(3), sarray(4), sarray(5),
                        sarray(6), sarray(7), sarray(8)
                    )
                    Dim newRow As DataGridViewRow = dgSubsites.Rows(dgSubsites.Rows.Count - 1)
                    ' Registering the handle and name lets later selections skip this polyline and
                    ' keeps generated names from repeating this one.
                    AddHandle(newRow)
                    AddName(newRow)
                End If
            Loop
        End Using

        Dim style As DataGridViewCellStyle
        cd1Open.FileName = FileName
        Me._StatusBar1_Panel2.Text = cd1Open.FileName
        cd1Save.FileName = cd1Open.FileName
        i = 1
        For i = 0 To dgSubsites.RowCount - 1
            isub = dgSubsites.Rows(i).Cells(0).Value
            handle = dgSubsites.Rows(i).Cells(8).Value

            Try
                ' HandleToObject raises an error for a handle that is not in the drawing, and the
                ' Catch turns that into the lookup by name.
                asub = CDbl(doc.HandleToObject(handle).Area)
                dgSubsites.Rows(i).Cells(1).Value = Math.Round(asub, 1)
            Catch ex As System.Exception


                handle = Get_SubHandle(isub)

                ' Get_SubHandle returns "" when no polyline carries this name in its xdata.
                If handle <> "" Then
                    dgSubsites.Rows(i).Cells(8).Value = handle
                    asub = CDbl(doc.HandleToObject(handle).Area)
                    dgSubsites.Rows(i).Cells(1).Value = Math.Round(asub, 1)
                Else

                    'Highlight rows that we did not find objects for indicating it needs attention.
                    style = dgSubsites.Rows(i).DefaultCellStyle
                    style.BackColor = Color.Aquamarine
                    dgSubsites.Rows(i).DefaultCellStyle.ApplyStyle(style)
                    ' The row's final colour is blue, set after the aquamarine style is applied,
                    ' so blue is what the user sees.
                    dgSubsites.Rows(i).DefaultCellStyle.BackColor = Color.Blue
                    lblSubsitemissing.Visible = True
                    lblNotClosed.Visible = False

                End If
            End Try

        Next i
        ' IsDirty is cleared last because the row additions and area updates above set it through
        ' the grid events.
        IsDirty = False
    End Sub

    ''' <summary>
    ''' Makes sure a text style named L80 exists with simplex.shx at height 1 and width 1, then adds
    ''' a table style named keyname to the table-style dictionary and sets its direction, margins,
    ''' text style and alignments. On Error Resume Next covers only Add, which may fail when L80
    ''' already exists; after On Error GoTo 0, any error reaches the caller.
    ''' </summary>
    Private Sub CreateTableStyle(ByRef keyname As String, ByRef desc As String)
        On Error Resume Next
        Dim myTableStyleClass As String
        Dim newTableStyle As AcadTableStyle
        Dim oDictionaries As AcadDictionaries
        Dim oDictionary As AcadDictionary

        Dim TextStyle As AcadTextStyle

        'We should create an L80 standard if it doesnt exist in the drawing
        With doc.TextStyles
            .Add("L80")
            If Err.Number <> 0 Then
                Err.Clear()
                Err.Clear()
            End If

            On Error GoTo 0
            TextStyle = .Item("L80")
            TextStyle.FontFile = "simplex.shx"
            TextStyle.Height = 1
            TextStyle.Width = 1
        End With

        'Get the Table Style Dictionary
        oDictionaries = doc.Database.Dictionaries

        'Get the Tables Dictionary from the Dictionaries collection
        oDictionary = oDictionaries.Item("acad_tablestyle")

        'Use the Tables dictionary to access the table
        myTableStyleClass = "AcDbTableStyle"
        newTableStyle = oDictionary.AddObject(keyname, myTableStyleClass)
        newTableStyle.Name = keyname
        newTableStyle.Description = desc
        newTableStyle.FlowDirection = AcTableDirection.acTableTopToBottom
        newTableStyle.VertCellMargin = 1
        newTableStyle.HorzCellMargin = 1

        newTableStyle.BitFlags = 1
        ' Set the text style of the data, header and title rows
        newTableStyle.SetTextStyle(2, "L80")
        newTableStyle.SetTextStyle(4, "L80")
        newTableStyle.SetTextStyle(1, "L80")

        ' Adjust the orientation of Table DATA, HEADER and TITLES
        newTableStyle.SetAlignment(2, AcCellAlignment.acTopLeft)
        newTableStyle.SetAlignment(4, AcCellAlignment.acMiddleCenter)
        newTableStyle.SetAlignment(1, AcCellAlignment.acMiddleCenter)
    End Sub

    ''' <summary>
    ''' Moves the current row down one place by removing it and inserting the same row object one
    ''' index later. The guard stops at the last row. The saved cell is made current again so
    ''' repeated clicks keep moving the same row.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
        If dgSubsites.CurrentRow IsNot Nothing AndAlso dgSubsites.CurrentRow.Index < dgSubsites.RowCount - 1 Then

            With dgSubsites
                Dim rowindex As Integer = .CurrentRow.Index()
                Dim row As DataGridViewRow = .CurrentRow
                Dim cell As DataGridViewCell = .CurrentCell

                dgSubsites.Rows.Remove(row)
                dgSubsites.Rows.Insert(rowindex + 1, row)
                dgSubsites.CurrentCell = cell

            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoveDown_Click, with a guard that stops at row 0. Row order matters because
    ''' SaveForm writes rows to the file in grid order.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click

        If dgSubsites.CurrentRow IsNot Nothing AndAlso dgSubsites.CurrentRow.Index > 0 Then

            With dgSubsites
                Dim rowindex As Integer = .CurrentRow.Index()
                Dim row As DataGridViewRow = .CurrentRow
                Dim cell As DataGridViewCell = .CurrentCell

                dgSubsites.Rows.Remove(row)
                dgSubsites.Rows.Insert(rowindex - 1, row)
                dgSubsites.CurrentCell = cell

            End With

        End If
    End Sub


    ''' <summary>
    ''' Removes the selected rows, or the current row when none is selected. Each row's handle and
    ''' name are dropped from the tracking lists first, so the polyline can be selected again and
    ''' its name reused. Going from the last selected row down keeps the lower indexes valid as the
    ''' selection shrinks.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        'clears grid entry (but does not line name record)
        Dim i As Short
        Dim aRow As DataGridViewRow

        If dgSubsites.RowCount >= 1 Then
            If dgSubsites.SelectedRows.Count > 0 Then
                For i = dgSubsites.SelectedRows.Count - 1 To 0 Step -1
                    aRow = dgSubsites.SelectedRows(i)
                    RemoveHandle(aRow)
                    RemoveName(aRow)
                    dgSubsites.Rows.Remove(aRow)
                Next
            Else
                aRow = dgSubsites.CurrentRow
                RemoveHandle(aRow)
                RemoveName(aRow)
                dgSubsites.Rows.Remove(aRow)
            End If

            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Drops the row's column 8 handle from SubsiteHandles. List.Remove deletes only the first
    ''' match, which is enough because AddHandle never stores a handle twice.
    ''' </summary>
    Private Sub RemoveHandle(dgvToRemove As DataGridViewRow)
        Dim handle As String = dgvToRemove.Cells(8).Value
        If SubsiteHandles.Contains(handle) Then
            SubsiteHandles.Remove(handle)
        End If
    End Sub

    ''' <summary>
    ''' Adds the row's handle only when it is absent, so SubsiteHandles never holds duplicates.
    ''' </summary>
    Private Sub AddHandle(dgvToAdd As DataGridViewRow)
        Dim handle As String = dgvToAdd.Cells(8).Value
        If Not SubsiteHandles.Contains(handle) Then
            SubsiteHandles.Add(handle)
        End If
    End Sub

    ''' <summary>
    ''' Returns proposedName with NextNameInt appended, raising NextNameInt until the result is not
    ''' in SubsiteNames. For example, with SUB1 and SUB2 taken and NextNameInt at 1, it tries SUB1,
    ''' then SUB2, and returns SUB3 with NextNameInt left at 3. It does not reserve the name; the
    ''' caller adds the row and calls AddName.
    ''' </summary>
    Private Function CheckNameAvailability(proposedName As String) As String
        If Not SubsiteNames.Contains(proposedName & NextNameInt) Then
            Return proposedName & NextNameInt
        Else
            NextNameInt += 1
            Return CheckNameAvailability(proposedName)
        End If
    End Function
    ''' <summary>
    ''' Overload taking a bare name; it records the name only once.
    ''' </summary>
    Private Sub AddName(name As String)
        If Not SubsiteNames.Contains(name) Then
            SubsiteNames.Add(name)
        End If
    End Sub
    ''' <summary>
    ''' Records the row's column 0 name unless it is already listed.
    ''' </summary>
    Private Sub AddName(dgvToAdd As DataGridViewRow)
        Dim name As String = dgvToAdd.Cells(0).Value
        If Not SubsiteNames.Contains(name) Then
            SubsiteNames.Add(name)
        End If
    End Sub

    ''' <summary>
    ''' Removing the name lets CheckNameAvailability hand it out again.
    ''' </summary>
    Private Sub RemoveName(dgvToRemove As DataGridViewRow)
        Dim name As String = dgvToRemove.Cells(0).Value
        If SubsiteNames.Contains(name) Then
            SubsiteNames.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Saves straight to the known file when the save dialog already holds a name; otherwise it
    ''' asks for a name first.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        If cd1Save.FileName <> vbNullString Then
            Call SaveForm()
        Else
            Call SaveASForm()
        End If
    End Sub

    ''' <summary>
    ''' Always proposes the name derived from the drawing, not the last file used, and saves only if
    ''' the dialog is confirmed. Cancelling leaves IsDirty unchanged, which is what keeps the
    ''' closing handler from closing the form.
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

        'Ensure we are trying to save with the documents name standard
        cd1Open.FileName = (Set_defaultXLS(doc.FullName, "Subsites"))
        cd1Save.FileName = (Set_defaultXLS(doc.FullName, "Subsites"))

        If (cd1Save.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            SaveForm()
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Writes each row's name and handle into its polyline's xdata, then writes the whole grid to
    ''' the .asc file. The xdata step ignores rows whose handle is no longer in the drawing, so
    ''' those rows are still written to the file. A write failure shows a message and returns before
    ''' IsDirty is cleared, so the form stays dirty.
    ''' </summary>
    Private Sub SaveForm()
        Dim i As Integer
        Dim asub As String
        Dim handle As String

        Dim xcode2(2) As Short
        Dim xdata2(2) As Object
        ' Record layout is application name, then name, then handle. These are the item positions
        ' that Get_SubHandle and cmdResetHandles read back as xData(1) and xData(2).
        xcode2(0) = 1001
        xdata2(0) = "DirtDemon"

        For i = 0 To dgSubsites.RowCount - 1
            asub = dgSubsites.Rows(i).Cells(0).Value
            handle = dgSubsites.Rows(i).Cells(8).Value

            xcode2(1) = 1000
            xdata2(1) = asub

            xcode2(2) = 1000
            xdata2(2) = handle

            Try
                ' SetXData replaces any earlier data the entity holds under this application name,
                ' so repeated saves do not pile up records.
                Call doc.HandleToObject(handle).SetXData(xcode2, xdata2)
            Catch ex As System.Exception
            End Try

        Next i

        Dim r As String
        Try

            cd1Open.FileName = cd1Save.FileName

            If cd1Open.FileName <> vbNullString Then
                'Write to ASC *******************************************************************************************
                ' Create an instance of StreamWriter to write text to a file.
                Using sw As StreamWriter = New StreamWriter(cd1Save.FileName)

                    For Each nextRow As DataGridViewRow In dgSubsites.Rows
                        ' Nine tab-separated fields in column order, ending in a carriage return
                        ' only. StreamReader.ReadLine in Load_An_ASC_File accepts a lone carriage
                        ' return as a line end, so each row reads back as one nine-field line.
                        r = nextRow.Cells(0).Value & vbTab
                        r = r & nextRow.Cells(1).Value & vbTab
                        r = r & nextRow.Cells(2).Value & vbTab
                        r = r & nextRow.Cells(3).Value & vbTab
                        r = r & nextRow.Cells(4).Value & vbTab
                        r = r & nextRow.Cells(5).Value & vbTab
                        r = r & nextRow.Cells(6).Value & vbTab
                        r = r & nextRow.Cells(7).Value & vbTab
                        r = r & nextRow.Cells(8).Value & vbCr
                        sw.Write(r)
                    Next
                End Using

                ' The path is kept in the status bar so cmdLoad_Click proposes this file next
                ' time.
                Me._StatusBar1_Panel2.Text = cd1Open.FileName
            End If

        Catch ex As System.Exception
            MsgBox("Error saving subsite list" & vbCrLf & ex.Message)
            Exit Sub


        End Try
        IsDirty = False

    End Sub

    ''' <summary>
    ''' Copies the current cell's text to the clipboard, both through txtclip and directly. An empty
    ''' cell copies nothing.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        If dgSubsites.CurrentCell Is Nothing = False AndAlso Convert.ToString(dgSubsites.CurrentCell.Value) <> "" Then
            Me.txtclip.Text = dgSubsites.CurrentCell.Value
            txtclip.Copy()
            Clipboard.SetText(dgSubsites.CurrentCell.Value)
        End If
    End Sub

    ''' <summary>
    ''' Pastes the clipboard text through txtclip into the current column of each selected row, then
    ''' into every selected cell. Editing the area column this way is blocked only because
    ''' dgSubsites_CellClick disables these buttons after a click in column 1.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
        Dim i As Integer = 1
        Me.txtclip.Clear()
        txtclip.Paste()

        For i = 0 To dgSubsites.SelectedRows.Count - 1
            dgSubsites.SelectedRows(i).Cells(dgSubsites.CurrentCell.ColumnIndex).Value = txtclip.Text
        Next

        For i = 0 To dgSubsites.SelectedCells.Count - 1
            dgSubsites.SelectedCells(i).Value = txtclip.Text
        Next

    End Sub

    ''' <summary>
    ''' For each row, this deletes the label block linked from the polyline's "Subsite_Labelling"
    ''' xdata and inserts the subtag.dwg block at the centre of the polyline's bounding box on layer
    ''' C-AREA-IDEN. It fills the block's first three attributes, then stores the new block's handle
    ''' back on the polyline, so running it again replaces labels instead of stacking them. A row
    ''' that fails at any step is counted and the loop moves on.
    ''' </summary>
    Private Sub cmdLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLabel.Click
        Dim i As Integer

        Dim mypoly As AcadEntity

        Dim handle As String

        Dim boxmodelSize As Object = Nothing
        Dim modelBox2 As Object = Nothing

        Dim mylist(2) As Double

        Dim mBlkAtt As Object
        Dim mBlkRef As AcadBlockReference

        doc.ObjectSnapMode = False

        'Subsite labels are placed on this layer
        Dim elayer As String
        elayer = "C-AREA-IDEN"
        Dim failedCount As Integer = 0

        Try
            ' Any error from Add is ignored; the layer name is still assigned to each inserted
            ' block below.
            doc.Layers.Add(elayer)
        Catch ex As System.Exception
        End Try

        pbar1.Value = 0
        pbar1.Maximum = dgSubsites.RowCount
        Me._StatusBar1_Panel1.Text = "Setting Subsite Blocks..."

        i = 1
        For i = 0 To dgSubsites.RowCount - 1
            handle = dgSubsites.Rows(i).Cells(8).Value

            Try

                'scan for delete subsites
                mypoly = doc.HandleToObject(handle)
                Dim xdata_SubTagging1 As Object = Nothing
                Dim model_SubTagging1 As Object = Nothing

                mypoly.GetXData("Subsite_Labelling", model_SubTagging1, xdata_SubTagging1)

                If IsNothing(xdata_SubTagging1) = False Then
                    Try
                        ' The old label may already have been erased. That failure is ignored so
                        ' the new label is still placed.
                        doc.HandleToObject(xdata_SubTagging1(1)).Delete()
                    Catch exLabel As System.Exception
                    End Try
                End If

                mypoly.GetBoundingBox(boxmodelSize, modelBox2)

                ' The insertion point is the midpoint of the bounding-box corners with Z forced to
                ' 0; for example, corners (0,0) and (40,20) give (20,10,0).
                mylist(0) = (boxmodelSize(0) + modelBox2(0)) * 0.5
                mylist(1) = (boxmodelSize(1) + modelBox2(1)) * 0.5
                mylist(2) = 0

                'Find the block file to insert
                ' Get the current database
                Dim acCurDb As Database
                acCurDb = ceDatabase.GetCurDwg()
                Dim SubtagLoc As String
                ' FindFile searches the support paths for subtag.dwg. If the block cannot be found
                ' or inserted, this row ends in the Catch and is counted as failed.
                SubtagLoc = HostApplicationServices.Current.FindFile("subtag.dwg", acCurDb, FindFileHint.Default)

                mBlkRef = doc.ModelSpace.InsertBlock(mylist, SubtagLoc, 1, 1, 1, 0)

                'Move the block to the correct layer
                mBlkRef.Layer = elayer

                'And THEN add the attributes
                'First Get the Subsite Name
                mBlkAtt = mBlkRef.GetAttributes
                ' Attributes are filled by position: 0 takes the name, and 1 and 2 take topsoil
                ' and pregrade from columns 6 and 7, formatted to two decimals, so -0.3 becomes
                ' -0.30. A non-numeric cell makes CDbl throw, and the row counts as failed.
                mBlkAtt(0).TextString = dgSubsites.Rows(i).Cells(0).Value
                mBlkAtt(1).TextString = Format(CDbl(dgSubsites.Rows(i).Cells(6).Value), "0.00")
                mBlkAtt(2).TextString = Format(CDbl(dgSubsites.Rows(i).Cells(7).Value), "0.00")

                Call mBlkRef.Update()
                'attach xdata to the subsite so we can delete the label if it moves
                Dim xcode2(1) As Short
                Dim xdata2(1) As Object

                xcode2(0) = 1001
                xdata2(0) = "Subsite_Labelling"
                xcode2(1) = 1000
                ' The label's handle is kept so the next run can find and delete this block.
                xdata2(1) = mBlkRef.Handle
                ' The label handle is stored under its own application name, so the polyline's
                ' "DirtDemon" data is left as it is.
                Call mypoly.SetXData(xcode2, xdata2)
                Call mypoly.Update()

            Catch ex As System.Exception
                failedCount += 1
            End Try

            ' The progress bar advances for failed rows too, so it always reaches RowCount.
            pbar1.Value = pbar1.Value + 1

        Next i

        Me._StatusBar1_Panel1.Text = vbNullString
        pbar1.Value = 0

        If failedCount > 0 Then
            MsgBox(CStr(failedCount) & " subsite label(s) could not be placed.", MsgBoxStyle.Exclamation, "DirtDemon 3D Message")
        Else
            MsgBox("Done Settings Subsite Labels!", MsgBoxStyle.Information, "DirtDemon 3D Message")
        End If

    End Sub

    ''' <summary>
    ''' Writes the value column of each defaults row, one line per row in row order, to
    ''' DDVDefaults.ini in the folder that holds menusettings.ini. Load_Defaults reads the values
    ''' back by line position.
    ''' </summary>
    Private Sub cmdSaveSubDefaults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveSubDefaults.Click
        Me._StatusBar1_Panel1.Text = "Defaults Saved..."
        Using sw As StreamWriter = New StreamWriter(GetDefaultSettingsPath() & "\DDVDefaults.ini")
            For Each nextRow As DataGridViewRow In dgDefault.Rows
                sw.WriteLine(String.Format("{0}",
                             nextRow.Cells(1).Value))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Checks the numeric defaults, selects polylines through Get_SubAreas, and adds one row for
    ''' each polyline not yet listed. The grid is replaced first unless append is checked. Grid
    ''' size, cut factor and fill factor start at 3, 1 and 1. Open polylines are coloured yellow and
    ''' flagged by the not-closed label.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click

        'this will check integer values to be entered
        If IsNumeric(dgDefault.Rows(0).Cells(1).Value) = False Then
            MsgBox("Default Settings : Start Count must be numeric")
            Exit Sub
        End If

        If IsNumeric(dgDefault.Rows(3).Cells(1).Value) = False Then
            MsgBox("Default Settings : Topsoil must be numeric")
            Exit Sub
        End If

        If IsNumeric(dgDefault.Rows(4).Cells(1).Value) = False Then
            MsgBox("Default Settings : Pregrade must be numeric")
            Exit Sub
        End If

        Dim mysub As AcadEntity
        Dim i As Integer
        Dim handle As String
        Dim asub As Double
        Dim aname As String
        Dim agroup As String
        Dim aGFS As Double
        Dim afactor As Double
        Dim afillfactor As Double
        Dim aTopsoil As Double
        Dim aPregrade As Double
        Dim closed As Boolean
        Dim addit As Boolean
        Dim layname As String


        ' Topsoil and Pregrade are converted to Double here, which is why they are checked as
        ' numeric above; Name and Group are used as plain text.
        aname = dgDefault.Rows(1).Cells(1).Value
        agroup = dgDefault.Rows(2).Cells(1).Value
        aTopsoil = dgDefault.Rows(3).Cells(1).Value
        aPregrade = dgDefault.Rows(4).Cells(1).Value
        aGFS = 3
        afactor = 1
        afillfactor = 1

        Dim sset As AcadSelectionSet
        layname = lstLayers.Text
        sset = Get_SubAreas(layname)

        If sset.Count = 0 Then
            Me._StatusBar1_Panel1.Text = "No Subsites Found!"
            Exit Sub
        End If

        If Me.chkAppendList.CheckState = CheckState.Unchecked Then
            dgSubsites.Rows.Clear()
            ' Only the handles are cleared, so names already generated stay reserved in
            ' SubsiteNames.
            SubsiteHandles.Clear()
        End If


        i = 0

        For i = 0 To sset.Count - 1
            mysub = sset.Item(i)
            addit = False
            ' The handle is marked as taken before its type is checked, so an entity picked twice
            ' in the same selection gets only one row.
            If Not SubsiteHandles.Contains(sset.Item(i).Handle) Then
                SubsiteHandles.Add(sset.Item(i).Handle)
                ' Lightweight and old-style polylines report their area; a 3D polyline below is
                ' given an area of 0.
                If TypeOf mysub Is AcadLWPolyline Then
                    With CType(mysub, AcadLWPolyline)
                        asub = .Area
                        handle = .Handle
                        addit = True
                        closed = .Closed
                    End With
                End If
                If TypeOf mysub Is AcadPolyline Then
                    With CType(mysub, AcadPolyline)
                        asub = .Area
                        handle = .Handle
                        addit = True
                        closed = .Closed
                    End With
                End If
                If TypeOf mysub Is Acad3DPolyline Then
                    With CType(mysub, Acad3DPolyline)
                        asub = 0
                        handle = .Handle
                        addit = True
                        closed = .Closed
                    End With
                End If
                If addit Then
                    ' With Name SUB, NextNameInt at 1 and no names taken, the first row is SUB1.
                    ' NextNameInt is then raised to 2 below, so the next row becomes SUB2.
                    Dim newName As String = CheckNameAvailability(aname)
                    dgSubsites.Rows.Add(newName, Format(asub, "0.00"), agroup,
                        Format(aGFS, "0.00"), Format(afactor, "0.00"), Format(afillfactor, "0.00"),
                        Format(aTopsoil, "0.000"), Format(aPregrade, "0.000"), handle)
                    Dim newRow As DataGridViewRow = dgSubsites.Rows(dgSubsites.Rows.Count - 1)
                    ' The handle is already listed from above, so AddHandle adds nothing; AddName
                    ' records the new name so it is not generated again.
                    AddHandle(newRow)
                    AddName(newRow)

                    If Not closed Then
                        newRow.DefaultCellStyle.BackColor = Color.Yellow
                        lblNotClosed.Visible = True
                        lblSubsitemissing.Visible = False
                    End If
                    NextNameInt += 1
                End If
            End If
        Next i
        Me._StatusBar1_Panel1.Text = "Number of Subsites = " & dgSubsites.RowCount
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Asks to save only when IsDirty is set. Yes saves through cmdSave_Click and then cancels the
    ''' close if IsDirty is still set, which happens when the dialog was cancelled or the write
    ''' failed. Cancel keeps the form open, and No closes without saving.
    ''' </summary>
    Private Sub frmSubsiteManager_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If IsDirty Then
            Dim response As Integer
            response = MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, "Save Changes")
            If response = vbYes Then
                Call Me.cmdSave_Click(sender, e)
                If IsDirty Then e.Cancel = True
            ElseIf response = vbCancel Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the COM application and active document and closes the form if either fails. It then
    ''' fills the layer list, seeds the five default rows, and loads the drawing's .asc list if that
    ''' file exists. Saved defaults are laid over the seeded rows, and NextNameInt is read from
    ''' Start Count last so it reflects any loaded value.
    ''' </summary>
    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        SubsiteHandles = New List(Of String)
        SubsiteNames = New List(Of String)

        Dim ex As System.Exception

        Try
            acad = ceApp.AcadCOMApp
        Catch ex
            MsgBox("Error Getting Autocad Session " & vbCrLf & ex.Message)
            Me.Close()
            Exit Sub
        End Try

        Try
            doc = acad.ActiveDocument
        Catch ex
            MsgBox("Error Getting Autocad Active document " & vbCrLf & ex.Message)
            Me.Close()
            Exit Sub
        End Try


        Me.Show()

        Me._StatusBar1_Panel1.Text = "Loading Layers...Please wait"
        Call Load_Layers(lstLayers)

        ' Row order is fixed because cmdSelect_Click, Load_Defaults and cmdSaveSubDefaults address
        ' these rows by index 0 to 4.
        dgDefault.Rows.Add("Start Count", "1")
        dgDefault.Rows.Add("Name", "SUB")
        dgDefault.Rows.Add("Group", "SINGLE")
        dgDefault.Rows.Add("Topsoil", "-0.300")
        dgDefault.Rows.Add("Pregrade", "-0.650")

        Dim SavedFileName = Set_defaultXLS(doc.FullName, "Subsites")
        If System.IO.File.Exists(SavedFileName) Then
            Load_An_ASC_File(SavedFileName)
        End If
        ' A freshly opened form starts clean whether or not a list file was found.
        IsDirty = False


        'If loaded, read in defaultsettings file if it exists
        Call Load_Defaults()

        Me._StatusBar1_Panel1.Text = vbNullString
        Me.Refresh()

        If IsNumeric(dgDefault.Rows(0).Cells(1).Value) Then
            NextNameInt = dgDefault.Rows(0).Cells(1).Value
        End If
    End Sub

    ''' <summary>
    ''' Reads DDVDefaults.ini line by line into the value column, by position. Lines beyond the
    ''' grid's rows are ignored, and a shorter file leaves the later defaults as they were. Each
    ''' assignment also fires dgDefault_CellValueChanged.
    ''' </summary>
    Private Sub Load_Defaults()
        Dim mydefaultsfile As String
        Dim mydefaultno As Integer
        mydefaultno = 0

        If System.IO.File.Exists(GetDefaultSettingsPath() & "\DDVDefaults.ini") Then
            Using defaultsreader = New StreamReader(GetDefaultSettingsPath() & "\DDVDefaults.ini")
                Do While Not defaultsreader.EndOfStream
                    mydefaultsfile = defaultsreader.ReadLine
                    If mydefaultno < dgDefault.RowCount Then
                        dgDefault.Rows(mydefaultno).Cells(1).Value = mydefaultsfile
                    End If
                    mydefaultno = mydefaultno + 1
                Loop
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo box with layer names, skipping names that contain "|", the form used for
    ''' layers from external references, and moves the progress bar once for each listed layer.
    ''' </summary>
    Private Sub Load_Layers(ByRef lst As ComboBox)
        ' Add layers to the list box

        Dim mlayers As AcadLayers
        Dim mlayer As AcadLayer

        mlayers = doc.Layers
        If mlayers Is Nothing Then
            MsgBox("Warning - internal error. Layers is Nothing. Please contact support")
        End If
        pbar1.Value = 0
        pbar1.Maximum = mlayers.Count

        For Each mlayer In mlayers
            If InStr(1, mlayer.Name, "|", CompareMethod.Text) = 0 Then
                Me._StatusBar1_Panel1.Text = "Loading Layers..." + mlayer.Name
                lst.Items.Add(mlayer.Name)
                pbar1.Value = pbar1.Value + 1
            End If


            ' This runs inside the loop, so the combo box ends up showing the active layer's name.
            lst.Text = doc.ActiveLayer.Name

        Next mlayer
        pbar1.Value = 0

    End Sub

    ''' <summary>
    ''' Disables copy and paste after a click in the area column, since area is read from the
    ''' drawing. When zoom is checked, it zooms to the row's polyline. Errors, such as a header
    ''' click that gives row -1, end the handler quietly.
    ''' </summary>
    Private Sub dgSubsites_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSubsites.CellClick
        Try
            Dim columnIndex As Integer = e.ColumnIndex
            If columnIndex = 1 Then
                cmdCopy.Enabled = False
                cmdPaste.Enabled = False
            Else
                cmdCopy.Enabled = True
                cmdPaste.Enabled = True
            End If

            If chkZoomTo.CheckState = CheckState.Checked Then
                Call Zoom_Subsite(dgSubsites.Rows(e.RowIndex).Cells(8).Value)
            End If

        Catch ex As System.Exception
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Zooms the view to the entity's bounding box and highlights it. A handle that does not
    ''' resolve is skipped without a message.
    ''' </summary>
    Private Sub Zoom_Subsite(ByRef handle As String)
        Dim corner1 As Object
        Dim corner2 As Object
        Dim asub As AcadEntity

        corner1 = Nothing
        corner2 = Nothing

        On Error Resume Next
        asub = doc.HandleToObject(handle)
        If Err.Number = 0 Then
            asub.GetBoundingBox(corner1, corner2)
            asub.Highlight(True)
            acad.ZoomWindow(corner1, corner2)
        End If

        Err.Clear()
        Err.Clear()
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, so FormClosing and its save prompt do not run and the
    ''' grid keeps its contents.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Opens the subsite_manager.htm topic from the help file found on the support paths; any
    ''' failure is ignored.
    ''' </summary>
    Private Sub cmdHelp_Click_1(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click

        Dim acDB As Database
        Dim strFilename As String

        acDB = ceDatabase.GetCurDwg()

        Try
            strFilename = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acDB, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, strFilename, "subsite_manager.htm")
        Catch ex As System.Exception
        End Try


    End Sub

    ''' <summary>
    ''' Bubble-sorts rows by the name column, repeating passes until a pass makes no swap;
    ''' RowIsSorted actually records that a swap happened. Cell values compare as text, so SUB10
    ''' sorts before SUB2.
    ''' </summary>
    Private Sub cmdSort_Click(sender As Object, e As System.EventArgs) Handles cmdSort.Click
        Dim RowIsSorted As Boolean = True
        Dim Rowindex As Integer
        Dim row As DataGridViewRow
        Dim cell As DataGridViewCell
        While RowIsSorted = True
            RowIsSorted = False
            For Rowindex = 0 To dgSubsites.RowCount - 2
                If dgSubsites.Rows(Rowindex).Cells(0).Value > dgSubsites.Rows(Rowindex + 1).Cells(0).Value Then
                    RowIsSorted = True
                    row = dgSubsites.Rows(Rowindex)
                    dgSubsites.Rows.Remove(row)
                    dgSubsites.Rows.Insert(Rowindex + 1, row)
                    dgSubsites.CurrentCell = cell
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' Keeps NextNameInt in step with Start Count whenever that cell is edited or set by
    ''' Load_Defaults; non-numeric values are ignored.
    ''' </summary>
    Private Sub dgDefault_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgDefault.CellValueChanged
        If e.RowIndex = 0 Then
            If IsNumeric(dgDefault.Rows(0).Cells(1).Value) Then
                NextNameInt = dgDefault.Rows(0).Cells(1).Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any edit, addition or removal of grid rows marks the list as needing a save.
    ''' </summary>
    Private Sub dgSubsites_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSubsites.CellEndEdit
        IsDirty = True
    End Sub

    Private Sub dgSubsites_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSubsites.CellValueChanged
        IsDirty = True
    End Sub

    Private Sub dgSubsites_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgSubsites.RowsAdded
        IsDirty = True
    End Sub

    Private Sub dgSubsites_RowsRemoved(sender As Object, e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgSubsites.RowsRemoved
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Save As: it always asks for a file name, even when one is already known.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        Call SaveASForm()
    End Sub

    ''' <summary>
    ''' The defaults file lives in the folder of whichever menusettings.ini FindFile locates on the
    ''' support paths.
    ''' </summary>
    Private Function GetDefaultSettingsPath() As String
        Dim acCurDb As Database
        acCurDb = ceDatabase.GetCurDwg()
        GetDefaultSettingsPath = System.IO.Path.GetDirectoryName(HostApplicationServices.Current.FindFile("menusettings.ini", acCurDb, FindFileHint.Default))
    End Function

End Class
