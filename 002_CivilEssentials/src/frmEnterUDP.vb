Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports System.Windows.Forms
Public Class frmEnterUDP
    Private _WasPipeSelected As Boolean
    Const UDPPipeSettingName As String = "PipeUDPDescToUse"
    Const UDPStructureSettingName As String = "StructureUDPDescToUse"
    Const UDPApplySameUDPValueSettingName As String = "UDPApplySameUDPValue"

    ''' <summary>
    ''' Returns the pipe property the user picked. When a structure was picked, it returns the pipe
    ''' entry whose text equals the structure choice (FindStringExact ignores case), or Nothing if
    ''' there is none.
    ''' </summary>
    Public ReadOnly Property UDPPipe As PipeNetworkUDP
        Get
            If WasPipeSelected Then
                Return txtPipeUDP.SelectedItem
            Else
                Dim index As Integer = txtPipeUDP.FindStringExact(txtStructureUDP.SelectedItem.ToString)
                If index > -1 Then
                    Return txtPipeUDP.Items(index)
                End If
            End If
            Return Nothing
        End Get
    End Property
    Public Property WasPipeSelected As Boolean
        Get
            Return _WasPipeSelected
        End Get
        Set(value As Boolean)
            _WasPipeSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Mirror of UDPPipe: the disabled structure combo is resolved by matching the pipe choice's
    ''' text.
    ''' </summary>
    Public ReadOnly Property UDPStructure As PipeNetworkUDP
        Get
            If WasPipeSelected = False Then
                Return txtStructureUDP.SelectedItem
            Else
                Dim index As Integer = txtStructureUDP.FindStringExact(txtPipeUDP.SelectedItem.ToString)
                If index > -1 Then
                    Return txtStructureUDP.Items(index)
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The picked part's own properties fill its combo, and the other combo gets the drawing-wide
    ''' list from Initialization. Only the combo for the picked part type is enabled.
    ''' </summary>
    Sub New(IsPipeSelected As Boolean, objIdToProcess As ObjectId)
        InitializeComponent()

        'Poblate the Combo Box for Pipe and Structure.
        Dim lstPipeUDP As List(Of PipeNetworkUDP)
        Dim lstStructureUDP As List(Of PipeNetworkUDP)
        If IsPipeSelected Then
            Dim myPipeSelected As Pipe = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), Pipe)
            lstPipeUDP = myPipeSelected.GetPipeNetworkUDPList
            lstStructureUDP = Initialization.UDPStructureValues
        Else
            Dim myStructureSelected As [Structure] = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), [Structure])
            lstPipeUDP = Initialization.UDPPipeValues
            lstStructureUDP = myStructureSelected.GetPipeNetworkUDPList
        End If
        txtPipeUDP.DataSource = lstPipeUDP
        txtStructureUDP.DataSource = lstStructureUDP

        'Default Values
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        ' Preselects the last saved choices from HKCU\Software\Civil Essentials. This is skipped
        ' when the key does not exist yet. A saved name not in the list gives index -1, which
        ' clears the selection.
        Using SoftwareKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey("Software")
        Using SettingsKey As Microsoft.Win32.RegistryKey = SoftwareKey.OpenSubKey("Civil Essentials")
        If SettingsKey IsNot Nothing Then
            'Pipe
            Dim PipeRegValue As String = SettingsKey.GetValue(UDPPipeSettingName, "").ToString 'return string
            txtPipeUDP.SelectedIndex = txtPipeUDP.FindString(PipeRegValue)
            'Structure
            Dim StructureRegValue As String = SettingsKey.GetValue(UDPStructureSettingName, "").ToString 'return string
            txtStructureUDP.SelectedIndex = txtStructureUDP.FindString(StructureRegValue)
            'Apply Same
            Dim ApplySameRegValue As String = SettingsKey.GetValue(UDPApplySameUDPValueSettingName, "").ToString 'return string
        End If
        End Using
        End Using


        _WasPipeSelected = IsPipeSelected
        txtPipeUDP.Enabled = _WasPipeSelected
        txtStructureUDP.Enabled = Not _WasPipeSelected
    End Sub

    ''' <summary>
    ''' Saves each combo text that has a selection, creating the key if needed, so the next dialog preselects it. The
    ''' button's DialogResult closes the form after this runs.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        'Registry
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using SoftwareKey As Microsoft.Win32.RegistryKey = regKey.CreateSubKey("Software")
            Using SettingsKey As Microsoft.Win32.RegistryKey = SoftwareKey.CreateSubKey("Civil Essentials")
                If txtPipeUDP.SelectedItem IsNot Nothing Then SettingsKey.SetValue(UDPPipeSettingName, txtPipeUDP.SelectedItem.ToString) 'needs a string
                If txtStructureUDP.SelectedItem IsNot Nothing Then SettingsKey.SetValue(UDPStructureSettingName, txtStructureUDP.SelectedItem.ToString) 'needs a string
            End Using
        End Using

    End Sub

End Class
