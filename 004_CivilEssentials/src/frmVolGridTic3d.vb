' Collects settings for a grid-tic volume run in Civil 3D and hands them back as a nested LISP
' list. Load reads the report and settings paths from qGL_Data, fills the site, surface and style
' lists from the active Civil document, and restores saved control values. It then either switches
' to .ASC mode (frmVolGridTic3dDirtDemonIndicator) or fills dgParcel from the settings file. The
' user edits the parcel rows with Add, Delete, Load, Sort and Save As. OK builds the result with
' ReturnList, stores it in qGL_RetVal, saves the control state and closes. Option Compare Text
' makes every = and <> on strings here ignore case.
Option Compare Text

Imports System.IO
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmVolGridTic3d
    ''' <summary>
    ''' The form's result. Load puts a single Nil in it, and only cmdOK_Click replaces it with
    ''' ReturnList's output, so closing the form any other way leaves Nil.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Incoming LISP data that Load searches for the "ReportFile" and "SettingsFile" entries, so it
    ''' has to be assigned before the form is shown.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Settings file path, taken from qGL_Data or else from the restored lblSettingsFile. Its
    ''' extension decides between .ASC mode and the parcel-grid mode, and
    ''' cboSite_SelectedIndexChanged and cmdLoad_Click write it back to lblSettingsFile.
    ''' </summary>
    Public qGL_FileNameIn As String = ""
    Public qGL_ReportFileNameIn As String = ""
    ''' <summary>
    ''' Set to the first site name during Load; no other code here changes it.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' True once Load sees a .ASC settings file. It makes cmdLoad_Click browse for .asc files,
    ''' stops ReturnList from rewriting the settings file, and is sent in the result.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False
    Private Sub frmVolGridTic3d_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Seed the result with Nil before anything else, so a cancelled or failed dialog still
        ' returns a value.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim qFL_FilterAndData As New ArrayList
        qFL_FilterAndData.Clear()
        qFL_FilterAndData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ReportFile")
        ' Only the first element returned for the key is used, and only if it is not Nothing.
        If qFL_FilterAndData.Count > 0 AndAlso qFL_FilterAndData(0) IsNot Nothing Then qGL_ReportFileNameIn = qFL_FilterAndData(0).ToString

        'Sites Data

        Dim sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
        Dim j As Integer = 0
        If sites.Count > 0 Then
            ' The array is sized from Sites.Count, and j fills it in enumeration order.
            Dim s2 As String() = New String(sites.Count - 1) {}
            For Each site As AeccSite In sites
                s2(j) = site.Name
                Dim p2 As Integer = site.Parcels.Count
                j = j + 1
            Next
            cboSite.Items.AddRange(s2)
            cboOverallSite.Items.AddRange(s2)
            ' Selecting index 0 raises cboSite_SelectedIndexChanged and
            ' cboOverallSite_SelectedIndexChanged. Those fill lstParcel and cboOverallParcel with
            ' the sorted parcels of the first site.
            frmVolGridTic3dSite = s2(0)
            cboSite.SelectedIndex = 0
            cboOverallSite.SelectedIndex = 0
        End If


        'surfaces Data

        Dim qL_Surfaces As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' With no surfaces, Count - 1 is -1 and VB creates an empty array, so both surface combos
        ' simply stay empty.
        Dim o2 As Object() = New Object(qL_Surfaces.Count - 1) {}
        Dim k As Integer = 0
        For k = 0 To qL_Surfaces.Count - 1
            o2(k) = qL_Surfaces.Item(k).Name
        Next
        cboFirstSurface.Items.AddRange(o2)
        cboSecondSurface.Items.AddRange(o2)


        Dim qL_surfaceStyles As AeccSurfaceStyle = Nothing

        cboSurfaceStyle.Items.Clear()
        ' Style names are listed in the collection's index order, and the first one is preselected
        ' when any exist.
        For i As Integer = 0 To ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Count - 1
            qL_surfaceStyles = ceApp.AeccCOMApp.ActiveDocument.Database.SurfaceStyles.Item(i)
            cboSurfaceStyle.Items.Add(qL_surfaceStyles.Name)
        Next
        If cboSurfaceStyle.Items.Count > 0 Then cboSurfaceStyle.SelectedIndex = 0

        Dim qFL_SC As String = "frmVolGridTic3d"
        Dim qFL_SM As String = "*}"
        ' Must match the list in cmdOK_Click so every saved value comes back. Restoring runs after
        ' the lists are filled and before the settings file is read, so a restored lblSettingsFile
        ' can act as the fallback path below.
        Dim qFL_SL As String() = {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing", "txtFillDepth", "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing", "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate", "chkImportText", "txtScale", "txtParcelVolumeTextHeight", "lblSettingsFile", "cboSite", "cboOverallSite", "chkProcessOverallParcels", "cboSurfaceStyle"}
        qM_WinAcad.solleRen_RestoreFormStateFromDictionary(Me, qFL_SC, qFL_SL, qFL_SM)

        qFL_FilterAndData.Clear()
        ' A settings path passed in qGL_Data takes priority over the restored label and overwrites
        ' it.
        qFL_FilterAndData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "SettingsFile")
        If qFL_FilterAndData.Count > 0 AndAlso qFL_FilterAndData(0) IsNot Nothing Then
            qGL_FileNameIn = qFL_FilterAndData(0).ToString
            lblSettingsFile.Text = qGL_FileNameIn
        End If
        ' Falls back to the restored values when the caller passed no paths. For example, an empty
        ' qGL_FileNameIn and a restored label "C:\jobs\lots.csv" give qGL_FileNameIn =
        ' "C:\jobs\lots.csv".
        If qGL_FileNameIn = "" And lblSettingsFile.Text <> "" Then qGL_FileNameIn = lblSettingsFile.Text
        If qGL_ReportFileNameIn = "" And txtOutputReportFile.Text <> "" Then qGL_ReportFileNameIn = txtOutputReportFile.Text
        If qGL_FileNameIn <> "" Then
            ' .ASC mode hides the overall-site controls and Save As and removes the Parcels tab.
            ' Unchecking chkProcessOverallParcels raises its handler, which also disables the
            ' overall inputs.
            If Path.GetExtension(qGL_FileNameIn).ToUpper = ".ASC" Then
                chkProcessOverallParcels.Enabled = True
                chkProcessOverallParcels.Checked = False
                cboOverallSite.Visible = False
                cboOverallParcel.Visible = False
                Label12.Visible = False
                Label9.Visible = False
                manyarea_VolGridTic3d_TabControl1.TabPages.Remove(tbParcels)
                manyarea_VolGridTic3d_TabControl1.Update()
                frmVolGridTic3dDirtDemonIndicator = True
                cmdSaveAs.Visible = False
            Else
                ' A missing file gives an empty list, so no rows are added. Index 0 is the site
                ' line and is dropped, so at least two lines are needed before any parcel appears.
                ' Each later line needs at least three fields. Unlike cmdLoad_Click, the site on
                ' the first line does not select cboSite here.
                Dim gridvolTicSettingslist As Generic.List(Of String()) = If(File.Exists(qGL_FileNameIn), ReadGridVolTics3DSettings(qGL_FileNameIn), New Generic.List(Of String()))
                If gridvolTicSettingslist.Count > 1 Then
                    gridvolTicSettingslist.RemoveAt(0)
                    For Each strarray As String() In gridvolTicSettingslist
                        Dim i = dgParcel.Rows.Add()
                        With dgParcel.Rows(i)
                            .Cells(0).Value = strarray(0)
                            .Cells(1).Value = strarray(1)
                            .Cells(2).Value = strarray(2)
                        End With
                    Next
                End If
                ' Restores the overall-parcel controls for any non-.ASC path, because the restored
                ' form state may have left them hidden.
                chkProcessOverallParcels.Enabled = True
                cboOverallSite.Visible = True
                cboOverallParcel.Visible = True
                Label12.Visible = True
                Label9.Visible = True
            End If
        End If
        ' A report path passed in qGL_Data, or the restored text, is written back to the text box.
        ' An empty value leaves the restored text unchanged.
        If qGL_ReportFileNameIn <> "" Then txtOutputReportFile.Text = qGL_ReportFileNameIn
    End Sub

    Private Sub cboSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSite.SelectedIndexChanged
        ' Called on every site change, including the one Load triggers. The parcel list is rebuilt
        ' sorted, and the first parcel is selected when the site has any.
        Dim rg_Parcels As String() = qM_PickAndConvert.solleRen_GetParcelsListBySite(cboSite.Text)
        lstParcel.Items.Clear()
        ' Puts the last loaded settings path back in the label on each site change. For this
        ' reason cmdLoad_Click changes the site first and sets the label afterwards.
        If qGL_FileNameIn <> "" Then
            lblSettingsFile.Text = qGL_FileNameIn
        End If
        lstParcel.SelectedIndex = -1
        If rg_Parcels IsNot Nothing Then
            Array.Sort(rg_Parcels)
            If rg_Parcels.Length > 0 Then
                lstParcel.Items.AddRange(rg_Parcels)
                lstParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns one string array per line, including the site line at index 0. A .csv extension (any
    ''' case) uses ";" as the separator and anything else uses a space. Example: "Lot1;0.15;0.3"
    ''' gives {"Lot1","0.15","0.3"}. With a space, a line of more than three fields keeps its last
    ''' two as the depths and joins the rest as the name. File.ReadAllLines throws if the file is
    ''' missing, and an empty file gives an empty list.
    ''' </summary>
    Public Function ReadGridVolTics3DSettings(ByVal q_PathFile As String) As Generic.List(Of String())
        Dim qFL_SO As String
        Dim gridvolTicListList As New Generic.List(Of String())
        If Path.GetExtension(q_PathFile).ToUpper = ".CSV" Then
            qFL_SO = ";"
        Else
            qFL_SO = " "
        End If
        Dim lines As String() = File.ReadAllLines(q_PathFile)
        For Each line As String In lines
            Dim arrStr As String() = line.Split(qFL_SO)
            ' This reshaping happens only for the space separator. Example: "Lot 12 A 0.15 0.3"
            ' splits into five fields and becomes {"Lot 12 A","0.15","0.3"}. A double space adds
            ' an empty field: "Lot1  0.15 0.3" gives {"Lot1","","0.15","0.3"} and then {"Lot1
            ' ","0.15","0.3"}. Lines with three or fewer fields are kept as split.
            If qFL_SO = " " AndAlso arrStr.Length > 3 Then
                arrStr = {String.Join(" ", arrStr, 0, arrStr.Length - 2), arrStr(arrStr.Length - 2), arrStr(arrStr.Length - 1)}
            End If
            gridvolTicListList.Add(arrStr)
        Next
        Return gridvolTicListList
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' A settings file has to exist on disk in both modes, including .ASC mode, before anything
        ' is returned.
        If File.Exists(lblSettingsFile.Text) = False Then
            MsgBox("Settings file does not exist. Please select a settings file.")
            Return
        End If
        Dim qFL_RetVal As ResultBuffer
        Try
            ' CDbl in ReturnList throws InvalidCastException on a non-numeric overall, grid, fill,
            ' scale or height field. ReturnList has already rewritten the settings file by then
            ' (outside .ASC mode), so the file can change even when OK is rejected.
            qFL_RetVal = ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Return
        End Try
        ' The seeded Nil buffer is disposed before the new result takes its place.
        qGL_RetVal.Dispose()
        qGL_RetVal = qFL_RetVal

        Dim qFL_SC As String = "frmVolGridTic3d"
        Dim qFL_SM As String = "*}"
        ' Same control list as in Load, so the values saved here come back the next time the form
        ' opens.
        Dim qFL_SL As String() = {"cboFirstSurface", "cboSecondSurface", "txtGridSpacing", "txtFillDepth", "chkOutputReport", "txtOutputReportFile", "chkDraftTableInDrawing", "txtTableHeight", "chkCreateSurface", "txtSurfaceToCreate", "chkImportText", "txtScale", "txtParcelVolumeTextHeight", "lblSettingsFile", "cboSite", "cboOverallSite", "chkProcessOverallParcels", "cboSurfaceStyle"}
        qM_WinAcad.solleRen_SaveFormStateToAutoCADDictionary(Me, qFL_SC, qFL_SL, qFL_SM)
        'Here we are saving the state of the form to the dictionary.
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLoad.Click
        ' .ASC mode only lets the user pick a file and shows its path. The file is not read here.
        ' The dialog opens in the drawing's folder and suggests "<drawing name>-Subsites.ASC".
        If frmVolGridTic3dDirtDemonIndicator = True Then
            Dim qFL_FD As String = ((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))).ToString) + Path.GetFileNameWithoutExtension((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))).ToString) + "-Subsites.ASC"
            Dim openFileDialog1 As New OpenFileDialog()
            openFileDialog1.InitialDirectory = (CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))).ToString
            openFileDialog1.FileName = Path.GetFileNameWithoutExtension((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))).ToString) + "-Subsites.ASC"
            openFileDialog1.Filter = "asc files(asc)|*.asc"
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                lblSettingsFile.Text = openFileDialog1.FileName
            End If
            If openFileDialog1 IsNot Nothing Then openFileDialog1.Dispose()
            Exit Sub
        Else
            Dim qFL_FD As String = ((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))).ToString) + Path.GetFileNameWithoutExtension((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))).ToString) + "-Subsites.ASC"
            Dim openFileDialog2 As New OpenFileDialog()
            openFileDialog2.InitialDirectory = (CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))).ToString
            openFileDialog2.Filter = "mvol files(csv)|*.csv"
            If openFileDialog2.ShowDialog() = DialogResult.OK Then
                Dim sTmp As String = openFileDialog2.FileName

                ' Read each line of the file into a string array. Each element
                ' of the array is one line of the file.
                Dim sTmpAr() As String = File.ReadAllLines(sTmp)
                If openFileDialog2 IsNot Nothing Then openFileDialog2.Dispose()

                Dim qFL_Iter As Integer = 1
                Dim qFL_SiteLIne As String = sTmpAr(0)
                Dim sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
                ' List.Contains compares with the default, case-sensitive string comparer, not
                ' Option Compare Text. The first line has to match a site name exactly.
                Dim qFL_s = New List(Of String)
                For Each site As AeccSite In sites
                    qFL_s.Add(site.Name)
                Next

                ' The grid is cleared before the site check, so a file whose first line names no
                ' site leaves the grid empty and cboSite unselected.
                dgParcel.Rows.Clear()
                If qFL_s.Contains(qFL_SiteLIne) Then
                    ' Changing the site first lets its handler reset lblSettingsFile to the old
                    ' qGL_FileNameIn. The next two lines then overwrite it with the new file.
                    cboSite.SelectedItem = qFL_SiteLIne
                    lblSettingsFile.Text = sTmp
                    qGL_FileNameIn = sTmp
                    Dim gridvolTicSettingslist As Generic.List(Of String()) = ReadGridVolTics3DSettings(sTmp)
                    If gridvolTicSettingslist.Count > 1 Then
                        gridvolTicSettingslist.RemoveAt(0)
                        For Each strarray As String() In gridvolTicSettingslist
                            Dim i = dgParcel.Rows.Add()
                            With dgParcel.Rows(i)
                                .Cells(0).Value = strarray(0)
                                .Cells(1).Value = strarray(1)
                                .Cells(2).Value = strarray(2)
                            End With
                        Next
                    End If
                Else
                    cboSite.SelectedIndex = -1
                End If
            Else
                openFileDialog2.Dispose()
            End If
        End If
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveAs.Click
        ' The default extension follows the current settings file. ".csv" (any case) stays ".csv"
        ' and anything else becomes ".in". Example: an empty label in a drawing "plan.dwg"
        ' suggests DWGPREFIX + "plan.in". The label "C:\jobs\lots.csv" suggests DWGPREFIX +
        ' "lots.csv", in the drawing's folder rather than the label's.
        Dim qFL_CCN_FileName As String = lblSettingsFile.Text
        Dim ext As String
        If Path.GetExtension(qFL_CCN_FileName).ToUpper.ToString = ".CSV" Then
            ext = ".csv"
        Else
            ext = ".in"
        End If
        If qFL_CCN_FileName = "" Then qFL_CCN_FileName = (CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))).ToString
        Dim qqFD As String = ((CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))).ToString) + Path.GetFileNameWithoutExtension(qFL_CCN_FileName) + ext
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.InitialDirectory = qqFD
        saveFileDialog1.FileName = qqFD
        saveFileDialog1.Filter = ext + " files(asc)|*" + ext
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True
        If (saveFileDialog1.ShowDialog() = DialogResult.OK) Then
            lblSettingsFile.Text = saveFileDialog1.FileName
            qqFD = saveFileDialog1.FileName
        Else
            saveFileDialog1.Dispose()
            Exit Sub
        End If
        If saveFileDialog1 IsNot Nothing Then saveFileDialog1.Dispose()

        ' WriteGridVolTicSettings returns False when the chosen name lacks an extension or a base
        ' name, or when no site is selected.
        If WriteGridVolTicSettings(qqFD) = False Then
            MsgBox("Saveas didn't succeed." + vbCr + "Please check filename or if site is has been selected")
        End If
    End Sub


    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        ' Removing rows shrinks SelectedRows, so index 0 is taken again until none remain. With no
        ' selection, the row holding the current cell is removed instead.
        If dgParcel.Rows.Count > 0 Then
            If dgParcel.SelectedRows.Count > 0 Then
                Do While dgParcel.SelectedRows.Count > 0
                    dgParcel.Rows.Remove(dgParcel.SelectedRows(0))
                Loop
            Else
                dgParcel.Rows.Remove(dgParcel.CurrentRow)
            End If
        End If
    End Sub

    Private Sub cmdSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSort.Click
        ' Sorts by the parcel name column as text, ascending.
        dgParcel.Sort(dgParcel.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        ' Both depths must pass IsNumeric. They are stored in the grid as the typed text, not as
        ' numbers.
        If IsNumeric(txtTopSoil.Text) = False Then
            MsgBox("Top Soil must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtPregrade.Text) = False Then
            MsgBox("Pregrade must be numeric")
            Exit Sub
        End If

        If lstParcel.SelectedItem IsNot Nothing Then
            Dim strStr As String = lstParcel.SelectedItem.ToString
            Dim qFL_Test As New List(Of String)
            ' The duplicate check ignores case: "lot1" is rejected when "LOT1" is already listed.
            ' Every row's first cell must hold a value for ToString.
            For q As Integer = 0 To dgParcel.Rows.Count - 1
                qFL_Test.Add((dgParcel.Rows(q).Cells(0).Value.ToString).ToUpper)
            Next
            If qFL_Test.IndexOf(strStr.ToUpper) = -1 Then
                Dim i = dgParcel.Rows.Add()
                With dgParcel.Rows(i)
                    .Cells(0).Value = strStr
                    .Cells(1).Value = txtTopSoil.Text
                    .Cells(2).Value = txtPregrade.Text
                End With
            Else
                MsgBox("Parcel is in the list")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the site name, then one "name;topsoil;pregrade" line per grid row. ".csv" (any case)
    ''' uses ";" and any other extension uses a space, the same choice ReadGridVolTics3DSettings
    ''' makes. With a space, a name containing spaces still reads back whole, because the reader
    ''' rejoins all but the last two fields.
    ''' </summary>
    Public Function WriteGridVolTicSettings(ByVal q_FileName As String) As Boolean
        ' Both parts are needed. "C:\x\.csv" has an extension but an empty base name, so it
        ' returns False without writing.
        If Path.GetExtension(q_FileName) <> "" And Path.GetFileNameWithoutExtension(q_FileName) <> "" Then
            Dim qFL_SO As String
            If Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
                qFL_SO = ";"
            Else
                qFL_SO = " "
            End If
            If cboSite.Text <> "" Then
                ' File.CreateText overwrites an existing file. The Finally below closes the writer
                ' even when a row with an empty cell throws, and that exception still reaches the
                ' caller.
                Dim templateFile As TextWriter = File.CreateText(q_FileName)

                ' Put some text in the template file. 
                Try
                    templateFile.WriteLine(cboSite.Text)
                    For i As Integer = 0 To dgParcel.Rows.Count - 1
                        Dim qFL_Line As String = dgParcel.Rows(i).Cells(0).Value.ToString + qFL_SO + dgParcel.Rows(i).Cells(1).Value.ToString + qFL_SO + dgParcel.Rows(i).Cells(2).Value.ToString
                        templateFile.WriteLine(qFL_Line)
                    Next
                    templateFile.Flush()
                Finally
                    ' Close the stream.
                    templateFile.Close()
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
    ''' Builds one outer list of (key value) sublists. Flags become T or Nil. Numeric text becomes a
    ''' Double, or Nil when empty. Names and paths stay text. Example start: (("frmVolGridTic3dSite"
    ''' "Site1") ("frmVolGridTic3dImportText" nil) ...).
    ''' </summary>
    Public Function ReturnList() As ResultBuffer
        Dim returnVal As New ResultBuffer
        Dim test As New Generic.List(Of String())
        For q As Integer = 0 To dgParcel.Rows.Count - 1
            ' Parcel rows are trimmed and kept as text, so the depths stay strings in the result.
            test.Add({dgParcel.Rows(q).Cells(0).Value.ToString.Trim, dgParcel.Rows(q).Cells(1).Value.trim, dgParcel.Rows(q).Cells(2).Value.ToString.Trim})
        Next

        ' The settings file is rewritten from the grid before any value is converted. The Boolean
        ' result of the write is ignored.
        If frmVolGridTic3dDirtDemonIndicator = False Then
            WriteGridVolTicSettings(lblSettingsFile.Text)
        End If

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dSite"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboSite.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dImportText"))
        If chkImportText.Checked = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, chkImportText.Checked))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dReportFile"))
        ' The report path is sent even when chkOutputReport is unchecked. That checkbox is not
        ' part of the result.
        returnVal.Add(New TypedValue(LispDataType.Text, txtOutputReportFile.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dchkProcessOverallParcels"))
        If chkProcessOverallParcels.Checked = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, chkProcessOverallParcels.Checked))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))


        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "overall-parcel-ts"))
        ' The overall values are sent whether or not chkProcessOverallParcels is checked.
        ' Non-numeric text makes CDbl throw, and cmdOK_Click catches that.
        If txtOverallTopSoil.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtOverallTopSoil.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "overall-parcel-pregrade"))
        If txtOverallPregrade.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtOverallPregrade.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dDraftTable"))
        If chkDraftTableInDrawing.Checked = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, chkDraftTableInDrawing.Checked))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dGridSize"))
        If txtGridSpacing.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtGridSpacing.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dNewSurfaceName"))
        returnVal.Add(New TypedValue(LispDataType.Text, txtSurfaceToCreate.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dNewSurfaceStyle"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboSurfaceStyle.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dFillDepth"))
        If txtFillDepth.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtFillDepth.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dchkCreateSurf"))
        If chkCreateSurface.Checked = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, chkCreateSurface.Checked))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dScale"))
        If txtScale.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtScale.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dTableScale"))
        If txtTableHeight.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtTableHeight.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dVolTxtHt"))
        If txtParcelVolumeTextHeight.Text = "" Then
            returnVal.Add(New TypedValue(LispDataType.Nil))
        Else
            returnVal.Add(New TypedValue(LispDataType.Double, CDbl(txtParcelVolumeTextHeight.Text)))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        ' cboFirstSurface is sent as the bottom surface and cboSecondSurface as the top surface.
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3BottomSurface"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboFirstSurface.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3TopSurface"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboSecondSurface.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dchkCreateSurf"))
        If chkCreateSurface.Checked = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, chkCreateSurface.Checked))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dDirtDemonIndicator"))
        If frmVolGridTic3dDirtDemonIndicator = True Then
            returnVal.Add(New TypedValue(LispDataType.T_atom, frmVolGridTic3dDirtDemonIndicator))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))



        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "overall-parcel"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboOverallParcel.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "overall-site"))
        returnVal.Add(New TypedValue(LispDataType.Text, cboOverallSite.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dSettingsFile"))
        returnVal.Add(New TypedValue(LispDataType.Text, lblSettingsFile.Text))
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        ' Rows are nested as a list of three-string lists. Example: one row Lot1/0.15/0.3 gives
        ' ("frmVolGridTic3dReturnList" (("Lot1" "0.15" "0.3"))). An empty grid gives Nil in place
        ' of the list.
        returnVal.Add(New TypedValue(LispDataType.ListBegin))
        returnVal.Add(New TypedValue(LispDataType.Text, "frmVolGridTic3dReturnList"))
        If test.Count > 0 Then
            returnVal.Add(New TypedValue(LispDataType.ListBegin))
            For Each strarr As String() In test
                returnVal.Add(New TypedValue(LispDataType.ListBegin))
                returnVal.Add(New TypedValue(LispDataType.Text, strarr(0)))
                returnVal.Add(New TypedValue(LispDataType.Text, strarr(1)))
                returnVal.Add(New TypedValue(LispDataType.Text, strarr(2)))
                returnVal.Add(New TypedValue(LispDataType.ListEnd))
            Next
            returnVal.Add(New TypedValue(LispDataType.ListEnd))
        Else
            returnVal.Add(New TypedValue(LispDataType.Nil))
        End If
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        ' Closes the outer list opened first. Each ListBegin above has its matching ListEnd.
        returnVal.Add(New TypedValue(LispDataType.ListEnd))

        Return returnVal
    End Function

    Private Sub chkProcessOverallParcels_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkProcessOverallParcels.CheckedChanged
        ' The four overall inputs are enabled only while the box is checked. ReturnList still
        ' reads them when they are disabled.
        Dim qFL_Bool As Boolean = chkProcessOverallParcels.Checked
        cboOverallSite.Enabled = qFL_Bool
        cboOverallParcel.Enabled = qFL_Bool
        txtOverallTopSoil.Enabled = qFL_Bool
        txtOverallPregrade.Enabled = qFL_Bool
    End Sub

    Private Sub cboOverallSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboOverallSite.SelectedIndexChanged
        ' Like cboSite_SelectedIndexChanged, but it fills cboOverallParcel. The selection is
        ' cleared before the items, and the first sorted parcel is then picked if any exist.
        Dim rg_Parcels As String() = qM_PickAndConvert.solleRen_GetParcelsListBySite(cboOverallSite.Text)
        cboOverallParcel.SelectedIndex = -1
        cboOverallParcel.Items.Clear()
        If rg_Parcels IsNot Nothing Then
            Array.Sort(rg_Parcels)
            If rg_Parcels.Length > 0 Then
                cboOverallParcel.Items.AddRange(rg_Parcels)
                cboOverallParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub chkOutputReport_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOutputReport.CheckedChanged
        txtOutputReportFile.Enabled = chkOutputReport.Checked
    End Sub

    Private Sub chkCreateSurface_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCreateSurface.CheckedChanged
        ' The surface name and style are editable only when a surface is to be created. ReturnList
        ' sends both either way.
        txtSurfaceToCreate.Enabled = chkCreateSurface.Checked
        cboSurfaceStyle.Enabled = chkCreateSurface.Checked
    End Sub

    Private Sub chkImportText_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkImportText.CheckedChanged
        txtParcelVolumeTextHeight.Enabled = chkImportText.Checked
    End Sub

    Private Sub Label16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label16.Click

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        ' FindFile searches the host's support paths for the help file. Any exception from finding
        ' the file or opening help is caught and ignored, so the click then does nothing further.
        Dim qFL_HP As Database = ceDatabase.GetCurDwg
        Try

            Dim helppath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qFL_HP, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helppath, "Volumes_from_Grid_Tics.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub GroupBox2_Enter(sender As Object, e As EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
