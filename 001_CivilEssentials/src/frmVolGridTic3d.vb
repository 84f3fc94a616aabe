' Collects the settings for a grid-based volume calculation in a Civil 3D drawing and hands them
' back to the caller as a LISP-style ResultBuffer. On load it fills the site, surface and
' surface-style lists from the active document, restores saved control values from a drawing
' dictionary, and then takes the settings and report file paths from the incoming association data
' in qGL_Data. A settings file ending in .ASC puts the form into a reduced mode that hides the
' parcel tab. Any other settings file fills the parcel grid, which Add, Delete, Sort and Save As
' edit and which WriteGridVolTicSettings and ReadGridVolTics3DSettings write and read in a shared
' format. OK builds the result with ReturnList, swaps it into qGL_RetVal, saves the control values
' and closes. Cancel leaves the single Nil placed in qGL_RetVal at load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class frmVolGridTic3d

    ''' <summary>
    ''' Result handed back to the caller. Load adds a single Nil to it, and only a successful OK
    ''' replaces it, after disposing the old buffer, with the list built by ReturnList.
    ''' </summary>
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    ''' <summary>
    ''' Association data supplied by the caller before the form loads; Load looks up the
    ''' "ReportFile" and "SettingsFile" keys in it through solleRen_CleanAssoc.
    ''' </summary>
    Public qGL_Data As TypedValue()
    ''' <summary>
    ''' Settings file path. It comes from qGL_Data, or else from the restored lblSettingsFile text,
    ''' and its extension decides which mode Load sets up.
    ''' </summary>
    Public qGL_FileNameIn As String = ""
    ''' <summary>
    ''' Report file path from qGL_Data, or else from the restored txtOutputReportFile; a non-empty
    ''' value is written back into that text box at the end of Load.
    ''' </summary>
    Public qGL_ReportFileNameIn As String = ""
    ''' <summary>
    ''' Load sets this to the name of the first site in the drawing; ReturnList sends cboSite.Text
    ''' under the matching key instead.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' True only when Load sees an .ASC settings file. It switches cmdLoad to the .ASC dialog,
    ''' stops ReturnList from rewriting the settings file, and is returned as T or nil.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False

    Private Sub frmVolGridTic3d_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Seeds the result with nil, so a caller whose form is closed without OK still gets a
        ' defined value.
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))

        Dim qLA_Answer As New ArrayList
        qLA_Answer.Clear()
        ' The ArrayList created above is replaced by the lookup result; only its first element is
        ' used, and only when it is not Nothing.
        qLA_Answer = solleRen_CleanAssoc(qGL_Data, "ReportFile")
        If qLA_Answer.Count > 0 Then
            If qLA_Answer(0) IsNot Nothing Then
                qGL_ReportFileNameIn = qLA_Answer(0).ToString()
            End If
        End If

        Dim qA_Sites As Autodesk.AECC.Interop.Land.AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
        Dim qI_Index As Integer = 0
        If qA_Sites.Count > 0 Then
            ' Names are copied into an array sized to the site count so that both site combos can
            ' be filled with one AddRange call each.
            Dim qAA_Sites(0 To qA_Sites.Count - 1) As String
            Dim qA_Site As Autodesk.AECC.Interop.Land.AeccSite
            For Each qA_Site In qA_Sites
                qAA_Sites(qI_Index) = qA_Site.Name
                Dim qI_ParcelCounter As Integer = qA_Site.Parcels.Count
                qI_Index += 1
            Next
            cboSite.Items.AddRange(qAA_Sites)
            cboOverallSite.Items.AddRange(qAA_Sites)
            ' Only reached when at least one site exists. Setting SelectedIndex fires the
            ' SelectedIndexChanged handlers, which load the parcels of the first site into
            ' lstParcel and cboOverallParcel.
            frmVolGridTic3dSite = qAA_Sites(0)
            cboSite.SelectedIndex = 0
            cboOverallSite.SelectedIndex = 0
        End If

        Dim qA_Surfaces As Autodesk.AECC.Interop.Land.AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' Untyped array bounded by the surface count. With no surfaces the bounds are 0 To -1, so
        ' the array is empty and both surface combos stay empty. No surface is preselected here.
        Dim qA_SurfaceNames(0 To qA_Surfaces.Count - 1)
        qI_Index = 0
        For qI_Index = 0 To qA_Surfaces.Count - 1
            qA_SurfaceNames(qI_Index) = qA_Surfaces(qI_Index).Name
        Next
        cboFirstSurface.Items.AddRange(qA_SurfaceNames)
        cboSecondSurface.Items.AddRange(qA_SurfaceNames)

        'now fill surface styles list
        cboSurfaceStyle.Items.Clear()
        ' Styles are read by index from the document's style collection. The first one is selected
        ' only when at least one exists.
        For qI_Index = 0 To ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Count - 1
            Dim qAD_SurfaceStyle As Autodesk.AECC.Interop.Land.AeccSurfaceStyle = CType(ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Item(qI_Index), Autodesk.AECC.Interop.Land.AeccSurfaceStyle)
            cboSurfaceStyle.Items.Add(qAD_SurfaceStyle.Name)
        Next
        If cboSurfaceStyle.Items.Count > 0 Then
            cboSurfaceStyle.SelectedIndex = 0
        End If

        'restore settings
        Dim qS_dictName As String = "frmVolGridTic3d"
        ' Same dictionary name, registered-app name and control list as in cmdOK_Click; the two
        ' lists must stay identical, or a control saved under one name will not be restored.
        Dim qS_RegAppName As String = "*}"
        Dim qSA_Values() As String = {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing", "txtFillDepth",
                                      "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing", "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate",
                                      "chkImportText", "txtScale", "txtParcelVolumeTextHeight", "lblSettingsFile", "cboSite", "cboOverallSite", "chkProcessOverallParcels",
                                      "cboSurfaceStyle"}

        ' Runs after the site, surface and style lists are filled and before the settings file is
        ' read, so the file path from qGL_Data below overrides a restored lblSettingsFile.
        qM_WinAcad.solleRen_RestoreFormStateFromDictionary(Me, qS_dictName, qSA_Values, qS_RegAppName)

        qLA_Answer.Clear()
        ' A "SettingsFile" entry in the caller's data wins over the value restored into
        ' lblSettingsFile.
        qLA_Answer = solleRen_CleanAssoc(qGL_Data, "SettingsFile")
        If qLA_Answer.Count > 0 Then
            If qLA_Answer(0) IsNot Nothing Then
                qGL_FileNameIn = qLA_Answer(0).ToString()
                lblSettingsFile.Text = qGL_FileNameIn
            End If
        End If

        ' Falls back to the restored label when the caller supplied no settings file.
        If qGL_FileNameIn = "" And lblSettingsFile.Text <> "" Then
            qGL_FileNameIn = lblSettingsFile.Text
        End If

        ' Likewise for the report file: the restored text box is used only when qGL_Data had no
        ' report path.
        If qGL_ReportFileNameIn = "" And Me.txtOutputReportFile.Text <> "" Then
            qGL_ReportFileNameIn = Me.txtOutputReportFile.Text
        End If

        If qGL_FileNameIn <> "" Then

            ' The comparison is case-insensitive because of ToUpper; "job-Subsites.asc" and
            ' "JOB.ASC" both take this branch.
            If System.IO.Path.GetExtension(qGL_FileNameIn).ToUpper() = ".ASC" Then
                'subsite settings
                Me.chkProcessOverallParcels.Enabled = True
                Me.chkProcessOverallParcels.Checked = False
                Me.cboOverallSite.Visible = False
                Me.cboOverallParcel.Visible = False
                Me.Label12.Visible = False

                Me.Label9.Visible = False
                ' Removing the parcel tab and hiding Save As leaves no way to edit or write the
                ' parcel grid in this mode.
                Me.manyarea_VolGridTic3d_TabControl1.TabPages.Remove(Me.tbParcels)
                Me.manyarea_VolGridTic3d_TabControl1.Update()
                frmVolGridTic3dDirtDemonIndicator = True

                Me.cmdSaveAs.Visible = False
            Else
                'parcel settings
                Dim qLLS_IniValues As List(Of String()) = If(System.IO.File.Exists(qGL_FileNameIn), ReadGridVolTics3DSettings(qGL_FileNameIn), New List(Of String()))

                ' The first line of a settings file holds the site name, so at least two lines are
                ' needed for any parcel row, and that first entry is dropped before the rows are
                ' added.
                If qLLS_IniValues.Count > 1 Then
                    qLLS_IniValues.RemoveAt(0)
                    For Each qLS_dummy As String() In qLLS_IniValues
                        Dim index As Integer = Me.dgParcel.Rows.Add()
                        Dim row As DataGridViewRow = Me.dgParcel.Rows(index)
                        ' Each parsed line is expected to give at least three fields: parcel name,
                        ' top soil and pregrade, in that order.
                        row.Cells(0).Value = qLS_dummy(0)
                        row.Cells(1).Value = qLS_dummy(1)
                        row.Cells(2).Value = qLS_dummy(2)
                    Next
                End If

                Me.chkProcessOverallParcels.Enabled = True
                Me.cboOverallSite.Visible = True
                Me.cboOverallParcel.Visible = True
                Me.Label12.Visible = True
                Me.Label9.Visible = True
            End If
        End If

        If qGL_ReportFileNameIn <> "" Then
            Me.txtOutputReportFile.Text = qGL_ReportFileNameIn
        End If

    End Sub

    ''' <summary>
    ''' Refills the parcel list with the sorted parcel names of the chosen site and selects the
    ''' first one. The list is left empty when the site has no parcels or the lookup returns
    ''' Nothing.
    ''' </summary>
    Private Sub cboSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSite.SelectedIndexChanged

        Dim qS_Parcels() As String
        qS_Parcels = solleRen_GetParcelsListBySite(Me.cboSite.Text)

        Me.lstParcel.Items.Clear()

        ' Whenever a settings file name is known, changing the site shows that name in the label
        ' again. cmdLoad relies on the order here: it changes the site first and sets the new file
        ' name afterwards.
        If qGL_FileNameIn <> "" Then
            lblSettingsFile.Text = qGL_FileNameIn
        End If

        Me.lstParcel.SelectedIndex = -1

        If qS_Parcels IsNot Nothing Then

            ' Default string sort, compared character by character, so "Lot 10" comes before "Lot
            ' 2".
            Array.Sort(qS_Parcels)
            If qS_Parcels.Length > 0 Then
                Me.lstParcel.Items.AddRange(qS_Parcels)
                Me.lstParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a parcel settings file into one string array per line, including the site-name first
    ''' line, which callers remove.
    ''' </summary>
    Function ReadGridVolTics3DSettings(q_PathFile As String) As List(Of String())

        Dim qLL_result As New List(Of String())
        Dim qS_SplitCol As String
        ' The delimiter follows WriteGridVolTicSettings: ";" for .CSV files and a space for any
        ' other extension.
        If System.IO.Path.GetExtension(q_PathFile).ToUpper = ".CSV" Then
            qS_SplitCol = ";"
        Else
            qS_SplitCol = " "
        End If

        For Each qS_dummy As String In System.IO.File.ReadAllLines(q_PathFile)
            Dim qS_Fields() As String = qS_dummy.Split(qS_SplitCol)
            ' In space-separated files a parcel name may itself contain spaces. Every field except
            ' the last two is joined back into the name. For example, "Lot 12 A 0.5 0.25" splits
            ' into 5 fields and becomes {"Lot 12 A", "0.5", "0.25"}. CSV lines are kept as split.
            If qS_SplitCol = " " AndAlso qS_Fields.Length > 3 Then
                qS_Fields = {String.Join(" ", qS_Fields, 0, qS_Fields.Length - 2), qS_Fields(qS_Fields.Length - 2), qS_Fields(qS_Fields.Length - 1)}
            End If
            qLL_result.Add(qS_Fields)
        Next

        Return qLL_result

    End Function

    ''' <summary>
    ''' Accepts the dialog. The settings file must exist, in both modes, before any result is built.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'check settings file exist
        If Not System.IO.File.Exists(Me.lblSettingsFile.Text) Then
            MsgBox("Settings file does not exist. Please select a settings file.")
            Exit Sub
        End If

        Dim qD_NewRetVal As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Try
            ' ReturnList converts the numeric text boxes with CDbl, which raises
            ' InvalidCastException on non-numeric text. The form then stays open and qGL_RetVal
            ' keeps its earlier value. In parcel mode, ReturnList has already rewritten the
            ' settings file before that point.
            qD_NewRetVal = ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Exit Sub
        End Try
        ' The old buffer is disposed only after the new one has been built successfully.
        qGL_RetVal.Dispose()
        qGL_RetVal = qD_NewRetVal

        ' Must match the names and list used in frmVolGridTic3d_Load, so the values saved here are
        ' restored the next time the form opens.
        Dim qS_dictName As String = "frmVolGridTic3d"
        Dim qS_RegAppName As String = "*}"
        Dim qSA_Values() As String = {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing", "txtFillDepth",
                                      "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing", "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate",
                                      "chkImportText", "txtScale", "txtParcelVolumeTextHeight", "lblSettingsFile", "cboSite", "cboOverallSite", "chkProcessOverallParcels",
                                      "cboSurfaceStyle"}

        'save settings
        qM_WinAcad.solleRen_SaveFormStateToAutoCADDictionary(Me, qS_dictName, qSA_Values, qS_RegAppName)
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks a settings file. In .ASC mode it only puts the chosen path in the label. Otherwise it
    ''' loads a CSV parcel file whose first line names a site.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoad.Click

        If frmVolGridTic3dDirtDemonIndicator Then
            'this code is for dirt demon file
            Dim qS_dummy As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "-Subsites.ASC"
            ' The dialog starts in the drawing's folder with a default name of "<drawing
            ' name>-Subsites.ASC". Only lblSettingsFile is updated; qGL_FileNameIn and the grid
            ' stay as they were.
            Dim qD_dlg As New System.Windows.Forms.OpenFileDialog
            qD_dlg.InitialDirectory = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString()
            qD_dlg.FileName = System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "-Subsites.ASC"
            qD_dlg.Filter = "asc files(asc)|*.asc"
            qD_dlg.FilterIndex = 2
            qD_dlg.RestoreDirectory = True
            If qD_dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.lblSettingsFile.Text = qD_dlg.FileName

            End If
            qD_dlg.Dispose()
            Exit Sub
        End If

        Dim qS_dummyName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "-Subsites.ASC"
        Dim qD_dialog As New System.Windows.Forms.OpenFileDialog
        qD_dialog.InitialDirectory = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString()

        qD_dialog.Filter = "mvol files(csv)|*.csv"
        If qD_dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim qS_Filename As String = qD_dialog.FileName
            ' The whole file is read at once, and its first line is taken as the site name, so the
            ' file must have at least one line.
            Dim qS_Values() As String = System.IO.File.ReadAllLines(qS_Filename)
            qD_dialog.Dispose()

            Dim qS_SiteName As String = qS_Values(0)
            Dim qLA_Sites As Autodesk.AECC.Interop.Land.AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
            Dim qL_sites As New List(Of String)
            For Each qLA_site As Autodesk.AECC.Interop.Land.AeccSite In qLA_Sites
                qL_sites.Add(qLA_site.Name)
            Next
            ' The grid is cleared before the site check, so a file naming an unknown site leaves
            ' an empty grid and no site selected.
            Me.dgParcel.Rows.Clear()
            If qL_sites.Contains(qS_SiteName) Then
                ' Selecting the site fires cboSite_SelectedIndexChanged, which refreshes lstParcel
                ' and shows the old qGL_FileNameIn. The next two lines then replace both the label
                ' and the field with the new file.
                Me.cboSite.SelectedItem = qS_SiteName
                Me.lblSettingsFile.Text = qS_Filename
                qGL_FileNameIn = qS_Filename
                Dim qLLS_IniValues As List(Of String()) = ReadGridVolTics3DSettings(qS_Filename)

                ' As in Load, the site line is dropped and each remaining line becomes one grid
                ' row with name, top soil and pregrade.
                If qLLS_IniValues.Count > 1 Then
                    qLLS_IniValues.RemoveAt(0)

                    For Each qLS_dummy As String() In qLLS_IniValues
                        Dim index As Integer = Me.dgParcel.Rows.Add()
                        Dim row As DataGridViewRow = Me.dgParcel.Rows(index)
                        row.Cells(0).Value = qLS_dummy(0)
                        row.Cells(1).Value = qLS_dummy(1)
                        row.Cells(2).Value = qLS_dummy(2)
                    Next
                End If
            Else
                Me.cboSite.SelectedIndex = -1
            End If

        Else
            qD_dialog.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Writes the parcel grid to a file chosen by the user. The default extension stays .csv when
    ''' the current settings file is a CSV file and becomes .in otherwise.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click

        Dim qS_Path As String
        Dim qS_dummy As String
        qS_dummy = Me.lblSettingsFile.Text

        If System.IO.Path.GetExtension(qS_dummy).ToUpper.ToString = ".CSV" Then
            qS_Path = ".csv"
        Else
            qS_Path = ".in"
        End If

        ' With no settings file yet, the drawing name supplies the base name. For example, with
        ' DWGNAME "Site.dwg" the default is "<DWGPREFIX>Site.in", and with a label of
        ' "C:\jobs\lots.csv" it is "<DWGPREFIX>lots.csv".
        If qS_dummy = "" Then
            qS_dummy = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()
        End If

        Dim qS_FileName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & System.IO.Path.GetFileNameWithoutExtension(qS_dummy) & qS_Path

        Dim qD_dialog As New System.Windows.Forms.SaveFileDialog
        qD_dialog.InitialDirectory = qS_FileName
        qD_dialog.FileName = qS_FileName
        qD_dialog.Filter = qS_Path & " files(asc)|*" & qS_Path
        qD_dialog.FilterIndex = 2
        qD_dialog.RestoreDirectory = True
        ' If the dialog is cancelled, nothing is written.
        If qD_dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The chosen file becomes the current settings file shown in the label before it is
            ' written.
            Me.lblSettingsFile.Text = qD_dialog.FileName
            qS_FileName = qD_dialog.FileName
        Else
            qD_dialog.Dispose()
            Exit Sub
        End If
        qD_dialog.Dispose()

        ' WriteGridVolTicSettings returns False when the name has no extension or base name, or
        ' when no site is selected; in those cases nothing is written.
        If Not WriteGridVolTicSettings(qS_FileName) Then
            MsgBox("Saveas didn't succeed." & vbCr & "Please check filename or if site is has been selected")
        End If

    End Sub

    ''' <summary>
    ''' Removes every selected grid row, or the current row when none is selected.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        If Me.dgParcel.Rows.Count > 0 Then
            If Me.dgParcel.SelectedRows.Count > 0 Then
                ' Always removes the first selected row, because SelectedRows shrinks after each
                ' removal; indexing forward would skip rows.
                Do While Me.dgParcel.SelectedRows.Count > 0
                    Me.dgParcel.Rows.Remove(dgParcel.SelectedRows(0))
                Loop
            Else
                Me.dgParcel.Rows.Remove(Me.dgParcel.CurrentRow)
            End If
        End If

    End Sub

    Private Sub cmdSort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSort.Click
        ' Sorts rows by parcel name (column 0) in ascending text order.
        Me.dgParcel.Sort(Me.dgParcel.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    ''' <summary>
    ''' Adds the selected parcel with the typed top soil and pregrade values as one grid row.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        ' IsNumeric only validates here; the values are stored in the grid as the text typed, not
        ' as numbers.
        If Not IsNumeric(Me.txtTopSoil.Text) Then
            MsgBox("Top Soil must be numeric")
            Exit Sub
        End If

        If Not IsNumeric(Me.txtPregrade.Text) Then
            MsgBox("Pregrade must be numeric")
            Exit Sub
        End If

        ' When no parcel is selected nothing is added and no message is shown.
        If Me.lstParcel.SelectedItem Is Nothing Then

        Else

            Dim qS_Item As String = Me.lstParcel.SelectedItem.ToString()


            Dim qL_ParcelList As New List(Of String)
            For q_i As Integer = 0 To Me.dgParcel.Rows.Count - 1
                qL_ParcelList.Add(Me.dgParcel.Rows(q_i).Cells(0).Value.ToString().ToUpper())
            Next

            ' The duplicate check ignores case because both sides are upper-cased, so "lot 5" is
            ' rejected when "LOT 5" is already listed.
            If qL_ParcelList.IndexOf(qS_Item.ToUpper) = -1 Then
                Dim index As Integer = Me.dgParcel.Rows.Add()
                Dim row As DataGridViewRow = Me.dgParcel.Rows(index)
                row.Cells(0).Value = qS_Item
                row.Cells(1).Value = Me.txtTopSoil.Text
                row.Cells(2).Value = Me.txtPregrade.Text
            Else
                MsgBox("Parcel is in the list")
            End If

        End If


    End Sub

    ''' <summary>
    ''' Writes the grid in the format ReadGridVolTics3DSettings reads: the site name on the first
    ''' line, then one "name, top soil, pregrade" line per row.
    ''' </summary>
    Function WriteGridVolTicSettings(q_FileName As String) As Boolean

        ' Rejects a path with no extension or no base name before anything is created.
        If System.IO.Path.GetExtension(q_FileName) = "" Or System.IO.Path.GetFileNameWithoutExtension(q_FileName) = "" Then
            Return False
        End If

        Dim qS_SplitCol As String

        ' The delimiter choice matches the reader: ";" for .CSV and a space otherwise. For
        ' example, the row {"Lot 1", "0.5", "0.2"} is written as "Lot 1 0.5 0.2" to an .in file,
        ' and the reader joins "Lot 1" back together.
        If System.IO.Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
            qS_SplitCol = ";"
        Else
            qS_SplitCol = " "
        End If


        ' Without a site name the file is not created at all and False is returned.
        If Me.cboSite.Text <> "" Then

            ' CreateText replaces any existing file of that name.
            Dim sw As System.IO.TextWriter = System.IO.File.CreateText(q_FileName)

            Try
                sw.WriteLine(Me.cboSite.Text)

                For qI_Index As Integer = 0 To Me.dgParcel.Rows.Count - 1

                    Dim qS_dummy As String = Me.dgParcel.Rows(qI_Index).Cells(0).Value.ToString() _
                        & qS_SplitCol & Me.dgParcel.Rows(qI_Index).Cells(1).Value.ToString() _
                        & qS_SplitCol & Me.dgParcel.Rows(qI_Index).Cells(2).Value.ToString()
                    sw.WriteLine(qS_dummy)

                Next


                sw.Flush()
            Finally
                sw.Close()
            End Try
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds the result as a nested LISP list. Each entry is a two-element list of a text key and
    ''' a value: text, T or nil for check boxes, a double or nil for numeric boxes, and a nested
    ''' list of rows for the parcel grid. The key strings must match exactly what the LISP side
    ''' looks up.
    ''' </summary>
    Public Function ReturnList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Dim qD_VelData As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim qLH_Values As New List(Of String())

        For rowIndex As Integer = 0 To Me.dgParcel.Rows.Count - 1
            ' Each grid row is captured as three trimmed strings before any other work; the parcel
            ' values are returned as text, not converted to numbers.
            qLH_Values.Add({Me.dgParcel.Rows(rowIndex).Cells(0).Value.ToString().Trim(), Me.dgParcel.Rows(rowIndex).Cells(1).Value.trim(),
                           Me.dgParcel.Rows(rowIndex).Cells(2).Value.ToString().Trim()})
        Next

        ' In parcel mode the grid is saved to the current settings file as a side effect. The
        ' Boolean result is ignored, so a path without an extension is silently not written.
        If Not frmVolGridTic3dDirtDemonIndicator Then
            WriteGridVolTicSettings(Me.lblSettingsFile.Text)
        End If

        ' Opens the outer list; it is closed by the last ListEnd of the method.
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))

        'frmVolGridTic3dSite
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dSite"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboSite.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dImportText()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dImportText"))
        If Me.chkImportText.Checked Then
            ' A checked box becomes T, and an unchecked box becomes nil, which is the only false
            ' value in LISP.
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, Me.chkImportText.Checked))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dReportFile()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dReportFile"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.txtOutputReportFile.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'chkProcessOverallParcels
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dchkProcessOverallParcels"))
        If Me.chkProcessOverallParcels.Checked Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, Me.chkProcessOverallParcels.Checked))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'overall-parcel-ts 
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "overall-parcel-ts"))
        ' An empty text box gives nil. Any other text goes through CDbl and throws
        ' InvalidCastException when it is not numeric, which cmdOK_Click reports to the user.
        If Me.txtOverallTopSoil.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtOverallTopSoil.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'overall-parcel-pregrade         
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "overall-parcel-pregrade"))
        If Me.txtOverallPregrade.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtOverallPregrade.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dDraftTable()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dDraftTable"))
        If Me.chkDraftTableInDrawing.Checked Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, Me.chkDraftTableInDrawing.Checked))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dGridSize()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dGridSize"))
        If Me.txtGridSpacing.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtGridSpacing.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dNewSurfaceName()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dNewSurfaceName"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.txtSurfaceToCreate.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dNewSurfaceStyle()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dNewSurfaceStyle"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboSurfaceStyle.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dFillDepth()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dFillDepth"))
        If Me.txtFillDepth.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtFillDepth.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))


        'frmVolGridTic3dchkCreateSurf()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dchkCreateSurf"))
        If Me.chkCreateSurface.Checked Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, Me.chkCreateSurface.Checked))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dScale()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dScale"))
        If Me.txtScale.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtScale.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dTableScale()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dTableScale"))
        If Me.txtTableHeight.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtTableHeight.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))


        'frmVolGridTic3dVolTxtHt()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dVolTxtHt"))
        If Me.txtParcelVolumeTextHeight.Text = "" Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtParcelVolumeTextHeight.Text)))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3BottomSurface()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3BottomSurface"))
        ' The first surface combo is sent under the bottom-surface key, and the second under the
        ' top-surface key below.
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboFirstSurface.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3TopSurface()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3TopSurface"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboSecondSurface.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))


        'frmVolGridTic3dchkCreateSurf()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        ' Sends the same key and value as the earlier chkCreateSurf entry, so the list holds that
        ' pair twice; a LISP assoc lookup returns the first one.
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dchkCreateSurf"))
        If Me.chkCreateSurface.Checked Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, Me.chkCreateSurface.Checked))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))


        'frmVolGridTic3dDirtDemonIndicator()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dDirtDemonIndicator"))
        ' Tells the caller whether the form ran in .ASC mode.
        If frmVolGridTic3dDirtDemonIndicator Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom, frmVolGridTic3dDirtDemonIndicator))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'overall-parcel
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "overall-parcel"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboOverallParcel.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'overall-site
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "overall-site"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.cboOverallSite.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))


        'frmVolGridTic3dSettingsFile()
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dSettingsFile"))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.lblSettingsFile.Text))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        'frmVolGridTic3dReturnList
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmVolGridTic3dReturnList"))

        ' With rows present the value is a list of three-string lists. For example, two rows give
        ' ("frmVolGridTic3dReturnList" (("Lot 1" "0.5" "0.2") ("Lot 2" "0" "0"))); an empty grid
        ' gives nil instead.
        If qLH_Values.Count > 0 Then
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
            For Each im_dummy As String() In qLH_Values
                qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
                qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, im_dummy(0)))
                qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, im_dummy(1)))
                qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, im_dummy(2)))
                qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
            Next
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
        Else
            qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
        End If

        ' The first ListEnd closes the ReturnList entry, and the second closes the outer list
        ' opened at the start.
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
        qD_VelData.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        Return qD_VelData

    End Function

    ''' <summary>
    ''' The overall site, parcel, top soil and pregrade controls are usable only while processing of
    ''' overall parcels is checked.
    ''' </summary>
    Private Sub chkProcessOverallParcels_CheckedChanged(sender As Object, e As EventArgs) Handles chkProcessOverallParcels.CheckedChanged

        Dim _newState As Boolean = Me.chkProcessOverallParcels.Checked
        Me.cboOverallSite.Enabled = _newState
        Me.cboOverallParcel.Enabled = _newState
        Me.txtOverallTopSoil.Enabled = _newState
        Me.txtOverallPregrade.Enabled = _newState

    End Sub

    ''' <summary>
    ''' Refills the overall parcel combo with the sorted parcels of the chosen overall site and
    ''' selects the first. The selection is cleared before the items so that no stale choice remains
    ''' when the site has no parcels.
    ''' </summary>
    Private Sub cboOverallSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOverallSite.SelectedIndexChanged

        Dim qS_Parcels() As String
        qS_Parcels = solleRen_GetParcelsListBySite(Me.cboOverallSite.Text)

        Me.cboOverallParcel.SelectedIndex = -1
        Me.cboOverallParcel.Items.Clear()

        If qS_Parcels IsNot Nothing Then

            Array.Sort(qS_Parcels)
            If qS_Parcels.Length > 0 Then
                Me.cboOverallParcel.Items.AddRange(qS_Parcels)
                Me.cboOverallParcel.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub chkOutputReport_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputReport.CheckedChanged
        ' The report path can be edited only while report output is checked; its text is returned
        ' whether or not the box is checked.
        Me.txtOutputReportFile.Enabled = Me.chkOutputReport.Checked
    End Sub

    Private Sub chkCreateSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateSurface.CheckedChanged
        ' The new surface's name and style are only editable when surface creation is checked.
        Me.txtSurfaceToCreate.Enabled = Me.chkCreateSurface.Checked
        Me.cboSurfaceStyle.Enabled = Me.chkCreateSurface.Checked
    End Sub

    Private Sub chkImportText_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportText.CheckedChanged
        ' The volume text height can be edited only while text import is checked.
        Me.txtParcelVolumeTextHeight.Enabled = Me.chkImportText.Checked
    End Sub

    Private Sub Label16_Click(sender As Object, e As EventArgs) Handles Label16.Click

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim qA_Db As Database
        qA_Db = ceDatabase.GetCurDwg
        Try
            ' The help file is looked up through the host's file search for the current drawing.
            ' Any exception from finding or showing it is caught and ignored, so the button then
            ' does nothing.
            Dim qS_HelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qA_Db, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, qS_HelpFile, "Volumes_from_Grid_Tics.htm")
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub GroupBox2_Enter(sender As Object, e As EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
