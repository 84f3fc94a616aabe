' Dialog that collects settings for a volume calculation over the drawing's Civil 3D sites,
' parcels and surfaces, and hands them back to the caller as a ResultBuffer. The caller fills
' qGL_Data before showing the form. Load reads the report and settings file paths from qGL_Data
' and fills the site and surface lists. It then either loads a parcel table from the settings file
' or, when that file is .ASC, switches to a reduced mode flagged by
' frmVolGridTic3dDirtDemonIndicator. On OK, ReturnList saves the grid back to the settings file in
' normal mode and builds the buffer stored in qGL_RetVal. Option Compare Text makes every = and <>
' between strings in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class frmVolprism3d
    ''' <summary>
    ''' Result the caller reads after the form closes. Load seeds it with a single 5019 value, so
    ''' closing by Cancel or the window leaves that value; only an OK that gets through ReturnList
    ''' replaces it.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer()
    ''' <summary>
    ''' Input from the caller, read once in Load for the "ReportFile" and "SettingsFile" entries, so
    ''' it must be set before the form is shown.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Public qGL_FileNameIn As String = ""
    Public qGL_ReportFileNameIn As String = ""

    ''' <summary>
    ''' Site picked at load: the drawing's first site, replaced by the settings file's site when the
    ''' drawing has it. Later picks in cboSite do not update it.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' Set True in Load when the settings file is .ASC. Then the parcels tab is removed, no parcel
    ''' rows are read, cmdLoad only records an .asc path, and ReturnList skips writing the settings
    ''' file.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False

    Private Sub frmVolGridTic3d_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        qGL_RetVal.Add(New TypedValue(5019)) 'Need to return with a null value if this form is canceled

        Dim ciSIPL As New ArrayList()
        Dim qHasCivil As Boolean = False
        ciSIPL.Clear()
        ' Only the first value found under each key is used; an empty result leaves the path as it
        ' was.
        ciSIPL = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ReportFile")
        If (ciSIPL.Count > 0) Then
            If (ciSIPL(0) IsNot Nothing) Then
                qGL_ReportFileNameIn = ciSIPL(0).ToString
            End If
        End If
        ciSIPL.Clear()
        ciSIPL = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "SettingsFile")

        If (ciSIPL.Count > 0) Then
            If (ciSIPL(0) IsNot Nothing) Then
                qGL_FileNameIn = ciSIPL(0).ToString
                lblSettingsFile.Text = qGL_FileNameIn
            End If
        End If
        ' When the caller sent no path, fall back to the text the label and text box already hold
        ' at load.
        If ((qGL_FileNameIn = "") And (lblSettingsFile.Text <> "")) Then qGL_FileNameIn = lblSettingsFile.Text
        If ((qGL_ReportFileNameIn = "") And (txtOutputReportFile.Text <> "")) Then qGL_ReportFileNameIn = txtOutputReportFile.Text

        ' Any extension other than .ASC counts as the Civil case, including an empty path, whose
        ' extension is "".
        If ((Path.GetExtension(qGL_FileNameIn)).ToUpper = ".ASC") = True Then
            qHasCivil = False
        Else
            qHasCivil = True
        End If
        Dim sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
        Dim site As AeccSite
        Dim ii As Integer = 0
        ' Setting SelectedIndex below raises both SelectedIndexChanged handlers, which fill
        ' lstParcel and cboOverallParcel from the first site's parcels. With no sites both combos
        ' stay empty and frmVolGridTic3dSite stays blank.
        If ((qHasCivil) And (sites.Count > 0)) Then
            Dim qSiteNamesListPre(sites.Count - 1) As String
            For Each site In sites
                qSiteNamesListPre(ii) = site.Name
                Dim qParcelCount As Integer = site.Parcels.Count
                ii += 1
            Next site
            cboSite.Items.AddRange(qSiteNamesListPre)
            cboOverallSite.Items.AddRange(qSiteNamesListPre)
            frmVolGridTic3dSite = qSiteNamesListPre(0)
            cboSite.SelectedIndex = 0
            cboOverallSite.SelectedIndex = 0
        End If
        Dim surfaces As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' With no surfaces the upper bound is -1, giving an empty array, so the three surface
        ' combos get no items.
        Dim qSurfaceNames(surfaces.Count - 1) As Object
        For ii = 0 To surfaces.Count - 1
            qSurfaceNames(ii) = surfaces(ii).Name
        Next
        cboFirstSurface.Items.AddRange(qSurfaceNames)
        cboSecondSurface.Items.AddRange(qSurfaceNames)
        cboThirdSurface.Items.AddRange(qSurfaceNames)

        ' With no settings path neither branch runs, and the overall-parcel controls keep their
        ' designer state.
        If (qGL_FileNameIn <> "") Then
            If (qHasCivil = False) Then
                chkProcessOverallParcels.Enabled = True
                chkProcessOverallParcels.Checked = False
                cboOverallSite.Visible = False
                cboOverallParcel.Visible = False
                Label12.Visible = False
                Label9.Visible = False
                ' In this mode no parcel rows are read from the file, so the grid starts empty.
                manyarea_VolGridTic3d_TabControl1.TabPages.Remove(tbParcels)
                manyarea_VolGridTic3d_TabControl1.Update()
                frmVolGridTic3dDirtDemonIndicator = True
                cmdSaveAs.Visible = False
            Else
                ' The parsed list still holds the header line as its first entry.
                Dim qTest = ReadGridVolTics3DSettings(qGL_FileNameIn)
                ' Line one of the file holds the site name, which is selected when the drawing has
                ' it. More than one line means there is at least one parcel row. Every later line
                ' must split into at least three fields.
                If (qTest.Count > 0) Then
                    ' The raw first line is read again so that a site name containing spaces stays
                    ' whole; the space split in ReadGridVolTics3DSettings would break it into
                    ' fields.
                    Dim qFileSite As String = File.ReadAllLines(qGL_FileNameIn)(0)
                    If cboSite.Items.Contains(qFileSite) Then
                        cboSite.SelectedItem = qFileSite
                        frmVolGridTic3dSite = qFileSite
                    End If
                End If
                If (qTest.Count > 1) Then
                    ' Drop the header so that only parcel rows reach the grid, with name, top soil
                    ' and pregrade in cells 0 to 2.
                    qTest.RemoveAt(0)
                    For Each r In qTest
                        Dim ro As Integer = dgParcel.Rows.Add
                        Dim aRow As DataGridViewRow = dgParcel.Rows(ro)
                        aRow.Cells(0).Value = r(0)
                        aRow.Cells(1).Value = r(1)
                        aRow.Cells(2).Value = r(2)
                    Next
                End If

                chkProcessOverallParcels.Enabled = True
                cboOverallSite.Visible = True
                cboOverallParcel.Visible = True
                Label12.Visible = True
                Label9.Visible = True
            End If
        End If

        ' A path from the caller overrides the text box; otherwise the box keeps its own text.
        If (qGL_ReportFileNameIn <> "") Then
            txtOutputReportFile.Text = qGL_ReportFileNameIn
        End If

    End Sub

    Private Sub cboSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSite.SelectedIndexChanged
        Dim qParcelLeft() As String
        ' Parcels come from the site named in the combo. A Nothing or empty result leaves
        ' lstParcel empty with no selection.
        qParcelLeft = qM_PickAndConvert.solleRen_GetParcelsListBySite(cboSite.Text)
        lstParcel.Items.Clear()
        ' This handler also runs when a site is chosen by code, and it resets the label to the
        ' caller's settings path. Code that loads a different file must therefore set the label
        ' after choosing the site.
        If (qGL_FileNameIn <> "") Then
            lblSettingsFile.Text = qGL_FileNameIn
        End If
        lstParcel.SelectedIndex = -1

        If (qParcelLeft Is Nothing = False) Then
            Array.Sort(qParcelLeft)
            If (qParcelLeft.Length > 0) Then
                lstParcel.Items.AddRange(qParcelLeft)
                lstParcel.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a settings file as one string array per line, header included. A .CSV file splits on
    ''' ";" and anything else on a space. In non-CSV files a line with more than three fields keeps
    ''' its last two fields and joins the rest with spaces as the name. A missing file gives an
    ''' empty list.
    ''' </summary>
    Function ReadGridVolTics3DSettings(ByVal q_PathFile As String) As List(Of String())

        Dim qListToReturn As New List(Of String())
        Dim dirtyFileChar As String
        ' ToUpper makes the check case-insensitive, so .csv and .CSV both split on semicolons.
        If ((Path.GetExtension(q_PathFile)).ToUpper = ".CSV") Then
            dirtyFileChar = ";"
        Else
            dirtyFileChar = " "
        End If
        If System.IO.File.Exists(q_PathFile) = True Then
            Dim objReader() As String = System.IO.File.ReadAllLines(q_PathFile)
            For Each ln In objReader
                Dim qFields() As String = ln.Split(dirtyFileChar)
                ' Worked example: "Lot 12 0.5 1.2" splits into four fields and becomes {"Lot 12",
                ' "0.5", "1.2"}, which undoes how WriteGridVolTicSettings joins a spaced name.
                ' Lines with fewer than three fields stay short, and the callers read r(2).
                If (dirtyFileChar = " " AndAlso qFields.Length > 3) Then
                    qFields = New String() {String.Join(" ", qFields, 0, qFields.Length - 2), qFields(qFields.Length - 2), qFields(qFields.Length - 1)}
                End If
                qListToReturn.Add(qFields)
            Next
        End If
        Return qListToReturn

    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim qReply As ResultBuffer
        ' ReturnList converts the overall top soil, overall pregrade and table height boxes with
        ' CDbl, which throws InvalidCastException on non-numeric text. The form then stays open
        ' and qGL_RetVal keeps its seeded value. The settings file may already be written by then,
        ' because ReturnList saves it before building the buffer.
        Try
            qReply = Me.ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Exit Sub
        End Try
        ' Dispose the buffer seeded in Load before the reference is replaced by the new one.
        qGL_RetVal.Dispose() 'found while testing with Zdispose
        qGL_RetVal = qReply
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' qGL_RetVal is left as seeded in Load, which is what the caller receives on cancel.
        Me.Close()

    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click

        ' In the .ASC mode the chosen path is only recorded in the label; the file is not read and
        ' the grid is untouched.
        If frmVolGridTic3dDirtDemonIndicator = True Then
            Dim defaultValue As String = Application.GetSystemVariable("DWGPREFIX").ToString & _
                Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & _
                "-Subsites.ASC"
            Dim dialog As New OpenFileDialog
            dialog.InitialDirectory = defaultValue
            dialog.FileName = defaultValue
            dialog.Filter = "asc files(asc)|*.asc"
            dialog.FilterIndex = 2
            dialog.RestoreDirectory = True
            If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                lblSettingsFile.Text = dialog.FileName
            End If
            If dialog Is Nothing = False Then
                dialog.Dispose()
            End If
            Exit Sub
        End If

        Dim surveyfile As String = String.Concat( _
            Application.GetSystemVariable("DWGPREFIX").ToString(), _
            Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString()), _
            "-Subsites.ASC")
        Dim surveyFilter As String = "mvol files(csv)|*.csv"

        Dim openSurveyFileDialog As New OpenFileDialog()
        ' Normal mode offers only .csv files, starting in the drawing's folder.
        openSurveyFileDialog.InitialDirectory = Application.GetSystemVariable("DWGPREFIX").ToString()
        openSurveyFileDialog.Filter = surveyFilter
        Try
            If (openSurveyFileDialog.ShowDialog() = DialogResult.OK) Then
                Dim qFileNameWPath As String = openSurveyFileDialog.FileName
                ' The whole file is read here for its first line, the site name; the rows are
                ' parsed again by ReadGridVolTics3DSettings below.
                Dim qFileContent() As String = System.IO.File.ReadAllLines(qFileNameWPath)
                If (openSurveyFileDialog IsNot Nothing) Then
                    openSurveyFileDialog.Dispose()
                End If

                Dim qTitle As String = qFileContent(0)
                Dim sites As AeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
                Dim site As AeccSite
                Dim qSiteNamesList As New List(Of String)
                For Each site In sites
                    qSiteNamesList.Add(site.Name)
                Next
                ' The grid is cleared before the site check, so a file whose site is not in the
                ' drawing leaves an empty grid and no site selected.
                dgParcel.Rows.Clear()

                If qSiteNamesList.Contains(qTitle) Then
                    ' Selecting the site first runs cboSite_SelectedIndexChanged, which refills
                    ' lstParcel and resets the label to the caller's path. The next line then
                    ' overwrites the label with the loaded file, so the order matters.
                    cboSite.SelectedItem = qTitle
                    lblSettingsFile.Text = qFileNameWPath
                    Dim qTest = ReadGridVolTics3DSettings(qFileNameWPath)
                    If (qTest.Count > 1) Then
                        qTest.RemoveAt(0)
                        For Each r In qTest
                            Dim ro As Integer = dgParcel.Rows.Add
                            Dim aRow As DataGridViewRow = dgParcel.Rows(ro)
                            aRow.Cells(0).Value = r(0)
                            aRow.Cells(1).Value = r(1)
                            aRow.Cells(2).Value = r(2)
                        Next
                    End If
                Else
                    cboSite.SelectedIndex = -1
                End If
            End If
        Finally
            ' Runs whether or not the dialog was confirmed.
            openSurveyFileDialog.Dispose()
        End Try
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click

        Dim defaultValue As String = lblSettingsFile.Text
        Dim surveyExtension As String
        ' The new file keeps .csv only when the current settings file is .csv. Any other path, an
        ' empty one included, gives .in, which the writer and reader treat as space-separated.
        If (Path.GetExtension(defaultValue)).ToUpper.ToString = ".CSV" Then
            surveyExtension = ".csv"
        Else
            surveyExtension = ".in"
        End If
        ' Worked example: a label of C:\a\lots.csv with DWGPREFIX D:\job\ proposes
        ' D:\job\lots.csv, because the label's own folder is dropped. With an empty label the
        ' drawing name is used instead, so plan.dwg gives D:\job\plan.in.
        If (defaultValue = "") Then defaultValue = Application.GetSystemVariable("DWGNAME").ToString()
        Dim surveyfile As String = String.Concat( _
            Application.GetSystemVariable("DWGPREFIX").ToString(), _
            Path.GetFileNameWithoutExtension(defaultValue), _
            surveyExtension)
        Dim saveSurveyFileDialog As New SaveFileDialog()
        saveSurveyFileDialog.InitialDirectory = surveyfile
        saveSurveyFileDialog.FileName = surveyfile
        saveSurveyFileDialog.Filter = surveyExtension & " files(asc)|*" & surveyExtension
        saveSurveyFileDialog.FilterIndex = 2
        saveSurveyFileDialog.RestoreDirectory = True
        If (saveSurveyFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            ' The label now points at the new file, so a later OK saves the grid there again.
            lblSettingsFile.Text = saveSurveyFileDialog.FileName
            surveyfile = saveSurveyFileDialog.FileName
        Else
            saveSurveyFileDialog.Dispose()
            Exit Sub
        End If
        If (saveSurveyFileDialog Is Nothing = False) Then
            saveSurveyFileDialog.Dispose()
        End If
        ' False means the name lacks a base or an extension, or no site is chosen; nothing is
        ' written in that case.
        If Me.WriteGridVolTicSettings(surveyfile) = False Then
            MsgBox("Saveas didn't succeed." & Chr(13) & "Please check filename or if site is has been selected")
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If (dgParcel.Rows.Count > 0) Then
            If (dgParcel.SelectedRows.Count > 0) Then
                ' Removing a row shrinks SelectedRows, so the loop takes item 0 until none remain.
                ' With no selection, the current row is removed instead.
                While (dgParcel.SelectedRows.Count > 0)
                    dgParcel.Rows.Remove(dgParcel.SelectedRows.Item(0))
                End While
            Else
                dgParcel.Rows.Remove(dgParcel.CurrentRow)
            End If
        End If
    End Sub

    Private Sub cmdSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSort.Click
        ' Names sort as text, so "Lot 10" comes before "Lot 2".
        dgParcel.Sort(dgParcel.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Only values typed here are checked; ReturnList passes grid cells on as strings without
        ' conversion.
        If (IsNumeric(txtTopSoil.Text) = False) Then
            MsgBox("Top Soil must be numeric")
            Exit Sub
        End If
        If (IsNumeric(txtPregrade.Text) = False) Then
            MsgBox("Pregrade must be numeric")
            Exit Sub
        End If

        ' With no parcel selected in the list, nothing is added and no message is shown.
        If (lstParcel.SelectedItem Is Nothing = False) Then
            Dim mParcel As String = lstParcel.SelectedItem.ToString()

            Dim mParcels As New List(Of String)
            Dim mI As Integer = dgParcel.Rows.Count - 1
            Dim mO As Integer = 0
            ' Names are compared upper-cased, so "lot 5" is refused when "LOT 5" is already in the
            ' grid. Each existing row's first cell must hold a value, since ToString is called on
            ' it.
            For mO = 0 To mI
                Dim mD = dgParcel.Rows(mO).Cells(0)
                mParcels.Add(mD.Value.ToString.ToUpper)
            Next
            If (mParcels.IndexOf(mParcel.ToUpper) = -1) Then
                Dim ro As Integer = dgParcel.Rows.Add
                Dim aRow As DataGridViewRow = dgParcel.Rows(ro)
                aRow.Cells(0).Value = mParcel
                aRow.Cells(1).Value = txtTopSoil.Text
                aRow.Cells(2).Value = txtPregrade.Text
            Else
                MsgBox("Parcel is in the list")
            End If
        End If
    End Sub

    Public Function WriteGridVolTicSettings(ByVal q_FileName As String) As Boolean

        Dim mOS As Boolean
        ' Both a base name and an extension are required, so "lots" or ".csv" alone returns False
        ' without touching the disk.
        If Not Path.GetExtension(q_FileName) = "" And Not Path.GetFileNameWithoutExtension(q_FileName) = "" Then
            Dim dirtyFileChar As String
            If ((Path.GetExtension(q_FileName)).ToUpper.ToString = ".CSV") Then
                dirtyFileChar = ";"
            Else
                dirtyFileChar = " "
            End If
            ' The site name becomes the header line that the reader and cmdLoad expect; with no
            ' site, nothing is written.
            If Me.cboSite.Text <> "" Then
                ' CreateText replaces any existing file, and Finally closes the writer even if a
                ' row fails.
                Dim writer As TextWriter = File.CreateText(q_FileName)
                Try
                    writer.WriteLine(Me.cboSite.Text)
                    Dim mI As Integer = Me.dgParcel.Rows.Count - 1
                    Dim mO As Integer = 0

                    For mO = 0 To mI
                        Dim mD1 = Me.dgParcel.Rows(mO).Cells(0)
                        Dim mD2 = Me.dgParcel.Rows(mO).Cells(1)
                        Dim mD3 = Me.dgParcel.Rows(mO).Cells(2)
                        ' Worked example: the row Lot 12 / 0.5 / 1.2 becomes "Lot 12;0.5;1.2" in a
                        ' .csv file and "Lot 12 0.5 1.2" otherwise.
                        Dim mDx As String = mD1.Value.ToString + dirtyFileChar + mD2.Value.ToString + dirtyFileChar + mD3.Value.ToString
                        writer.WriteLine(mDx)
                    Next
                    writer.Flush()
                Finally
                    writer.Close()
                End Try
                mOS = True
            Else
                mOS = False
            End If
        Else
            mOS = False
        End If
        Return mOS
    End Function

    ''' <summary>
    ''' Builds the reply as an outer 5016/5017 pair holding one 5016 ... 5017 group per setting,
    ''' each group starting with a 5005 key string. Empty numeric boxes and unchecked boxes give
    ''' 5019 in place of a value, the same code Load seeds for a cancel.
    ''' </summary>
    Function ReturnList() As ResultBuffer

        Dim qResBuf As New ResultBuffer()
        Dim qParcelList As New List(Of String())
        Dim mI As Integer = dgParcel.Rows.Count - 1
        Dim mO As Integer = 0
        ' Each row's three cells are trimmed, so stray spaces typed in the grid do not reach the
        ' caller.
        For mO = 0 To mI
            qParcelList.Add(New String() {dgParcel.Rows(mO).Cells(0).Value.ToString.Trim, dgParcel.Rows(mO).Cells(1).Value.trim, dgParcel.Rows(mO).Cells(2).Value.ToString.Trim})
        Next

        ' In normal mode the grid is saved to the label's path on every OK. The save result is
        ' ignored, so an empty site or path simply skips the write.
        If frmVolGridTic3dDirtDemonIndicator = False Then
            WriteGridVolTicSettings(lblSettingsFile.Text)
        End If

        ' The first 5016 opens the outer group, which the final 5017 closes; the second opens the
        ' site entry.
        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dSite"))
        qResBuf.Add(New TypedValue(5005, cboSite.Text))
        qResBuf.Add(New TypedValue(5017, -1))
        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dReportFile"))
        qResBuf.Add(New TypedValue(5005, txtOutputReportFile.Text))
        qResBuf.Add(New TypedValue(5017, -1))
        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dchkProcessOverallParcels"))
        ' A checked box sends 5021 with True and an unchecked one sends 5019, so the caller never
        ' receives a False value.
        If (chkProcessOverallParcels.Checked) Then
            qResBuf.Add(New TypedValue(5021, chkProcessOverallParcels.Checked))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        qResBuf.Add(New TypedValue(5017, -1))
        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "overall-parcel-ts"))

        If txtOverallTopSoil.Text = "" Then
            qResBuf.Add(New TypedValue(5019))
        Else
            ' CDbl throws InvalidCastException on non-numeric text, which cmdOK catches to keep
            ' the form open.
            qResBuf.Add(New TypedValue(5001, CDbl(txtOverallTopSoil.Text)))
        End If
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "overall-parcel-pregrade"))

        If txtOverallPregrade.Text = "" Then
            qResBuf.Add(New TypedValue(5019))
        Else
            qResBuf.Add(New TypedValue(5001, CDbl(txtOverallPregrade.Text)))
        End If
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dDraftTable"))
        If (chkDraftTableInDrawing.Checked) Then
            qResBuf.Add(New TypedValue(5021, chkDraftTableInDrawing.Checked))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        qResBuf.Add(New TypedValue(5017, -1))
        qResBuf.Add(New TypedValue(5016, -1))

        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dNewSurfaceName"))
        ' The new surface name is sent whatever the state of chkCreateSurface.
        qResBuf.Add(New TypedValue(5005, Me.txtSurfaceToCreate.Text))
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))
        If (chkCreateSurface.Checked) Then
            qResBuf.Add(New TypedValue(5021, chkCreateSurface.Checked))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        qResBuf.Add(New TypedValue(5017, -1))


        Call ceResultBuffer.AddBooleanToResult(qResBuf, "chkCreatePregrade", chkCreatePregrade.Checked)
        Call ceResultBuffer.AddStringToResult(qResBuf, "txtCreatePregrade", txtPregradeSurfaceToCreate.Text)

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dTableScale"))
        If txtTableHeight.Text = "" Then
            qResBuf.Add(New TypedValue(5019))
        Else
            qResBuf.Add(New TypedValue(5001, CDbl((Me.txtTableHeight.Text))))
        End If
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))

        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3BottomSurface"))
        qResBuf.Add(New TypedValue(5005, Me.cboFirstSurface.Text))
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))

        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3TopSurface"))
        qResBuf.Add(New TypedValue(5005, Me.cboSecondSurface.Text))
        qResBuf.Add(New TypedValue(5017, -1))


        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))

        If (chkCreateSurface.Checked) Then
            qResBuf.Add(New TypedValue(5021, chkCreateSurface.Checked))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        qResBuf.Add(New TypedValue(5017, -1))


        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dDirtDemonIndicator"))
        If frmVolGridTic3dDirtDemonIndicator = True Then
            qResBuf.Add(New TypedValue(5021, frmVolGridTic3dDirtDemonIndicator))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "overall-parcel"))
        qResBuf.Add(New TypedValue(5005, Me.cboOverallParcel.Text))
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "overall-site"))
        qResBuf.Add(New TypedValue(5005, Me.cboOverallSite.Text))
        qResBuf.Add(New TypedValue(5017, -1))

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dSettingsFile"))
        qResBuf.Add(New TypedValue(5005, lblSettingsFile.Text))
        qResBuf.Add(New TypedValue(5017, -1))
        ' The engineer fill text is sent only when its box is checked; otherwise the key is absent
        ' rather than empty.
        If Checkengineerfill.Checked = True Then
            Call ceResultBuffer.AddStringToResult(qResBuf, "txtengineerfill", Txtengineerfill.Text)
        End If
        ' The ElseIf chain adds the strip entries for the first checked button only. With none
        ' checked, neither chkCreateStrip nor txtCreateStrip is sent.
        If rbOriginalSurface.Checked Then
            Call ceResultBuffer.AddStringToResult(qResBuf, "chkCreateStrip", "createnew")
            Call ceResultBuffer.AddStringToResult(qResBuf, "txtCreateStrip", txtStripSurfaceToCreate.Text)
        ElseIf rbBoundingBox.Checked Then
            Call ceResultBuffer.AddStringToResult(qResBuf, "chkCreateStrip", "useexisting")
            Call ceResultBuffer.AddStringToResult(qResBuf, "txtCreateStrip", cboThirdSurface.Text)
        ElseIf rbNone.Checked Then
            Call ceResultBuffer.AddStringToResult(qResBuf, "chkCreateStrip", "none")
            Call ceResultBuffer.AddStringToResult(qResBuf, "txtCreateStrip", "")
        End If

        If chkUseTopologies.Checked Then
            Call ceResultBuffer.AddBooleanToResult(qResBuf, "frmVolGridTic3dchkUseTopologies", True)
        Else
            Call ceResultBuffer.AddBooleanToResult(qResBuf, "frmVolGridTic3dchkUseTopologies", False)
        End If

        qResBuf.Add(New TypedValue(5016, -1))
        qResBuf.Add(New TypedValue(5005, "frmVolGridTic3dReturnList"))
        ' Rows go in a nested group, one inner group of three strings per row, such as "Lot 12",
        ' "0.5", "1.2". An empty grid sends 5019 instead.
        If qParcelList.Count > 0 Then

            qResBuf.Add(New TypedValue(5016, -1))
            For Each dr In qParcelList
                qResBuf.Add(New TypedValue(5016, -1))
                qResBuf.Add(New TypedValue(5005, dr(0)))
                qResBuf.Add(New TypedValue(5005, dr(1)))
                qResBuf.Add(New TypedValue(5005, dr(2)))
                qResBuf.Add(New TypedValue(5017, -1))
            Next
            qResBuf.Add(New TypedValue(5017, -1))
        Else
            qResBuf.Add(New TypedValue(5019))
        End If
        ' Closes the return-list entry, then the outer group opened at the start.
        qResBuf.Add(New TypedValue(5017, -1))
        qResBuf.Add(New TypedValue(5017, -1))

        Return qResBuf

    End Function

    Private Sub chkProcessOverallParcels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProcessOverallParcels.CheckedChanged

        ' The four overall-parcel controls are enabled only while the box is checked, but
        ' ReturnList reads them either way.
        Dim qState As Boolean = chkProcessOverallParcels.Checked
        cboOverallSite.Enabled = qState
        cboOverallParcel.Enabled = qState
        txtOverallTopSoil.Enabled = qState
        txtOverallPregrade.Enabled = qState

    End Sub

    Private Sub cboOverallSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOverallSite.SelectedIndexChanged

        Dim qParcelLeft() As String
        ' Same refill as cboSite_SelectedIndexChanged, but for the overall parcel combo, and the
        ' settings label is left alone.
        qParcelLeft = qM_PickAndConvert.solleRen_GetParcelsListBySite(cboOverallSite.Text)
        cboOverallParcel.SelectedIndex = -1
        cboOverallParcel.Items.Clear()

        If (qParcelLeft Is Nothing = False) Then
            Array.Sort(qParcelLeft)
            If (qParcelLeft.Length > 0) Then
                cboOverallParcel.Items.AddRange(qParcelLeft)
                cboOverallParcel.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub chkOutputReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOutputReport.CheckedChanged

        ' This only enables the box; ReturnList sends the report path whatever the check state.
        txtOutputReportFile.Enabled = chkOutputReport.Checked

    End Sub

    Private Sub chkCreateSurface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreateSurface.CheckedChanged

        txtSurfaceToCreate.Enabled = chkCreateSurface.Checked

    End Sub
    Private Sub chkCreatePregrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreatePregrade.CheckedChanged
        ' ReturnList sends the pregrade surface name whatever the check state.
        txtPregradeSurfaceToCreate.Enabled = chkCreatePregrade.Checked
    End Sub
    Private Sub cmdHelp_Click_1(sender As Object, e As EventArgs) Handles cmdHelp.Click

        ' FindFile searches the host's support paths for the help file. Any failure, such as a
        ' missing file, is swallowed, so the button then does nothing.
        Dim qDwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try
            Dim qFilePath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm",
                                                        qDwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, qFilePath, "Volumes_from_subsites_primsmodal.htm")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub rbOriginalSurface_CheckedChanged(sender As Object, e As EventArgs) Handles rbOriginalSurface.CheckedChanged
        ' ReturnList uses this text as the new strip surface name only when this button is the
        ' checked one.
        txtStripSurfaceToCreate.Enabled = rbOriginalSurface.Checked
    End Sub

    Private Sub rbBoundingBox_CheckedChanged(sender As Object, e As EventArgs) Handles rbBoundingBox.CheckedChanged
        ' The chosen surface is sent as the existing strip surface only when this button is
        ' checked.
        cboThirdSurface.Enabled = rbBoundingBox.Checked
    End Sub
End Class
