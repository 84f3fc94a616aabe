' Lets the user browse and edit a menu settings INI file from inside AutoCAD. Setting INIFileName
' opens a reader and fills the category list; the first category fills the section list, and the
' first section loads key, value and description rows into the IniSettings dataset. Changing
' either list selection reruns the later steps of that chain. Save writes back only rows the user
' has modified, into the selected section. Option Compare Text makes every string comparison here
' case-insensitive, including the folder checks.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmMenuSettings
    Private _INIFileName As String
    Private _INIReader As Org.Mentalis.Files.IniReader

    Public Property INIFileName() As String
        Get
            Return _INIFileName
        End Get
        Set(ByVal value As String)
            _INIFileName = value
            ' The reader must exist before the category list is rebuilt, because every update
            ' method reads through it.
            _INIReader = New Org.Mentalis.Files.IniReader(_INIFileName)
            UpdateCategoriesListfromDatainFile()
        End Set
    End Property

    Private Sub frmMenuSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.StatusSet()

    End Sub

    Private Sub StatusSet()
        Dim acadSupportPath As String
        Dim lclDirectory As String
        Dim iniDirectory As String

        ' FindFile searches AutoCAD's support paths, using the active document's database. The
        ' folder of the file it finds is then compared with the drawing's own folder.
        acadSupportPath = HostApplicationServices.Current.FindFile("menusettings.ini", Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, FindFileHint.Default)
        iniDirectory = IO.Path.GetDirectoryName(acadSupportPath)
        lclDirectory = ceApp.AcadCOMApp.ActiveDocument.Path

        ' The settings file counts as local if its folder equals the drawing folder, either as is
        ' or with a trailing backslash added.
        If iniDirectory <> lclDirectory And iniDirectory <> lclDirectory & "\" Then
            lblSettingsFile.Text = "Menu Settings File: " & acadSupportPath
            lblSettingsFile.ForeColor = Drawing.Color.Black
            cmdSaveLocal.Visible = True
        Else
            lblSettingsFile.Text = "Using local settings file (In directory " & iniDirectory & ")"
            cmdSaveLocal.Visible = False
        End If

        ' The warning appears only when a copy exists in the drawing folder but a different file
        ' was found first.
        If System.IO.File.Exists(lclDirectory & "\menusettings.ini") And iniDirectory <> lclDirectory And iniDirectory <> lclDirectory & "\" Then
            MsgBox("WARNING : The Civil Essentials Tools is currently using a menu settings file from: " & vbCrLf & iniDirectory & vbCrLf & "However a local copy of the INI file exists in directory: " & vbCrLf & lclDirectory & vbCrLf & vbCrLf & "This can result in some confusion about which Menu Settings File should be used. For additional information please contact Seldador Software Support", MsgBoxStyle.Exclamation, "WARNING - Multiple Menu Settings File")
        End If


    End Sub

    Private Sub CopyLocal()

        Dim acadSupportPath As String
        Dim lclDirectory As String
        Dim lclFullName As String
        Dim iniDirectory As String

        acadSupportPath = HostApplicationServices.Current.FindFile("menusettings.ini", Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, FindFileHint.Default)
        iniDirectory = IO.Path.GetDirectoryName(acadSupportPath)
        lclDirectory = ceApp.AcadCOMApp.ActiveDocument.Path

        ' Unlike StatusSet, only an exact folder match counts as already local. An unsaved drawing
        ' has an empty path, which is caught here.
        If iniDirectory = lclDirectory Then
            MsgBox("It is local already")
            Exit Sub
        ElseIf lclDirectory = "" Then
            MsgBox("Save the drawing first")
            Exit Sub
        End If

        lclFullName = lclDirectory & "\menusettings.ini"
        ' Replaces any menusettings.ini that already exists in the drawing folder.
        System.IO.File.Copy(acadSupportPath, lclFullName, True)
        ' The field is set directly rather than through the property, so the lists are not
        ' rebuilt. The reader is reopened on the copy so the Save below writes the grid's pending
        ' edits into the local file.
        _INIFileName = lclFullName
        lblSettingsFile.Text = "Using local settings file (In directory " & lclDirectory & ")"
        cmdSaveLocal.Visible = False
        _INIReader = New Org.Mentalis.Files.IniReader(_INIFileName)

        Save()

    End Sub

    Private Sub UpdateCategoriesListfromDatainFile()
        Dim str As String
        Dim catname As String
        catname = ""

        ' Categories are a comma-separated value under key "categories" in section "orginization".
        ' Blank entries are skipped, and the first non-blank one is remembered.
        For Each str In _INIReader.ReadString("orginization", "categories").Split(",")
            str = Trim(str)
            If str <> "" Then
                lstCategory.Items.Add(Trim(str))
                If catname = "" Then catname = str
            End If
        Next

        ' This requires at least one category. Changing the index may raise SelectedIndexChanged,
        ' which loads sections before the next line loads them again.
        lstCategory.SelectedIndex = 0
        UpdateSectionsListfromDatainFile(catname)

    End Sub

    Private Sub UpdateSectionsListfromDatainFile(CategoryName As String)
        Dim str As String
        Dim seccname As String
        lstSection.Items.Clear()
        seccname = ""

        ' Each category name is also a key in "orginization" that lists its sections. Each section
        ' name in turn lists its keys there.
        For Each str In _INIReader.ReadString("orginization", CategoryName).Split(",")
            str = Trim(str)
            If str <> "" Then
                lstSection.Items.Add(Trim(str))
                If seccname = "" Then seccname = str
            End If
        Next

        If lstSection.Items.Count > 0 Then lstSection.SelectedIndex = 0

        UpdateKeysListfromDatainFile(seccname)

    End Sub

    Private Sub UpdateKeysListfromDatainFile(SectionName As String)
        IniSettings.Clear()

        Dim strKey As String
        Dim strValue As String
        Dim strDesc As String
        Dim rw As DataRow
        For Each strKey In _INIReader.ReadString("orginization", SectionName).Split(",")
            strKey = Trim(strKey)
            If strKey <> "" Then
                strValue = _INIReader.ReadString(SectionName, strKey)
                rw = IniSettings.Tables("iniTable").NewRow
                rw.Item("key") = strKey
                rw.Item("datavalue") = strValue
                ' A key's description is stored as a sibling key, so key "Layer" reads "Layer
                ' Description".
                strDesc = _INIReader.ReadString(SectionName, strKey & " Description")
                rw.Item("description") = strDesc
                IniSettings.Tables("iniTable").Rows.Add(rw)
            End If
        Next
        ' Marks the loaded rows Unchanged, so Save sees only the user's later edits as Modified.
        IniSettings.AcceptChanges()


    End Sub


    Private Sub lstCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCategory.SelectedIndexChanged
        Dim catname As String
        catname = lstCategory.SelectedItem
        UpdateSectionsListfromDatainFile(catname)
    End Sub


    Private Sub lstSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSection.SelectedIndexChanged
        Dim seccname As String
        seccname = lstSection.SelectedItem
        UpdateKeysListfromDatainFile(seccname)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Hiding rather than closing keeps the form and its loaded state for reuse.
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Save()
    End Sub

    Private Sub Save()
        Dim x As Integer
        Dim strSection As String
        strSection = lstSection.SelectedItem

        ' Columns are read by position. This relies on iniTable being the first table, with key
        ' and datavalue as its first two columns.
        For x = 0 To IniSettings.Tables(0).Rows.Count - 1
            If IniSettings.Tables(0).Rows(x).RowState = DataRowState.Modified Then
                Dim strKey As String
                Dim strValue As String
                strKey = IniSettings.Tables(0).Rows(x).Item(0)
                strValue = IniSettings.Tables(0).Rows(x).Item(1)
                ' Rows are not accepted after writing, so they stay Modified until the next
                ' reload.
                _INIReader.Write(strSection, strKey, strValue)
            End If

        Next

    End Sub

    Private Sub cmdSaveLocal_Click(sender As Object, e As EventArgs) Handles cmdSaveLocal.Click
        CopyLocal()
    End Sub
End Class
