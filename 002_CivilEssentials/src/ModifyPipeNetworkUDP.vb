Imports Autodesk.AutoCAD.ApplicationServices '.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports Civil = Autodesk.Civil
Imports CivSurf = Autodesk.Civil.DataShortcuts
Imports Aecc = Autodesk.AECC.Interop
Imports System.Windows.Forms

Imports ACApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports DocColl = Autodesk.AutoCAD.ApplicationServices.DocumentCollection

Imports System.Collections.Generic

''' <summary>
''' Command that sets a user-defined property on Civil 3D pipes and structures, prompting for a
''' value per object and writing it through the COM API.
''' </summary>
Public Class ModifyPipeNetworkUDP
    ''' <summary>
    ''' Shared, so the last value entered is offered as the default in later prompts for the rest of
    ''' the session.
    ''' </summary>
    Private Shared _UDPValueDefault As String
    ''' <summary>
    ''' Returns a message for the command line instead of throwing. Any exception is turned into an
    ''' error string.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor

        Try
            'Ask user to select 1 or more pipes (as long as they all have the same UDP?)
            Dim PipeOptions As New PromptEntityOptions(vbNewLine + "Select the Structure or Pipe to change: ")
            PipeOptions.SetRejectMessage(vbNewLine + "Select only pipes or structures.")
            ' Passing False allows only these exact classes, not classes derived from them.
            PipeOptions.AddAllowedClass(GetType(Civil.DatabaseServices.Pipe), False)
            PipeOptions.AddAllowedClass(GetType(Civil.DatabaseServices.Structure), False)

            'Ask user for a representative object
            Dim PipeResult As PromptEntityResult = acCurEd.GetEntity(PipeOptions)
            If Not (PipeResult.Status = PromptStatus.OK) Then
                Return "No object selected."
            End If
            Dim PipeId As Autodesk.AutoCAD.DatabaseServices.ObjectId = PipeResult.ObjectId

            'get a pipe object so can open this in order to get the class type and the UDP
            Dim currDb As Database = HostApplicationServices.WorkingDatabase
            'modify the v2 (civil) structures.  They are all a subclass of an entity
            Using tr As Transaction = currDb.TransactionManager.StartTransaction
                'open the dialog to get the UDP values and pipe/structure
                Using frmUDP As New CivilEssentials.frmEnterUDP(PipeId.ObjectClass.DxfName = "AECC_PIPE", PipeId)

                ' Blocks until the form closes, with the AutoCAD main window as its owner.
                Dim dlgRes As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmUDP)
                'if hit ok then have UDP info and need to process each structure/pipe
                If dlgRes = DialogResult.OK Then
                    'Loops through all the selected pipes/structures and allows user to accept, skip, or cancel
                    Dim SelectedIDs As New List(Of ObjectId)
                    'Add the initial pipe picked
                    SelectedIDs.Add(PipeId)
                    'Process the pipe/structure from the initial object selected
                    ModifyPipeNetworkUDP.ProcessObjIds(SelectedIDs, frmUDP.UDPPipe, frmUDP.UDPStructure)
                    Dim UserDone As Boolean = False

                    'Defines which objects can be selected by the user
                    Dim XDataFilterList As New List(Of String)
                    XDataFilterList.Add("AECC_PIPE")
                    XDataFilterList.Add("AECC_STRUCTURE")

                    Dim PromptSelectionOptions1 As New PromptSelectionOptions
                    PromptSelectionOptions1.MessageForAdding = vbNewLine + "Select the Structure(s) or Pipe(s) to change  (Enter to exit): "
                    PromptSelectionOptions1.MessageForRemoval = vbNewLine + "Select the Structure(s) or Pipe(s) to remove  (Enter to exit): "

                    ' The loop ends only when a selection returns no ids, which is how Enter
                    ' finishes the command.
                    While UserDone = False
                        'Get list of objects from user
                        SelectedIDs = GetEntityHelper.GetEntities(PromptSelectionOptions1, acCurEd, XDataFilterList)

                        'Process the pipe/structure from the selection set
                        If SelectedIDs.Count > 0 Then ProcessObjIds(SelectedIDs, frmUDP.UDPPipe, frmUDP.UDPStructure)
                        UserDone = (SelectedIDs.Count = 0)
                    End While
                End If
                End Using
                'Commit any structure changes
                tr.Commit()
            End Using
        Catch ex As Exception
            Return vbNewLine + "Error assigning UDP: " + ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Anything whose DXF name is not a pipe is treated as a structure. A missing property for one
    ''' kind only writes a message and moves on to the next object.
    ''' </summary>
    Public Shared Sub ProcessObjIds(ByRef objectsToProcess As List(Of ObjectId),
                                    ByVal udpPipe As PipeNetworkUDP,
                                    ByVal udpStructure As PipeNetworkUDP)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor

        For Each id As ObjectId In objectsToProcess
            ' ToLower makes this comparison case-insensitive, unlike the upper-case check in
            ' RunCommand.
            If id.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                If udpPipe Is Nothing Then
                    acCurEd.WriteMessage(vbNewLine +
                                         "Unable to set pipe UDP since it doesn't have the UDP available.")
                Else
                    'set the pipes UDP member variable to the user given value
                    ProcessPipeUDP(id, udpPipe)
                End If
            Else
                If udpStructure Is Nothing Then
                    acCurEd.WriteMessage(vbNewLine +
                                         "Unable to set structure UDP since it doesn't have the UDP available.")
                Else
                    ProcessStructureUDP(id, udpStructure)
                End If
            End If
        Next
    End Sub

    Public Shared Sub ProcessPipeUDP(ByVal pipeObjId As ObjectId,
                                     ByVal udpInfo As PipeNetworkUDP)
        'Zoom to the specific object

        'get the COM object and store in a member variable
        Dim oP As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId))
        Dim pipeObject As Aecc.Pipe.AeccPipe = oP

        ' The view zooms to the pipe before the prompt, so the user can see which object the value
        ' is for.
        qM_AutoCADcommands.solleRen_Zoom(pipeObject.GetMinPoint(5), pipeObject.GetMaxPoint(5))

        Dim udpValue As String = GetUDPValueToUse(pipeObject.Name)
        ' Nothing means the prompt was cancelled. The object is left unchanged and processing
        ' continues with the next one.
        If udpValue IsNot Nothing Then
            'set pipe UDP
            pipeObject.SetUDP(udpInfo.Desc, udpValue)
        End If
    End Sub
    ''' <summary>
    ''' Overload that sets a known value directly, with no zoom and no prompt.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(ByVal pipeObjId As ObjectId,
                                     ByVal udpDesc As String,
                                     ByVal udpValue As String)
        'get the COM object and store in a member variable
        Dim oP As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId))
        Dim pipeObject As Aecc.Pipe.AeccPipe = oP

        pipeObject.SetUDP(udpDesc, udpValue)
    End Sub

    Public Shared Sub ProcessStructureUDP(ByVal structObjId As ObjectId,
                                          ByVal udpDesc As String,
                                          ByVal udpValue As String)
        Dim oS As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structObjId))
        Dim structureObject As Aecc.Pipe.AeccStructure = oS
        structureObject.SetUdpProperty(udpDesc, udpValue)
    End Sub


    Public Shared Sub ProcessStructureUDP(ByVal structureObjId As ObjectId,
                                          ByVal udpInfo As PipeNetworkUDP)
        'Zoom to the specific object

        'get the COM object and store in a member variable
        Dim oS As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structureObjId))
        Dim structureObject As Aecc.Pipe.AeccStructure = oS

        ' The zoom window spans 5 drawing units around the insertion point on each side, with Z
        ' ignored. For example, a structure at (100,200) gives a window from (95,195) to
        ' (105,205).
        qM_AutoCADcommands.solleRen_Zoom(New Point3d(structureObject.Position.X - 5, structureObject.Position.Y - 5, 0),
                                    New Point3d(structureObject.Position.X + 5, structureObject.Position.Y + 5, 0))

        Dim udpValue As String = GetUDPValueToUse(structureObject.Name)
        If udpValue IsNot Nothing Then
            'set structure UDP
            structureObject.SetUdpProperty(udpInfo.Desc, udpValue)
        End If

    End Sub
    ''' <summary>
    ''' The COM ObjectIdToObject call takes the old-style id, which is the pointer value widened to
    ''' 64 bits.
    ''' </summary>
    Private Shared Function GetCOMObjId(ByRef objId As ObjectId) As Long
        Return objId.OldIdPtr.ToInt64()
    End Function
    Private Shared Function GetUDPValueToUse(ByVal objName As String) As String
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor

        'Ask user for the UDP value of the object
        Dim findValueOption As New PromptStringOptions(vbNewLine + "Enter the value  for the UDP field for " + objName + " : ")

        ' The default is the last accepted value, so pressing Enter repeats it. Nothing is mapped
        ' to an empty string before the first use.
        findValueOption.UseDefaultValue = True
        findValueOption.DefaultValue = If(String.IsNullOrEmpty(ModifyPipeNetworkUDP.UDPValueDefault), "", ModifyPipeNetworkUDP.UDPValueDefault)
        findValueOption.AllowSpaces = True

        Dim findValue As PromptResult = acCurEd.GetString(findValueOption)
        If findValue.Status = PromptStatus.OK Then
            ' Only accepted input replaces the default. A cancelled prompt keeps the previous
            ' value.
            ModifyPipeNetworkUDP.UDPValueDefault = findValue.StringResult
            Return findValue.StringResult
        Else
            Return Nothing
        End If
    End Function

    Public Shared Property UDPValueDefault As String
        Get
            Return _UDPValueDefault
        End Get
        Set(value As String)
            _UDPValueDefault = value
        End Set
    End Property

End Class
