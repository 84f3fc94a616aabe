' Runs a dialog where the user names a user-defined part property (UDP) to export, offering names
' read from a pipe or structure picked in the drawing. UDPType chooses which kind the button
' prompts for. Button2 prompts for a part, reaches it through the Civil COM API, lists its part
' data field descriptions, then appends known UDPs of that kind that are not already listed.
' UDPName reads and writes the combo text.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AeccDb = Autodesk.AECC.Interop.Pipe
Imports Autodesk.Civil.DatabaseServices
Public Class frmExportToExcelEnterUDP

    ''' <summary>
    ''' Only the exact lowercase "structure" switches to structure mode; any other value, including
    ''' "Structure", behaves as pipe.
    ''' </summary>
    Dim _Pipe_or_Structure As String = "pipe"

    Public Property UDPType As String
        Get
            Return _Pipe_or_Structure
        End Get
        Set(value As String)
            _Pipe_or_Structure = value
        End Set
    End Property

    Public Property UDPName As String
        Get
            Return txtUDP.Text
        End Get
        Set(value As String)
            txtUDP.Text = value
        End Set
    End Property
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim pipeSelected As AeccDb.AeccPipe
        Dim structureSelected As AeccDb.AeccStructure
        Dim aeccPartDataRecord As AeccDb.AeccPartDataRecord = Nothing
        Dim udp As AeccDb.AeccPartDataField

        'let the user select a part
        Dim acDocument As Object = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acEditor As Object = acDocument.Editor
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim accesorObject As Object
        Dim opt As PromptEntityOptions
        Dim errPartResult As PromptEntityResult
        If _Pipe_or_Structure = "structure" Then
            opt = New PromptEntityOptions(vbLf & "Select a structure: ")
            errPartResult = GetEntityHelper.GetEntity(opt, ed, "AeccDbStructure")
        Else
            opt = New PromptEntityOptions(vbLf & "Select a pipe: ")
            errPartResult = GetEntityHelper.GetEntity(opt, ed, "AeccDbPipe")
        End If
        ' A cancelled or failed pick returns before the list is cleared, so earlier choices stay.
        If Not errPartResult.Status = PromptStatus.OK Then Return
        Dim objId As ObjectId = errPartResult.ObjectId
        ' ObjectIdToObject on the COM document takes the old id pointer as a 64-bit integer, not
        ' the managed ObjectId.
        Dim autocadID As Long = objId.OldIdPtr.ToInt64
        'get the part object from the active document through ObjectIdToObject
        accesorObject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(autocadID)
        If _Pipe_or_Structure = "structure" Then
            If TypeOf accesorObject Is AeccDb.AeccStructure Then
                structureSelected = CType(accesorObject, AeccDb.AeccStructure)
                aeccPartDataRecord = structureSelected.PartDataRecord
            End If
        Else
            If TypeOf accesorObject Is AeccDb.AeccPipe Then
                pipeSelected = CType(accesorObject, AeccDb.AeccPipe)
                aeccPartDataRecord = pipeSelected.PartDataRecord
            End If
        End If

        txtUDP.Items.Clear()

        Dim lstExistingUDP As New List(Of String)
        ' Context strings, not descriptions, decide duplicates; a field that throws an AutoCAD
        ' exception is skipped and adds nothing.
        For i As Integer = 0 To aeccPartDataRecord.Count - 1
            Try
                udp = aeccPartDataRecord.Item(i)
                Dim desc As String = udp.Description.ToString
                lstExistingUDP.Add(udp.ContextString)
                txtUDP.Items.Add(desc)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'Do Nothing
            End Try
        Next
        ' Each added context also joins lstExistingUDP, so two known UDPs sharing one context show
        ' only the first one's description.
        For Each item As PipeNetworkUDP In Initialization.UDPValues
            Try
                If Not lstExistingUDP.Contains(item.Context) Then
                    If _Pipe_or_Structure = "structure" And item.IsStructureUDP = True Then
                        lstExistingUDP.Add(item.Context)
                        txtUDP.Items.Add(item.Desc)
                    ElseIf _Pipe_or_Structure <> "structure" And item.IsPipeUDP = True Then
                        lstExistingUDP.Add(item.Context)
                        txtUDP.Items.Add(item.Desc)
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'Do Nothing
            End Try
        Next
    End Sub

End Class
