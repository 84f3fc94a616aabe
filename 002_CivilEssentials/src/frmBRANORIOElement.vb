' Collects the options for producing BRANORIO element files from a selected pipe run: rain
' intensities, output file, engineer, numbering and stationing flags, and a starting water surface
' choice. The constructor lays a ceSelectPipe2 control over a placeholder label, then restores the
' last-used values from "Civil Essentials" dictionary entries and the engineer list from the
' current user's registry. ButtonCreateFile checks the inputs, fixes EngineerName, writes every
' setting back and closes the form with DialogResult.OK. The engineer list lives in the registry
' as one delimited string, which is rewritten after each add or remove.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Microsoft.Win32

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe

Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe

Imports Newtonsoft.Json

Public Class frmBRANORIOElement

#Region " Variables "

    ''' <summary>
    ''' Created together with the form, so it already exists when the constructor sizes and places
    ''' it. Its SelectedPipesCount is what ButtonCreateFile_Click checks to require a pipe run.
    ''' </summary>
    Public WithEvents SelectPipe2 As ceSelectPipe2 = New ceSelectPipe2

#End Region

#Region " Properties "

    ''' <summary>
    ''' GetSettings fills this with the stored name before GetEngineers runs, so the matching combo
    ''' item can be preselected. ButtonCreateFile_Click later overwrites it with the current combo
    ''' choice before saving.
    ''' </summary>
    Public Property EngineerName As String = ""

#End Region

#Region " Sub New "

    ''' <summary>
    ''' Initializes a new instance of the Form class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal hlpTopic As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        helpTopic = hlpTopic

        Dim PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        lblProxy.Visible = False 'Set To False so Graphical Proxy doesn't display
        SelectPipe2.Size = lblProxy.Size 'Change Size And Location props to Match Proxy
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1 'Set TabIndex 1 Space After the proxy Control
        SelectPipe2.Anchor = lblProxy.Anchor 'Anchor Newly Place over Container Control
        Me.Controls.Add(SelectPipe2)

        ' Runs after InitializeComponent and the control placement, because it writes straight
        ' into the form's controls and fills the engineer combo.
        GetSettings()

    End Sub

#End Region

#Region " Methods "

    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        ' Seeding the dialog with the current path makes it open on the previous file. A cancelled
        ' dialog leaves the text box unchanged.
        OpenFileDialogLocation.FileName = TextBoxFileName.Text

        If OpenFileDialogLocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            TextBoxFileName.Text = OpenFileDialogLocation.FileName
        End If
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Set once in the constructor; the help button shows it, and ButtonAddPipeRun_Click passes it
    ''' to frmPipeEdit4SelectRun.
    ''' </summary>
    Public Property helpTopic() As String

#End Region

#Region " Events "

    Private Sub cmdHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, helpTopic)
    End Sub

#End Region

#Region " Methods "

    Private Sub ButtonCreateFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCreateFile.Click

        ' The checks run in a fixed order: rain intensity, then pipe run, then filename. Only the
        ' first failure is reported, and the form stays open with nothing saved.
        If Not CheckBoxUse10Year.Checked And Not CheckBoxUse50Year.Checked And Not CheckBoxUse100Year.Checked Then

            MsgBox("Please select a Rain Intensity.", , "BRANORIO-Element Rain Intensity")

        ElseIf SelectPipe2.SelectedPipesCount = 0 Then

            MsgBox("Please select a Pipe Run.", , "BRANORIO-Element Pipe Run")

        ElseIf String.IsNullOrEmpty(TextBoxFileName.Text) Then

            MsgBox("Please enter a Filename.", , "BRANORIO-Element Filename")

        Else

            ' A name typed into the combo that matches no item leaves SelectedIndex at -1. In that
            ' case the raw text is used, so it is stored in the settings but not added to the
            ' registry list.
            If ComboBoxEngineer.SelectedIndex > -1 Then
                EngineerName = ComboBoxEngineer.SelectedItem.ToString
            Else
                EngineerName = ComboBoxEngineer.Text
            End If

            ' Settings are written only on this successful path, so closing the form any other way
            ' keeps the previously stored values.
            SaveSettings()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK  'Close Form
            Me.Close()
        End If
    End Sub

#End Region

#Region " Save & Get Settings "

    Private Sub SaveSettings()
        ' Each setting is one string in a ResultBuffer with type code 1. Booleans are stored
        ' through ToString as "True" or "False", and GetSettings compares them case-insensitively.
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeRunName", New ResultBuffer(New TypedValue(1, TextBoxPipeRunName.Text)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOPipeFileName", New ResultBuffer(New TypedValue(1, TextBoxFileName.Text)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUse1ToStart", New ResultBuffer(New TypedValue(1, CheckBoxShouldUseOne.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOEngineerToUse", New ResultBuffer(New TypedValue(1, EngineerName)))
        Util.Write_To_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation", New ResultBuffer(New TypedValue(1, CheckBoxShouldUsePipeStationing.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ", New ResultBuffer(New TypedValue(1, CheckBoxAddLastPipeQ.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput", New ResultBuffer(New TypedValue(1, CheckBoxUseWSPGWOutput.Checked.ToString)))
        Util.Write_To_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures", New ResultBuffer(New TypedValue(1, CheckBoxIncludeWEAndWXAtStructures.Checked.ToString)))
        ' The first checked button wins, in the order Invert, HGL, UserValue. If none is checked,
        ' "Zero" is stored; for example, a checked HGL button saves "HGL".
        Dim RadioButtonSOChecked As String = If(RadioButtonSOInvertElev.Checked, "Invert", If(RadioButtonSOHydraulicGradeLine.Checked, "HGL", If(RadioButtonSOUserValue.Checked, "UserValue", "Zero")))
        Util.Write_To_Dictionary("Civil Essentials", "RadioBoxSO", New ResultBuffer(New TypedValue(1, RadioButtonSOChecked)))
    End Sub

    Private Sub GetSettings()

        ' Every read is skipped when the entry is absent, leaving the designer default in place.
        ' Only the first value of the buffer is used.
        Dim rs As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeRunName")
        If rs IsNot Nothing Then
            TextBoxPipeRunName.Text = rs.AsArray(0).Value.ToString
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOPipeFileName")
        If rs IsNot Nothing Then
            TextBoxFileName.Text = rs.AsArray(0).Value.ToString
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUse1ToStart")
        If rs IsNot Nothing Then
            CheckBoxShouldUseOne.Checked = (rs.AsArray(0).Value.ToString.ToLower = "true")
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOEngineerToUse")
        If rs IsNot Nothing Then
            EngineerName = rs.AsArray(0).Value.ToString
        End If
        ' Must follow the read of BRANORIOEngineerToUse, because GetEngineers picks the selected
        ' item by EngineerName.
        GetEngineers()

        rs = Util.Read_From_Dictionary("Civil Essentials", "BRANORIOUseDownstreamPipeStation")
        If rs IsNot Nothing Then
            CheckBoxShouldUsePipeStationing.Checked = (rs.AsArray(0).Value.ToString.ToLower = "true")
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxAddLastPipeQ")
        If rs IsNot Nothing Then
            CheckBoxAddLastPipeQ.Checked = (rs.AsArray(0).Value.ToString.ToLower = "true")
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxUseWSPGWOutput")
        If rs IsNot Nothing Then
            CheckBoxUseWSPGWOutput.Checked = (rs.AsArray(0).Value.ToString.ToLower = "true")
        End If

        rs = Util.Read_From_Dictionary("Civil Essentials", "CheckBoxIncludeWEAndWXAtStructures")
        If rs IsNot Nothing Then
            CheckBoxIncludeWEAndWXAtStructures.Checked = (rs.AsArray(0).Value.ToString.ToLower = "true")
        End If

        ' A missing entry or an unrecognised string both fall back to the Zero option. Checking a
        ' button here also raises its CheckedChanged handler, so TextBoxSOUserElev follows the
        ' loaded choice.
        rs = Util.Read_From_Dictionary("Civil Essentials", "RadioBoxSO")
        If rs IsNot Nothing Then
            Select Case rs.AsArray(0).Value.ToString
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

#Region " Project Report File "

    Public Property strRun As String
    Public Property strRunName As String

#Region " BRANORIO - Punch Card "

    Public Property Mannings As String
    Public Property FileName As String

#End Region

#Region " WSPGW "

    Public Property txtengineer As String
    Public Property RI As String

#End Region

#Region " AUTOCAD "

#Region " Properties "

    Public Property rsbookmark() As Object
    Public Property ElementPath() As Object
    Public Property dbFilename As String
    Public Property currProjname As String

#End Region

#End Region

    Public Sub CmdCreateElementFile_Click()
        Dim Name As String = ""
        Dim criteria As String = "RUN Like '" & Name & "'"

        Dim Result As Object = MsgBox("The Element Files Have Been Created." & vbCr & "Do you want to create Element Files for another Pipe Run?", vbOKCancel, "ANOTHER RUN?")

        If Result = 1 Then

        ElseIf Result = 2 Then

        End If
    End Sub

#Region " Engineer Methods "

    ''' <summary>
    ''' Adds only text that was typed rather than picked from the list. The new entry is selected
    ''' and the whole list is written to the registry at once.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        If ComboBoxEngineer.SelectedIndex < 0 Then
            If Not String.IsNullOrEmpty(ComboBoxEngineer.Text) Then
                ComboBoxEngineer.Items.Add(ComboBoxEngineer.Text)
                ComboBoxEngineer.SelectedIndex = ComboBoxEngineer.Items.Count - 1
                SaveEngineers()
            End If
        End If
    End Sub

    Private Sub GetEngineers()

        'Get from Registry
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

        Using swKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey("Software"), ceKey As Microsoft.Win32.RegistryKey = swKey.OpenSubKey("Civil Essentials")
        If ceKey IsNot Nothing Then
            ' SaveEngineers stores "A;||;B" for two engineers. Splitting on ';' yields "A", "||",
            ' "B", and the loop below keeps only the names.
            Dim ES As String = ceKey.GetValue("BRANORIOEngineers", "").ToString
            Dim EL As List(Of String) = ES.Split({";"c}).ToList

            For Each E As String In EL
                ' An empty or missing registry value splits into one empty string, which is
                ' skipped like the "||" pieces.
                If E <> "||" AndAlso E <> "" Then
                    ComboBoxEngineer.Items.Add(E)
                End If
            Next
        End If
        End Using

        If ComboBoxEngineer.Items.Count > 0 Then
            ' FindStringExact matches case-insensitively on the whole item. If nothing matches, the
            ' first item is selected.
            Dim idx As Integer = ComboBoxEngineer.FindStringExact(EngineerName)
            If idx > -1 Then
                ComboBoxEngineer.SelectedIndex = idx
            Else
                ComboBoxEngineer.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the registry value from the combo items. Duplicates are removed with a
    ''' case-sensitive Contains, so "Smith" and "smith" are both kept.
    ''' </summary>
    Private Sub SaveEngineers()

        'Save to Registry
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim EngList As New List(Of String)

        For Each E As String In ComboBoxEngineer.Items
            If Not EngList.Contains(E) Then
                EngList.Add(E)
            End If
        Next

        Using swKey As Microsoft.Win32.RegistryKey = regKey.CreateSubKey("Software"), ceKey As Microsoft.Win32.RegistryKey = swKey.CreateSubKey("Civil Essentials")
            ' Names are joined with ";||;", for example {"A","B"} becomes "A;||;B" and {"A"}
            ' becomes "A". An empty list writes an empty string, which GetEngineers reads back as
            ' no engineers.
            ceKey.SetValue("BRANORIOEngineers", String.Join(";||;", EngList.ToArray))
        End Using
    End Sub

    ''' <summary>
    ''' Every item whose text equals the selected one is dropped, so duplicates of that name go with
    ''' it. The rest are re-added in their original order.
    ''' </summary>
    Private Sub ButtonRemoveEngineer_Click(ByVal sender As System.Object, ByVal ev As System.EventArgs) Handles ButtonRemoveEngineer.Click
        If ComboBoxEngineer.SelectedIndex > -1 Then
            Dim EngList As New List(Of String)
            Dim selE As String = ComboBoxEngineer.SelectedItem.ToString
            For Each E As String In ComboBoxEngineer.Items
                If selE <> E Then
                    EngList.Add(E)
                End If
            Next

            ComboBoxEngineer.Items.Clear()
            ' Clearing the text keeps the removed name from staying in the edit box, most visibly
            ' when the list is left empty and no item gets selected.
            ComboBoxEngineer.Text = ""

            For Each E As String In EngList
                ComboBoxEngineer.Items.Add(E)
            Next

            ' The first remaining engineer becomes the selection. The removal is saved right away
            ' rather than waiting for ButtonCreateFile.
            If ComboBoxEngineer.Items.Count > 0 Then
                ComboBoxEngineer.SelectedIndex = 0
            End If

            SaveEngineers()
        End If
    End Sub

    Private Sub ButtonAddPipeRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens frmPipeEdit4SelectRun as an AutoCAD modal dialog, passing on this form's help
        ' topic.
        Dim form As New frmPipeEdit4SelectRun(helpTopic)
        Application.ShowModalDialog(form)
    End Sub

#End Region

    Private Sub TextBoxFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFileName.TextChanged

    End Sub

#End Region

    Private Sub CheckBoxUseWSPGWOutput_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseWSPGWOutput.CheckedChanged
        ' With WSPGW output checked, the start-at-one option is disabled. Its checked state is
        ' kept and is still saved by SaveSettings.
        CheckBoxShouldUseOne.Enabled = Not CheckBoxUseWSPGWOutput.Checked
    End Sub

    Private Sub RadioButtonSOUserValue_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSOUserValue.CheckedChanged
        ' The user elevation box is editable only while the UserValue option is selected. This
        ' also applies when GetSettings restores that option.
        TextBoxSOUserElev.Enabled = RadioButtonSOUserValue.Checked
    End Sub
End Class
