' Dialog that gathers the options for writing element files for a pipe run: rain intensities, the
' pipes picked in an embedded ceSelectPipe2 control, an output file name, an engineer, several
' output check boxes and a starting water surface choice. The constructor puts the pipe picker
' where a hidden placeholder label sits and then restores the last used values through
' Util.Read_From_Dictionary under the "Civil Essentials" name. The create button validates the
' input, writes the same keys back with Util.Write_To_Dictionary and closes with an OK result, so
' the caller reads the form's controls and properties afterwards. The engineer list is kept apart
' from those settings, in the current user's registry, and is saved each time a name is added or
' removed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop.UiPipe
Imports Microsoft.Win32
Public Class frmBRANORIOElement

    '-----
    ' Declarations
    '-----
    Public WithEvents SelectPipe2 As New ceSelectPipe2
#Region "External References to ceSelectPipe2"
    Public Property EngineerName As String
    ''' <summary>
    ''' The help topic is stored for the help button and passed on to the pipe run dialog.
    ''' </summary>
    Sub New(ByVal hlpTopic As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Cleared first so that GetSettings only changes it when a saved engineer name exists.
        Me.EngineerName = ""
        helpTopic = hlpTopic
        Dim doc As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        lblProxy.Visible = False
        ' The pipe picker copies the placeholder label's size, location and anchor, so it can be
        ' placed in the designer through lblProxy.
        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe2)
        ' Runs last, after the controls exist, because it fills them and the engineer combo box.
        GetSettings()
    End Sub

    ''' <summary>
    ''' Opens the file dialog with the current text box value, so browsing starts from the file
    ''' already chosen.
    ''' </summary>
    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        ' Sets up the Open File Dialog to select a text file.
        OpenFileDialogLocation.FileName = TextBoxFileName.Text  'assigns current FileName entry to the dialog box filename.
        If OpenFileDialogLocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            TextBoxFileName.Text = OpenFileDialogLocation.FileName  'places the selected file location in the text box.
        End If  'Will leave the current value in the text box if cancel is selected.
    End Sub

#Region "HelpCode"

    Property helpTopic As String
    Private Sub cmdHelp1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(Me.cmdHelp, helpTopic)
    End Sub
#End Region

#Region "ValidInput"    ' Uses the "If" block to check if valid input is present.

    ''' <summary>
    ''' The checks run in order: at least one rain intensity, at least one selected pipe, then a
    ''' non-empty file name. The first one that fails shows its message and returns with the form
    ''' still open, so nothing is saved.
    ''' </summary>
    Private Sub ButtonCreateFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCreateFile.Click

        If Not CheckBoxUse10Year.Checked And Not CheckBoxUse50Year.Checked And Not CheckBoxUse100Year.Checked Then
            MsgBox(
                "Please select a Rain Intensity.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly,
                "BRANORIO-Element Rain Intensity")
            Exit Sub
        End If
        If SelectPipe2.SelectedPipesCount = 0 Then
            MsgBox("Please select a Pipe Run.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly,
                   "BRANORIO-Element Pipe Run")
            Exit Sub
        End If
        If String.IsNullOrEmpty(TextBoxFileName.Text) Then
            MsgBox("Please enter a Filename.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly,
                   "BRANORIO-Element Filename")
            Exit Sub
        End If

        ' A selected list entry wins. Otherwise the typed text is used, so a name that was never
        ' added to the list can still be used for this run.
        If ComboBoxEngineer.SelectedIndex > -1 Then
            EngineerName = ComboBoxEngineer.SelectedItem.ToString
        Else
            EngineerName = ComboBoxEngineer.Text
        End If

        ' Settings are only written after every check has passed, just before the form closes with
        ' OK.
        SaveSettings()
        ' END Validity Checks.

        Me.DialogResult = DialogResult.OK
        Me.Close()      ' Closes the form

    End Sub

#End Region

    ''' <summary>
    ''' Each option is stored as a single text TypedValue under its own key. Check boxes are saved
    ''' as Checked.ToString, "True" or "False", which GetSettings reads back by comparing the
    ''' lower-cased text with "true".
    ''' </summary>
    Private Sub SaveSettings()
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeRunName",
                                 New ResultBuffer(New TypedValue(CInt(DxfCode.Text), TextBoxPipeRunName.Text)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeFileName",
                                 New ResultBuffer(New TypedValue(CInt(DxfCode.Text), TextBoxFileName.Text)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUse1ToStart",
                                 New ResultBuffer(
                                     New TypedValue(CInt(DxfCode.Text),
                                                    CheckBoxShouldUseOne.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOEngineerToUse",
                                 New ResultBuffer(
                                     New TypedValue(CInt(DxfCode.Text),
                                                    EngineerName)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation",
                                 New ResultBuffer(
                                     New TypedValue(CInt(DxfCode.Text),
                                                    CheckBoxShouldUsePipeStationing.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ",
            New ResultBuffer(New TypedValue(CInt(DxfCode.Text), CheckBoxAddLastPipeQ.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput",
           New ResultBuffer(New TypedValue(CInt(DxfCode.Text), CheckBoxUseWSPGWOutput.Checked.ToString)))

        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures",
        New ResultBuffer(New TypedValue(CInt(DxfCode.Text), CheckBoxIncludeWEAndWXAtStructures.Checked.ToString)))


        ' The selected radio button is stored as a keyword that GetSettings maps back. If no
        ' button is checked, "Zero" is saved.
        Dim CheckString As String = "Invert"
        If RadioButtonSOInvertElev.Checked = True Then
            CheckString = "Invert"
        ElseIf RadioButtonSOHydraulicGradeLine.Checked = True Then
            CheckString = "HGL"
        ElseIf RadioButtonSOUserValue.Checked = True Then
            CheckString = "UserValue"
        Else
            CheckString = "Zero"
        End If
        Util.Write_To_Dictionary("Civil Essentials", "RadioBoxSO",
                                 New ResultBuffer(New TypedValue(CInt(DxfCode.Text), CheckString)))

    End Sub

    ''' <summary>
    ''' Each key is read separately, and only the first value in its buffer is used. A missing key
    ''' leaves the control at its designer default, except the starting water surface choice.
    ''' </summary>
    Private Sub GetSettings()
        Dim uservalue As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeRunName")
        If uservalue IsNot Nothing Then
            TextBoxPipeRunName.Text = uservalue.AsArray()(0).Value.ToString
        Else
            ' Use default value
        End If
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeFileName")
        If uservalue IsNot Nothing Then
            TextBoxFileName.Text = uservalue.AsArray()(0).Value.ToString
        Else
            ' Use default value
        End If
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUse1ToStart")
        If uservalue IsNot Nothing Then
            CheckBoxShouldUseOne.Checked = uservalue.AsArray()(0).Value.ToString.ToLower = "true"
        Else
            ' Use default value
        End If

        ' The saved name must be loaded before GetEngineers, which uses EngineerName to choose the
        ' combo box selection.
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOEngineerToUse")
        If uservalue IsNot Nothing Then
            EngineerName = uservalue.AsArray()(0).Value.ToString
        Else
            ' Use default value
        End If
        GetEngineers()


        uservalue = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation")
        If uservalue IsNot Nothing Then
            CheckBoxShouldUsePipeStationing.Checked = uservalue.AsArray()(0).Value.ToString.ToLower = "true"
        Else
            ' Use default value
        End If
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ")
        If uservalue IsNot Nothing Then
            CheckBoxAddLastPipeQ.Checked = uservalue.AsArray()(0).Value.ToString.ToLower = "true"
        Else
            ' Use default value
        End If
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput")
        If uservalue IsNot Nothing Then
            CheckBoxUseWSPGWOutput.Checked = uservalue.AsArray()(0).Value.ToString.ToLower = "true"
        Else
            ' Use default value
        End If

        uservalue = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures")
        If uservalue IsNot Nothing Then
            CheckBoxIncludeWEAndWXAtStructures.Checked = uservalue.AsArray()(0).Value.ToString.ToLower = "true"
        Else
            ' Use default value
        End If


        ' An unknown keyword and a missing key both select the Zero option, so one radio button is
        ' always checked after loading.
        uservalue = Util.Read_From_Dictionary("Civil Essentials", "RadioBoxSO")
        If uservalue IsNot Nothing Then
            Dim CheckString As String = uservalue.AsArray()(0).Value.ToString
            Select Case CheckString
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
#End Region

#Region "Module"    ' Code to execute when OK is pressed
    '-----
    ' Declarations
    '-----
    Public Property strRun As String
    Public Property strRunName As String
    Public Property Mannings As String
    Public Property FileName As String
    Public Property txtengineer As String
    Public Property RI As String
    Public Property rsbookmark As Object
    Public Property ElementPath As Object
    Public Property dbFilename As String
    Public Property currProjname As String

    Public Sub CmdCreateElementFile_Click()
        Dim deliminator As String = ""
        ' We need to pass this to the element calculator functions.

        Dim strCriteria As String = "RUN Like '" & deliminator & "'"

        ' Let User know when we are done.
        Dim mline As Object = MsgBox(
            "The Element Files Have Been Created." & vbCr &
            "Do you want to create Element Files for another Pipe Run?", MsgBoxStyle.OkCancel, "ANOTHER RUN?")
        Select Case mline
            Case Is = MsgBoxResult.Ok


            Case Is = MsgBoxResult.Cancel

        End Select

    End Sub

    ''' <summary>
    ''' A name is only added when nothing in the list is selected and some text was typed. The new
    ''' entry is selected and the whole list is written to the registry straight away.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        If ComboBoxEngineer.SelectedIndex < 0 AndAlso Not String.IsNullOrEmpty(ComboBoxEngineer.Text) Then
            ComboBoxEngineer.Items.Add(ComboBoxEngineer.Text)
            ComboBoxEngineer.SelectedIndex = ComboBoxEngineer.Items.Count - 1
            SaveEngineers()
        End If
    End Sub

    ''' <summary>
    ''' Reads the engineers from HKEY_CURRENT_USER\Software\Civil Essentials. If that key is
    ''' missing, the list stays empty.
    ''' </summary>
    Private Sub GetEngineers()
        Dim ceRegKey As RegistryKey = Registry.CurrentUser
        Using swKey As RegistryKey = ceRegKey.OpenSubKey("Software"), ceKey As RegistryKey = swKey.OpenSubKey("Civil Essentials")
        If ceKey IsNot Nothing Then
            ' For example, a stored value of "A;||;B" fills the list with A and B. An empty value
            ' adds nothing.
            Dim BRANORIOEngineersList As List(Of String) = ceKey.GetValue("BRANORIOEngineers", "").ToString.Split(";||;").ToList
            For Each BRANORIOEngineersListItem In BRANORIOEngineersList
                ' Pieces equal to "||" or empty are skipped so separator fragments never become
                ' engineer names.
                If BRANORIOEngineersListItem <> "||" AndAlso BRANORIOEngineersListItem <> "" Then
                    ComboBoxEngineer.Items.Add(BRANORIOEngineersListItem)
                End If
            Next
        End If
        End Using

        ' Selects the saved engineer when present, otherwise the first entry. With an empty list,
        ' nothing is selected and the combo box text is left as it is.
        If ComboBoxEngineer.Items.Count > 0 Then
            ' FindStringExact matches the first item equal to the saved name, ignoring case.
            Dim idxOf As Integer = ComboBoxEngineer.FindStringExact(Me.EngineerName)
            If idxOf > -1 Then
                ComboBoxEngineer.SelectedIndex = idxOf
            Else
                ComboBoxEngineer.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the combo box entries joined by ";||;", the same separator GetEngineers splits on.
    ''' CreateSubKey opens the keys, or creates them if they are missing.
    ''' </summary>
    Private Sub SaveEngineers()
        Dim ceRegKey As RegistryKey = Registry.CurrentUser
        Dim EngineerList = New List(Of String)
        ' This loop variable shadows the form's EngineerName property, so saving never changes
        ' that property.
        For Each EngineerName As String In ComboBoxEngineer.Items
            ' Contains compares with case, so exact duplicates are written once, but names that
            ' differ only in case are both kept.
            If Not EngineerList.Contains(EngineerName) Then
                EngineerList.Add(EngineerName)
            End If
        Next
        Using swKey As RegistryKey = ceRegKey.CreateSubKey("Software"), ceKey As RegistryKey = swKey.CreateSubKey("Civil Essentials")
            ceKey.SetValue("BRANORIOEngineers", String.Join(";||;", EngineerList.ToArray))
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the list without every entry equal to the selected name. For example, A, B, A with
    ''' A selected becomes B. The typed text is cleared, the first remaining entry is selected and
    ''' the registry copy is rewritten.
    ''' </summary>
    Private Sub ButtonRemoveEngineer_Click(sender As Object, e As EventArgs) Handles ButtonRemoveEngineer.Click
        If ComboBoxEngineer.SelectedIndex > -1 Then
            Dim engList As New List(Of String)
            Dim remEngStr As String = ComboBoxEngineer.SelectedItem.ToString
            For Each eng As String In ComboBoxEngineer.Items
                If remEngStr <> eng Then
                    engList.Add(eng)
                End If
            Next
            ComboBoxEngineer.Items.Clear()
            ComboBoxEngineer.Text = ""
            For Each eng As String In engList
                ComboBoxEngineer.Items.Add(eng)
            Next

            If ComboBoxEngineer.Items.Count > 0 Then
                ComboBoxEngineer.SelectedIndex = 0
            End If
            SaveEngineers()

        End If
    End Sub

    Private Sub ButtonAddPipeRun_Click(sender As Object, e As EventArgs)
        ' Opens the run selection dialog as an AutoCAD modal dialog and passes on this form's help
        ' topic.
        Application.ShowModalDialog(New frmPipeEdit4SelectRun(helpTopic))
    End Sub


#End Region

    Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged

    End Sub

    ''' <summary>
    ''' While WSPGW output is checked, the "use one to start" box is disabled, but its checked state
    ''' is kept and is still saved by SaveSettings.
    ''' </summary>
    Private Sub CheckBoxUseWSPGWOutput_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseWSPGWOutput.CheckedChanged
        CheckBoxShouldUseOne.Enabled = Not CheckBoxUseWSPGWOutput.Checked
    End Sub

    ''' <summary>
    ''' The user elevation box can only be edited while the user value option is selected.
    ''' </summary>
    Private Sub RadioButtonSOUserValue_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSOUserValue.CheckedChanged
        TextBoxSOUserElev.Enabled = RadioButtonSOUserValue.Checked
    End Sub
End Class
