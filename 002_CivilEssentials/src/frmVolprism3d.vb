' Drives a dialog that collects per-parcel volume settings for a site and hands them back to the
' caller as a nested ResultBuffer. The caller fills qGL_Data before the form loads; Load takes the
' settings and report file names from it, fills the site and surface combos from the active Civil
' 3D drawing, and either fills the parcel grid from a text settings file or, for an .ASC file,
' hides the parcel controls. Add, Delete, Sort, Load and Save As edit the grid, and
' ReadGridVolTics3DSettings and WriteGridVolTicSettings share one line format for it. OK builds
' the reply with ReturnList, which also rewrites the settings file, and stores it in qGL_RetVal
' for the caller to read after the form closes.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmVolprism3d

    ''' <summary>
    ''' Reply read by the caller after the form closes. Load puts a single 5019 entry in it, and
    ''' only cmdOK_Click replaces it, so Cancel or closing the window leaves that single entry as
    ''' the answer.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input set by the caller before Load runs; Load reads only its "ReportFile" and
    ''' "SettingsFile" entries through solleRen_CleanAssoc.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Settings file path. Its extension decides the whole mode of the form: .ASC hides the parcel
    ''' grid, .csv uses ';' between fields and any other extension uses a space.
    ''' </summary>
    Public qGL_FileNameIn As String = ""
    Public qGL_ReportFileNameIn As String = ""

    ''' <summary>
    ''' Site chosen at load time, either the first site in the drawing or the site named on the
    ''' settings file's first line. Later changes to cboSite do not update it.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' True only when Load finds an .ASC settings file. It then makes cmdLoad browse for .asc
    ''' files, stops ReturnList from rewriting the settings file and is reported back to the caller
    ''' as a flag.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False


    Private Sub frmVolGridTic3d_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Default reply, kept if the user never presses OK with valid input.
        qGL_RetVal.Add(New TypedValue(5019))

        Dim q_TempArraylist As New ArrayList
        Dim qL_DDEnabled As Boolean = False

        q_TempArraylist.Clear()
        ' Only the first item returned for each key is used; an empty list or a Nothing first item
        ' leaves the field as it was.
        q_TempArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ReportFile")

        If q_TempArraylist.Count > 0 Then
            If q_TempArraylist(0) IsNot Nothing Then
                qGL_ReportFileNameIn = q_TempArraylist(0).ToString
            End If
        End If


        q_TempArraylist.Clear()
        q_TempArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "SettingsFile")

        If q_TempArraylist.Count > 0 Then
            If q_TempArraylist(0) IsNot Nothing Then
                qGL_FileNameIn = q_TempArraylist(0).ToString
                lblSettingsFile.Text = qGL_FileNameIn
            End If
        End If

        ' Falls back to the label text the designer put on the form when the caller gave no
        ' settings file.
        If qGL_FileNameIn = "" And lblSettingsFile.Text <> "" Then
            qGL_FileNameIn = lblSettingsFile.Text
        End If

        If qGL_ReportFileNameIn = "" And txtOutputReportFile.Text <> "" Then
            qGL_ReportFileNameIn = txtOutputReportFile.Text
        End If


        ' An empty path has an empty extension, so no settings file at all still counts as the
        ' non-.ASC mode and fills the site lists. Example: "C:\job\a.asc" gives ".ASC", which
        ' turns the site lists off.
        If IO.Path.GetExtension(qGL_FileNameIn).ToUpper = ".ASC" Then
            qL_DDEnabled = False
        Else
            qL_DDEnabled = True
        End If

        Dim oAeccSites As AeccSites
        Dim oAeccSite As AeccSite

        oAeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites

        Dim qL_SitesString() As String ' all sites are placed in array
        Dim qL_ctr As Integer = 0
        Dim qL_sitesCtrFirstParcelCollection As Integer = 0

        ' In .ASC mode the site combos stay empty, so cboSite.Text is "" when ReturnList reads it.
        If qL_DDEnabled = True Then

            If oAeccSites.Count > 0 Then

                ReDim qL_SitesString(oAeccSites.Count - 1)

                For Each oAeccSite In oAeccSites

                    qL_SitesString(qL_ctr) = oAeccSite.Name


                    ' Records the index of the last site that owns parcels; nothing later in this
                    ' form reads it.
                    If oAeccSite.Parcels.Count > 0 Then
                        qL_sitesCtrFirstParcelCollection = qL_ctr
                    End If

                    qL_ctr += 1
                Next
                cboSite.Items.AddRange(qL_SitesString)
                cboOverallSite.Items.AddRange(qL_SitesString)
                frmVolGridTic3dSite = qL_SitesString(0)

                ' Setting the index raises cboSite_SelectedIndexChanged, which fills lstParcel
                ' with that site's parcels. The next line does the same for the overall parcel
                ' combo.
                cboSite.SelectedIndex = 0
                cboOverallSite.SelectedIndex = 0

            End If
        End If

        Dim oAeccSurfaces As AeccSurfaces
        oAeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' With no surfaces the bound is -1, which gives an empty array, so the three combos are
        ' simply left empty.
        Dim qL_SurfacesString(oAeccSurfaces.Count - 1) As Object
        For qL_ctr = 0 To oAeccSurfaces.Count - 1
            qL_SurfacesString(qL_ctr) = oAeccSurfaces.Item(qL_ctr).Name
        Next

        cboFirstSurface.Items.AddRange(qL_SurfacesString)
        cboSecondSurface.Items.AddRange(qL_SurfacesString)
        cboThirdSurface.Items.AddRange(qL_SurfacesString)

        ' Nothing here runs without a settings file, so the grid starts empty and the overall
        ' controls keep their designer state.
        If qGL_FileNameIn <> "" Then
            If qL_DDEnabled = False Then
                chkProcessOverallParcels.Enabled = True
                chkProcessOverallParcels.Checked = False
                cboOverallSite.Visible = False
                cboOverallParcel.Visible = False
                Label12.Visible = False
                Label9.Visible = False

                ' Removing the parcels tab and hiding Save As means the grid cannot be edited or
                ' saved in .ASC mode.
                manyarea_VolGridTic3d_TabControl1.TabPages.Remove(tbParcels)
                manyarea_VolGridTic3d_TabControl1.Update()
                frmVolGridTic3dDirtDemonIndicator = True
                cmdSaveAs.Visible = False

            Else
                ' The first line is the site name written by WriteGridVolTicSettings. It selects
                ' that site when the drawing has it and is then dropped. Every later line must
                ' split into at least three fields, or indexing the row throws. A file with only
                ' the site line, or a missing file, adds no rows.
                Dim listOfLists As List(Of String()) = ReadGridVolTics3DSettings(qGL_FileNameIn) ' Each string and String array is just a line in the text file

                If listOfLists.Count > 0 Then
                    ' Reads the file again only to get its raw first line as the site name; for a
                    ' space-split file ReadGridVolTics3DSettings may already have broken that line
                    ' into pieces.
                    Dim q_FileSite As String = System.IO.File.ReadAllLines(qGL_FileNameIn)(0)
                    If cboSite.Items.Contains(q_FileSite) Then
                        ' Selecting the site raises cboSite_SelectedIndexChanged, so lstParcel is
                        ' refilled for the file's site before the rows are added.
                        cboSite.SelectedItem = q_FileSite
                        frmVolGridTic3dSite = q_FileSite
                    End If
                End If

                If listOfLists.Count > 1 Then
                    ' Drops the site line so only parcel rows remain. Each row goes into the grid
                    ' as text in the order name, top soil, pregrade.
                    listOfLists.RemoveAt(0)
                    For Each row As String() In listOfLists
                        Dim q_number As Integer
                        q_number = dgParcel.Rows.Add
                        Dim gridrow As DataGridViewRow
                        gridrow = dgParcel.Rows(q_number)
                        gridrow.Cells(0).Value = row(0)
                        gridrow.Cells(1).Value = row(1)
                        gridrow.Cells(2).Value = row(2)

                    Next
                End If

                chkProcessOverallParcels.Enabled = True
                cboOverallSite.Visible = True
                cboOverallParcel.Visible = True
                Label12.Visible = True
                Label9.Visible = True

            End If
        End If


        ' The report path from the caller wins over the text box's designer value; otherwise the
        ' box keeps whatever it held.
        If qGL_ReportFileNameIn <> "" Then
            txtOutputReportFile.Text = qGL_ReportFileNameIn
        End If


    End Sub

    ''' <summary>
    ''' Refills lstParcel from the parcels of the chosen site, sorted by ordinal string order, and
    ''' selects the first one. A Nothing or empty result leaves the list empty with no selection.
    ''' </summary>
    Private Sub cboSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSite.SelectedIndexChanged

        Dim sSiteName As String = cboSite.Text

        Dim oParcelNumbers() As String

        oParcelNumbers = qM_PickAndConvert.solleRen_GetParcelsListBySite(sSiteName)
        lstParcel.Items.Clear()

        ' Keeps the label showing the settings file whenever the site changes, since cmdLoad and
        ' cmdSaveAs also write to this label.
        If qGL_FileNameIn <> "" Then
            lblSettingsFile.Text = qGL_FileNameIn
        End If

        lstParcel.SelectedIndex = -1
        If oParcelNumbers IsNot Nothing Then
            Array.Sort(oParcelNumbers)

            If oParcelNumbers.Length > 0 Then
                lstParcel.Items.AddRange(oParcelNumbers)
                lstParcel.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns one string array per line of the file, the site line included, and an empty list
    ''' when the file does not exist.
    ''' </summary>
    Public Function ReadGridVolTics3DSettings(q_PathFile As String) As List(Of String())

        Dim q_SplitString As String
        Dim listOfLists As New List(Of String())
        ' Reader and writer must use the same rule: .csv splits on ';', every other extension on a
        ' single space. With spaces, a line of more than three fields keeps its last two as the
        ' depths and joins the rest as the name, so a parcel name like Lot 7 stays whole.
        If IO.Path.GetExtension(q_PathFile).ToUpper = ".CSV" Then
            q_SplitString = ";"
        Else
            q_SplitString = " "
        End If


        If IO.File.Exists(q_PathFile) = True Then
            Dim lineArray() As String = System.IO.File.ReadAllLines(q_PathFile)

            For Each line As String In lineArray
                ' With ';' no rejoining happens, so "Lot 7;0.15;0.3" gives three fields and a name
                ' can hold spaces safely only in this form.
                Dim splittedLine() As String = line.Split(CChar(q_SplitString))
                If q_SplitString = " " AndAlso splittedLine.Length > 3 Then
                    splittedLine = {String.Join(" ", splittedLine, 0, splittedLine.Length - 2), splittedLine(splittedLine.Length - 2), splittedLine(splittedLine.Length - 1)}
                End If
                listOfLists.Add(splittedLine)
            Next

        End If


        Return listOfLists
    End Function
    ''' <summary>
    ''' Keeps the form open when ReturnList fails to convert one of the numeric overall or
    ''' table-height boxes, since CDbl raises InvalidCastException on text such as "abc". ReturnList
    ''' may already have rewritten the settings file by then, because that write comes before the
    ''' conversions.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Dim q_Reply As ResultBuffer
        Try
            q_Reply = ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Exit Sub
        End Try
        ' The old reply is disposed only after the new one is built, so a failed conversion leaves
        ' the default reply in place.
        qGL_RetVal.Dispose()

        qGL_RetVal = q_Reply

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        ' In .ASC mode Load only picks the file path for the label; the file is not parsed and the
        ' grid is not touched.
        If frmVolGridTic3dDirtDemonIndicator = True Then
            ' Example: DWGPREFIX "C:\jobs\" and DWGNAME "site.dwg" give
            ' "C:\jobs\site-Subsites.ASC".
            Dim q_DefaultDirtDemonFileName As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX")).ToString & IO.Path.GetFileNameWithoutExtension(CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME")).ToString) & "-Subsites.ASC"


            Dim openFileDialog1 As New OpenFileDialog
            openFileDialog1.InitialDirectory = q_DefaultDirtDemonFileName
            openFileDialog1.FileName = q_DefaultDirtDemonFileName
            openFileDialog1.Filter = "asc files(asc)|*.asc"
            openFileDialog1.FilterIndex = 2

            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                lblSettingsFile.Text = openFileDialog1.FileName

            End If

            openFileDialog1.Dispose()
        Else

            Dim q_DefaultExportFileName As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX")).ToString & IO.Path.GetFileNameWithoutExtension(CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME")).ToString) & "-Subsites.ASC"


            Dim openFileDialog1 As New OpenFileDialog
            openFileDialog1.InitialDirectory = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX")).ToString
            openFileDialog1.Filter = "mvol files(csv)|*.csv"

            Try
                If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim q_FileNameIn As String = openFileDialog1.FileName
                    ' Reads the chosen .csv whole; its first line must be a site name in the
                    ' current drawing for any rows to load.
                    Dim q_AllLinesArray As String() = System.IO.File.ReadAllLines(q_FileNameIn)

                    openFileDialog1.Dispose()


                    Dim qL_SiteFromFile As Object = 1

                    Dim qL_ParcelsLine As String = q_AllLinesArray(0)
                    Dim oAeccSite As AeccSite
                    Dim oAeccSites As AeccSites
                    oAeccSites = ceApp.AeccCOMApp.ActiveDocument.Database.Sites
                    Dim sParcelNames As New List(Of String)
                    For Each oAeccSite In oAeccSites
                        sParcelNames.Add(oAeccSite.Name)
                    Next
                    ' The grid is cleared before the site check, so a file whose first line is not
                    ' a site in the drawing leaves an empty grid and no selected site.
                    dgParcel.Rows.Clear()

                    If sParcelNames.Contains(qL_ParcelsLine) Then

                        ' Selecting the site raises cboSite_SelectedIndexChanged and refills
                        ' lstParcel for it.
                        cboSite.SelectedItem = qL_ParcelsLine

                        ' The label becomes the loaded file, and ReturnList later writes the grid
                        ' back to this same path on OK.
                        lblSettingsFile.Text = q_FileNameIn
                        Dim q_readgrids As List(Of String()) = ReadGridVolTics3DSettings(q_FileNameIn)


                        ' A file with only the site line loads no rows.
                        If q_readgrids.Count > 1 Then
                            q_readgrids.RemoveAt(0)
                            For Each row As String() In q_readgrids
                                Dim q_number As Integer
                                q_number = dgParcel.Rows.Add
                                Dim gridrow As DataGridViewRow
                                gridrow = dgParcel.Rows(q_number)
                                gridrow.Cells(0).Value = row(0)
                                gridrow.Cells(1).Value = row(1)
                                gridrow.Cells(2).Value = row(2)
                            Next
                        End If

                    Else
                        cboSite.SelectedIndex = -1
                    End If

                End If
            Finally
                openFileDialog1.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Saves the grid to a file the user picks. The extension comes from the current label: .csv
    ''' stays .csv and anything else, an empty label included, becomes .in with space-separated
    ''' fields. Example: an empty label with DWGNAME "site.dwg" proposes DWGPREFIX &amp; "site.in".
    ''' </summary>
    Private Sub cmdSaveAs_Click(sender As Object, e As EventArgs) Handles cmdSaveAs.Click

        Dim defaultValue As String = lblSettingsFile.Text
        Dim qL_VolExt As String
        If IO.Path.GetExtension(defaultValue).ToUpper.ToString = ".CSV" Then
            qL_VolExt = ".csv"
        Else
            qL_VolExt = ".in"
        End If

        If defaultValue = "" Then
            defaultValue = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME")).ToString
        End If
        Dim q_DefaultExportFileName As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX")).ToString & IO.Path.GetFileNameWithoutExtension(defaultValue) & qL_VolExt

        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.InitialDirectory = q_DefaultExportFileName
        saveFileDialog1.FileName = q_DefaultExportFileName
        saveFileDialog1.Filter = qL_VolExt & " files(asc)|*" & qL_VolExt
        saveFileDialog1.FilterIndex = 2

        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The label takes the new path, so later saves and the write in ReturnList go to this
            ' file.
            lblSettingsFile.Text = saveFileDialog1.FileName
            q_DefaultExportFileName = saveFileDialog1.FileName
        Else
            saveFileDialog1.Dispose()
            Exit Sub
        End If

        saveFileDialog1.Dispose()
        ' A False return means the path had no extension or file name, or no site was selected,
        ' and nothing was written.
        If WriteGridVolTicSettings(q_DefaultExportFileName) = False Then
            MsgBox("Saveas didn't succeed." & Chr(13) & _
                   "Please check filename or if site is has been selected")
        End If

    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click

        If dgParcel.Rows.Count > 0 Then
            If dgParcel.SelectedRows.Count > 0 Then
                ' SelectedRows shrinks after each removal, so the loop always removes index 0
                ' until none remain; a For Each over the same collection would change it while it
                ' is being walked.
                Do Until dgParcel.SelectedRows.Count = 0
                    dgParcel.Rows.Remove(dgParcel.SelectedRows(0))
                Loop
            Else
                ' With nothing selected the row holding the current cell is removed.
                dgParcel.Rows.Remove(dgParcel.CurrentRow)
            End If
        End If
        Exit Sub
    End Sub

    Private Sub cmdSort_Click(sender As Object, e As EventArgs) Handles cmdSort.Click

        ' Sorts by the parcel name column; the grid cells hold strings, so the order is textual,
        ' not numeric.
        dgParcel.Sort(dgParcel.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    ''' <summary>
    ''' Adds the parcel selected in lstParcel with the two depth boxes as text, after checking both
    ''' are numeric. Nothing happens when no parcel is selected.
    ''' </summary>
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click

        If IsNumeric(txtTopSoil.Text) = False Then
            MsgBox("Top Soil must be numeric")
            Exit Sub
        End If

        If IsNumeric(txtPregrade.Text) = False Then
            MsgBox("Pregrade must be numeric")
            Exit Sub
        End If

        If lstParcel.SelectedItem IsNot Nothing Then

            Dim qL_ParcelNameString As String = lstParcel.SelectedItem.ToString
            Dim listOfExistingParcelData As New List(Of String)

            Dim i As Integer
            For i = 0 To dgParcel.Rows.Count - 1
                ' Names are compared in upper case, so "lot 7" is rejected when "LOT 7" is already
                ' in the grid.
                listOfExistingParcelData.Add(dgParcel.Rows(i).Cells(0).Value.ToString.ToUpper)
            Next

            If listOfExistingParcelData.IndexOf(qL_ParcelNameString.ToUpper) = -1 Then

                Dim newrownumber As Integer
                newrownumber = dgParcel.Rows.Add
                Dim gridrow As DataGridViewRow
                gridrow = dgParcel.Rows(newrownumber)

                gridrow.Cells(0).Value = qL_ParcelNameString
                gridrow.Cells(1).Value = txtTopSoil.Text
                gridrow.Cells(2).Value = txtPregrade.Text

            Else
                MsgBox("Parcel is in the list")
            End If
        End If


    End Sub
    ''' <summary>
    ''' Overwrites the file with the site name on the first line, then one line per grid row as
    ''' name, top soil and pregrade joined by the delimiter. Returns False and writes nothing when
    ''' the path lacks an extension or file name or no site is chosen. Example: "C:\a\b" has no
    ''' extension and returns False.
    ''' </summary>
    Public Function WriteGridVolTicSettings(q_FileName As String) As Boolean
        If IO.Path.GetExtension(q_FileName) <> "" And IO.Path.GetFileNameWithoutExtension(q_FileName) <> "" Then

            Dim q_delimChar As String
            ' Must match the rule in ReadGridVolTics3DSettings so a saved file reads back into the
            ' same rows.
            If IO.Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
                q_delimChar = ";"
            Else
                q_delimChar = " "
            End If


            If cboSite.Text <> "" Then
                Dim sw As IO.TextWriter = IO.File.CreateText(q_FileName)
                Try
                    sw.WriteLine(cboSite.Text)
                    For i As Integer = 0 To dgParcel.Rows.Count - 1
                        Dim q_linestring As String = dgParcel.Rows(i).Cells(0).Value.ToString() & q_delimChar & _
                                                    dgParcel.Rows(i).Cells(1).Value.ToString & q_delimChar & _
                                                    dgParcel.Rows(i).Cells(2).Value.ToString
                        sw.WriteLine(q_linestring)
                    Next
                    sw.Flush()
                Finally
                    ' Close runs in Finally so the file is released even if a row's cell value
                    ' throws while the lines are built.
                    sw.Close()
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
    ''' Builds the reply as nested lists: each setting is a 5016 … 5017 group holding a 5005 key
    ''' string and its value. Two 5016 entries open the reply, and the second is closed after the
    ''' site group, so only one outer level stays open until the two closing 5017 entries at the
    ''' end.
    ''' </summary>
    Public Function ReturnList() As ResultBuffer
        Dim qL_RetVal As New ResultBuffer

        Dim listOfExistingParcelData As New List(Of String())

        Dim i As Integer
        For i = 0 To dgParcel.Rows.Count - 1
            ' Parcel rows are copied as trimmed text; the depth values are not converted to
            ' numbers here, so they never raise the cast error that cmdOK_Click catches.
            listOfExistingParcelData.Add({dgParcel.Rows(i).Cells(0).Value.ToString.Trim, _
                                         dgParcel.Rows(i).Cells(1).Value.trim, _
                                         dgParcel.Rows(i).Cells(2).Value.ToString.Trim})

        Next

        ' In .ASC mode the settings file is never rewritten, so the .ASC file stays as it was.
        If frmVolGridTic3dDirtDemonIndicator = False Then
            WriteGridVolTicSettings(lblSettingsFile.Text)
        End If

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dSite"))
        qL_RetVal.Add(New TypedValue(5005, cboSite.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dReportFile"))
        qL_RetVal.Add(New TypedValue(5005, txtOutputReportFile.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))


        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkProcessOverallParcels"))

        ' A checked box is sent as 5021 with the Boolean value, an unchecked one as a bare 5019
        ' with no value; the same rule is used for every checkbox below.
        If chkProcessOverallParcels.Checked = True Then
            qL_RetVal.Add(New TypedValue(5021, chkProcessOverallParcels.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "overall-parcel-ts"))
        ' An empty box sends 5019; any other text goes through CDbl, which throws
        ' InvalidCastException on non-numeric text and stops the whole reply.
        If txtOverallTopSoil.Text = "" Then
            qL_RetVal.Add(New TypedValue(5019))
        Else
            qL_RetVal.Add(New TypedValue(5001, CDbl(txtOverallTopSoil.Text)))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))



        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "overall-parcel-pregrade"))
        If txtOverallPregrade.Text = "" Then
            qL_RetVal.Add(New TypedValue(5019))
        Else
            qL_RetVal.Add(New TypedValue(5001, CDbl(txtOverallPregrade.Text)))
        End If

        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dDraftTable"))

        If chkDraftTableInDrawing.Checked = True Then
            qL_RetVal.Add(New TypedValue(5021, chkDraftTableInDrawing.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dNewSurfaceName"))
        qL_RetVal.Add(New TypedValue(5005, txtSurfaceToCreate.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))

        If chkCreateSurface.Checked = True Then
            qL_RetVal.Add(New TypedValue(5021, chkCreateSurface.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))



        ' These two entries go through the ceResultBuffer helpers and not through the explicit
        ' grouping used elsewhere in this method.
        ceResultBuffer.AddBooleanToResult(qL_RetVal, "chkCreatePregrade", chkCreatePregrade.Checked)
        ceResultBuffer.AddStringToResult(qL_RetVal, "txtCreatePregrade", txtPregradeSurfaceToCreate.Text)

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dTableScale"))
        If txtTableHeight.Text = "" Then
            qL_RetVal.Add(New TypedValue(5019))
        Else
            qL_RetVal.Add(New TypedValue(5001, CDbl(txtTableHeight.Text)))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3BottomSurface"))
        qL_RetVal.Add(New TypedValue(5005, cboFirstSurface.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3TopSurface"))
        qL_RetVal.Add(New TypedValue(5005, cboSecondSurface.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dchkCreateSurf"))

        If chkCreateSurface.Checked = True Then
            qL_RetVal.Add(New TypedValue(5021, chkCreateSurface.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dDirtDemonIndicator"))
        If frmVolGridTic3dDirtDemonIndicator = True Then
            qL_RetVal.Add(New TypedValue(5021, frmVolGridTic3dDirtDemonIndicator))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "overall-parcel"))
        qL_RetVal.Add(New TypedValue(5005, cboOverallParcel.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "overall-site"))
        qL_RetVal.Add(New TypedValue(5005, cboOverallSite.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dSettingsFile"))
        qL_RetVal.Add(New TypedValue(5005, lblSettingsFile.Text))
        qL_RetVal.Add(New TypedValue(5017, -1))


        ' The engineer fill entry appears only when its box is checked; the caller gets no key at
        ' all otherwise.
        If Checkengineerfill.Checked = True Then

            ceResultBuffer.AddStringToResult(qL_RetVal, "txtengineerfill", Txtengineerfill.Text)

        End If

        ' Only one of the three radio buttons adds the strip entries; if none is checked, neither
        ' "chkCreateStrip" nor "txtCreateStrip" is added.
        If rbOriginalSurface.Checked = True Then
            ceResultBuffer.AddStringToResult(qL_RetVal, "chkCreateStrip", "createnew")
            ceResultBuffer.AddStringToResult(qL_RetVal, "txtCreateStrip", txtStripSurfaceToCreate.Text)
        ElseIf rbBoundingBox.Checked = True Then
            ceResultBuffer.AddStringToResult(qL_RetVal, "chkCreateStrip", "useexisting")
            ceResultBuffer.AddStringToResult(qL_RetVal, "txtCreateStrip", cboThirdSurface.Text)
        ElseIf rbNone.Checked = True Then
            ceResultBuffer.AddStringToResult(qL_RetVal, "chkCreateStrip", "none")
            ceResultBuffer.AddStringToResult(qL_RetVal, "txtCreateStrip", "")

        End If

        If chkUseTopologies.Checked = True Then

            ceResultBuffer.AddBooleanToResult(qL_RetVal, "frmVolGridTic3dchkUseTopologies", True)

        Else

            ceResultBuffer.AddBooleanToResult(qL_RetVal, "frmVolGridTic3dchkUseTopologies", False)

        End If



        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dReturnList"))

        ' With rows the value is a list holding one sub-list per row (name, top soil, pregrade),
        ' so two rows add 2 + 2×5 entries. With no rows a single 5019 stands in place of the list.
        If listOfExistingParcelData.Count > 0 Then
            Dim q_listrow As String()

            qL_RetVal.Add(New TypedValue(5016, -1))
            For Each q_listrow In listOfExistingParcelData

                qL_RetVal.Add(New TypedValue(5016, -1))
                qL_RetVal.Add(New TypedValue(5005, q_listrow(0)))

                qL_RetVal.Add(New TypedValue(5005, q_listrow(1)))
                qL_RetVal.Add(New TypedValue(5005, q_listrow(2)))
                qL_RetVal.Add(New TypedValue(5017, -1))
            Next
            qL_RetVal.Add(New TypedValue(5017, -1))
        Else

            qL_RetVal.Add(New TypedValue(5019))

        End If
        ' The first closing entry ends the "frmVolGridTic3dReturnList" group opened above, and the
        ' second ends the outer group opened at the top of this method, which balances every 5016
        ' with a 5017.
        qL_RetVal.Add(New TypedValue(5017, -1))
        qL_RetVal.Add(New TypedValue(5017, -1))

        Return qL_RetVal

    End Function

    ''' <summary>
    ''' The overall site, parcel and depth boxes can be used only while this box is checked.
    ''' </summary>
    Private Sub chkProcessOverallParcels_CheckedChanged(sender As Object, e As EventArgs) Handles chkProcessOverallParcels.CheckedChanged
        Dim QL_EnableDisAble As Boolean = chkProcessOverallParcels.Checked
        cboOverallSite.Enabled = QL_EnableDisAble
        cboOverallParcel.Enabled = QL_EnableDisAble
        txtOverallTopSoil.Enabled = QL_EnableDisAble
        txtOverallPregrade.Enabled = QL_EnableDisAble
    End Sub

    ''' <summary>
    ''' Refills cboOverallParcel with the sorted parcels of the chosen overall site and selects the
    ''' first one; the index is cleared before the items so no stale parcel stays selected when the
    ''' new site has none.
    ''' </summary>
    Private Sub cboOverallSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOverallSite.SelectedIndexChanged
        Dim sSiteName As String = cboOverallSite.Text

        Dim oParcelNumbers() As String

        oParcelNumbers = qM_PickAndConvert.solleRen_GetParcelsListBySite(sSiteName)
        cboOverallParcel.SelectedIndex = -1
        cboOverallParcel.Items.Clear()
        If oParcelNumbers IsNot Nothing Then
            Array.Sort(oParcelNumbers)

            If oParcelNumbers.Length > 0 Then
                cboOverallParcel.Items.AddRange(oParcelNumbers)
                cboOverallParcel.SelectedIndex = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only the edit box is toggled; the checkbox state itself is not part of the reply, and
    ''' txtOutputReportFile.Text is sent either way.
    ''' </summary>
    Private Sub chkOutputReport_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputReport.CheckedChanged
        Dim q_enable As Boolean = chkOutputReport.Checked
        txtOutputReportFile.Enabled = q_enable
    End Sub

    Private Sub chkCreateSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateSurface.CheckedChanged
        Dim q_enable As Boolean = chkCreateSurface.Checked
        txtSurfaceToCreate.Enabled = q_enable
    End Sub

    Private Sub chkCreatePregrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreatePregrade.CheckedChanged
        Dim q_enable As Boolean = chkCreatePregrade.Checked
        txtPregradeSurfaceToCreate.Enabled = q_enable
    End Sub

    Private Sub cmdHelp_Click_1(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim awdb As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile looks the help file up from the current drawing's database. Any exception
            ' from this lookup or from the help viewer is swallowed, so the user sees nothing when
            ' the help cannot be found.
            Dim filepath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", awdb, Nothing)

            Help.ShowHelp(cmdHelp, filepath, "Volumes_from_subsites_primsmodal.htm")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Enables the name box for a new strip surface only while the "createnew" option is chosen;
    ''' ReturnList sends this box's text for that option.
    ''' </summary>
    Private Sub rbOriginalSurface_CheckedChanged(sender As Object, e As EventArgs) Handles rbOriginalSurface.CheckedChanged
        Dim q_enable As Boolean = rbOriginalSurface.Checked
        txtStripSurfaceToCreate.Enabled = q_enable
    End Sub

    ''' <summary>
    ''' Enables the existing-surface combo only while the "useexisting" option is chosen; ReturnList
    ''' sends cboThirdSurface.Text for that option.
    ''' </summary>
    Private Sub rbBoundingBox_CheckedChanged(sender As Object, e As EventArgs) Handles rbBoundingBox.CheckedChanged
        Dim q_enable As Boolean = rbBoundingBox.Checked
        cboThirdSurface.Enabled = q_enable
    End Sub


End Class
