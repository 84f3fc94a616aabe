' Collects the options for producing element files from a pipe run: rain intensities, the pipe run
' picked in the embedded ceSelectPipe2 control, an output file name and an engineer. On
' construction, GetSettings restores earlier choices from the "Civil Essentials" drawing
' dictionary, then loads the engineer list from the current user's registry. ButtonCreateFile
' validates the inputs, captures the engineer name, saves the settings and closes the dialog with
' OK for the caller to read. Option Compare Text makes every "=", "<>" and Select Case string test
' in this file ignore case.
Option Compare Text

Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmBRANORIOElement

    ''' <summary>
    ''' Created with the form and placed in the constructor; its SelectedPipesCount is the only
    ''' thing the create button checks about the pipe selection.
    ''' </summary>
    Public WithEvents SelectPipe2 As New ceSelectPipe2

    ''' <summary>
    ''' Starts empty. GetSettings fills it from the dictionary so GetEngineers can preselect that
    ''' name, and ButtonCreateFile_Click replaces it with the chosen or typed engineer.
    ''' </summary>
    Property EngineerName As String = ""
    ''' <summary>
    ''' InitializeComponent must run first because every later line uses designer controls. The
    ''' hidden label only reserves space: the selection control copies its size, location and
    ''' anchor, so moving the label in the designer moves the control. GetSettings runs last, after
    ''' all controls exist.
    ''' </summary>
    Public Sub New(hlpTopic As String)

        Me.InitializeComponent()
        helpTopic = hlpTopic
        Dim pipeCOMdoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        lblProxy.Visible = False
        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe2)
        GetSettings()

    End Sub

    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        Me.OpenFileDialogLocation.FileName = Me.TextBoxFileName.Text 'sets the open file name dialog box to the 'Source text box
        If Me.OpenFileDialogLocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then 'if the ok button is clicked the OpenFileDialogLocation.FileName value is returned and displayed
            Me.TextBoxFileName.Text = OpenFileDialogLocation.FileName
        End If
    End Sub

    Property helpTopic As String
    ''' <summary>
    ''' Opens help for the topic given to the constructor.
    ''' </summary>
    Private Sub cmdHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, helpTopic)
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, leaving the dialog open: at least one
    ''' rain intensity, at least one selected pipe, then a non-empty file name.
    ''' </summary>
    Private Sub ButtonCreateFile_Click(sender As Object, e As EventArgs) Handles ButtonCreateFile.Click

        If CheckBoxUse10Year.Checked = False And CheckBoxUse50Year.Checked = False And CheckBoxUse100Year.Checked = False Then
            MsgBox("Please select a Rain Intensity.", , "BRANORIO-Element Rain Intensity")
            Exit Sub
        End If

        If SelectPipe2.SelectedPipesCount = 0 Then
            MsgBox("Please select a Pipe Run.", , "BRANORIO-Element Pipe Run")
            Exit Sub
        End If

        If String.IsNullOrEmpty(TextBoxFileName.Text) Then
            MsgBox("Please enter a Filename.", , "BRANORIO-Element Filename")
            Exit Sub
        End If

        ' A selected list item wins. Otherwise the typed text is used, which may be empty because
        ' it is not validated.
        If ComboBoxEngineer.SelectedIndex > -1 Then
            EngineerName = ComboBoxEngineer.SelectedItem.ToString
        Else
            EngineerName = ComboBoxEngineer.Text
        End If


        ' Saving before closing means the next time the dialog opens it shows these same values.
        SaveSettings()

        ' Setting DialogResult to OK tells a caller that showed the form modally to go ahead.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Each value is stored as one text TypedValue under its own key in the "Civil Essentials"
    ''' dictionary. Check boxes are written as "True" or "False" through Boolean.ToString.
    ''' </summary>
    Private Sub SaveSettings()
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeRunName", New ResultBuffer(New TypedValue(DxfCode.Text, TextBoxPipeRunName.Text)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeFileName", New ResultBuffer(New TypedValue(DxfCode.Text, TextBoxFileName.Text)))

        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUse1ToStart", New ResultBuffer(New TypedValue(DxfCode.Text, CheckBoxShouldUseOne.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOEngineerToUse", New ResultBuffer(New TypedValue(DxfCode.Text, EngineerName)))

        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation", New ResultBuffer(New TypedValue(DxfCode.Text, CheckBoxShouldUsePipeStationing.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ", New ResultBuffer(New TypedValue(DxfCode.Text, CheckBoxAddLastPipeQ.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput", New ResultBuffer(New TypedValue(DxfCode.Text, CheckBoxUseWSPGWOutput.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures", New ResultBuffer(New TypedValue(DxfCode.Text, CheckBoxIncludeWEAndWXAtStructures.Checked.ToString)))

        ' The first checked button in the order Invert, HGL, UserValue sets the code. If none of
        ' those is checked, "Zero" is stored.
        Dim radioBoxValue As String = If(RadioButtonSOInvertElev.Checked, "Invert", If(RadioButtonSOHydraulicGradeLine.Checked, "HGL", If(RadioButtonSOUserValue.Checked, "UserValue", "Zero")))
        Util.Write_To_Dictionary("Civil Essentials", "RadioBoxSO", New ResultBuffer(New TypedValue(DxfCode.Text, radioBoxValue)))


    End Sub
    ''' <summary>
    ''' A missing key leaves that control at its designer default. Only the first element of each
    ''' result buffer is read.
    ''' </summary>
    Private Sub GetSettings()

        Dim strPipeRunName As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeRunName") 'Last selected pipeline
        If strPipeRunName IsNot Nothing Then
            TextBoxPipeRunName.Text = strPipeRunName.AsArray(0).Value.ToString
        End If

        Dim strPipeFileName As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeFileName") 'Last selected file name
        If strPipeFileName IsNot Nothing Then
            TextBoxFileName.Text = strPipeFileName.AsArray(0).Value.ToString
        End If

        Dim strSetting As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUse1ToStart")
        If strSetting IsNot Nothing Then
            ' Matches the "True" written by SaveSettings. Any other text unchecks the box.
            CheckBoxShouldUseOne.Checked = strSetting.AsArray(0).Value.ToString.ToLower = "true"
        End If

        Dim strEngineer As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOEngineerToUse") 'Last selected engineer
        If strEngineer IsNot Nothing Then
            EngineerName = strEngineer.AsArray(0).Value.ToString
        End If
        ' Must follow the engineer read above, because GetEngineers selects the entry matching
        ' EngineerName.
        GetEngineers()

        strSetting = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation")
        If strSetting IsNot Nothing Then
            CheckBoxShouldUsePipeStationing.Checked = strSetting.AsArray(0).Value.ToString.ToLower = "true"
        End If

        strSetting = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ")
        If strSetting IsNot Nothing Then
            CheckBoxAddLastPipeQ.Checked = strSetting.AsArray(0).Value.ToString.ToLower = "true"
        End If

        strSetting = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput")
        If strSetting IsNot Nothing Then
            CheckBoxUseWSPGWOutput.Checked = strSetting.AsArray(0).Value.ToString.ToLower = "true"
        End If
        strSetting = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures")
        If strSetting IsNot Nothing Then
            CheckBoxIncludeWEAndWXAtStructures.Checked = strSetting.AsArray(0).Value.ToString.ToLower = "true"
        End If

        strSetting = Util.Read_From_Dictionary("Civil Essentials", "RadioBoxSO")
        If strSetting IsNot Nothing Then
            Dim radioSetting As String = strSetting.AsArray(0).Value.ToString
            ' Unknown text and a missing key both select Zero, so one option button is always set
            ' after loading.
            Select Case radioSetting
                Case "Invert"
                    RadioButtonSOInvertElev.Checked = True
                Case "HGL"
                    RadioButtonSOHydraulicGradeLine.Checked = True
                Case "UserValue"
                    RadioButtonSOUserValue.Checked = True
                Case "Zero"
                    RadioButtonSOZero.Checked = True
                Case Else
                    RadioButtonSOZero.Checked = True
            End Select
        Else
            RadioButtonSOZero.Checked = True
        End If

    End Sub

    Property strRun As String
    Property strRunName As String
    Property Mannings As String
    Property FileName As String
    Property txtengineer As String
    Property RI As String
    Property rsbookmark As Object
    Property ElementPath As Object
    Property dbFilename As String
    Property currProjname As String

    Public Sub CmdCreateElementFile_Click()

        Dim strpipestuff As String = ""
        Dim strSQL As String = "RUN Like '" & strpipestuff & "'"

        Dim answer As Object = MsgBox("The Element Files Have Been Created." & Chr(13) & "Do you want to create Element Files for another Pipe Run?", MsgBoxStyle.OkCancel, "ANOTHER RUN?")

        If answer = MsgBoxResult.Ok Then

        ElseIf answer = MsgBoxResult.Cancel Then

        End If

    End Sub

    ''' <summary>
    ''' Adds only typed text that is not empty and not already the selected item. For example,
    ''' typing "Lee" into a list of "Ann" and "Bob" adds "Lee" as the third item, selects it and
    ''' writes the list to the registry.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click

        If ComboBoxEngineer.SelectedIndex < 0 AndAlso Not String.IsNullOrEmpty(ComboBoxEngineer.Text) Then
            ComboBoxEngineer.Items.Add(ComboBoxEngineer.Text)
            ComboBoxEngineer.SelectedIndex = ComboBoxEngineer.Items.Count - 1
            SaveEngineers()
        End If

    End Sub

    ''' <summary>
    ''' Reads the BRANORIOEngineers value under HKCU\Software\Civil Essentials, with "" when the
    ''' value is absent. Splitting on ";" turns "Ann;||;Bob" into "Ann", "||" and "Bob".
    ''' </summary>
    Private Sub GetEngineers()

        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim LoadPoints As List(Of String)

        Using swKey As Microsoft.Win32.RegistryKey = rk.OpenSubKey("Software"), ceKey As Microsoft.Win32.RegistryKey = swKey.OpenSubKey("Civil Essentials")
        If ceKey IsNot Nothing Then
            LoadPoints =
                ceKey.GetValue("BRANORIOEngineers", "").ToString.Split(";"c).ToList

            For Each e As String In LoadPoints
                ' Skips the "||" separators written by SaveEngineers, and the empty piece of an
                ' empty list.
                If e <> "||" AndAlso e <> "" Then
                    ComboBoxEngineer.Items.Add(e)
                End If
            Next
        End If
        End Using

        If ComboBoxEngineer.Items.Count > 0 Then
            ' FindStringExact matches the first item equal to EngineerName, ignoring case. When
            ' nothing matches, the first item is selected.
            Dim indexSelected As Integer = ComboBoxEngineer.FindStringExact(EngineerName)

            If (indexSelected > -1) Then
                ComboBoxEngineer.SelectedIndex = indexSelected
            Else
                ComboBoxEngineer.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' List.Contains compares case-sensitively whatever Option Compare says, so "ann" and "Ann" are
    ''' both kept, while exact duplicates are dropped.
    ''' </summary>
    Private Sub SaveEngineers()
        ' Use the registry so that the user only has to save the file once

        'Will save the last set of engineers
        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim newList As New List(Of String)
        For Each e As String In ComboBoxEngineer.Items

            If Not newList.Contains(e) Then

                newList.Add(e)

            End If

        Next

        ' CreateSubKey opens each key, or creates it if it is missing, so the first save works on
        ' a fresh profile.
        Using swKey As Microsoft.Win32.RegistryKey = rk.CreateSubKey("Software"), ceKey As Microsoft.Win32.RegistryKey = swKey.CreateSubKey("Civil Essentials")
            ' For example, "Ann" and "Bob" become "Ann;||;Bob", which GetEngineers splits back
            ' apart. An empty list is written as "".
            ceKey.SetValue("BRANORIOEngineers", String.Join(";||;", newList.ToArray))
        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds the list without every item equal to the selected one. Under Option Compare Text
    ''' that test ignores case, so removing "Ann" also removes "ann". The first remaining item is
    ''' then selected and the list is saved.
    ''' </summary>
    Private Sub ButtonRemoveEngineer_Click(sender As Object, e As EventArgs) Handles ButtonRemoveEngineer.Click

        If ComboBoxEngineer.SelectedIndex > -1 Then
            Dim items As New List(Of String)
            Dim selectedItem As String = ComboBoxEngineer.SelectedItem.ToString
            For Each it As String In ComboBoxEngineer.Items
                If selectedItem <> it Then
                    items.Add(it)
                End If
            Next

            ComboBoxEngineer.Items.Clear()
            ' Clears the edit text so a removed name is not left showing when the list ends up
            ' empty.
            ComboBoxEngineer.Text = ""

            For Each i As String In items
                ComboBoxEngineer.Items.Add(i)
            Next

            If ComboBoxEngineer.Items.Count > 0 Then
                ComboBoxEngineer.SelectedIndex = 0
            End If

            SaveEngineers()
        End If
    End Sub

    Private Sub ButtonAddPipeRun_Click(sender As Object, e As EventArgs)
        ' Launch form with Select Pipes Comboboxes and Datagridview, etc...
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmPipeEdit4SelectRun(helpTopic))
    End Sub

    Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged

    End Sub

    ''' <summary>
    ''' Checking the WSPGW output box disables the start-at-one box but keeps its checked state,
    ''' which is still saved. Restoring the box in GetSettings raises this event, so the enabled
    ''' state is correct when the dialog opens.
    ''' </summary>
    Private Sub CheckBoxUseWSPGWOutput_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseWSPGWOutput.CheckedChanged
        Me.CheckBoxShouldUseOne.Enabled = Not CheckBoxUseWSPGWOutput.Checked
    End Sub

    ''' <summary>
    ''' The user elevation box can be edited only while the UserValue option is chosen. The radio
    ''' restore in GetSettings triggers this handler as well.
    ''' </summary>
    Private Sub RadioButtonSOUserValue_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSOUserValue.CheckedChanged
        Me.TextBoxSOUserElev.Enabled = RadioButtonSOUserValue.Checked
    End Sub

End Class
