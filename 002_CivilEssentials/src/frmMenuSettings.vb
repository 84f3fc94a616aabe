Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Acad = Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime

Public Class frmMenuSettings

    Private _INIFileName As String
    Private _INIReader As Org.Mentalis.Files.IniReader
    Public Property INIFileName() As String
        Get
            Return _INIFileName
        End Get
        Set(value As String)
            _INIFileName = value
            ' Assigning the file name also rebuilds the reader and refills the lists, so this must
            ' happen before the form is shown.
            _INIReader = New Org.Mentalis.Files.IniReader(_INIFileName)
            UpdateCategoriesListfromDatainFile()
        End Set
    End Property

    Private Sub frmMenuSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StatusSet()
    End Sub
    Private Sub StatusSet()
        Dim strfilename As String
        Dim Currentdirectory As String
        Dim Drawingdirectory As String
        strfilename = _
            HostApplicationServices.Current.FindFile( _
            "menusettings.ini", _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, _
            FindFileHint.Default)
        Currentdirectory = System.IO.Path.GetDirectoryName(strfilename)
        Drawingdirectory = ceApp.AcadCOMApp.activedocument.path


        'Does the Menu settings file have the same path as the drawing file?
        'Use What was found.
        If Not (((Currentdirectory = Drawingdirectory))) And Not (((Currentdirectory = (Drawingdirectory & "\")))) Then
            lblSettingsFile.Text = "Menu Settings File: " & strfilename
            lblSettingsFile.ForeColor = Color.Black
            cmdSaveLocal.Visible = True
        Else
            lblSettingsFile.Text = "Using local settings file (In directory " & Currentdirectory & ")"
            cmdSaveLocal.Visible = False
            'updated so that you can tell what is going on.
        End If

        ' In the event that the user decides to edit the menusettings file by hand then Civil Essentials may get confused on which to use.
        ' Warn if a local file exists in the drawing directory but another menusettings file is in use.
        'If the settings file is changed by hand an error may show up here, however it shouldnt.  If you think it does contact Seldador Software.
        If System.IO.File.Exists(Drawingdirectory & "\menusettings.ini") And Not (((Currentdirectory = Drawingdirectory))) And Not (((Currentdirectory = (Drawingdirectory & "\")))) Then
            MsgBox("WARNING : The Civil Essentials Tools is currently using a menu settings file from: " + vbCrLf + Currentdirectory + vbCrLf + "However a local copy of the INI file exists in directory: " + vbCrLf + Drawingdirectory + vbCrLf + vbCrLf + "This can result in some confusion about which Menu Settings File should be used. For additional information please contact Seldador Software Support", MsgBoxStyle.Exclamation, "WARNING - Multiple Menu Settings File")
        End If

    End Sub

    Private Sub CopyLocal()
        'Make a copy of the settings file local to the drawing directory
        Dim strfilename As String
        Dim Currentdirectory As String
        Dim Drawingdirectory As String
        strfilename = _
            HostApplicationServices.Current.FindFile( _
            "menusettings.ini", _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, _
            FindFileHint.Default)
        Currentdirectory = System.IO.Path.GetDirectoryName(strfilename)
        Drawingdirectory = ceApp.AcadCOMApp.activedocument.path

        If Currentdirectory = Drawingdirectory Then
            MsgBox("It is local already")
        ElseIf Drawingdirectory = "" Then
            MsgBox("Save the drawing first")
        Else
            Dim NewCopy As String = Drawingdirectory & "\menusettings.ini"
            ' Replaces any menusettings.ini that already exists in the drawing directory.
            System.IO.File.Copy(strfilename, NewCopy, True)
            _INIFileName = NewCopy
            lblSettingsFile.Text = "Using local settings file (In directory " & Drawingdirectory & ")"
            cmdSaveLocal.Visible = False
            ' The reader is pointed at the new copy before Save, so the pending edits go into the
            ' local file, not the original.
            _INIReader = New Org.Mentalis.Files.IniReader(_INIFileName)
            Call Save()
        End If
    End Sub
    Private Sub UpdateCategoriesListfromDatainFile()
        'Get the Informaion out of the INI file
        'Step 1: [Orginization] Categories in the INI file
        'Step 2: Parse

        Dim strReadData As String
        Dim astrreadparse As String()
        Dim s As String
        Dim FirstCategory As String = ""

        ' The section name must match the INI file exactly. The categories, the tools in a
        ' category and the keys of a tool are all comma lists in this section.
        strReadData = _INIReader.ReadString("orginization", "categories")

        ' Entries are trimmed and blanks skipped, so "Roads, ,Pipes" gives Roads and Pipes.
        astrreadparse = strReadData.Split(",")

        For Each s In astrreadparse
            s = Trim(s)
            If s = "" Then
                'Do nothing
            Else
                lstCategory.Items.Add(Trim(s))
                If FirstCategory = "" Then
                    FirstCategory = s
                End If
            End If
        Next

        ' Setting SelectedIndex raises lstCategory_SelectedIndexChanged, which loads the sections
        ' once already. If no category names were read, index 0 is out of range and this throws.
        lstCategory.SelectedIndex = 0


        Call UpdateSectionsListfromDatainFile(FirstCategory)
    End Sub
    Private Sub UpdateSectionsListfromDatainFile(ByVal CategoryName As String)
        'Get the Sections Based on the Category

        lstSection.Items.Clear()

        Dim strReadData As String
        Dim astrreadparse As String()
        Dim s As String
        Dim FirstSection As String = ""

        strReadData = _INIReader.ReadString("orginization", CategoryName)

        astrreadparse = strReadData.Split(",")

        For Each s In astrreadparse
            s = Trim(s)
            If s = "" Then
                'Do nothing
            Else
                lstSection.Items.Add(Trim(s))
                If FirstSection = "" Then
                    FirstSection = s
                End If
            End If
        Next

        ' Setting SelectedIndex raises lstSection_SelectedIndexChanged, which loads that section's
        ' keys. An empty section list selects nothing.
        If lstSection.Items.Count > 0 Then lstSection.SelectedIndex = 0

        Call UpdateKeysListfromDatainFile(FirstSection)

    End Sub
    Private Sub UpdateKeysListfromDatainFile(ByVal SectionName As String)
        'Get the Keys Based on the Section
        'At the same time also Create them
        'NOTE Each Key has a Description and A Value

        Dim drNewRow As DataRow

        ' Clears the previous section's rows, so edits that were not saved are dropped when the
        ' tool selection changes.
        IniSettings.Clear()


        Dim strReadData As String
        Dim astrreadparse As String()
        Dim strKeyName As String
        Dim strDataValue As String
        Dim strDescription As String

        strReadData = _INIReader.ReadString("orginization", SectionName)

        astrreadparse = strReadData.Split(",")

        For Each strKeyName In astrreadparse
            strKeyName = Trim(strKeyName)
            If strKeyName = "" Then
                'Do nothing
            Else
                strDataValue = _INIReader.ReadString(SectionName, strKeyName)
                drNewRow = IniSettings.Tables("iniTable").NewRow()
                drNewRow("key") = strKeyName
                drNewRow("datavalue") = strDataValue
                ' Each key's description is stored in the same section under the key name followed
                ' by " Description".
                strDescription = _INIReader.ReadString(SectionName, strKeyName & " Description")
                drNewRow("description") = strDescription
                IniSettings.Tables("iniTable").Rows.Add(drNewRow)
            End If
        Next

        ' Marks every loaded row Unchanged, so Save writes only the values the user edited
        ' afterwards.
        IniSettings.AcceptChanges()
    End Sub

    Private Sub lstCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCategory.SelectedIndexChanged
        'Step 1: Update the Sections
        Dim CategoryName As String
        CategoryName = CStr(lstCategory.SelectedItem)

        'Now, update the sections
        Call UpdateSectionsListfromDatainFile(CategoryName)
    End Sub

    Private Sub lstSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSection.SelectedIndexChanged
        'Step 1: Update the Keys.  This is the bottom block
        Dim SectionName As String
        SectionName = CStr(lstSection.SelectedItem)

        'Now, update the keys
        Call UpdateKeysListfromDatainFile(SectionName)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Hiding rather than closing keeps the form and its loaded data for the next time it is
        ' shown.
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Call Save()
    End Sub

    Private Sub Save()
        'Save Data in Form to the INI File
        Dim i As Integer
        Dim Section As String
        Dim keyname As String
        Dim keyvalue As String

        ' The grid always holds the keys of the selected tool, because each change of selection
        ' reloads it.
        Section = CStr(lstSection.SelectedItem)

        For i = 0 To IniSettings.Tables(0).Rows.Count - 1 Step 1
            ' Only edited rows are written. Item(0) is Key and Item(1) is DataValue, following the
            ' column order set in the designer.
            If IniSettings.Tables(0).Rows(i).RowState = DataRowState.Modified Then
                keyname = CStr(IniSettings.Tables(0).Rows(i).Item(0))
                keyvalue = CStr(IniSettings.Tables(0).Rows(i).Item(1))
                _INIReader.Write(Section, keyname, keyvalue)
            End If
        Next i
    End Sub
  
    Private Sub cmdSaveLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveLocal.Click
        'Save Local Buton -Copy Global Settings File to the Current Drawing directory
        Call CopyLocal()

    End Sub
End Class
