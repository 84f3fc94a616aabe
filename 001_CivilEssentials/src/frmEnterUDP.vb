' Lets the user choose a pipe UDP and a structure UDP for one pipe network part. The constructor
' fills one combo box from the part's own UDP list and the other from the Initialization values.
' It then restores the last choices from HKCU\Software\Civil Essentials and enables only the combo
' for the part's kind. The OK handler saves the choices back under that key. UDPPipe and
' UDPStructure read the enabled combo and find the other side by matching text.
Imports System.Collections.Generic
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32
Public Class frmEnterUDP

    Private Const UDPPipeSettingName As String = "PipeUDPDescToUse"
    Private Const UDPStructureSettingName As String = "StructureUDPDescToUse"
    Private Const UDPApplySameUDPValueSettingName As String = "UDPApplySameUDPValue"
    Public ReadOnly Property UDPPipe As PipeNetworkUDP
        Get
            If WasPipeSelected() Then
                Return CType(txtPipeUDP.SelectedItem, PipeNetworkUDP)
            End If
            ' A structure was picked, so the pipe UDP is the first pipe list entry whose text
            ' equals the structure choice's text, ignoring case; Nothing if none does.
            Dim intStructureSelectedIndex As Integer = Me.txtPipeUDP.FindStringExact(txtStructureUDP.SelectedItem.ToString())
            If intStructureSelectedIndex > -1 Then
                Return CType(txtPipeUDP.Items(intStructureSelectedIndex), PipeNetworkUDP)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Set only by the constructor; it picks which combo is enabled and which side UDPPipe and
    ''' UDPStructure derive by name.
    ''' </summary>
    Public Property WasPipeSelected As Boolean
    Public ReadOnly Property UDPStructure As PipeNetworkUDP
        Get
            If Not WasPipeSelected() Then
                Return CType(txtStructureUDP.SelectedItem, PipeNetworkUDP)
            End If
            ' Mirror of UDPPipe: the structure entry is matched by name to the pipe choice.
            Dim intPipeSelectedIndex As Integer = Me.txtStructureUDP.FindStringExact(txtPipeUDP.SelectedItem.ToString())
            If intPipeSelectedIndex > -1 Then
                Return CType(txtStructureUDP.Items(intPipeSelectedIndex), PipeNetworkUDP)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' objIdToProcess is opened through ObjectId.GetObject, so the caller must already have an
    ''' active transaction; IsPipeSelected says whether it is a Pipe or a [Structure].
    ''' </summary>
    Public Sub New(ByVal IsPipeSelected As Boolean, ByVal objIdToProcess As ObjectId)

        ' This call is required by the designer.
        InitializeComponent()
        Dim pipeUDPList As List(Of PipeNetworkUDP)
        Dim structureUDPList As List(Of PipeNetworkUDP)
        If IsPipeSelected Then
            Dim pipeSelected As Pipe = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), Pipe)
            pipeUDPList = pipeSelected.GetPipeNetworkUDPList
            structureUDPList = Initialization.UDPStructureValues
        Else
            Dim structureSelected As [Structure] = TryCast(objIdToProcess.GetObject(OpenMode.ForRead), [Structure])
            pipeUDPList = Initialization.UDPPipeValues
            structureUDPList = structureSelected.GetPipeNetworkUDPList
        End If

        ' With no DisplayMember set, each item's ToString text is what the lists show, and it is
        ' what FindString, FindStringExact and the saved registry values compare against.
        Me.txtPipeUDP.DataSource = pipeUDPList
        Me.txtStructureUDP.DataSource = structureUDPList

        Dim rkCurrentUserKey As RegistryKey = Registry.CurrentUser
        Using rkSoftwareKey As RegistryKey = rkCurrentUserKey.OpenSubKey("Software")
        Using rkSettingsKey As RegistryKey = rkSoftwareKey.OpenSubKey("Civil Essentials")
        If rkSettingsKey IsNot Nothing Then

            Dim pipeUDP As String = rkSettingsKey.GetValue(UDPPipeSettingName, "").ToString()
            ' FindString matches the start of an item's text, ignoring case; a saved name no
            ' longer in the list gives -1, which leaves nothing selected.
            Me.txtPipeUDP.SelectedIndex = Me.txtPipeUDP.FindString(pipeUDP)
            Dim structureUDP As String = rkSettingsKey.GetValue(UDPStructureSettingName, "").ToString()
            Me.txtStructureUDP.SelectedIndex = Me.txtStructureUDP.FindString(structureUDP)

            Dim useSameSizeAsPipeOrStructure As String = rkSettingsKey.GetValue(UDPApplySameUDPValueSettingName, "").ToString()

        End If
        End Using
        End Using

        ' This is set after the restore so that both combos get their saved choice before one is
        ' locked.
        Me._WasPipeSelected = IsPipeSelected

        Me.txtPipeUDP.Enabled = Me._WasPipeSelected
        Me.txtStructureUDP.Enabled = Not Me._WasPipeSelected
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim rkCurrentUserKey As RegistryKey = Registry.CurrentUser
        ' CreateSubKey opens the key for writing and creates it on first use, whereas the
        ' constructor only opens it read-only.
        Using rkSoftwareKey As RegistryKey = rkCurrentUserKey.CreateSubKey("Software")
            Using rkSettingsKey As RegistryKey = rkSoftwareKey.CreateSubKey("Civil Essentials")
                ' An empty list leaves SelectedItem as Nothing, so that setting keeps its earlier
                ' stored value.
                If Me.txtPipeUDP.SelectedItem IsNot Nothing Then
                    rkSettingsKey.SetValue(UDPPipeSettingName, Me.txtPipeUDP.SelectedItem.ToString())
                End If
                If Me.txtStructureUDP.SelectedItem IsNot Nothing Then
                    rkSettingsKey.SetValue(UDPStructureSettingName, Me.txtStructureUDP.SelectedItem.ToString())
                End If
            End Using
        End Using
    End Sub

End Class
