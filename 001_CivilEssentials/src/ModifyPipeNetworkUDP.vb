' Assigns a user-defined property (UDP) value to Civil 3D pipes and structures through the COM
' interop objects. RunCommand picks one object and shows frmEnterUDP to obtain the pipe and
' structure UDP definitions. It then keeps prompting for further selections until an empty one
' ends the command. ProcessObjIds sends each id by DXF class to the pipe or structure handler,
' which zooms to the object, prompts for the value and writes it. The last value typed is kept in
' the shared UDPValueDefault and offered as the default on the next prompt.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports AeccPipe = Autodesk.AECC.Interop.Pipe
Imports Civil = Autodesk.Civil


Public Class ModifyPipeNetworkUDP

    ''' <summary>
    ''' Returns a message only when nothing is picked or an exception occurs. On the normal path it
    ''' reaches End Function and yields Nothing.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Try
            'Get an object(pipe or structure) from the user
            Dim peo As New PromptEntityOptions(Environment.NewLine & "Select the Structure or Pipe to change: ")
            peo.SetRejectMessage(Environment.NewLine & "Select only pipes or structures.")
            ' The False argument also admits classes derived from Pipe and Structure.
            peo.AddAllowedClass(GetType(Pipe), False)
            peo.AddAllowedClass(GetType([Structure]), False)
            'one pipe/structure at a time
            Dim per As PromptEntityResult = ed.GetEntity(peo)

            If per.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return "No object selected."
            Dim idSelectedObject As ObjectId = per.ObjectId

            'Start of Transaction
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                'Display dialog to get user input
                Using frmUDP = New frmEnterUDP(idSelectedObject.ObjectClass.DxfName = "AECC_PIPE", idSelectedObject)

                ' The form is told whether the picked object is a pipe by its DXF name. Its
                ' UDPPipe and UDPStructure are read afterwards, and either may be Nothing.
                If Application.ShowModalDialog(frmUDP) = Windows.Forms.DialogResult.OK Then
                    Dim listObjectsToProcess = New List(Of ObjectId)
                    listObjectsToProcess.Add(idSelectedObject)
                    'First object
                    ProcessObjIds(listObjectsToProcess, frmUDP.UDPPipe, frmUDP.UDPStructure)

                    'Run until user hits enter to exit
                    Dim keepRunning As Boolean = True

                    Dim listFilterObjName As New List(Of String)
                    listFilterObjName.Add("AECC_PIPE")
                    listFilterObjName.Add("AECC_STRUCTURE")

                    Dim pso As New PromptSelectionOptions With {
                        .MessageForAdding = Environment.NewLine & "Select the Structure(s) or Pipe(s) to change  (Enter to exit): ",
                        .MessageForRemoval = Environment.NewLine & "Select the Structure(s) or Pipe(s) to remove  (Enter to exit): "
                    }

                    While (keepRunning)
                        'Get pipes or structures
                        listObjectsToProcess = GetEntityHelper.GetEntities(pso, ed, listFilterObjName)
                        If listObjectsToProcess.Count > 0 Then
                            ProcessObjIds(listObjectsToProcess, frmUDP.UDPPipe, frmUDP.UDPStructure)
                        Else
                            keepRunning = False
                        End If
                    End While

                End If
                End Using

                ' Commit runs only after the dialog and every selection round finish. An exception
                ' skips it, and the Using block disposes the transaction.
                tr.Commit()
            End Using


        Catch ex As Exception
            Return Environment.NewLine & "Error assigning UDP: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Anything whose DXF name is not aecc_pipe is treated as a structure, since the selections are
    ''' limited to those two classes. A missing UDP definition only prints a message, and the object
    ''' is skipped; the list is only read.
    ''' </summary>
    Public Shared Sub ProcessObjIds(ByRef objectsToProcess As List(Of ObjectId),
                                    udpPipe As PipeNetworkUDP,
                                    udpStructure As PipeNetworkUDP)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        For Each objId As ObjectId In objectsToProcess
            'Process based on type
            Select Case objId.ObjectClass.DxfName.ToLower
                Case "aecc_pipe"
                    If udpPipe Is Nothing Then
                        ed.WriteMessage(Environment.NewLine & "Unable to set pipe UDP since it doesn't have the UDP available.")
                    Else
                        ProcessPipeUDP(objId, udpPipe)
                    End If
                Case Else 'Structure
                    If udpStructure Is Nothing Then
                        ed.WriteMessage(Environment.NewLine & "Unable to set structure UDP since it doesn't have the UDP available.")
                    Else
                        ProcessStructureUDP(objId, udpStructure)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Interactive overload: it converts the ObjectId to the COM pipe, zooms to the pipe's extents
    ''' and then prompts. A cancelled prompt leaves the UDP unchanged.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId,
                                     udpInfo As PipeNetworkUDP)
        Dim oPipe = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId)),
                         AeccPipe.AeccPipe)

        'Zoom
        qM_AutoCADcommands.solleRen_Zoom(oPipe.GetMinPoint(5), oPipe.GetMaxPoint(5))

        'Get UDP
        Dim udpValueToUse = GetUDPValueToUse(oPipe.Name)
        If udpValueToUse IsNot Nothing Then
            oPipe.SetUDP(udpInfo.Desc, udpValueToUse)
        End If
    End Sub
    ''' <summary>
    ''' Non-interactive overload that writes the given description and value directly, with no zoom
    ''' or prompt.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId,
                                     udpDesc As String,
                                     udpValue As String)
        Dim oPipe = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId)),
                         AeccPipe.AeccPipe)
        'Get UDP
        oPipe.SetUDP(udpDesc, udpValue)

    End Sub

    ''' <summary>
    ''' Non-interactive structure overload that writes the description and value without zooming or
    ''' prompting.
    ''' </summary>
    Public Shared Sub ProcessStructureUDP(structObjId As ObjectId,
                                          udpDesc As String,
                                          udpValue As String)
        Dim oStructure = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structObjId)),
                                         AeccPipe.AeccStructure)
        'Get UDP
        oStructure.SetUdpProperty(udpDesc, udpValue)
    End Sub

    ''' <summary>
    ''' Zooms to a 10 by 10 window centred on the structure's position at Z 0. Example: a structure
    ''' at (100, 200) gives corners (95, 195) and (105, 205).
    ''' </summary>
    Public Shared Sub ProcessStructureUDP(structureObjId As ObjectId,
                                          udpInfo As PipeNetworkUDP)
        Dim oStructure = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structureObjId)),
                                         AeccPipe.AeccStructure)
        'Zoom
        qM_AutoCADcommands.solleRen_Zoom(New Point3d(oStructure.Position.X - 5,
                                                oStructure.Position.Y - 5, 0),
                                    New Point3d(oStructure.Position.X + 5,
                                                oStructure.Position.Y + 5, 0))

        'Get UDP
        Dim udpValueToUse = GetUDPValueToUse(oStructure.Name)
        If udpValueToUse IsNot Nothing Then
            oStructure.SetUdpProperty(udpInfo.Desc, udpValueToUse)
        End If
    End Sub

    ''' <summary>
    ''' The COM document's ObjectIdToObject is given the 64-bit old id pointer, so the managed
    ''' ObjectId is converted through OldIdPtr.
    ''' </summary>
    Private Shared Function GetCOMObjId(ByRef objId As ObjectId) As Int64
        Return objId.OldIdPtr.ToInt64
    End Function

    ''' <summary>
    ''' Shared across calls, so the value entered for one object becomes the default offered for the
    ''' next.
    ''' </summary>
    Public Shared Property UDPValueDefault As String

    Private Shared Function GetUDPValueToUse(objName As String) As String
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim pso As PromptStringOptions = New PromptStringOptions(Environment.NewLine & "Enter the value  for the UDP field for " & objName & " : ")
        pso.UseDefaultValue = True
        ' Pressing Enter returns OK with the default, so the previous value is applied again. Only
        ' a cancel or another non-OK status returns Nothing.
        pso.DefaultValue = If(String.IsNullOrEmpty(UDPValueDefault), "", UDPValueDefault)
        ' AllowSpaces lets the value contain spaces instead of the space bar ending input.
        pso.AllowSpaces = True
        Dim res As PromptResult = ed.GetString(pso)

        If res.Status = PromptStatus.OK Then
            UDPValueDefault = res.StringResult
            Return res.StringResult
        Else
            Return Nothing
        End If

    End Function

End Class
