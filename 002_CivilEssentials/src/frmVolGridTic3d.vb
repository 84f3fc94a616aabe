' A Windows Forms dialog, run inside AutoCAD Civil 3D, collects settings and hands them back to
' its caller as a ResultBuffer. The settings cover two surfaces, grid and depth values, report and
' table outputs, and a per-parcel list. Load fills the site, surface and style lists from the
' active Civil 3D document and restores the control values last saved in the drawing. It then
' reads a settings file whose path comes from qGL_Data or from the restored label. A .csv or .in
' settings file holds a site name on its first line and one parcel row on each following line,
' which fills the parcel grid; an .ASC file switches the form into a mode without the parcel grid
' or Save As. OK rebuilds qGL_RetVal through ReturnList, which also rewrites the settings file
' outside .ASC mode, then saves the control values back to the drawing and closes.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput

Public Class frmVolGridTic3d
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The result read by the caller after the form closes. Only cmdOK_Click replaces it, so
    ''' closing by Cancel or the window's close box leaves the single entry that Load adds.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer = New ResultBuffer
    ''' <summary>
    ''' Input supplied by the caller; Load looks up "ReportFile" and "SettingsFile" in it, so it has
    ''' to be assigned before the form is shown.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Path of the settings file. It is taken from qGL_Data when present, otherwise from the
    ''' restored lblSettingsFile text, and is updated again when a .csv is loaded.
    ''' </summary>
    Public qGL_FileNameIn As String = ""
    Public qGL_ReportFileNameIn As String = ""
    ''' <summary>
    ''' Set in Load to the first site's name; ReturnList sends cboSite.Text as the site instead.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' True only when the settings file has an .ASC extension. In that mode Load removes the
    ''' parcels tab and hides Save As, cmdLoad_Click offers .asc files, and ReturnList skips writing
    ''' the settings file.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False

    Private Sub frmVolGridTic3d_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(5019)) 'locking listbox return null

        Dim q_ReportFile As New ArrayList
        q_ReportFile.Clear()
        ' A report path passed in qGL_Data takes priority; only when none is given does the
        ' restored text box value fill qGL_ReportFileNameIn further down.
        q_ReportFile = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ReportFile")
        If q_ReportFile.Count > 0 Then
            If Not q_ReportFile(0) Is Nothing Then qGL_ReportFileNameIn = q_ReportFile(0).ToString
        End If

        Dim q_Sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites

        Dim q_SiteCounter As Integer = 0

        Dim q_SiteCounter2 As Integer = 0

        Dim q_SiteArray() As String
        ' With no sites the combos stay empty and nothing is selected, so cboSite.Text stays empty
        ' and WriteGridVolTicSettings later refuses to write.
        If q_Sites.Count > 0 Then
            q_SiteArray = New String(q_Sites.Count - 1) {}
            For Each q_Site As AeccSite In q_Sites
                q_SiteArray(q_SiteCounter) = q_Site.Name
                If q_Site.Parcels.Count > 0 Then q_SiteCounter2 = q_SiteCounter
                q_SiteCounter = q_SiteCounter + 1
            Next
            cboSite.Items.AddRange(q_SiteArray)
            Me.cboOverallSite.Items.AddRange(q_SiteArray)
            frmVolGridTic3dSite = q_SiteArray(0)
            ' Moving from -1 to 0 raises cboSite_SelectedIndexChanged and
            ' cboOverallSite_SelectedIndexChanged, which fill the parcel list and the overall
            ' parcel combo for the first site.
            cboSite.SelectedIndex = 0
            cboOverallSite.SelectedIndex = 0
        End If

        Dim q_Surfaces As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' With no surfaces the upper bound is -1, which gives an empty array, so both surface
        ' combos stay empty without an error.
        Dim q_SurfaceArray(q_Surfaces.Count - 1) As Object
        For q_SurfaceCounter As Integer = 0 To q_Surfaces.Count - 1
            q_SurfaceArray(q_SurfaceCounter) = q_Surfaces.Item(q_SurfaceCounter).Name
        Next q_SurfaceCounter
        cboFirstSurface.Items.AddRange(q_SurfaceArray)
        cboSecondSurface.Items.AddRange(q_SurfaceArray)

        Me.cboSurfaceStyle.Items.Clear()
        For i As Integer = 0 To ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Count - 1
            Dim q_SurfaceStyle As AeccSurfaceStyle = ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Item(i)
            Me.cboSurfaceStyle.Items.Add(q_SurfaceStyle.Name)
        Next
        If Me.cboSurfaceStyle.Items.Count > 0 Then Me.cboSurfaceStyle.SelectedIndex = 0

        ' This runs after the lists are filled and their first items selected, so stored values
        ' replace those defaults. The same control names are passed to the save call in
        ' cmdOK_Click; a control added to one list must also be added to the other.
        qM_WinAcad.solleRen_RestoreFormStateFromDictionary(Me, "frmVolGridTic3d", {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing",
                                               "txtFillDepth", "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing",
                                               "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate",
                                               "chkImportText",
                                               "txtScale", "txtParcelVolumeTextHeight",
                                               "lblSettingsFile", "cboSite", "cboOverallSite", _
                                               "chkProcessOverallParcels", _
                                               "cboSurfaceStyle"}, "*}")

        q_ReportFile.Clear()
        ' The ArrayList is reused for the settings file lookup; a path from qGL_Data overrides
        ' whatever lblSettingsFile held after restoring state.
        q_ReportFile = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "SettingsFile")
        If q_ReportFile.Count > 0 Then
            If Not q_ReportFile(0) Is Nothing Then
                qGL_FileNameIn = q_ReportFile(0).ToString
                Me.lblSettingsFile.Text = qGL_FileNameIn
            End If
        End If

        ' Fallback when the caller passed no settings file: the path restored into the label from
        ' the drawing is used instead.
        If qGL_FileNameIn = "" And Me.lblSettingsFile.Text <> "" Then

            qGL_FileNameIn = lblSettingsFile.Text

        End If

        If qGL_ReportFileNameIn = "" And Me.txtOutputReportFile.Text <> "" Then

            qGL_ReportFileNameIn = txtOutputReportFile.Text

        End If

        If qGL_FileNameIn <> "" Then 'read settings.in file
            ' Only the extension decides the mode, compared in upper case, so ".asc" and ".ASC"
            ' both switch the form into the mode without parcels.
            If System.IO.Path.GetExtension(qGL_FileNameIn).ToUpper = ".ASC" Then
                chkProcessOverallParcels.Enabled = True
                ' If the restored state had this box checked, unchecking it raises
                ' chkProcessOverallParcels_CheckedChanged, which disables the overall site, parcel
                ' and depth controls.
                chkProcessOverallParcels.Checked = False
                cboOverallSite.Visible = False
                cboOverallParcel.Visible = False
                Me.Label12.Visible = False
                Me.Label9.Visible = False
                Me.manyarea_VolGridTic3d_TabControl1.TabPages.Remove(tbParcels)
                Me.manyarea_VolGridTic3d_TabControl1.Update()
                frmVolGridTic3dDirtDemonIndicator = True
                Me.cmdSaveAs.Visible = False
            Else
                Dim q_SettingsList As Generic.List(Of String())
                ' A missing file yields an empty list rather than an exception, so a stale path in
                ' the label just leaves the grid empty.
                q_SettingsList = If(System.IO.File.Exists(qGL_FileNameIn), ReadGridVolTics3DSettings(qGL_FileNameIn), New Generic.List(Of String()))
                ' The first line is the site name written by WriteGridVolTicSettings. A count of 1
                ' means the file holds only that line and no parcel rows, so nothing is added.
                If q_SettingsList.Count > 1 Then
                    q_SettingsList.RemoveAt(0)
                    For Each q_F1 As String() In q_SettingsList
                        Dim workrow As DataGridViewRow
                        Dim rowid As Integer
                        rowid = Me.dgParcel.Rows.Add
                        workrow = Me.dgParcel.Rows(rowid)
                        ' Each row needs at least three fields; cells take the name, top soil and
                        ' pregrade text as read, without numeric checks.
                        workrow.Cells(0).Value = q_F1(0)
                        workrow.Cells(1).Value = q_F1(1)

                        workrow.Cells(2).Value = q_F1(2)
                    Next

                End If
                Me.chkProcessOverallParcels.Enabled = True
                Me.cboOverallSite.Visible = True
                Me.cboOverallParcel.Visible = True
                Me.Label12.Visible = True
                Me.Label9.Visible = True
            End If
            
        End If

        ' Writes back the report path chosen above, so a path from qGL_Data replaces the restored
        ' text box value.
        If qGL_ReportFileNameIn <> "" Then
            txtOutputReportFile.Text = qGL_ReportFileNameIn
        End If

    End Sub

    Private Sub cboSite_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSite.SelectedIndexChanged
        Dim q_site = cboSite.Text
        ' The returned parcel names are sorted before display, so lstParcel lists them
        ' alphabetically whatever order the site returns them in.
        Dim q_Parcels() As String = qM_PickAndConvert.solleRen_GetParcelsListBySite(q_site)
        Me.lstParcel.Items.Clear()
        ' Re-shows the settings path, since a site change can come from cmdLoad_Click after the
        ' label was set.
        If qGL_FileNameIn <> "" Then
            Me.lblSettingsFile.Text = qGL_FileNameIn
        End If

        lstParcel.SelectedIndex = -1
        If Not q_Parcels Is Nothing Then
            Array.Sort(q_Parcels)
            If q_Parcels.Length > 0 Then
                Me.lstParcel.Items.AddRange(q_Parcels)
                lstParcel.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Splits each line on ";" for .csv and on a space otherwise, the same rule
    ''' WriteGridVolTicSettings writes with. With spaces, a line of more than three fields keeps its
    ''' last two as the depths and joins the rest as the name, so "Lot 5 0.3 0.1" reads as name
    ''' "Lot 5", top soil "0.3", pregrade "0.1".
    ''' </summary>
    Function ReadGridVolTics3DSettings(ByVal q_PathFile As String) As Generic.List(Of String())
        Dim lines As String()
        Dim q_List As New Generic.List(Of String())
        Dim q_Delim As String
        ' ToUpper makes the check case-insensitive, so "x.csv" and "x.CSV" both split on ";";
        ' every other extension, including .in, splits on a space.
        If System.IO.Path.GetExtension(q_PathFile).ToUpper = ".CSV" Then
            q_Delim = ";"
        Else
            q_Delim = " "
        End If
        lines = System.IO.File.ReadAllLines(q_PathFile)

        'Read in lines of the array one line at a time.
        For Each q_Line As String In lines
            Dim q_Fields() As String = q_Line.Split(q_Delim)
            ' A ";" line is never joined, so "Lot 5;0.3;0.1" splits into exactly three fields. A
            ' space line of three fields, such as "A 0.3 0.1", is left unchanged.
            If q_Delim = " " AndAlso q_Fields.Length > 3 Then
                q_Fields = {String.Join(" ", q_Fields, 0, q_Fields.Length - 2), q_Fields(q_Fields.Length - 2), q_Fields(q_Fields.Length - 1)}
            End If
            q_List.Add(q_Fields)
        Next q_Line
        Return q_List

    End Function

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' In .ASC mode the label holds the .asc path, so this check covers both kinds of settings
        ' file.
        If Not System.IO.File.Exists(lblSettingsFile.Text) Then
            MsgBox("Settings file does not exist. Please select a settings file.")
            Exit Sub
        End If
        Dim q_NewRetVal As ResultBuffer
        Try
            ' ReturnList calls CDbl on the numeric text boxes, and a value such as "abc" raises
            ' InvalidCastException. The form then stays open with the previous result untouched.
            ' ReturnList writes the settings file before that parsing, so the file may already
            ' have been rewritten.
            q_NewRetVal = ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Exit Sub
        End Try
        ' The old buffer is disposed only once a new one exists, so a failed build never leaves
        ' qGL_RetVal disposed.
        qGL_RetVal.Dispose()
        qGL_RetVal = q_NewRetVal
        ' Control values are stored in the drawing only after a successful build, so the next Load
        ' restores what was actually accepted.
        Dim q_DictionaryId As ObjectId = qM_WinAcad.solleRen_SaveFormStateToAutoCADDictionary(Me, "frmVolGridTic3d", {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing",
                                               "txtFillDepth", "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing",
                                               "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate",
                                               "chkImportText",
                                               "txtScale", "txtParcelVolumeTextHeight",
                                               "lblSettingsFile", "cboSite", "cboOverallSite", _
                                               "chkProcessOverallParcels", _
                                               "cboSurfaceStyle"}, "*}")
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click


        If frmVolGridTic3dDirtDemonIndicator Then
            ' Default name built from the drawing: for folder prefix "C:\Jobs\" and drawing
            ' "Plan.dwg" the dialog proposes "Plan-Subsites.ASC" in "C:\Jobs\".
            Dim q_FileName = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"

            Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog()

            openFileDialog1.InitialDirectory = Application.GetSystemVariable("DWGPREFIX").ToString
            openFileDialog1.FileName = System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"
            openFileDialog1.Filter = "asc files(asc)|*.asc"
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' In .ASC mode only the label changes; the grid is not touched, since that mode
                ' has no parcels tab.
                Me.lblSettingsFile.Text = openFileDialog1.FileName

            End If

            If openFileDialog1 IsNot Nothing Then openFileDialog1.Dispose()

        Else

            Dim q_FileName = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"

            Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog()

            openFileDialog1.InitialDirectory = Application.GetSystemVariable("DWGPREFIX").ToString
            openFileDialog1.Filter = "mvol files(csv)|*.csv"

            Dim q_FileNameIn As String
            Dim q_ReadLines() As String
            If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                q_FileNameIn = openFileDialog1.FileName
                q_ReadLines = System.IO.File.ReadAllLines(q_FileNameIn)

                If openFileDialog1 IsNot Nothing Then openFileDialog1.Dispose()

                Dim q_i As Object = 1
                ' The first line of a .csv must name a site in the current drawing; it is compared
                ' exactly, including case.
                Dim q_Sitefirstrow As String = q_ReadLines(0)
                Dim q_Sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
                Dim q_SiteList As New Generic.List(Of String)

                For Each q_Site As AeccSite In q_Sites
                    q_SiteList.Add(q_Site.Name)
                Next
                ' The grid is cleared before the site check, so a file whose first line names no
                ' known site leaves the grid empty and no site selected.
                Me.dgParcel.Rows.Clear()

                If q_SiteList.Contains(q_Sitefirstrow) Then
                    ' Selecting the site raises cboSite_SelectedIndexChanged, which reloads
                    ' lstParcel for that site and shows the label path.
                    Me.cboSite.SelectedItem = q_Sitefirstrow
                    Me.lblSettingsFile.Text = q_FileNameIn
                    qGL_FileNameIn = q_FileNameIn
                    Dim q_SettingsList As Generic.List(Of String())
                    ' The file is read a second time through ReadGridVolTics3DSettings so the grid
                    ' rows are split the same way as in Load.
                    q_SettingsList = ReadGridVolTics3DSettings(q_FileNameIn)
                    If q_SettingsList.Count > 1 Then
                        q_SettingsList.RemoveAt(0)
                        For Each q_F1 As String() In q_SettingsList
                            Dim workrow As DataGridViewRow
                            Dim rowid As Integer
                            rowid = Me.dgParcel.Rows.Add
                            workrow = Me.dgParcel.Rows(rowid)
                            workrow.Cells(0).Value = q_F1(0)
                            workrow.Cells(1).Value = q_F1(1)

                            workrow.Cells(2).Value = q_F1(2)
                        Next

                    End If
                Else
                    ' With no site selected, cboSite.Text is empty and a later
                    ' WriteGridVolTicSettings call returns False.
                    Me.cboSite.SelectedIndex = -1

                End If

            Else
                openFileDialog1.Dispose()
            End If

        End If
    End Sub

    Private Sub cmdSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveAs.Click


        Dim q_FileName As String = lblSettingsFile.Text

        Dim q_Extension As String
        ' A .csv label keeps the .csv extension; any other label, including an empty one, leads to
        ' ".in".
        If System.IO.Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
            q_Extension = ".csv"
        Else
            q_Extension = ".in"
        End If

        If q_FileName = "" Then q_FileName = Application.GetSystemVariable("DWGNAME").ToString
        ' The proposed file always sits in the drawing's folder. For example, an empty label and
        ' drawing "Plan.dwg" give DWGPREFIX + "Plan.in", while label "D:\x\Site.csv" gives
        ' DWGPREFIX + "Site.csv".
        Dim q_outputfile As String = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(q_FileName) & q_Extension

        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.InitialDirectory = q_outputfile
        saveFileDialog1.FileName = q_outputfile
        saveFileDialog1.Filter = q_Extension & " files(asc)|*" & q_Extension
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            ' The label takes the chosen path before writing, so it shows the new file even if the
            ' write then returns False.
            Me.lblSettingsFile.Text = saveFileDialog1.FileName
            q_outputfile = saveFileDialog1.FileName
        Else
            saveFileDialog1.Dispose()
            Exit Sub
        End If
        If saveFileDialog1 IsNot Nothing Then saveFileDialog1.Dispose()

        ' A False result means the name lacked an extension or a base name, or no site was
        ' selected. Errors raised while creating the file are not caught here.
        If Not WriteGridVolTicSettings(q_outputfile) Then
            MsgBox("Saveas didn't succeed." & vbCr & _
                   "Please check filename or if site is has been selected")
        End If

    End Sub

    Private Sub cmdDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelete.Click

        If Me.dgParcel.Rows.Count > 0 Then
            If Me.dgParcel.SelectedRows.Count > 0 Then
                ' Removing a row shrinks SelectedRows, so the loop keeps taking index 0 until the
                ' collection is empty instead of iterating over a collection that changes.
                While Me.dgParcel.SelectedRows.Count > 0
                    Me.dgParcel.Rows.Remove(Me.dgParcel.SelectedRows(0))
                End While
            Else
                ' With rows present but none fully selected, the row holding the current cell is
                ' removed instead.
                Me.dgParcel.Rows.Remove(Me.dgParcel.CurrentRow)
            End If
        End If
    End Sub


    Private Sub cmdSort_Click(sender As System.Object, e As System.EventArgs) Handles cmdSort.Click
        ' Sorting works on the parcel name column only, which changes the row order written to the
        ' settings file and the order in ReturnList.
        Me.dgParcel.Sort(Me.dgParcel.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    Private Sub cmdAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdAdd.Click

        ' IsNumeric only checks the text; the cells keep the typed text as is, and ReturnList
        ' later passes these values on as strings.
        If Not IsNumeric(Me.txtTopSoil.Text) Then
            MsgBox("Top Soil must be numeric")
            Exit Sub
        End If

        If Not IsNumeric(Me.txtPregrade.Text) Then
            MsgBox("Pregrade must be numeric")
            Exit Sub
        End If
        ' With no parcel selected in lstParcel, the click does nothing and shows no message.
        If lstParcel.SelectedItem IsNot Nothing Then
            Dim q_Selected_Parcel As String = Me.lstParcel.SelectedItem.ToString

            Dim q_RemainingParcel As New Generic.List(Of String)

            Dim q_RowCount As Integer = Me.dgParcel.Rows.Count - 1
            For q_Count = 0 To q_RowCount

                ' Names are compared in upper case, so "lot 5" counts as a duplicate of "LOT 5"
                ' and cannot be added twice.
                q_RemainingParcel.Add(Me.dgParcel.Rows(q_Count).Cells(0).Value.ToString.ToUpper)

            Next
            If q_RemainingParcel.IndexOf(q_Selected_Parcel.ToUpper) = -1 Then
                Dim workrow As DataGridViewRow
                Dim rowid As Integer
                rowid = Me.dgParcel.Rows.Add
                workrow = Me.dgParcel.Rows(rowid)
                workrow.Cells(0).Value = q_Selected_Parcel
                workrow.Cells(1).Value = Me.txtTopSoil.Text
                workrow.Cells(2).Value = Me.txtPregrade.Text

            Else
                MsgBox("Parcel is in the list")
                Exit Sub

            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes the format that ReadGridVolTics3DSettings reads: the site name on line one, then one
    ''' "name;topsoil;pregrade" line for .csv or "name topsoil pregrade" for other extensions.
    ''' Returns False without writing when the path lacks an extension or a base name, or when no
    ''' site is selected. A name with spaces in a .in file still reads back as one field, because
    ''' the reader joins all but the last two fields.
    ''' </summary>
    Public Function WriteGridVolTicSettings(ByVal q_FileName As String) As Boolean

        If System.IO.Path.GetExtension(q_FileName) <> "" And System.IO.Path.GetFileNameWithoutExtension(q_FileName) <> "" Then
            Dim q_Delimeter As String
            If System.IO.Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
                q_Delimeter = ";"
            Else
                q_Delimeter = " "
            End If
            If Me.cboSite.Text <> "" Then

                ' CreateText overwrites an existing file; Finally closes the writer even if
                ' reading a cell throws partway through the rows.
                Dim writer As System.IO.TextWriter = System.IO.File.CreateText(q_FileName)
                Try
                    writer.WriteLine(Me.cboSite.Text)
                    Dim q_RowCount As Integer = Me.dgParcel.Rows.Count - 1
                    For q_Count = 0 To q_RowCount
                        Dim q_OutLine As String = Me.dgParcel.Rows(q_Count).Cells(0).Value.ToString & q_Delimeter & _
                                                  Me.dgParcel.Rows(q_Count).Cells(1).Value.ToString & q_Delimeter & _
                                                  Me.dgParcel.Rows(q_Count).Cells(2).Value.ToString

                        writer.WriteLine(q_OutLine)

                    Next
                    writer.Flush()

                Finally
                    writer.Close()
                End Try
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds the nested list returned to the caller. Every setting follows the same pattern: a
    ''' 5016 entry, a 5005 key string, one value entry, then a 5017 entry. The two 5016 entries at
    ''' the start are balanced by the two 5017 entries at the end. Text values go out as 5005,
    ''' numbers as 5001 after CDbl, and a checked box as 5021 carrying True. An empty text box or
    ''' unchecked box gets a lone 5019 entry instead of a value, so the receiver never sees an
    ''' explicit False or empty number.
    ''' </summary>
    Public Function ReturnList() As ResultBuffer
        Dim q_RetVal As New ResultBuffer

        Dim GridVolSettings As New Generic.List(Of String())
        Dim q_GridAreaRowCount As Integer = Me.dgParcel.Rows.Count - 1
        For q_GridAreaRowCounter As Integer = 0 To q_GridAreaRowCount
            ' Cell values are trimmed, so " 0.3 " is sent as "0.3"; the grid itself keeps the
            ' untrimmed text.
            GridVolSettings.Add({Me.dgParcel.Rows(q_GridAreaRowCounter).Cells(0).Value.ToString.Trim,
                                 Me.dgParcel.Rows(q_GridAreaRowCounter).Cells(1).Value.trim,
                                 Me.dgParcel.Rows(q_GridAreaRowCounter).Cells(2).Value.ToString.Trim})
        Next

        ' Outside .ASC mode the grid is saved to the label's file on every OK. The Boolean result
        ' is ignored, so an empty site simply skips the write.
        If Not frmVolGridTic3dDirtDemonIndicator Then

            WriteGridVolTicSettings(Me.lblSettingsFile.Text)
        End If

        ' The first 5016 opens the outer list, and the second opens the site pair, which the 5017
        ' below closes.
        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dSite"))
        q_RetVal.Add(New TypedValue(5005, Me.cboSite.Text))

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dImportText"))
        If Me.chkImportText.Checked = True Then
            q_RetVal.Add(New TypedValue(5021, Me.chkImportText.Checked))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dReportFile"))
        q_RetVal.Add(New TypedValue(5005, Me.txtOutputReportFile.Text))

        q_RetVal.Add(New TypedValue(5017, -1))
        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkProcessOverallParcels"))
        If Me.chkProcessOverallParcels.Checked = True Then
            q_RetVal.Add(New TypedValue(5021, Me.chkProcessOverallParcels.Checked))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))


        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "overall-parcel-ts"))

        If Me.txtOverallTopSoil.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            ' CDbl follows the current culture's number format, and text that is not a number
            ' raises InvalidCastException, which cmdOK_Click reports.
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtOverallTopSoil.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "overall-parcel-pregrade"))

        If Me.txtOverallPregrade.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtOverallPregrade.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dDraftTable"))
        If Me.chkDraftTableInDrawing.Checked = True Then
            q_RetVal.Add(New TypedValue(5021, Me.chkDraftTableInDrawing.Checked))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If
        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dGridSize"))
        If Me.txtGridSpacing.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtGridSpacing.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dNewSurfaceName"))
        q_RetVal.Add(New TypedValue(5005, Me.txtSurfaceToCreate.Text))

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dNewSurfaceStyle"))
        q_RetVal.Add(New TypedValue(5005, Me.cboSurfaceStyle.Text))


        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dFillDepth"))
        If Me.txtFillDepth.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtFillDepth.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))
        If Me.chkCreateSurface.Checked = True Then
            q_RetVal.Add(New TypedValue(5021, Me.chkCreateSurface.Checked))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dScale"))
        If Me.txtScale.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtScale.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dTableScale"))
        If Me.txtTableHeight.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtTableHeight.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dVolTxtHt"))
        If Me.txtParcelVolumeTextHeight.Text = "" Then
            q_RetVal.Add(New TypedValue(5019))
        Else
            q_RetVal.Add(New TypedValue(5001, CDbl(Me.txtParcelVolumeTextHeight.Text)))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3BottomSurface"))
        q_RetVal.Add(New TypedValue(5005, Me.cboFirstSurface.Text))


        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3TopSurface"))
        q_RetVal.Add(New TypedValue(5005, Me.cboSecondSurface.Text))

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))
        If Me.chkCreateSurface.Checked = True Then
            q_RetVal.Add(New TypedValue(5021, Me.chkCreateSurface.Checked))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dDirtDemonIndicator"))

        If frmVolGridTic3dDirtDemonIndicator Then
            q_RetVal.Add(New TypedValue(5021, frmVolGridTic3dDirtDemonIndicator))
        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "overall-parcel"))
        q_RetVal.Add(New TypedValue(5005, Me.cboOverallParcel.Text))

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "overall-site"))
        q_RetVal.Add(New TypedValue(5005, Me.cboOverallSite.Text))
        q_RetVal.Add(New TypedValue(5017, -1))


        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dSettingsFile"))
        q_RetVal.Add(New TypedValue(5005, Me.lblSettingsFile.Text))

        q_RetVal.Add(New TypedValue(5017, -1))

        q_RetVal.Add(New TypedValue(5016, -1))
        q_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dReturnList"))
        ' Parcel rows form a nested list inside the pair. Two rows give: 5016, key, 5016, then for
        ' each row 5016, name, topsoil, pregrade, 5017, then a closing 5017. With no rows a lone
        ' 5019 stands in for that list.
        If GridVolSettings.Count > 0 Then
            q_RetVal.Add(New TypedValue(5016, -1))
            For Each f1() As String In GridVolSettings

                q_RetVal.Add(New TypedValue(5016, -1))
                q_RetVal.Add(New TypedValue(5005, f1(0)))
                q_RetVal.Add(New TypedValue(5005, f1(1)))
                q_RetVal.Add(New TypedValue(5005, f1(2)))

                q_RetVal.Add(New TypedValue(5017, -1))

            Next

            q_RetVal.Add(New TypedValue(5017, -1))

        Else
            q_RetVal.Add(New TypedValue(5019))
        End If

        ' The first 5017 closes the "frmVolGridTic3dReturnList" pair, and the second closes the
        ' outer list opened at the start.
        q_RetVal.Add(New TypedValue(5017, -1))
        q_RetVal.Add(New TypedValue(5017, -1))

        Return q_RetVal

    End Function
    Private Sub chkProcessOverallParcels_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkProcessOverallParcels.CheckedChanged
        ' One checkbox drives all four overall-parcel inputs, so their enabled state always
        ' matches it, including when Load unchecks it in .ASC mode.
        Dim q_CheckedState As Boolean = Me.chkProcessOverallParcels.Checked
        cboOverallSite.Enabled = q_CheckedState
        cboOverallParcel.Enabled = q_CheckedState
        txtOverallTopSoil.Enabled = q_CheckedState
        txtOverallPregrade.Enabled = q_CheckedState

    End Sub

    Private Sub cboOverallSite_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboOverallSite.SelectedIndexChanged

        Dim q_site = cboOverallSite.Text
        Dim q_Parcels() As String = qM_PickAndConvert.solleRen_GetParcelsListBySite(q_site)
        ' The selection is cleared before the items, and an empty or Nothing parcel result leaves
        ' the combo empty, so ReturnList then sends an empty "overall-parcel" text.
        cboOverallParcel.SelectedIndex = -1
        cboOverallParcel.Items.Clear()

        If Not q_Parcels Is Nothing Then
            Array.Sort(q_Parcels)
            If q_Parcels.Length > 0 Then
                Me.cboOverallParcel.Items.AddRange(q_Parcels)
                cboOverallParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub chkOutputReport_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOutputReport.CheckedChanged
        Me.txtOutputReportFile.Enabled = Me.chkOutputReport.Checked
    End Sub

    Private Sub chkCreateSurface_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCreateSurface.CheckedChanged
        ' Surface name and style are only editable while creating a surface is enabled; ReturnList
        ' still sends both texts either way.
        Me.txtSurfaceToCreate.Enabled = Me.chkCreateSurface.Checked
        Me.cboSurfaceStyle.Enabled = Me.chkCreateSurface.Checked
    End Sub

    Private Sub chkImportText_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkImportText.CheckedChanged
        Me.txtParcelVolumeTextHeight.Enabled = Me.chkImportText.Checked
    End Sub

    Private Sub Label16_Click(sender As Object, e As EventArgs) Handles Label16.Click

    End Sub

    ' ''*****HELP******
    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click

        Dim thisDb As Database = ceDatabase.GetCurDwg()
        Try
            ' Any failure to find the help file or show it is caught and ignored, so the button
            ' then does nothing visible.
            Dim chm As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", thisDb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, chm, "Volumes_from_Grid_Tics.htm")
        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub GroupBox2_Enter(sender As System.Object, e As EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
