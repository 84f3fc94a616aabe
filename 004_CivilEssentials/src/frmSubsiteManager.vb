' Keeps a grid of subsite rows (name, area, group, grid size, cut factor, fill factor, topsoil,
' pregrade, handle) linked to polylines in the active AutoCAD drawing by entity handle. Rows come
' from a polyline selection, either by layer or by picking on screen, or from a tab-separated .asc
' file. On load, areas are refreshed from the drawing, and rows whose handle no longer resolves
' are relinked by the name stored in the polyline's xdata. Saving writes the name and handle back
' as xdata and then writes the grid to the file. SubsiteHandles and SubsiteNames mirror the grid's
' handle and name columns to block duplicates and to build unique names with NextNameInt. IsDirty
' is set by grid events, cleared after a load or save, and checked by the close prompt.
Option Compare Text
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Friend Class frmSubsiteManager
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Resolved in Form1_Load, and every drawing call on the form goes through these two fields, so
	''' the load handler must have succeeded before any button works.
	''' </summary>
	Public acad As AcadApplication
	Public doc As AcadDocument
	
	''' <summary>
	''' Grid column layout, which is also the field order of a line in the .asc file; the methods
	''' index cells with literal numbers that match these positions, e.g. Cells(8) is the handle and
	''' Cells(1) the area.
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
	''' Prompts for an on-screen pick through the managed Editor, restricted to polyline entity
	''' types. Each picked ObjectId is turned into its COM entity, and the entities are added to the
	''' given COM selection set in one call. On Esc or an empty pick the set comes back unchanged.
	''' If any conversion fails, the message is shown and nothing from this pick is added, because
	''' AddItems runs only after the loop.
	''' </summary>
	Private Function Get_SubAreas2(ByRef sset As AcadSelectionSet) As AcadSelectionSet
		
		Dim acadEditor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
		
		'setup a filter for only polylines
		Dim FilterBuilder(0 To 0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
		' DxfCode.Start filters on entity type; the comma list matches either lightweight or
		' old-style polylines.
		FilterBuilder(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "LWPOLYLINE,POLYLINE")
		Dim SSFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilterBuilder)
		
		'prompt the user to select only polylines
		Dim sOpts As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
		sOpts.MessageForAdding = "Select Subsites:"
		' Repeated picks of one polyline can reach the set; cmdSelect_Click drops them later
		' through SubsiteHandles.
		sOpts.AllowDuplicates = True
		
		Dim ss As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = acadEditor.GetSelection(sOpts, SSFilter)
		
		'If user hit Esc or enter key
		If ss.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return sset
		
		Dim index As Integer = 0
		Dim aryOfPolylines() As AcadEntity
		Dim Selectedpolylines As Autodesk.AutoCAD.EditorInput.SelectionSet
		Selectedpolylines = ss.Value
		Dim objOids() As Autodesk.AutoCAD.DatabaseServices.ObjectId = Selectedpolylines.GetObjectIds()
		Dim SELDocument As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
		Dim myT As Autodesk.AutoCAD.DatabaseServices.Transaction = SELDocument.StartTransaction
		Try
			Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId
			For Each objID In objOids
				' Opened read-only inside the transaction only to reach its ObjectId.
				Dim objEnt As Autodesk.AutoCAD.DatabaseServices.Entity = SELDocument.GetObject(objID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)
				
				' OldIdPtr gives the native object id as an integer that the COM ObjectIdToObject
				' accepts, bridging from the managed selection to the COM entity type the rest of
				' the form uses.
				Dim foundpoly As AcadEntity = CType(doc.ObjectIdToObject(objEnt.ObjectId.OldIdPtr), AcadEntity)
				
				' Grows the array by one slot per pick, so n picks end with indices 0 to n-1,
				' which is what AddItems receives.
				ReDim Preserve aryOfPolylines(index)
				aryOfPolylines(index) = foundpoly
				index += 1
			Next
			'add the selected polylines to the selection set
			sset.AddItems(aryOfPolylines)
			
		Catch ex As Exception
			MsgBox("Error - there was a problem with one of the lines that was selected for your subsites", Microsoft.VisualBasic.MsgBoxStyle.OkOnly)
		Finally
			' Runs on both the success and error paths; nothing was modified, so committing only
			' ends the read.
			myT.Commit()
			myT.Dispose()
		End Try
		
		
		
		Get_SubAreas2 = sset
		Exit Function
		
	End Function
	
	
	''' <summary>
	''' Rebuilds the document's named selection set "subsites" and fills it from every polyline on
	''' the chosen layer, or from an on-screen pick when layer selection is off. The same COM set
	''' object is returned either way.
	''' </summary>
	Private Function Get_SubAreas(ByRef layername As String) As AcadSelectionSet
		Dim ss1 As AcadSelectionSet
		Dim filter_code(1) As Short
		Dim filter_args(1) As Object
		
		Try
			' Selection set names must be unique in a document, so any earlier set is deleted
			' first; Item throws when none exists, and the empty Catch absorbs that.
			doc.SelectionSets.Item("subsites").Delete()
		Catch ex As Exception
		End Try
		ss1 = doc.SelectionSets.Add("subsites")
		
		
		If rbSelectByLayer.Checked Then
			'Set filter to Polylines on subarea layer
			filter_code(0) = 8
			filter_args(0) = layername
			filter_code(1) = 0
			filter_args(1) = "LWPOLYLINE,POLYLINE"
			
			' acSelectionSetAll scans the whole drawing with no user prompt, so only the filter
			' limits the result.
			ss1.Select(AcSelect.acSelectionSetAll, , , filter_code, filter_args)
		Else
			ss1 = Get_SubAreas2(ss1)
			
		End If
		Get_SubAreas = ss1
		
		Exit Function
		
	End Function
	
	''' <summary>
	''' Turns highlighting on or off for each listed subsite, looking up the entity from the handle
	''' column; rows whose handle does not resolve are skipped through the Err.Number check.
	''' </summary>
	Private Sub HighlightSubs(ByRef mode As Boolean)
		Dim i As Integer = 1
		Dim handle As String
		Dim obj As AcadEntity
		
		For i = 0 To dgSubsites.Rows.Count - 1
			handle = dgSubsites.Rows.Item(i).Cells.Item(8).Value
			
			On Error Resume Next
			obj = doc.HandleToObject(handle)
			If Err.Number = 0 Then
				obj.Highlight(mode)
			End If
			Err.Clear()
			Err.Clear()
			On Error GoTo 0
		Next i
	End Sub
	

	''' <summary>
	''' Finds the polyline whose xdata stores the given name and returns its current handle, or ""
	''' when none matches. It scans every polyline on every layer and reads the xdata that SaveForm
	''' writes: slot 0 the application name, slot 1 the subsite name, slot 2 the handle. The first
	''' match wins. Option Compare Text makes the name test case-insensitive, so "sub1" matches
	''' "SUB1". Load_An_ASC_File uses it to relink rows with broken handles.
	''' </summary>
	Private Function Get_SubHandle(ByRef mysubname As String) As String
		Dim ss1 As AcadSelectionSet
		Dim filter_code(0 To 1) As Short
		Dim filter_args(0 To 1) As Object
		Dim obj As AcadEntity
		Dim xdata_type_array As Object = Nothing
		Dim xdata_val_array As Object = Nothing
		Dim filter_code2(0 To 2) As Short
		Dim filter_args2(0 To 2) As Object
		Dim itemname As String
		Dim HandleOut As String
		
		filter_code(0) = 8
		' The "*" layer pattern matches every layer, so only the type filter narrows the set.
		filter_args(0) = "*"
		filter_code(1) = 0
		filter_args(1) = "LWPOLYLINE,POLYLINE"
		
		filter_code2(0) = 1001
		filter_args2(0) = "ZenteTor"
		
		On Error Resume Next
		doc.SelectionSets.Item("subsites").Delete()
		Err.Clear()
		Err.Clear()
		On Error GoTo 0
		ss1 = doc.SelectionSets.Add("subsites")
		
		ss1.Select(AcSelect.acSelectionSetAll, , , filter_code, filter_args)
		
		If ss1.Count > 0 Then
			
			For Each obj In ss1
				' Fills the two arrays only with the xdata registered under this application name;
				' Nothing means the polyline was never saved as a subsite.
				obj.GetXData("ZenteTor", xdata_type_array, xdata_val_array)
				If Not IsNothing(xdata_val_array) Then
					
					itemname = CStr(xdata_val_array(1))
					If itemname = mysubname Then
						
						HandleOut = obj.Handle
						Get_SubHandle = HandleOut
						Exit Function
						
						
					End If
				End If
				
			Next obj
			
		End If
		Get_SubHandle = ""
		
		Exit Function
		
	End Function
	
	''' <summary>
	''' Walks every polyline carrying the subsite xdata and, where the stored handle in slot 2
	''' differs from the entity's current handle, rewrites the xdata with the same name and the
	''' current handle. This puts the stored values back in step with the drawing.
	''' </summary>
	Private Sub cmdResetHandles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetHandles.Click
		Dim ss1 As AcadSelectionSet
		Dim filter_code(0 To 1) As Short
		Dim filter_args(0 To 1) As Object
		Dim obj As AcadEntity
		
		Dim xdata_type_array As Object = Nothing
		Dim xdata_val_array As Object = Nothing
		Dim filter_code2(0 To 2) As Short
		Dim filter_args2(0 To 2) As Object
		
		filter_code(0) = 8
		filter_args(0) = "*"
		filter_code(1) = 0
		filter_args(1) = "LWPOLYLINE,POLYLINE"
		
		filter_code2(0) = 1001
		filter_args2(0) = "ZenteTor"
		
		On Error Resume Next
		doc.SelectionSets.Item("subsites").Delete()
		Err.Clear()
		Err.Clear()
		On Error GoTo 0
		ss1 = doc.SelectionSets.Add("subsites")
		
		ss1.Select(AcSelect.acSelectionSetAll, , , filter_code, filter_args)
		
		If ss1.Count > 0 Then
			
			For Each obj In ss1
				obj.GetXData("ZenteTor", xdata_type_array, xdata_val_array)
				If Not IsNothing(xdata_val_array) Then
					If obj.Handle <> xdata_val_array(2) Then
						
						' Same layout as SaveForm writes: application name, then two 1000 string
						' values, name first and handle second. Setting xdata for a registered
						' application replaces that application's earlier values on the entity.
						filter_code2(1) = 1000
						filter_args2(1) = xdata_val_array(1)
						filter_code2(2) = 1000
						filter_args2(2) = obj.Handle
						obj.SetXData(filter_code2, filter_args2)
						obj.Update()
					End If
				End If
				
			Next obj
			
		End If
		
	End Sub
	
	''' <summary>
	''' Derives a list file path by dropping the last four characters (the drawing extension) and
	''' appending "-suffix.asc"; e.g. "C:\job\site.dwg" with "Subsites" gives
	''' "C:\job\site-Subsites.asc". For a path of four characters or fewer nothing is assigned, so
	''' the result is Nothing.
	''' </summary>
	Private Function Set_defaultXLS(ByRef dwgpath As String, ByRef suffix As String) As String
		Dim ln As Integer
		ln = Len(dwgpath)
		If ln > 4 Then
			Set_defaultXLS = Mid(dwgpath, 1, ln - 4) & "-" & suffix & ".asc"
		End If
	End Function
	
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		
		'remove and clean up list data containers
		dgSubsites.Rows.Clear()
		' SubsiteNames is left as is, so names from the cleared rows still count as taken in
		' CheckNameAvailability.
		SubsiteHandles.Clear()
		IsDirty = True
	End Sub
	
	''' <summary>
	''' Sets up both file dialogs the same way, so a later Save defaults to the file just loaded.
	''' The starting file name is the current list path from the status panel, or the default
	''' derived from the drawing path. Errors raised while reading the file end in the message box.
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
			
			' Status panel 2 holds the path of the current list file, set by each load and save.
			If _StatusBar1_Panel2.Text = "" Then
				cd1Open.FileName = Set_defaultXLS(doc.FullName, "Subsites")
				cd1Save.FileName = Set_defaultXLS(doc.FullName, "Subsites")
			Else
				cd1Open.FileName = _StatusBar1_Panel2.Text
				cd1Save.FileName = _StatusBar1_Panel2.Text
			End If
			
			If cd1Open.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Copying the name into the save dialog makes cmdSave_Click write back to this
                ' file without asking.
                cd1Save.FileName = cd1Open.FileName
				Load_An_ASC_File(cd1Save.FileName)
			End If
			
		Catch ex As Exception
			MsgBox("Error loading subsite list" & vbCrLf & ex.Message)
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Replaces the grid with the rows of a tab-separated file and registers each row's handle and
	''' name. It then refreshes every area from its polyline. If the handle fails, it relinks the
	''' row by the xdata name through Get_SubHandle. If that also fails, the row is coloured and the
	''' missing-subsite label is shown.
	''' </summary>
	Private Sub Load_An_ASC_File(ByVal FileName As String)
		
		
		Dim i As Integer = 1
		Dim handle As String
		Dim name As String
		Dim area As Double
		
		Dim oline() As String = Nothing
		
		' SubsiteNames is not cleared, so names from a previously shown list stay reserved for
		' naming new rows.
		dgSubsites.Rows.Clear()
		SubsiteHandles.Clear()
		
		Using sr As New System.IO.StreamReader(FileName)
			Dim line As String
			' SaveForm ends each line with a lone CR; StreamReader.ReadLine also treats a lone CR
			' as a line end, so saved files read back one row per line.
			While Not sr.EndOfStream
				line = sr.ReadLine()
				oline = line.Split(vbTab)
				' A valid line has exactly nine fields (UBound 8), e.g.
				' "SUB1<tab>125.40<tab>SINGLE<tab>3.00<tab>1.00<tab>1.00<tab>-0.300<tab>-0.650<tab><handle>";
				' any other count is reported and the line is skipped.
				If UBound(oline) <> 8 Then
					MsgBox("Invalid Line in File")
				Else
					dgSubsites.Rows.Add(New String() {oline(0), oline(1), oline(2), oline(3), oline(4), oline(5), oline(6), oline(7), oline(8)})
					Dim dgv As DataGridViewRow = dgSubsites.Rows.Item(dgSubsites.Rows.Count - 1)
					AddHandle(dgv)
					AddName(dgv)
				End If
				
			End While
		End Using
		
		cd1Open.FileName = FileName
		
		_StatusBar1_Panel2.Text = cd1Open.FileName
		
		cd1Save.FileName = cd1Open.FileName
		
		' Update subsite areas in list from their polylines
		
		For i = 0 To dgSubsites.RowCount - 1
			name = dgSubsites.Rows.Item(i).Cells.Item(0).Value
			handle = dgSubsites.Rows.Item(i).Cells.Item(8).Value
			
			Try
				
				' HandleToObject throws for an unknown or erased handle, which sends control to
				' the relink attempt below; areas are rounded to one decimal here, while new rows
				' from cmdSelect_Click use two.
				area = (doc.HandleToObject(handle)).Area
				dgSubsites.Rows.Item(i).Cells.Item(1).Value = Math.Round(area, 1)
			Catch ex As Exception
				
				'Try to repair the link
				
				handle = Get_SubHandle(name)
				If handle <> "" Then
					' Writes the relinked handle into the row so the next save stores it in the
					' file and the xdata.
					dgSubsites.Rows.Item(i).Cells.Item(8).Value = handle
					area = (doc.HandleToObject(handle)).Area
					dgSubsites.Rows.Item(i).Cells.Item(1).Value = Math.Round(area, 1)
				Else
					Dim style As DataGridViewCellStyle
					
					style = dgSubsites.Rows.Item(i).DefaultCellStyle
					style.BackColor = Color.Aquamarine
					dgSubsites.Rows.Item(i).DefaultCellStyle.ApplyStyle(style)
					' This overrides the Aquamarine set just above, so unresolved rows end up
					' blue.
					dgSubsites.Rows.Item(i).DefaultCellStyle.BackColor = Color.Blue
					lblSubsitemissing.Visible() = True
					lblNotClosed.Visible() = False
					
				End If
				
			End Try
			
			
			
		Next i
		' Adding rows fired RowsAdded and CellValueChanged, which set IsDirty, so the freshly
		' loaded list is marked unchanged again here.
		IsDirty = False
	End Sub
	
	''' <summary>
	''' Makes sure the "L80" text style exists and sets its font and sizes. It then adds a table
	''' style under keyname to the drawing's table style dictionary, using that text style and fixed
	''' alignments for the title, header and data rows. An error from adding the text style is
	''' ignored.
	''' </summary>
	Private Sub CreateTableStyle(ByRef keyname As String, ByRef desc As String)
		Dim dbObjName As String
		Dim dic As AcadDictionary
		Dim ObjDict As AcadDictionaries
		Dim TableStyle As AcadTableStyle
		Dim tstyles As AcadTextStyles
		Dim tstyle As AcadTextStyle
		
		
		On Error Resume Next
		tstyles = doc.TextStyles
		tstyles.Add("L80")
		If Err.Number <> 0 Then
			Err.Clear()
			Err.Clear()
		End If
		
		On Error GoTo 0
		' Error trapping is back on here, so Item throws if the style could not be created above.
		tstyle = tstyles.Item("L80")
		tstyle.fontFile = "simplex.shx"
		tstyle.Height = 1.0#
		tstyle.Width = 1.0#
		
		
		ObjDict = doc.Database.Dictionaries
		dic = ObjDict.Item("acad_tablestyle")
		dbObjName = "AcDbTableStyle"
		TableStyle = dic.AddObject(keyname, dbObjName)
		TableStyle.Name = keyname
		TableStyle.Description = desc
		TableStyle.FlowDirection = AcTableDirection.acTableTopToBottom
		TableStyle.VertCellMargin = 1.0#
		TableStyle.HorzCellMargin = 1.0#
		TableStyle.BitFlags = &H1S
		
		TableStyle.SetTextStyle(AcRowType.acTitleRow, "L80")
		TableStyle.SetTextStyle(AcRowType.acHeaderRow, "L80")
		TableStyle.SetTextStyle(AcRowType.acDataRow, "L80")
		TableStyle.SetAlignment(AcRowType.acTitleRow, Autodesk.AutoCAD.Interop.Common.AcCellAlignment.acTopLeft)
		TableStyle.SetAlignment(AcRowType.acHeaderRow, Autodesk.AutoCAD.Interop.Common.AcCellAlignment.acMiddleCenter)
		TableStyle.SetAlignment(AcRowType.acDataRow, Autodesk.AutoCAD.Interop.Common.AcCellAlignment.acMiddleCenter)
		
	End Sub
	
	''' <summary>
	''' Moves the current row one place down by removing it and reinserting the same row object. The
	''' guard stops at the last row or when no row is current. The remove and insert fire
	''' RowsRemoved and RowsAdded, which mark the list dirty.
	''' </summary>
	Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
		Dim curr_index As Integer
		Dim row_to_move As DataGridViewRow
		Dim celltolose As DataGridViewCell
		If dgSubsites.CurrentRow IsNot Nothing AndAlso dgSubsites.CurrentRow.Index < (dgSubsites.RowCount() - 1) Then
			curr_index = dgSubsites.CurrentRow.Index
			row_to_move = dgSubsites.CurrentRow
			celltolose = dgSubsites.CurrentCell
			dgSubsites.Rows.Remove(row_to_move)
			dgSubsites.Rows.Insert(curr_index + 1, row_to_move)
			' The saved cell belongs to the moved row, so the current cell follows the row to its
			' new index.
			dgSubsites.CurrentCell = celltolose
			
		End If
	End Sub
	
	''' <summary>
	''' Mirror of cmdMoveDown_Click: the guard stops at row 0, and the row is reinserted one index
	''' earlier.
	''' </summary>
	Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
		Dim curr_index As Integer
		Dim row_to_move As DataGridViewRow
		Dim celltolose As DataGridViewCell
		If dgSubsites.CurrentRow IsNot Nothing AndAlso dgSubsites.CurrentRow.Index > 0 Then
			curr_index = dgSubsites.CurrentRow.Index
			row_to_move = dgSubsites.CurrentRow
			celltolose = dgSubsites.CurrentCell
			dgSubsites.Rows.Remove(row_to_move)
			dgSubsites.Rows.Insert(curr_index - 1, row_to_move)
			dgSubsites.CurrentCell = celltolose
			
		End If
	End Sub
	
	''' <summary>
	''' Removes the selected rows, or the current row when none is selected, from the grid and from
	''' both tracking lists. The loop counts down because SelectedRows shrinks as rows leave the
	''' grid; with three selected, i runs 2, 1, 0 and each index stays valid.
	''' </summary>
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		
		If dgSubsites.RowCount() < 1 Then Exit Sub
		If dgSubsites.SelectedRows.Count > 0 Then
			Dim i As Int16
			Dim dgvSelectedRowToRemove As DataGridViewRow
			For i = dgSubsites.SelectedRows.Count - 1 To 0 Step -1
				dgvSelectedRowToRemove = dgSubsites.SelectedRows(i)
				RemoveHandle(dgvSelectedRowToRemove)
				RemoveName(dgvSelectedRowToRemove)
				dgSubsites.Rows.Remove(dgvSelectedRowToRemove)
			Next
		Else
			Dim dgvRowToRemove As DataGridViewRow
			dgvRowToRemove = dgSubsites.CurrentRow
			RemoveHandle(dgvRowToRemove)
			RemoveName(dgvRowToRemove)
			dgSubsites.Rows.Remove(dgvRowToRemove)
		End If
		
		IsDirty = True
	End Sub
	''' <summary>
	''' Handles are unique in SubsiteHandles because AddHandle checks first, so removing one
	''' occurrence is enough.
	''' </summary>
	Private Sub RemoveHandle(dgvToRemove As DataGridViewRow)
		Dim mysubhandle As String = dgvToRemove.Cells.Item(8).Value
		If SubsiteHandles.Contains(mysubhandle) Then
			SubsiteHandles.Remove(mysubhandle)
		End If
	End Sub
	Private Sub AddHandle(dgvToAdd As DataGridViewRow)
		Dim mysubhandle As String = dgvToAdd.Cells.Item(8).Value
		If Not SubsiteHandles.Contains(mysubhandle) Then
			SubsiteHandles.Add(mysubhandle)
		End If
	End Sub
	''' <summary>
	''' SubsiteNames holds the names in use for CheckNameAvailability; NextNameInt is the next
	''' numeric suffix, seeded from the Start Count default and advanced after each new row.
	''' </summary>
	Public SubsiteNames As List(Of String)
	Public NextNameInt As Integer
	''' <summary>
	''' Appends NextNameInt to the base name and keeps incrementing until the result is not in
	''' SubsiteNames. With base "SUB", NextNameInt 1 and SUB1 and SUB2 taken, it tries SUB1, then
	''' SUB2, and returns SUB3, leaving NextNameInt at 3. List.Contains compares ordinally, so
	''' "sub3" would not block "SUB3".
	''' </summary>
	Private Function CheckNameAvailability(proposedName As String) As String
		'check to see if names exist
		If Not SubsiteNames.Contains(proposedName & NextNameInt) Then
			Return (proposedName & NextNameInt)
		Else
			NextNameInt += 1
			Return CheckNameAvailability(proposedName)
		End If
	End Function
	
	
	''' <summary>
	''' Handles of polylines already in the grid; cmdSelect_Click checks it so one polyline never
	''' gets two rows.
	''' </summary>
	Public SubsiteHandles As List(Of String)
	
	Private Sub AddName(name As String)
		If Not SubsiteNames.Contains(name) Then
			SubsiteNames.Add(name)
		End If
	End Sub
	Private Sub AddName(dgvToAdd As DataGridViewRow)
		Dim mysubname As String = dgvToAdd.Cells.Item(0).Value
		If Not SubsiteNames.Contains(mysubname) Then
			SubsiteNames.Add(mysubname)
		End If
	End Sub
	Private Sub RemoveName(dgvToRemove As DataGridViewRow)
		Dim mysubname As String = dgvToRemove.Cells.Item(0).Value
		If SubsiteNames.Contains(mysubname) Then
			SubsiteNames.Remove(mysubname)
		End If
	End Sub
	''' <summary>
	''' Saves straight to the known file when there is one; otherwise it asks for a file first.
	''' </summary>
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		If cd1Save.FileName <> "" Then
			SaveForm()
			Exit Sub
		End If
		SaveASForm()
	End Sub
	
	''' <summary>
	''' Always proposes the default file name derived from the drawing rather than the last used
	''' file. Cancelling the dialog skips SaveForm and leaves IsDirty set, which keeps the form open
	''' in FormClosing.
	''' </summary>
	Private Sub SaveASForm()
		'prompt user for file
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
		
		If cd1Save.ShowDialog() = Windows.Forms.DialogResult.OK Then
			SaveForm()
		End If
	End Sub
	''' <summary>
	''' Saves in two stages. First each row's name and handle are written as xdata on its polyline;
	''' rows whose handle does not resolve are passed over silently. Then every row goes to the .asc
	''' file as nine tab-separated fields ending in CR, the layout Load_An_ASC_File expects. IsDirty
	''' is cleared only when the write does not throw; an empty file name skips the write but still
	''' clears it.
	''' </summary>
	Private Sub SaveForm()
		Dim i As Integer
		Dim name As String
		Dim handle As String
		' The arrays are reused for every row; only slots 1 and 2 change per row.
		Dim xdatatype(0 To 2) As Short
		Dim xdataval(0 To 2) As Object
		
		xdatatype(0) = 1001
		xdataval(0) = "ZenteTor"
		
		'update xdata on save
		For i = 0 To dgSubsites.RowCount - 1
			name = dgSubsites.Rows.Item(i).Cells.Item(0).Value
			handle = dgSubsites.Rows.Item(i).Cells.Item(8).Value
			
			xdatatype(1) = 1000
			xdataval(1) = name
			
			xdatatype(2) = 1000
			xdataval(2) = handle
			
			Try
				CType(doc.HandleToObject(handle), AcadEntity).SetXData(xdatatype, xdataval)
			Catch ex As Exception
				
			End Try
		Next i
		
		'ASC export
		Dim line As String
		Try
			cd1Open.FileName = cd1Save.FileName
			If cd1Open.FileName <> "" Then
				Using sw As New System.IO.StreamWriter(cd1Save.FileName)
					For Each row As DataGridViewRow In dgSubsites.Rows
						line = row.Cells(0).Value & vbTab
						line &= row.Cells(1).Value & vbTab
						line &= row.Cells(2).Value & vbTab
						line &= row.Cells(3).Value & vbTab
						line &= row.Cells(4).Value & vbTab
						line &= row.Cells(5).Value & vbTab
						line &= row.Cells(6).Value & vbTab
						line &= row.Cells(7).Value & vbTab
						line &= row.Cells(8).Value & vbCr
						sw.Write(line)
					Next
				End Using
				_StatusBar1_Panel2.Text = cd1Open.FileName ''Set file name in status box
			End If
		Catch ex As Exception
			MsgBox("Error saving subsite list" & vbCrLf & ex.Message)
			Exit Sub
		End Try
		IsDirty = False
	End Sub
	
	''' <summary>
	''' Copies the current cell's text both through the hidden text box and straight to the
	''' clipboard; empty cells are ignored.
	''' </summary>
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		If Not dgSubsites.CurrentCell Is Nothing AndAlso Convert.ToString(dgSubsites.CurrentCell.Value) <> "" Then
			txtclip.Text = dgSubsites.CurrentCell.Value
			txtclip.Copy()
			My.Computer.Clipboard.SetText(dgSubsites.CurrentCell.Value)
		End If
		
	End Sub
	
	''' <summary>
	''' Pastes the clipboard into the hidden text box and writes that text in two passes. The first
	''' sets the current cell's column in each selected row. The second sets each selected cell.
	''' </summary>
	Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
		Dim i As Integer = 1
		txtclip.Clear()
		txtclip.Paste()
		For i = 0 To dgSubsites.SelectedRows.Count - 1
			dgSubsites.SelectedRows.Item(i).Cells.Item(dgSubsites.CurrentCell.ColumnIndex).Value = txtclip.Text
		Next i
		For i = 0 To dgSubsites.SelectedCells.Count - 1
			dgSubsites.SelectedCells.Item(i).Value = txtclip.Text
		Next i
	End Sub
	
	''' <summary>
	''' For each row, places a label block at the centre of the polyline's bounding box. Any earlier
	''' label found through the polyline's labelling xdata is deleted first. The block's attributes
	''' are filled with the name, topsoil and pregrade. The new block's handle is stored back in
	''' that xdata, so running again replaces labels instead of stacking them. Rows that throw are
	''' counted and reported at the end.
	''' </summary>
	Private Sub cmdLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLabel.Click
		Dim obj As AcadEntity = Nothing
		Dim pt1 As Object = Nothing
		Dim pt2 As Object = Nothing
		Dim pt(0 To 2) As Double
		
		Dim i As Integer
		Dim handle As String
		Dim block As AcadBlockReference
		Dim atts As Object
		
		Dim layername As String = "C-AREA-IDEN"
		Dim failedCount As Integer = 0
		doc.ObjectSnapMode = False
		
		Try
			' Any error from adding the label layer is ignored, and the insert below goes ahead.
			doc.Layers.Add(layername)
		Catch ex As Exception
		End Try
		
		pbar1.Value = 0
		pbar1.Maximum = dgSubsites.RowCount
		
		_StatusBar1_Panel1.Text = "Setting Subsite Blocks..."
		
		For i = 0 To dgSubsites.RowCount - 1
			
			handle = dgSubsites.Rows.Item(i).Cells.Item(8).Value
			Try
				obj = doc.HandleToObject(handle)
				Dim xdata_type_array As Object = Nothing
				Dim xdata_val_array As Object = Nothing
				' Labelling xdata lives under its own application name, apart from the subsite
				' xdata, so reading or setting it leaves the name and handle untouched.
				obj.GetXData("Subsite_Labelling", xdata_type_array, xdata_val_array)
				If Not IsNothing(xdata_val_array) Then
					Try
						CType(doc.HandleToObject(CStr(xdata_val_array(1))), AcadEntity).Delete()
					Catch exLabel As Exception
					End Try
				End If
				
				obj.GetBoundingBox(pt1, pt2)
				' Centre of the bounding box in plan: corners (10,20) and (30,60) give (20,40),
				' with Z forced to 0.
				pt(0) = (pt1(0) + pt2(0)) * 0.5
				pt(1) = (pt1(1) + pt2(1)) * 0.5
				pt(2) = 0
				
				
				' FindFile searches the support paths for the label drawing; if it throws, this
				' row counts as failed.
				Dim BlockPath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("subtag.dwg", ceDatabase.GetCurDwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
				block = doc.ModelSpace.InsertBlock(pt, BlockPath, 1.0#, 1.0#, 1.0#, 0.0#)
				
				block.Layer = layername
				
				atts = block.GetAttributes
				
				atts(0).TextString = dgSubsites.Rows.Item(i).Cells.Item(0).Value
				' Topsoil and pregrade cells are converted and shown to two decimals, e.g.
				' "-0.300" becomes "-0.30"; a non-numeric cell throws and the row counts as
				' failed.
				atts(1).TextString = Format(CDbl(dgSubsites.Rows.Item(i).Cells.Item(6).Value), "0.00")
				atts(2).TextString = Format(CDbl(dgSubsites.Rows.Item(i).Cells.Item(7).Value), "0.00")
				block.Update()
				'Store label block handle as xdata in subsite polyline
				Dim filter_code(1) As Short
				Dim filter_args(1) As Object
				filter_code(0) = 1001
				filter_args(0) = "Subsite_Labelling"
				filter_code(1) = 1000
				filter_args(1) = block.Handle
				obj.SetXData(filter_code, filter_args)
				
				obj.Update()
				
			Catch ex As Exception
				failedCount += 1
			End Try
			
			' Advances once per row whether it succeeded or not, so the bar reaches RowCount.
			pbar1.Value = pbar1.Value + 1
		Next i
		
		_StatusBar1_Panel1.Text = ""
		
		pbar1.Value = 0
		
		If failedCount > 0 Then
			MsgBox(CStr(failedCount) & " subsite label(s) could not be placed.", vbExclamation, "ZenteTor 3D Message")
		Else
			MsgBox("Done Settings Subsite Labels!", vbInformation, "ZenteTor 3D Message")
		End If
	End Sub
	
	''' <summary>
	''' Writes the value column of the defaults grid, one line per row in row order; Load_Defaults
	''' puts them back by line position, so row order must stay the same.
	''' </summary>
	Private Sub cmdSaveSubDefaults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveSubDefaults.Click
		_StatusBar1_Panel1.Text = "Defaults Saved..."
		Using sw As New System.IO.StreamWriter(GetDefaultSettingsPath() & "\DDVDefaults.ini")
			For Each row As DataGridViewRow In dgDefault.Rows
				sw.WriteLine(String.Format("{0}", row.Cells(1).Value))
			Next row
		End Using
	End Sub
	
	''' <summary>
	''' Checks the numeric defaults, gathers polylines, and clears the grid unless appending is on.
	''' Each polyline not already listed becomes a new row with a unique generated name, its area,
	''' the defaults, fixed grid size 3 and factors 1, and its handle. 3D polylines get area 0. Open
	''' polylines are shaded yellow and the not-closed label is shown.
	''' </summary>
	Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
		If Not IsNumeric(dgDefault.Rows.Item(0).Cells.Item(1).Value) Then
			MsgBox("Default Settings : Start Count must be numeric")
			Exit Sub
		End If
		If Not IsNumeric(dgDefault.Rows.Item(3).Cells.Item(1).Value) Then
			MsgBox("Default Settings : Topsoil must be numeric")
			Exit Sub
		End If
		If Not IsNumeric(dgDefault.Rows.Item(4).Cells.Item(1).Value) Then
			MsgBox("Default Settings : Pregrade must be numeric")
			Exit Sub
		End If
		
		Dim SubAreaSelectionSet As AcadSelectionSet
		Dim myobj As AcadEntity
		Dim i As Integer
		Dim done As Boolean
		Dim lwp As AcadLWPolyline
		Dim pl As AcadPolyline
		Dim smpl As Acad3DPolyline
		
		Dim closed As Boolean
		
		Dim name As String = dgDefault.Rows.Item(1).Cells.Item(1).Value
		Dim area As Double
		Dim group As String = dgDefault.Rows.Item(2).Cells.Item(1).Value
		Dim grid_size As Double = 3
		Dim cut_factor As Double = 1
		Dim fill_factor As Double = 1
		' These cells hold strings; the conversion to Double relies on the IsNumeric checks at the
		' top.
		Dim topsoil As Double = dgDefault.Rows.Item(3).Cells.Item(1).Value
		Dim pregrade As Double = dgDefault.Rows.Item(4).Cells.Item(1).Value
		
		Dim handle As String
		Dim oline As String
		
		
		Dim layername As String = lstLayers.Text
		
		SubAreaSelectionSet = Get_SubAreas(layername)
		
		If SubAreaSelectionSet.Count = 0 Then
			_StatusBar1_Panel1.Text = "No Subsites Found!"
			Exit Sub
		ElseIf chkAppendList.CheckState = 0 Then
			dgSubsites.Rows.Clear()
			SubsiteHandles.Clear()
			
		End If
		
		For i = 0 To SubAreaSelectionSet.Count - 1
			myobj = SubAreaSelectionSet.Item(i)
			
			done = False
			' The handle is registered before the type test, which also drops repeated picks
			' coming from Get_SubAreas2.
			If Not SubsiteHandles.Contains(SubAreaSelectionSet.Item(i).Handle) Then
				SubsiteHandles.Add(SubAreaSelectionSet.Item(i).Handle)
				If TypeOf (myobj) Is AcadLWPolyline Then
					lwp = myobj
					area = lwp.Area
					handle = lwp.Handle
					done = True
					closed = lwp.Closed
				End If
				If TypeOf (myobj) Is AcadPolyline Then
					pl = myobj
					area = pl.Area
					handle = pl.Handle
					done = True
					closed = pl.Closed
				End If
				If TypeOf (myobj) Is Acad3DPolyline Then
					
					smpl = myobj
					' 3D polylines contribute no area.
					area = 0.0#
					handle = smpl.Handle
					done = True
					closed = smpl.Closed
					
				End If
				
				
				If done Then
					Dim subname As String = CheckNameAvailability(name)
					oline = subname & vbTab & Format(area, "0.00") & vbTab & group & vbTab
					oline &= Format(grid_size, "0.00") & vbTab & Format(cut_factor, "0.00") & vbTab & Format(fill_factor, "0.00") & vbTab
					oline &= Format(topsoil, "0.000") & vbTab & Format(pregrade, "0.000") & vbTab & handle
					'add line to datagrid
					dgSubsites.Rows.Add(New String() {subname, Format(area, "0.00"), group, Format(grid_size, "0.00"), Format(cut_factor, "0.00"), Format(fill_factor, "0.00"), Format(topsoil, "0.000"), Format(pregrade, "0.000"), handle})
					
					Dim dgv As DataGridViewRow = dgSubsites.Rows.Item(dgSubsites.Rows.Count - 1)
					AddHandle(dgv)
					' Registers the generated name so CheckNameAvailability skips it for the next
					' row.
					AddName(dgv)
					If closed = False Then
						dgv.DefaultCellStyle.BackColor = Color.Yellow
						lblNotClosed.Visible() = True
						lblSubsitemissing.Visible() = False
					End If
					' Moves past the suffix just used; with SUB3 just taken, the next row starts
					' trying at SUB4.
					NextNameInt += 1
				End If
				
			End If
		Next i
		_StatusBar1_Panel1.Text = "Number of Subsites = " & dgSubsites.RowCount
		IsDirty = True
		
	End Sub
	
	Private Sub frmSubsiteManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		If IsDirty Then
			' Yes saves as Save does (Save As when there is no file yet) and keeps the form open if
			' nothing was saved, Cancel keeps the form open, and No closes without saving.
			Dim answer As Integer = MsgBox("Save Changes?", vbYesNoCancel, "Save Changes")
			If answer = vbYes Then
				' SaveForm is the only step on the save path that clears IsDirty, so a cancelled
				' dialog or failed write leaves it set.
				cmdSave_Click(sender, e)
				If IsDirty Then e.Cancel = True
			ElseIf answer = vbCancel Then
				e.Cancel = True
			End If
		End If
	End Sub
	
	
	
	
	''' <summary>
	''' Creates the tracking lists before anything can add rows, resolves the COM application and
	''' active document (closing the form if either fails), and lists the layers. It then adds the
	''' built-in defaults and auto-loads the list file next to the drawing if one exists. After that
	''' it applies the saved defaults over the built-ins and finally seeds NextNameInt from Start
	''' Count, so a saved count wins.
	''' </summary>
	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		SubsiteHandles = New List(Of String)
		SubsiteNames = New List(Of String)
		
		Try
			acad = CType(ceApp.AcadCOMApp, AcadApplication)
		Catch ex As Exception
			MsgBox("Error Getting Autocad Session " & vbCrLf & ex.Message)
			Me.Close()
			Exit Sub
		End Try
		Try
			doc = acad.ActiveDocument
		Catch ex As Exception
			MsgBox("Error Getting Autocad Active document " & vbCrLf & ex.Message)
			Me.Close()
			Exit Sub
		End Try
		
		' Showing the form before the layer scan lets the status text and progress bar updates
		' appear while it runs.
		MyBase.Show()
		
		_StatusBar1_Panel1.Text = "Loading Layers...Please wait"
		
		Load_Layers(lstLayers)
		
		' Row positions matter: row 0 Start Count, 1 Name, 2 Group, 3 Topsoil, 4 Pregrade, as read
		' by cmdSelect_Click and by line number in Load_Defaults.
		dgDefault.Rows.Add({"Start Count", "1"})
		dgDefault.Rows.Add({"Name", "SUB"})
		dgDefault.Rows.Add({"Group", "SINGLE"})
		dgDefault.Rows.Add({"Topsoil", "-0.300"})
		dgDefault.Rows.Add({"Pregrade", "-0.650"})
		Dim defaultFilePath As String = Set_defaultXLS(doc.FullName, "Subsites")
		If IO.File.Exists(defaultFilePath) Then
			Load_An_ASC_File(defaultFilePath)
		End If
		IsDirty = False
		Load_Defaults()
		_StatusBar1_Panel1.Text = ""
		
		Me.Refresh()
		
		'change default naming value to start count value
		If IsNumeric(dgDefault.Rows.Item(0).Cells.Item(1).Value) Then
			NextNameInt = dgDefault.Rows.Item(0).Cells.Item(1).Value
		End If
	End Sub
	
	
	''' <summary>
	''' Copies line n of the defaults file into the value cell of row n; extra lines are ignored,
	''' and a missing file leaves the built-in values.
	''' </summary>
	Private Sub Load_Defaults()
		Dim rline As Integer = 0
		Dim line As String
		
		If System.IO.File.Exists(GetDefaultSettingsPath() & "\DDVDefaults.ini") Then
			Using sr As New System.IO.StreamReader(GetDefaultSettingsPath() & "\DDVDefaults.ini")
				While Not sr.EndOfStream
					line = sr.ReadLine
					If rline < dgDefault.RowCount Then
						dgDefault.Rows.Item(rline).Cells.Item(1).Value = line
					End If
					rline += 1
				End While
			End Using
		End If
	End Sub
	
	''' <summary>
	''' Fills the combo box with every layer name that has no "|", which leaves out
	''' external-reference layers named in "xref|layer" form, and sets the text to the active layer.
	''' The progress bar counts only the layers that were added.
	''' </summary>
	Private Sub Load_Layers(ByRef lst As System.Windows.Forms.ComboBox)
		Dim cnt As AcadLayers
		
		Dim objLayer As AcadLayer
		cnt = doc.Layers
		If cnt Is Nothing Then MsgBox("Warning - internal error. Layers is Nothing. Please contact support")
		
		pbar1.Value = 0
		pbar1.Maximum = cnt.Count
		
		For Each objLayer In cnt
			If InStr(1, objLayer.Name, "|", vbTextCompare) = 0 Then
				_StatusBar1_Panel1.Text = "Loading Layers..." & objLayer.Name
				lst.Items.Add(objLayer.Name)
				pbar1.Value = pbar1.Value + 1
			End If
			lst.Text = doc.ActiveLayer.Name
		Next
		pbar1.Value = 0
		
	End Sub
	
	''' <summary>
	''' Disables copy and paste while the area column is clicked and zooms to the row's polyline
	''' when zooming is on. A header click has RowIndex -1, which makes Rows.Item throw; the empty
	''' Catch ends the handler.
	''' </summary>
	Private Sub dgSubsites_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSubsites.CellClick
		'if you want the row to be highlighted in Autocad
		Try
			Select Case e.ColumnIndex
				Case Is = 1
					'don't let the area be edited and pasted;
					'the area comes from the object
					cmdCopy.Enabled = False
					cmdPaste.Enabled = False
				Case Else
					cmdCopy.Enabled = True
					cmdPaste.Enabled = True
			End Select
			
			If chkZoomTo.CheckState = CheckState.Checked Then
				With dgSubsites.Rows.Item(e.RowIndex).Cells.Item(8)
					Zoom_Subsite(.Value)
				End With
			End If
			
		Catch ex As Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Zooms the view to the polyline's bounding box and highlights it; a handle that does not
	''' resolve is ignored through the Err.Number check, and the highlight stays on after the zoom.
	''' </summary>
	Private Sub Zoom_Subsite(ByRef handle_Renamed As String)
		Dim obj As AcadEntity
		Dim pt1 As Object = Nothing
		Dim pt2 As Object = Nothing
		On Error Resume Next
		obj = doc.HandleToObject(handle_Renamed)
		If Err.Number = 0 Then
			obj.GetBoundingBox(pt1, pt2)
			obj.Highlight(True)
			acad.ZoomWindow(pt1, pt2)
		End If
		Err.Clear()
		Err.Clear()
		On Error GoTo 0
	End Sub
	
	
	
	Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
		' Hide does not raise FormClosing, so no save prompt appears and the grid keeps its
		' contents.
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Opens the help topic from the help file found on the support paths; any failure is
	''' swallowed.
	''' </summary>
	Private Sub cmdHelp_Click_1(sender As Object, e As EventArgs) Handles cmdHelp.Click
		Dim curdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
		Try
			' Get the full path to the CHM file
			Dim value As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
			System.Windows.Forms.Help.ShowHelp(cmdHelp, value, "subsite_manager.htm")
		Catch ex As Exception
			' Handle exceptions that may occur when trying to show help
		End Try
		
	End Sub
	
	''' <summary>
	''' Bubble sort on the name column that repeats passes until one makes no swap. Each swap moves
	''' row i one place down by removing and reinserting it. Option Compare Text makes the
	''' comparison case-insensitive and purely textual, so "SUB10" sorts before "SUB2" because '1'
	''' comes before '2'. celltolose is never set, so the current cell is cleared on each swap.
	''' </summary>
	Private Sub cmdSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSort.Click
		
		Dim bubbled As Boolean = True
		Dim i As Integer
		Dim row_to_move As DataGridViewRow
		Dim celltolose As DataGridViewCell
		While bubbled
			bubbled = False
			For i = 0 To dgSubsites.RowCount - 2
				If dgSubsites.Rows.Item(i).Cells.Item(0).Value > dgSubsites.Rows.Item(i + 1).Cells.Item(0).Value Then
					bubbled = True
					row_to_move = dgSubsites.Rows.Item(i)
					dgSubsites.Rows.Remove(row_to_move)
					dgSubsites.Rows.Insert(i + 1, row_to_move)
					dgSubsites.CurrentCell = celltolose
				End If
			Next i
		End While
	End Sub
	
	''' <summary>
	''' Keeps NextNameInt in step with the Start Count row, including values written by
	''' Load_Defaults during form load.
	''' </summary>
	Private Sub dgDefault_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgDefault.CellValueChanged
		'change NextNameInt when the default start count changes
		If e.RowIndex = 0 Then
			If IsNumeric(dgDefault.Rows.Item(0).Cells.Item(1).Value) Then
				NextNameInt = dgDefault.Rows.Item(0).Cells.Item(1).Value
			End If
		End If
	End Sub
	
	
	
	''' <summary>
	''' This and the three handlers below mark the list unsaved on any edit, value change, row add
	''' or row remove; changes made in code trigger them too, which is why the loaders reset IsDirty
	''' afterwards.
	''' </summary>
	Private Sub dgSubsites_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgSubsites.CellEndEdit
		IsDirty = True
	End Sub
	
	Private Sub dgSubsites_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgSubsites.CellValueChanged
		IsDirty = True
	End Sub
	
	Private Sub dgSubsites_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgSubsites.RowsAdded
		IsDirty = True
	End Sub
	
	Private Sub dgSubsites_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgSubsites.RowsRemoved
		IsDirty = True
	End Sub
	
	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		SaveASForm()
	End Sub
	''' <summary>
	''' True when the grid may differ from the last file loaded or saved; read by FormClosing.
	''' </summary>
	Private IsDirty As Boolean
	
	''' <summary>
	''' Returns the folder holding the settings file found on the support paths; the defaults file
	''' is read from and written to that folder.
	''' </summary>
	Private Function GetDefaultSettingsPath() As String
		Dim curdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
		Return IO.Path.GetDirectoryName(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("menusettings.ini", curdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default))
	End Function
	
End Class
