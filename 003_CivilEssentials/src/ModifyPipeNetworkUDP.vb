' Implements a command that sets a user-defined property value on Civil 3D pipes and structures.
' RunCommand takes one picked object and shows a dialog that supplies the pipe and structure
' property definitions. It applies the value to that object, then keeps applying it to further
' selection sets until the user selects nothing. Each object is reached through its COM
' counterpart, found by converting the ObjectId's OldIdPtr to a 64-bit integer. The value is
' prompted per object, and the last entered value is kept in a shared property as the default for
' the next prompt.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports System.Math
Imports System.Collections.Generic

''' <summary>
''' Command to modify the UDP value of pipes and structures
''' </summary>
''' <remarks></remarks>
Public Class ModifyPipeNetworkUDP

    ''' <summary>
    ''' Returns Nothing on success, a message when nothing was picked, or an error message when an
    ''' exception occurs. Exceptions are not rethrown.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim doc As Document
        Dim ed As Editor
        doc = Application.DocumentManager.MdiActiveDocument
        ed = doc.Editor
        Dim ErrorMessage As String
        Try
            Dim promptResult As PromptEntityResult
            Dim promptOptions As New PromptEntityOptions(Environment.NewLine & "Select the Structure or Pipe to change: ")
            promptOptions.SetRejectMessage(Environment.NewLine & "Select only pipes or structures.")
            ' Passing False limits the pick to these exact classes, not derived ones.
            promptOptions.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Pipe), False)
            promptOptions.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Structure), False)
            promptResult = ed.GetEntity(promptOptions)
            If promptResult.Status <> PromptStatus.OK Then
                Return "No object selected."
            End If
            Dim objId As ObjectId = promptResult.ObjectId

            Using Trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                ' The dialog is told whether the pick is a pipe by checking its DXF name. The form
                ' is not disposed until after the selection loop, so its UDPPipe and UDPStructure
                ' can be read on every pass.
                Using frm As New frmEnterUDP(objId.ObjectClass.DxfName = "AECC_PIPE", objId)
                Dim formResult As System.Windows.Forms.DialogResult
                formResult = Application.ShowModalDialog(frm)
                If formResult = System.Windows.Forms.DialogResult.OK Then
                    Dim lstObjId = New List(Of ObjectId)
                    lstObjId.Add(objId)
                    ProcessObjIds(lstObjId, frm.UDPPipe, frm.UDPStructure)
                    Dim keepGoing As Boolean = True
                    Dim Types As New List(Of String)

                    Types.Add("AECC_PIPE")
                    Types.Add("AECC_STRUCTURE")

                    Dim entityOptions As New PromptSelectionOptions()
                    entityOptions.MessageForAdding = Environment.NewLine & "Select the Structure(s) or Pipe(s) to change  (Enter to exit): "
                    entityOptions.MessageForRemoval = Environment.NewLine & "Select the Structure(s) or Pipe(s) to remove  (Enter to exit): "

                    ' Each pass applies the dialog's definitions to a new selection, and an empty
                    ' selection ends the loop.
                    While keepGoing
                        lstObjId = GetEntityHelper.GetEntities(entityOptions, ed, Types)
                        If lstObjId.Count > 0 Then
                            ProcessObjIds(lstObjId, frm.UDPPipe, frm.UDPStructure)
                        Else
                            keepGoing = False
                        End If
                    End While
                End If
                End Using
                ' The transaction is committed whether or not the dialog was accepted.
                Trans.Commit()
            End Using
        Catch ex As System.Exception
            ErrorMessage = Environment.NewLine & "Error assigning UDP: " & ex.Message
            Return ErrorMessage
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Dispatches by DXF name compared in lower case, and any object that is not a pipe is treated
    ''' as a structure. A missing definition for a type only prints a message, and the loop
    ''' continues.
    ''' </summary>
    Public Shared Sub ProcessObjIds(ByRef objectsToProcess As List(Of ObjectId), udpPipe As PipeNetworkUDP,
                                       udpStructure As PipeNetworkUDP)
        Dim doc As Document
        Dim ed As Editor
        doc = Application.DocumentManager.MdiActiveDocument
        ed = doc.Editor

        For Each obj As ObjectId In objectsToProcess
            If obj.ObjectClass.DxfName.ToLower = "aecc_pipe" Then

                If udpPipe Is Nothing Then
                    ed.WriteMessage(Environment.NewLine & "Unable to set pipe UDP since it doesn't have the UDP available.")
                Else
                    ProcessPipeUDP(obj, udpPipe)
                End If
            Else 'This is a structure
                If udpStructure Is Nothing Then
                    ed.WriteMessage(Environment.NewLine & "Unable to set structure UDP since it doesn't have the UDP available.")
                Else
                    ProcessStructureUDP(obj, udpStructure)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Zooms to the pipe so the user can see which one the prompt refers to, then asks for the
    ''' value. Cancelling the prompt leaves the pipe unchanged.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId, udpInfo As PipeNetworkUDP)
        Dim intPtr As IntPtr
        Dim PipeId As Long
        Dim aeccPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

        'Open the objID and lookup the com object
        intPtr = pipeObjId.OldIdPtr
        PipeId = intPtr.ToInt64
        aeccPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeId)

        'Zoom to the pipe
        qM_AutoCADcommands.solleRen_Zoom(aeccPipe.GetMinPoint(5), aeccPipe.GetMaxPoint(5))

        'Update the pipe UDP
        Dim UDPValue As String = GetUDPValueToUse(aeccPipe.Name)
        If UDPValue Is Nothing Then
            Exit Sub
        Else
            aeccPipe.SetUDP(udpInfo.Desc, UDPValue)
        End If
    End Sub

    ''' <summary>
    ''' Sets the given description and value directly, with no zoom or prompt.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId, udpDesc As String, udpValue As String)
        Dim intPtr As IntPtr
        Dim PipeId As Long
        Dim aeccPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

        'Open the objID and lookup the com object
        intPtr = pipeObjId.OldIdPtr
        PipeId = intPtr.ToInt64
        aeccPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeId)

        'Update the pipe UDP
        aeccPipe.SetUDP(udpDesc, udpValue)
    End Sub

    Public Shared Sub ProcessStructureUDP(structObjId As ObjectId, udpDesc As String, udpValue As String)
        Dim intPtr As IntPtr
        Dim structId As Long
        Dim aeccStruct As Autodesk.AECC.Interop.Pipe.AeccStructure

        'Open the objID and lookup the com object
        intPtr = structObjId.OldIdPtr
        structId = intPtr.ToInt64
        aeccStruct = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structId)

        'Update the structure UDP
        aeccStruct.SetUdpProperty(udpDesc, udpValue)
    End Sub

    ''' <summary>
    ''' Zooms to a 10 by 10 unit window at z 0 centred on the structure's position before prompting.
    ''' Cancelling leaves the structure unchanged.
    ''' </summary>
    Public Shared Sub ProcessStructureUDP(structureObjId As ObjectId, udpInfo As PipeNetworkUDP)
        Dim intPtr As IntPtr
        Dim structId As Long
        Dim aeccStruct As Autodesk.AECC.Interop.Pipe.AeccStructure
        'Open the objID and lookup the com object
        intPtr = structureObjId.OldIdPtr
        structId = intPtr.ToInt64
        aeccStruct = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structId)
        'Zoom to the structure
        qM_AutoCADcommands.solleRen_Zoom(New Point3d(aeccStruct.Position.X - 5, aeccStruct.Position.Y - 5, 0),
                                    New Point3d(aeccStruct.Position.X + 5, aeccStruct.Position.Y + 5, 0))
        'Update the structure UDP
        Dim UDPValue As String = GetUDPValueToUse(aeccStruct.Name)
        If UDPValue Is Nothing Then
            Exit Sub
        Else
            aeccStruct.SetUdpProperty(udpInfo.Desc, UDPValue)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same OldIdPtr to Int64 conversion that the other methods do inline.
    ''' </summary>
    Private Shared Function GetCOMObjId(ByRef objId As ObjectId) As Long
        'Open the objID and lookup the com object
        Dim intPtr As IntPtr
        intPtr = objId.OldIdPtr
        Dim pipeId As Long
        pipeId = intPtr.ToInt64
        Return pipeId
    End Function

    ''' <summary>
    ''' Shared across all calls in the session, so the value entered for one object becomes the
    ''' default offered for the next.
    ''' </summary>
    Public Shared Property UDPValueDefault As String

    Private Shared Function GetUDPValueToUse(objName As String) As String
        Dim doc As Document
        Dim ed As Editor
        doc = Application.DocumentManager.MdiActiveDocument
        ed = doc.Editor

        Dim newval As String
        Dim promptoptions = New Autodesk.AutoCAD.EditorInput.PromptStringOptions(Environment.NewLine & "Enter the value  for the UDP field for " & objName & " : ")
        Dim returnstate As PromptResult

        promptoptions.UseDefaultValue = True
        ' A Nothing default is turned into an empty string before it is offered.
        promptoptions.DefaultValue = If(String.IsNullOrEmpty(UDPValueDefault), "", UDPValueDefault)
        promptoptions.AllowSpaces = True

        returnstate = ed.GetString(promptoptions)
        ' Only an accepted entry updates the remembered default. Any other status returns Nothing,
        ' which the callers treat as a skip.
        If returnstate.Status = PromptStatus.OK Then
            UDPValueDefault = returnstate.StringResult
            newval = returnstate.StringResult
        Else
            newval = Nothing
        End If

        Return newval
    End Function

End Class
