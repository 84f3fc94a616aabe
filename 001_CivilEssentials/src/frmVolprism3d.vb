' A Civil 3D dialog that gathers the settings for a volume run over the parcels of a site and
' hands them back as a nested ResultBuffer. On load it takes a report file and a settings file
' from qGL_Data, fills the site and surface lists from the active document, and picks one of two
' modes from the settings file's extension. With an .ASC file the parcels tab and Save As are
' dropped. Otherwise the site and the parcel rows are read from the file into dgParcel. The user
' edits rows with Add, Delete, Sort, Load and Save As. OK calls ReturnList, which writes the
' settings file outside .ASC mode, and leaves the result in the public qGL_RetVal.
Imports Autodesk.AECC.Interop.Land
Imports autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel
Imports System.IO
Public Class frmVolprism3d

    ''' <summary>
    ''' Holds the dialog's result. Load seeds it with a single 5019 value, which is what remains
    ''' after Cancel; OK disposes it and puts the ReturnList buffer in its place.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' The input association data, searched in Load for the "ReportFile" and "SettingsFile"
    ''' entries, so it must be assigned before the form loads.
    ''' </summary>
    Public qGL_Data As TypedValue()
    ''' <summary>
    ''' Path of the settings file. Its extension decides the mode: .ASC gives the reduced mode,
    ''' anything else, including an empty path, gives the parcel mode.
    ''' </summary>
    Public qGL_FileNameIn As String = ""
    Public qGL_ReportFileNameIn As String = ""
    ''' <summary>
    ''' Site name picked during Load: the first site, or the file's site when that site exists.
    ''' Later changes to cboSite do not update it.
    ''' </summary>
    Public frmVolGridTic3dSite As String = ""
    ''' <summary>
    ''' Set to True only in Load when the settings file is .ASC. It stops ReturnList from writing
    ''' the settings file, switches cmdLoad to the ASC dialog, and is sent back in the result.
    ''' </summary>
    Public frmVolGridTic3dDirtDemonIndicator As Boolean = False

    ''' <summary>
    ''' Builds the dialog state in a fixed order. Inputs are read first, then the mode is chosen,
    ''' then the site and surface lists are filled, and only then is the settings file applied,
    ''' because it selects items that must already be in cboSite.
    ''' </summary>
    Private Sub frmVolGridTic3d_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Default result, kept if the form closes by any path other than a successful OK.
        qGL_RetVal.Add(New TypedValue(5019))
        Dim qL_ArratList As New System.Collections.ArrayList
        Dim qL_CreateSurface As Boolean = False

        qL_ArratList.Clear()
        ' Only the first value found for the key is used; an empty result leaves the path as "".
        qL_ArratList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ReportFile")
        If qL_ArratList.Count > 0 Then
            If qL_ArratList(0) IsNot Nothing Then
                qGL_ReportFileNameIn = qL_ArratList(0).ToString
            End If
        End If

        qL_ArratList.Clear()
        qL_ArratList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "SettingsFile")
        If qL_ArratList.Count > 0 Then
            If qL_ArratList(0) IsNot Nothing Then
                qGL_FileNameIn = qL_ArratList(0).ToString
                lblSettingsFile.Text = qGL_FileNameIn
            End If
        End If


        ' When qGL_Data gives no path, the label's and text box's own text serve as fallbacks.
        If qGL_FileNameIn = "" And lblSettingsFile.Text <> "" Then qGL_FileNameIn = lblSettingsFile.Text
        If qGL_ReportFileNameIn = "" And txtOutputReportFile.Text <> "" Then qGL_ReportFileNameIn = txtOutputReportFile.Text

        ' For example, "C:\jobs\lots.asc" gives False and the reduced mode, while
        ' "C:\jobs\lots.csv" or "" gives True.
        If IO.Path.GetExtension(qGL_FileNameIn).ToUpper = ".ASC" Then
            qL_CreateSurface = False
        Else
            qL_CreateSurface = True
        End If
        '
        'Populate both combo boxes with the list of sites
        Dim qL_AeccSites As AeccSites = CObj(ceApp.AeccCOMApp.ActiveDocument.Database).Sites
        Dim qL_SitesNames As String()

        Dim qL_IndexA As Integer = 0
        Dim qL_SeqS As Integer
        ' Sites are listed only in parcel mode, so in .ASC mode cboSite and cboOverallSite stay
        ' empty.
        If qL_CreateSurface = True Then

            If (qL_AeccSites.Count > 0) Then
                ReDim qL_SitesNames(qL_AeccSites.Count - 1)
                For Each ListishSites As AeccSite In qL_AeccSites
                    qL_SitesNames(qL_IndexA) = ListishSites.Name
                    qL_SeqS = ListishSites.Parcels.Count
                    qL_IndexA = qL_IndexA + 1
                Next
                cboSite.Items.AddRange(qL_SitesNames)
                cboOverallSite.Items.AddRange(qL_SitesNames)
                frmVolGridTic3dSite = qL_SitesNames(0)
                ' Setting the index raises the SelectedIndexChanged handlers, which fill lstParcel
                ' and cboOverallParcel with the first site's parcels.
                cboSite.SelectedIndex = 0
                cboOverallSite.SelectedIndex = 0
            End If

        End If
        Dim qL_AeccSurfaces As AeccSurfaces = CObj(ceApp.AeccCOMApp.ActiveDocument.Database).Surfaces
        Dim qL_AeccSurface As AeccSurface

        Dim qL_IndexB As Integer

        ' With no surfaces the upper bound is -1, which gives an empty array, so the loop does not
        ' run and the combos stay empty.
        Dim qL_SurfaceNames(qL_AeccSurfaces.Count - 1)
        Dim qL_TopIndex As Integer = qL_AeccSurfaces.Count - 1
        qL_IndexB = 0
        For qL_IndexB = 0 To (qL_TopIndex)
            qL_AeccSurface = qL_AeccSurfaces.Item(qL_IndexB)
            qL_SurfaceNames(qL_IndexB) = qL_AeccSurface.Name
        Next
        cboFirstSurface.Items.AddRange(qL_SurfaceNames)
        cboSecondSurface.Items.AddRange(qL_SurfaceNames)
        cboThirdSurface.Items.AddRange(qL_SurfaceNames) 'option3

        Dim qL_ReadGridVolTics3DSettings As List(Of String())
        If qGL_FileNameIn <> "" Then
            ' .ASC mode: the overall-parcel controls are hidden and the parcels tab is removed,
            ' because no parcel rows are edited here.
            If qL_CreateSurface = False Then
                chkProcessOverallParcels.Enabled = True
                chkProcessOverallParcels.Checked = False
                cboOverallSite.Visible = False
                cboOverallParcel.Visible = False
                Label12.Visible = False
                Label9.Visible = False

                manyarea_VolGridTic3d_TabControl1.TabPages.Remove(tbParcels)
                manyarea_VolGridTic3d_TabControl1.Update()


                ' From here on ReturnList skips writing the settings file, and cmdLoad offers .asc
                ' files only.
                frmVolGridTic3dDirtDemonIndicator = True

                cmdSaveAs.Visible = False


            Else
                ' A missing file yields an empty list, so both blocks below are skipped and
                ' nothing is read twice.
                qL_ReadGridVolTics3DSettings = ReadGridVolTics3DSettings(qGL_FileNameIn)

                If qL_ReadGridVolTics3DSettings.Count > 0 Then
                    ' The site is taken from the raw first line rather than from the parsed
                    ' fields, because the space delimiter would split a site name that contains
                    ' spaces.
                    Dim qL_FileSite As String = File.ReadAllLines(qGL_FileNameIn)(0)
                    If cboSite.Items.Contains(qL_FileSite) Then
                        cboSite.SelectedItem = qL_FileSite
                        frmVolGridTic3dSite = qL_FileSite
                    End If
                End If
                ' More than one entry means there are parcel rows after the site line. That line
                ' is removed, and each remaining line must have at least three fields: name, top
                ' soil and pregrade.
                If qL_ReadGridVolTics3DSettings.Count > 1 Then
                    qL_ReadGridVolTics3DSettings.RemoveAt(0)
                    For Each qL_ReadLine As String() In qL_ReadGridVolTics3DSettings
                        Dim qL_Row As Integer = dgParcel.Rows.Add
                        With dgParcel.Rows(qL_Row)
                            .Cells(0).Value = qL_ReadLine(0)
                            .Cells(1).Value = qL_ReadLine(1)
                            .Cells(2).Value = qL_ReadLine(2)
                        End With
                    Next
                End If
                ' Parcel mode shows the overall-site and overall-parcel controls. Whether they are
                ' enabled is left to chkProcessOverallParcels_CheckedChanged.
                chkProcessOverallParcels.Enabled = True
                cboOverallSite.Visible = True
                cboOverallParcel.Visible = True
                Label12.Visible = True
                Label9.Visible = True

            End If
        End If

        If qGL_ReportFileNameIn <> "" Then
            txtOutputReportFile.Text = qGL_ReportFileNameIn
        End If

    End Sub

    ''' <summary>
    ''' Refills lstParcel with the selected site's parcels, sorted by ordinal string order, and
    ''' selects the first one so that cmdAdd has a parcel ready.
    ''' </summary>
    Private Sub cboSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSite.SelectedIndexChanged
        'Populate lstParcel it's an alphabetic sort list
        'based on the selected value on cboCurrentSite
        Dim qL_Parcelslist As String()
        qL_Parcelslist = solleRen_GetParcelsListBySite(cboSite.Text)


        lstParcel.Items.Clear()
        ' This resets the label to the path from Load, so any caller that wants a different path
        ' shown must set the label after changing cboSite.
        If qGL_FileNameIn <> "" Then
            lblSettingsFile.Text = qGL_FileNameIn
        End If

        lstParcel.SelectedIndex = -1
        If qL_Parcelslist IsNot Nothing Then
            Array.Sort(qL_Parcelslist)
            If qL_Parcelslist.Length > 0 Then
                lstParcel.Items.AddRange(qL_Parcelslist)
                lstParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses a settings file into string arrays, one array per line. The first array is the site
    ''' line, split like the rest, and callers drop it.
    ''' </summary>
    Public Function ReadGridVolTics3DSettings(q_PathFile As String) As List(Of String())
        Dim qL_Dataread As New List(Of String())
        Dim Qt_Del As String

        ' CSV files split on semicolons and anything else on single spaces. "Lot1;0.15;0.30" gives
        ' three fields, while two spaces in a row give an empty field. With spaces, a line of more
        ' than three fields keeps its last two and joins the rest as the name ("Lot 7 0.15 0.30").
        If IO.Path.GetExtension(q_PathFile).ToUpper = ".CSV" Then
            Qt_Del = ";"
        Else
            Qt_Del = " "
        End If

        ' A missing file returns an empty list rather than raising an error.
        If IO.File.Exists(q_PathFile) Then
            Dim fileReader As String() = IO.File.ReadAllLines(q_PathFile)
            Dim Qt_Data As String
            For Each Qt_Data In fileReader
                Dim s = Qt_Data.Split(Qt_Del)
                If Qt_Del = " " AndAlso s.Length > 3 Then
                    ' This join undoes the layout that WriteGridVolTicSettings writes: row {"Lot
                    ' 7","0.15","0.30"} is saved as "Lot 7 0.15 0.30" and read back as the same
                    ' three fields.
                    s = {String.Join(" ", s, 0, s.Length - 2), s(s.Length - 2), s(s.Length - 1)}
                End If
                qL_Dataread.Add(s)
            Next
        End If
        ReadGridVolTics3DSettings = qL_Dataread
    End Function
    ''' <summary>
    ''' CDbl inside ReturnList raises InvalidCastException for non-numeric text. In that case the
    ''' form stays open and qGL_RetVal is left unchanged. ReturnList may already have written the
    ''' settings file by then.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim qL_Reply As ResultBuffer
        Try
            qL_Reply = ReturnList()
        Catch ex As System.InvalidCastException
            MsgBox("Numeric fields must contain numbers.")
            Exit Sub
        End Try
        ' Frees the default buffer from Load before replacing it.
        qGL_RetVal.Dispose()
        qGL_RetVal = qL_Reply
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching qGL_RetVal, so the caller sees only the 5019 default.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Chooses a settings file. In .ASC mode it only records the chosen path; in parcel mode it
    ''' also reloads the site and the grid from a .csv file.
    ''' </summary>
    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim qL_FileNameIn As String
        Dim qL_Data As String()
        Dim qL_SiteName As String
        Dim qL_AeccSites As AeccSites
        Dim qL_SitesNames As List(Of String)
        Dim qL_ReadGridVolTics3DSettings As List(Of String())

        If frmVolGridTic3dDirtDemonIndicator = True Then
            ' Proposes "<drawing folder><drawing name>-Subsites.ASC"; for example, a drawing
            ' "site.dwg" gives "site-Subsites.ASC".
            qL_FileNameIn = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"

            Dim qL_Open As New OpenFileDialog
            qL_Open.InitialDirectory = qL_FileNameIn
            qL_Open.FileName = qL_FileNameIn
            qL_Open.Filter = "asc files(asc)|*.asc"
            qL_Open.FilterIndex = 2
            qL_Open.RestoreDirectory = True

            If qL_Open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                lblSettingsFile.Text = qL_Open.FileName
            End If
            qL_Open.Dispose()


        Else
            ' This name is replaced by the dialog's choice, and nothing is read if the dialog is
            ' cancelled.
            qL_FileNameIn = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"

            Dim qL_Open As New OpenFileDialog
            qL_Open.InitialDirectory = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString
            qL_Open.Filter = "mvol files(csv)|*.csv"
            Try
                If qL_Open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    qL_FileNameIn = qL_Open.FileName
                    qL_Data = File.ReadAllLines(qL_FileNameIn)
                    qL_Open.Dispose()

                    '
                    'check if first line match an existing site
                    qL_SiteName = qL_Data(0)
                    ' The file's first line is compared with the live site names of the drawing,
                    ' not with cboSite's items; an empty file fails at qL_Data(0).
                    qL_AeccSites = CObj(ceApp.AeccCOMApp.ActiveDocument.Database).Sites
                    qL_SitesNames = New List(Of String)

                    For Each ListishSites As AeccSite In qL_AeccSites
                        qL_SitesNames.Add(ListishSites.Name)
                    Next

                    ' The grid is cleared before the site check, so a file whose site is unknown
                    ' leaves the grid empty and cboSite unselected.
                    dgParcel.Rows.Clear()

                    If qL_SitesNames.Contains(qL_SiteName) Then
                        ' Selecting the site runs cboSite_SelectedIndexChanged, which resets
                        ' lblSettingsFile to the Load path, so the next line must come after it to
                        ' show the chosen file.
                        cboSite.SelectedItem = qL_SiteName
                        lblSettingsFile.Text = qL_FileNameIn
                        ' Start to read parcels from file and populate datagrid
                        qL_ReadGridVolTics3DSettings = ReadGridVolTics3DSettings(qL_FileNameIn)
                        ' The same rule as in Load applies: the first line is dropped, and every
                        ' later line needs three fields.
                        If qL_ReadGridVolTics3DSettings.Count > 1 Then
                            qL_ReadGridVolTics3DSettings.RemoveAt(0)
                            For Each qL_ReadLine As String() In qL_ReadGridVolTics3DSettings
                                Dim qL_Row As Integer = dgParcel.Rows.Add
                                With dgParcel.Rows(qL_Row)
                                    .Cells(0).Value = qL_ReadLine(0)
                                    .Cells(1).Value = qL_ReadLine(1)
                                    .Cells(2).Value = qL_ReadLine(2)
                                End With
                            Next
                        End If
                    Else
                        cboSite.SelectedIndex = -1
                    End If

                End If
            Finally
                qL_Open.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Saves the grid under a name the user confirms. The proposed name is the drawing folder plus
    ''' the current settings file's base name, or the drawing's name when there is none.
    ''' </summary>
    Private Sub cmdSaveAs_Click(sender As Object, e As EventArgs) Handles cmdSaveAs.Click
        Dim qL_FileNameIn As String
        Dim qL_FileNameWout As String
        qL_FileNameIn = lblSettingsFile.Text

        Dim qL_WoutExt As String
        ' The extension is taken before the empty check, so no file at all gives ".in"; for
        ' example, "C:\a\lots.csv" proposes "<drawing folder>lots.csv".
        If IO.Path.GetExtension(qL_FileNameIn).ToUpper.ToString = ".CSV" Then
            qL_WoutExt = ".csv"
        Else
            qL_WoutExt = ".in"
        End If

        If qL_FileNameIn = "" Then qL_FileNameIn = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString
        qL_FileNameWout = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(qL_FileNameIn) & qL_WoutExt

        Dim qL_Open As New SaveFileDialog
        qL_Open.InitialDirectory = qL_FileNameWout
        qL_Open.FileName = qL_FileNameWout
        qL_Open.Filter = qL_WoutExt & " files(asc)|*" & qL_WoutExt
        qL_Open.FilterIndex = 2
        qL_Open.RestoreDirectory = True

        ' On Cancel the method leaves without writing. On OK the label shows the new path, which
        ' ReturnList later writes to again.
        If qL_Open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            lblSettingsFile.Text = qL_Open.FileName
            qL_FileNameWout = qL_Open.FileName
        Else
            qL_Open.Dispose()
            Exit Sub
        End If
        qL_Open.Dispose()

        ' A False result means the chosen name lacks a base name or an extension, or that no site
        ' is selected.
        If WriteGridVolTicSettings(qL_FileNameWout) = False Then
            MsgBox("Saveas didn't succeed." + vbCr + "Please check filename or if site is has been selected")
        End If


    End Sub

    ''' <summary>
    ''' Removes every selected row, or the current row when nothing is selected.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        If dgParcel.Rows.Count > 0 Then

            Dim Q_SelRows As Int32 = dgParcel.SelectedRows.Count
            If Q_SelRows > 0 Then
                ' SelectedRows(0) is read again on each pass, because each removal shrinks the
                ' selection.
                Do While dgParcel.SelectedRows.Count > 0
                    dgParcel.Rows.Remove(dgParcel.SelectedRows(0))
                Loop
            Else
                dgParcel.Rows.Remove(dgParcel.CurrentRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts by parcel name, comparing the cells as the text they were stored as.
    ''' </summary>
    Private Sub cmdSort_Click(sender As Object, e As EventArgs) Handles cmdSort.Click
        dgParcel.Sort(dgParcel.Columns(0), ListSortDirection.Ascending)

    End Sub

    ''' <summary>
    ''' Adds the selected parcel with the typed top soil and pregrade, after checking that both are
    ''' numeric and that the parcel is not already in the grid.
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
            Dim qP_Row As Integer
            Dim qP_Actual_Vale As String
            Dim qP_List As New List(Of String)

            qP_Actual_Vale = lstParcel.SelectedItem.ToString
            For qP_Row = 0 To dgParcel.Rows.Count - 1
                ' Names are compared in upper case, so "lot1" counts as a duplicate of "LOT1".
                qP_List.Add(dgParcel.Rows(qP_Row).Cells(0).Value.ToString.ToUpper)
            Next
            If qP_List.IndexOf(qP_Actual_Vale.ToUpper) = -1 Then
                qP_Row = dgParcel.Rows.Add
                With dgParcel.Rows(qP_Row)
                    .Cells(0).Value = qP_Actual_Vale
                    ' Values are stored as the typed text, and ReturnList and
                    ' WriteGridVolTicSettings pass them on as text.
                    .Cells(1).Value = txtTopSoil.Text
                    .Cells(2).Value = txtPregrade.Text
                End With
            Else
                MsgBox("Parcel is in the list")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the site name, then one line per grid row. For example, "C:\a\.csv" has no base name
    ''' and "C:\a\lots" has no extension, so both return False without writing.
    ''' </summary>
    Public Function WriteGridVolTicSettings(q_FileName As String) As Boolean
        If IO.Path.GetExtension(q_FileName) <> "" And IO.Path.GetFileNameWithoutExtension(q_FileName) <> "" Then

            Dim q_Del As String
            ' The delimiter follows the same rule as ReadGridVolTics3DSettings, so files written
            ' here read back the same way.
            If IO.Path.GetExtension(q_FileName).ToUpper.ToString = ".CSV" Then
                q_Del = ";"
            Else
                q_Del = " "
            End If

            If cboSite.Text <> "" Then
                ' CreateText replaces any existing file. A write error propagates to the caller
                ' after the Finally closes the writer.
                Dim q_TextWriter As TextWriter = File.CreateText(q_FileName)
                Try
                    q_TextWriter.WriteLine(cboSite.Text)
                    Dim q_Row As Integer
                    For q_Row = 0 To dgParcel.Rows.Count - 1
                        ' A row becomes "Lot1;0.15;0.30" in a .csv file, or "Lot1 0.15 0.30"
                        ' otherwise.
                        Dim q_Line As String = dgParcel.Rows(q_Row).Cells(0).Value.ToString & q_Del & dgParcel.Rows(q_Row).Cells(1).Value.ToString & q_Del & dgParcel.Rows(q_Row).Cells(2).Value.ToString
                        q_TextWriter.WriteLine(q_Line)
                    Next

                    q_TextWriter.Flush()
                Finally
                    q_TextWriter.Close()
                End Try
                WriteGridVolTicSettings = True
            Else
                WriteGridVolTicSettings = False
            End If
        Else
            WriteGridVolTicSettings = False
        End If

    End Function

    ''' <summary>
    ''' Collects the grid rows, writes the settings file outside .ASC mode, and builds the result as
    ''' a flat run of typed values. In that run, 5016 and 5017 values bracket groups, and each group
    ''' holds a 5005 key string followed by its value.
    ''' </summary>
    Public Function ReturnList() As ResultBuffer
        ' this function writes the settings file and returns the dialog values
        ' the settings file contains the site name in the first line and the parcels plus topsoil and pregrade values
        '
        Dim qL_RetVal As New ResultBuffer

        Dim qL_List As New List(Of String())

        Dim qL_Rows As Integer

        ' Cells are trimmed, so " Lot1 " is returned as "Lot1". The rows are gathered before the
        ' file is written and before any CDbl conversion.
        For qL_Rows = 0 To dgParcel.Rows.Count - 1
            qL_List.Add({dgParcel.Rows(qL_Rows).Cells(0).Value.ToString.Trim, dgParcel.Rows(qL_Rows).Cells(1).Value.trim, dgParcel.Rows(qL_Rows).Cells(2).Value.ToString.Trim})
        Next

        If frmVolGridTic3dDirtDemonIndicator = False Then
            ' The returned Boolean is ignored, so an empty label or an empty site saves nothing
            ' without any message.
            WriteGridVolTicSettings((lblSettingsFile.Text))
        End If

        ' do not flatten the listas array this is to distinguish when and item ind de list start
        qL_RetVal.Add(New TypedValue(5016, -1))

        ' The first 5016 above opens an outer group that the final 5017 closes; each key/value
        ' pair below has its own inner group.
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
        ' A checked box sends a 5021 value holding True, and an unchecked one sends a bare 5019
        ' value in its place.
        If chkProcessOverallParcels.Checked Then
            qL_RetVal.Add(New TypedValue(5021, chkProcessOverallParcels.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        qL_RetVal.Add(New TypedValue(5016, -1))
        qL_RetVal.Add(New TypedValue(5005, "overall-parcel-ts"))
        ' Empty text sends 5019. Other text goes through CDbl, so "abc" raises the
        ' InvalidCastException that cmdOK_Click catches.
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
        If chkDraftTableInDrawing.Checked Then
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
        If chkCreateSurface.Checked Then
            qL_RetVal.Add(New TypedValue(5021, chkCreateSurface.Checked))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        ' These helpers add pairs for the pregrade surface option and its name.
        AddBooleanToResult(qL_RetVal, "chkCreatePregrade", chkCreatePregrade.Checked)
        AddStringToResult(qL_RetVal, "txtCreatePregrade", txtPregradeSurfaceToCreate.Text)
        '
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
        If chkCreateSurface.Checked Then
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


        ' The engineer-fill key is sent only when its box is checked, so the receiver gets no
        ' entry at all otherwise.
        If Checkengineerfill.Checked = True Then
            AddStringToResult(qL_RetVal, "txtengineerfill", Txtengineerfill.Text)
        End If

        ' Only the first checked radio button is sent. If none of the three is checked, neither
        ' strip key is added.
        If rbOriginalSurface.Checked = True Then
            AddStringToResult(qL_RetVal, "chkCreateStrip", "createnew")
            AddStringToResult(qL_RetVal, "txtCreateStrip", txtStripSurfaceToCreate.Text)
        ElseIf rbBoundingBox.Checked = True Then
            AddStringToResult(qL_RetVal, "chkCreateStrip", "useexisting")
            AddStringToResult(qL_RetVal, "txtCreateStrip", cboThirdSurface.Text)
        ElseIf rbNone.Checked = True Then
            AddStringToResult(qL_RetVal, "chkCreateStrip", "none")
            AddStringToResult(qL_RetVal, "txtCreateStrip", "")
        End If
        'chkUseTopologies
        If chkUseTopologies.Checked = True Then
            AddBooleanToResult(qL_RetVal, "frmVolGridTic3dchkUseTopologies", True)
        Else
            AddBooleanToResult(qL_RetVal, "frmVolGridTic3dchkUseTopologies", False)
        End If

        ' do not flatten the listas array this is to distinguish when and item ind de list start
        ' and close previous iteration

        qL_RetVal.Add(New TypedValue(5016, -1))
        ' Holds the parcel rows as one nested list. For example, two rows give the key, an opening
        ' 5016, one "(name ts pregrade)" group per row and a closing 5017. With no rows, a single
        ' 5019 takes the list's place.
        qL_RetVal.Add(New TypedValue(5005, "frmVolGridTic3dReturnList"))
        If qL_List.Count > 0 Then
            qL_RetVal.Add(New TypedValue(5016, -1))
            For Each qP_Line As String() In qL_List
                qL_RetVal.Add(New TypedValue(5016, -1))
                qL_RetVal.Add(New TypedValue(5005, qP_Line(0)))
                qL_RetVal.Add(New TypedValue(5005, qP_Line(1)))
                qL_RetVal.Add(New TypedValue(5005, qP_Line(2)))
                qL_RetVal.Add(New TypedValue(5017, -1))
            Next
            qL_RetVal.Add(New TypedValue(5017, -1))
        Else
            qL_RetVal.Add(New TypedValue(5019))
        End If
        qL_RetVal.Add(New TypedValue(5017, -1))

        ' Closes the outer group opened at the start.
        qL_RetVal.Add(New TypedValue(5017, -1))

        ReturnList = qL_RetVal
    End Function

    ''' <summary>
    ''' Enables the overall site, parcel, top soil and pregrade inputs together with the box.
    ''' </summary>
    Private Sub chkProcessOverallParcels_CheckedChanged(sender As Object, e As EventArgs) Handles chkProcessOverallParcels.CheckedChanged
        Dim qL_Enabled As Boolean = chkProcessOverallParcels.Checked
        cboOverallSite.Enabled = qL_Enabled
        cboOverallParcel.Enabled = qL_Enabled
        txtOverallTopSoil.Enabled = qL_Enabled
        txtOverallPregrade.Enabled = qL_Enabled
    End Sub

    ''' <summary>
    ''' Refills cboOverallParcel from the chosen site, sorted and with the first entry selected. The
    ''' selection is cleared before the items, so nothing refers to a removed item.
    ''' </summary>
    Private Sub cboOverallSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOverallSite.SelectedIndexChanged
        'Populate cboOverallParcel it's an alphabetic sort list
        'based on the selected value on cboOverallSite
        Dim qL_Parcelslist As String()
        qL_Parcelslist = solleRen_GetParcelsListBySite(cboOverallSite.Text)

        cboOverallParcel.SelectedIndex = -1
        cboOverallParcel.Items.Clear()

        If qL_Parcelslist IsNot Nothing Then
            Array.Sort(qL_Parcelslist)
            If qL_Parcelslist.Length > 0 Then
                cboOverallParcel.Items.AddRange(qL_Parcelslist)
                cboOverallParcel.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each of the handlers below enables the input that belongs to its box or option button, so
    ''' that only the active choice can be edited.
    ''' </summary>
    Private Sub chkOutputReport_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputReport.CheckedChanged
        txtOutputReportFile.Enabled = chkOutputReport.Checked
    End Sub

    Private Sub chkCreateSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateSurface.CheckedChanged
        txtSurfaceToCreate.Enabled = chkCreateSurface.Checked
    End Sub

    Private Sub chkCreatePregrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreatePregrade.CheckedChanged
        txtPregradeSurfaceToCreate.Enabled = chkCreatePregrade.Checked
    End Sub

    ''' <summary>
    ''' FindFile searches AutoCAD's support paths for the help file. If it is not found, the
    ''' exception is caught and the button does nothing.
    ''' </summary>
    Private Sub cmdHelp_Click_1(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim qL_acCurDB As Database
        qL_acCurDB = ceDatabase.GetCurDwg()
        Try
            Dim qL_resolvedFilePathName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qL_acCurDB, _
                                                FindFileHint.Default)
            Help.ShowHelp(cmdHelp, qL_resolvedFilePathName, "Volumes_from_subsites_primsmodal.htm")
        Catch ex As System.Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' rbOriginalSurface makes ReturnList send txtStripSurfaceToCreate, and rbBoundingBox makes it
    ''' send cboThirdSurface, so only the field that will be read is enabled.
    ''' </summary>
    Private Sub rbOriginalSurface_CheckedChanged(sender As Object, e As EventArgs) Handles rbOriginalSurface.CheckedChanged
        txtStripSurfaceToCreate.Enabled = rbOriginalSurface.Checked
    End Sub

    Private Sub rbBoundingBox_CheckedChanged(sender As Object, e As EventArgs) Handles rbBoundingBox.CheckedChanged
        cboThirdSurface.Enabled = rbBoundingBox.Checked
    End Sub
End Class
