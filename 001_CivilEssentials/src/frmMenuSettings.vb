' Shows and edits the menu settings INI file used for the current drawing. Setting INIFileName
' opens a reader and fills three linked views. The category list comes from the comma list under
' key "categories" in section "orginization". Each category or section name is then looked up as a
' further key in that same section to get the next list down. The key grid reads its values and
' descriptions from the selected section itself. On load the form checks whether the file found is
' in the drawing's folder. It offers to copy the file there, and Save writes edited values back
' through the reader.
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Org.Mentalis.Files
Public Class frmMenuSettings

    Private _INIFileName As String
    Private _INIReader As IniReader


    Public Property INIFileName() As String
        Get
            Return _INIFileName
        End Get
        Set(value As String)
            _INIFileName = value
            ' The reader must be replaced before the lists are refreshed, since every Update
            ' method reads through _INIReader.
            _INIReader = New IniReader(_INIFileName)
            UpdateCategoriesListfromDatainFile()
        End Set
    End Property

    Private Sub frmMenuSettings_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        StatusSet()
    End Sub

    Private Sub StatusSet()
        'MENU SETTING FILES

        'Determine if menu setings is locallized
        Dim INIFile As String = HostApplicationServices.Current.FindFile("menusettings.ini", Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, FindFileHint.Default)
        Dim INIDir As String = System.IO.Path.GetDirectoryName(INIFile)
        Dim DWGPath As String = ceApp.AcadCOMApp.ActiveDocument.Path

        ' Both forms of the drawing path are compared, so a trailing backslash alone does not
        ' count as a different folder.
        If INIDir <> DWGPath And INIDir <> DWGPath & "\" Then
            lblSettingsFile.Text = "Menu Settings File: " & INIFile
            lblSettingsFile.ForeColor = Drawing.Color.Black
            cmdSaveLocal.Visible = True
        Else
            lblSettingsFile.Text = "Using local settings file (In directory " & INIDir & ")"
            cmdSaveLocal.Visible = False

        End If

        ' The warning fires only when a copy sits in the drawing folder but the search found a
        ' different file. For example, it fires if the search returns C:\Std while
        ' C:\Jobs\A\menusettings.ini also exists.
        If System.IO.File.Exists(DWGPath & "\menusettings.ini") And INIDir <> DWGPath And INIDir <> DWGPath & "\" Then
            MsgBox("WARNING : The Civil Essentials Tools is currently using a menu settings file from: " _
            & vbCrLf & INIDir _
            & vbCrLf & "However a local copy of the INI file exists in directory: " _
            & vbCrLf & DWGPath _
            & vbCrLf & vbCrLf & "This can result in some confusion about which Menu Settings File should be used. For additional information please contact Seldador Software Support",
                   vbExclamation,
                   "WARNING - Multiple Menu Settings File")
        End If
    End Sub

    Private Sub CopyLocal()

        'Determine if menu setings is locallized
        Dim INIFile As String = HostApplicationServices.Current.FindFile("menusettings.ini", Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, FindFileHint.Default)
        Dim INIDir As String = System.IO.Path.GetDirectoryName(INIFile)
        Dim DWGPath As String = ceApp.AcadCOMApp.ActiveDocument.Path

        ' A drawing that was never saved has an empty path, so there is no folder to copy into.
        If INIDir = DWGPath Then
            MsgBox("It is local already")
            Exit Sub
        ElseIf DWGPath = "" Then
            MsgBox("Save the drawing first")
            Exit Sub
        End If


        ' For example, a drawing path of C:\Jobs\A gives C:\Jobs\A\menusettings.ini.
        Dim NewLocation As String = DWGPath & "\menusettings.ini"
        ' Replaces any menusettings.ini that already exists in the drawing folder.
        IO.File.Copy(INIFile, NewLocation, True)
        _INIFileName = NewLocation

        lblSettingsFile.Text = "Using local settings file (In directory " & DWGPath & ")"
        cmdSaveLocal.Visible = False

        ' The reader is pointed at the new copy so that the Save below writes pending grid edits
        ' into it, not into the file that was copied.
        _INIReader = New IniReader(_INIFileName)

        Save()

    End Sub


    Private Sub UpdateCategoriesListfromDatainFile()
        lstCategory.Items.Clear()
        Dim Tempstr As String = ""
        ' Names are trimmed and blank entries are skipped, so "Roads, ,Pipes" gives Roads and
        ' Pipes. Tempstr keeps the first non-blank name.
        Dim DefaultExtensionList() As String = _INIReader.ReadString("orginization", "categories").Split(",")

        For Each strExt As String In DefaultExtensionList
            strExt = Trim(strExt)
            If (strExt <> "") Then
                lstCategory.Items.Add(Trim(strExt))
                If Tempstr = "" Then Tempstr = strExt
            End If
        Next

        'Select the first one and force value changed event
        lstCategory.SelectedIndex = 0
        ' Setting SelectedIndex raises SelectedIndexChanged, which already loads the sections.
        ' This call then loads them again for the first name.
        UpdateSectionsListfromDatainFile(Tempstr)
    End Sub

    Private Sub UpdateSectionsListfromDatainFile(CategoryName As String)

        lstSection.Items.Clear()
        Dim Tempstr As String = ""
        Dim DefaultExtensionList() As String = _INIReader.ReadString("orginization", CategoryName).Split(",")

        For Each strExt As String In DefaultExtensionList
            strExt = Trim(strExt)
            If (strExt <> "") Then
                lstSection.Items.Add(Trim(strExt))
                If Tempstr = "" Then Tempstr = strExt
            End If
        Next

        'Select the first one and force value changed event
        If lstSection.Items.Count > 0 Then lstSection.SelectedIndex = 0
        ' If the category lists no sections, Tempstr stays empty and the key lookup is made with
        ' an empty section name.
        UpdateKeysListfromDatainFile(Tempstr)
    End Sub

    Private Sub UpdateKeysListfromDatainFile(SectionName As String)

        ' Clearing first keeps rows from the previously shown section out of the grid.
        IniSettings.Clear()

        Dim DefaultExtensionList() As String = _INIReader.ReadString("orginization", SectionName).Split(",")
        Dim ValueToAdd As String
        Dim DescToAdd As String
        Dim row As DataRow

        For Each strAttr As String In DefaultExtensionList

            strAttr = Trim(strAttr)

            If (strAttr <> "") Then

                ' Add Datavalue to base table 0
                ValueToAdd = _INIReader.ReadString(SectionName, strAttr)
                row = IniSettings.Tables("iniTable").NewRow()
                row("key") = strAttr
                row("datavalue") = ValueToAdd

                ' Add Description to base table 0
                DescToAdd = _INIReader.ReadString(SectionName, strAttr & " Description")
                ' Each key's description is stored beside it in the same section under the key
                ' name plus " Description", for example "Layer Description".
                row("description") = DescToAdd

                IniSettings.Tables("iniTable").Rows.Add(row)
            End If
        Next

        ' Marking every row Unchanged means only cells the user edits afterwards become Modified,
        ' and those are the only rows Save writes.
        IniSettings.AcceptChanges()

    End Sub


    Private Sub lstCategory_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstCategory.SelectedIndexChanged
        Dim CategoryName As String = lstCategory.SelectedItem
        UpdateSectionsListfromDatainFile(CategoryName)
    End Sub

    Private Sub lstSection_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstSection.SelectedIndexChanged
        Dim SectionName As String = lstSection.SelectedItem
        UpdateKeysListfromDatainFile(SectionName)
    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        ' Hiding keeps the form instance and its loaded data for the next time it is shown.
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Save()
    End Sub

    Private Sub Save()
        ' Every modified row is written under the currently selected section.
        Dim SectionName As String = lstSection.SelectedItem
        For i = 0 To IniSettings.Tables(0).Rows.Count - 1
            Dim strKey As String
            Dim strDatavalue As String

            ' Only update rows in table who have changed
            If IniSettings.Tables(0).Rows(i).RowState = DataRowState.Modified Then
                strKey = IniSettings.Tables(0).Rows(i).Item(0)
                strDatavalue = IniSettings.Tables(0).Rows(i).Item(1)
                _INIReader.Write(SectionName, strKey, strDatavalue)

            End If
        Next
    End Sub

    Private Sub cmdSaveLocal_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveLocal.Click
        CopyLocal()
    End Sub
End Class
