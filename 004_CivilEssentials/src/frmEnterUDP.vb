Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32

''' <summary>
''' Dialog for choosing the pipe and structure UDP to modify. Only the combo for the picked object's
''' type is enabled, and the other side is matched to it by name.
''' </summary>
Public Class frmEnterUDP
    Public ReadOnly Property UDPPipe() As PipeNetworkUDP
        Get
            ' When a structure was picked, this returns the first pipe entry whose text equals
            ' the chosen structure entry's text, and Nothing if there is none.
            If WasPipeSelected Then
                Return txtPipeUDP.SelectedItem
            Else
                ' find in pipe
                Dim idx = txtPipeUDP.FindStringExact(txtStructureUDP.SelectedItem.ToString())
                If idx > -1 Then Return txtPipeUDP.Items(idx)
                Return Nothing
            End If
        End Get
    End Property

    Public Property WasPipeSelected As Boolean

    Public ReadOnly Property UDPStructure() As PipeNetworkUDP
        Get
            ' Mirror of UDPPipe: it matches the structure entry by the chosen pipe entry's text.
            If Not WasPipeSelected Then
                Return txtStructureUDP.SelectedItem
            Else
                ' find in structure
                Dim idx = txtStructureUDP.FindStringExact(txtPipeUDP.SelectedItem.ToString())
                If idx > -1 Then Return txtStructureUDP.Items(idx)
                Return Nothing
            End If
        End Get
    End Property

    Private Const UDPPipeSettingName As String = "PipeUDPDescToUse"
    Private Const UDPStructureSettingName As String = "StructureUDPDescToUse"
    Private Const UDPApplySameUDPValueSettingName As String = "UDPApplySameUDPValue"
    Public Sub New(ByVal IsPipeSelected As Boolean, objIdToProcess As ObjectId)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim pipeList As List(Of PipeNetworkUDP)
        Dim strList As List(Of PipeNetworkUDP)
        ' The enabled list comes from the picked object itself. The disabled one comes from the
        ' shared Initialization lists.
        If IsPipeSelected Then
            pipeList = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), Pipe).GetPipeNetworkUDPList
            strList = Initialization.UDPStructureValues
        Else
            Dim thisStruct As [Structure] = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), [Structure])
            pipeList = Initialization.UDPPipeValues
            strList = thisStruct.GetPipeNetworkUDPList
        End If

        txtPipeUDP.DataSource = pipeList
        txtStructureUDP.DataSource = strList

        Dim currentUserRegKey As RegistryKey = Registry.CurrentUser
        ' Saved choices are preselected only if the Civil Essentials key exists. When a saved name
        ' is not found, FindString gives -1 and that combo is left with no selection.
        Using softwareRegKey As RegistryKey = currentUserRegKey.OpenSubKey("Software")
        Using settingsRegKey As RegistryKey = softwareRegKey.OpenSubKey("Civil Essentials")
        If settingsRegKey IsNot Nothing Then
            Dim registeredValueOfPipeUDPDesc = settingsRegKey.GetValue(UDPPipeSettingName, "").ToString()
            ' automatically select the registry value in the combobox
            txtPipeUDP.SelectedIndex = txtPipeUDP.FindString(registeredValueOfPipeUDPDesc)
            Dim registeredValueOfStructureUDPDesc = settingsRegKey.GetValue(UDPStructureSettingName, "").ToString()
            ' automatically select the registry value in the combobox
            txtStructureUDP.SelectedIndex = txtStructureUDP.FindString(registeredValueOfStructureUDPDesc)
            ' get applytosame value from registry
            Dim registeredValueOfApplySameUDPValue = settingsRegKey.GetValue(UDPApplySameUDPValueSettingName, "").ToString()
        End If
        End Using
        End Using
        ' This is set through the property's backing field.
        _WasPipeSelected = IsPipeSelected

        txtPipeUDP.Enabled = _WasPipeSelected
        txtStructureUDP.Enabled = Not _WasPipeSelected

    End Sub

    ''' <summary>
    ''' Each description that has a selection is stored. The form then closes
    ''' through cmdOK's DialogResult.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' save à la registry
        Dim currentUserRegKey As RegistryKey = Registry.CurrentUser
        Using softwareRegKey As RegistryKey = currentUserRegKey.CreateSubKey("Software")
            Using settingsRegKey As RegistryKey = softwareRegKey.CreateSubKey("Civil Essentials")
                If txtPipeUDP.SelectedItem IsNot Nothing Then settingsRegKey.SetValue(UDPPipeSettingName, txtPipeUDP.SelectedItem.ToString())
                If txtStructureUDP.SelectedItem IsNot Nothing Then settingsRegKey.SetValue(UDPStructureSettingName, txtStructureUDP.SelectedItem.ToString())
            End Using
        End Using
    End Sub

End Class
