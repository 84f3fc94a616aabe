' Assigns user defined property values to Civil 3D pipes and structures from an interactive
' command. RunCommand takes one pick and shows frmEnterUDP to get the pipe and structure UDP
' definitions. It then applies them to that object and to each later selection set, until an empty
' selection comes back. For every object, ProcessObjIds routes by DXF name, the COM object is
' reached through its old id pointer, and the view is passed to solleRen_Zoom. The user then types
' the value, with the last accepted value, held in the shared UDPValueDefault, offered as default.
Option Compare Text
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Pipe
Imports Microsoft.VisualBasic

Public Class ModifyPipeNetworkUDP

    ''' <summary>
    ''' Shared, so the last accepted value carries over between objects and between runs of the
    ''' command while the class stays loaded.
    ''' </summary>
    Private Shared _UDPValueDefault As String

    ''' <summary>
    ''' Returns a message string when nothing is picked or an error occurs; reaching the end after
    ''' processing returns Nothing.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim peo As PromptEntityOptions = New PromptEntityOptions(Environment.NewLine + "Select the Structure or Pipe to change: ")
            ' The reject message is set before the allowed classes, as AutoCAD requires;
            ' exactMatch False also admits classes derived from Pipe and Structure.
            peo.SetRejectMessage(Environment.NewLine + "Select only pipes or structures.")
            peo.AddAllowedClass(GetType(Pipe), False)
            peo.AddAllowedClass(GetType([Structure]), False)

            Dim per As PromptEntityResult = ed.GetEntity(peo)
            If per.Status <> PromptStatus.OK Then

                Return "No object selected."
            End If

            Dim selectedObject As ObjectId = per.ObjectId
            Using tx As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase _
               .TransactionManager.StartTransaction()


                ' The form receives whether the pick is a pipe; this DXF name comparison ignores
                ' case under Option Compare Text.
                Using frm As frmEnterUDP = New frmEnterUDP((selectedObject.ObjectClass.DxfName = "AECC_PIPE"), selectedObject)
                Dim dlgResult As System.Windows.Forms.DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                If (dlgResult = System.Windows.Forms.DialogResult.OK) Then

                    Dim objectsToProcess As List(Of ObjectId) = New List(Of ObjectId)
                    objectsToProcess.Add(selectedObject)
                    ' The first pick is handled before the loop, and later selections reuse the
                    ' same UDP definitions taken from the form.
                    ModifyPipeNetworkUDP.ProcessObjIds(objectsToProcess, frm.UDPPipe, frm.UDPStructure)

                    Dim continueProcessing As Boolean = True
                    Dim desiredNetworkObjTypes As List(Of String) = New List(Of String)
                    desiredNetworkObjTypes.Add("AECC_PIPE")
                    desiredNetworkObjTypes.Add("AECC_STRUCTURE")
                    Dim pso As PromptSelectionOptions = New PromptSelectionOptions()
                    pso.MessageForAdding = Environment.NewLine + "Select the Structure(s) or Pipe(s) to change  (Enter to exit): "

                    pso.MessageForRemoval = Environment.NewLine + "Select the Structure(s) or Pipe(s) to remove  (Enter to exit): "

                    Do While continueProcessing = True

                        ' The loop ends only when GetEntities returns an empty list; each
                        ' non-empty selection goes through the same per-object prompts.
                        objectsToProcess = GetEntityHelper.GetEntities(pso, ed, desiredNetworkObjTypes)
                        If objectsToProcess.Count > 0 Then
                            ModifyPipeNetworkUDP.ProcessObjIds(objectsToProcess, frm.UDPPipe, frm.UDPStructure)
                        Else
                            continueProcessing = False
                        End If

                    Loop
                End If
                End Using

                ' An exception skips Commit, so the Using block disposes the transaction
                ' uncommitted.
                tx.Commit()
            End Using


        Catch ex As Exception
            Return Environment.NewLine + "Error assigning UDP: " + ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Anything whose DXF name is not aecc_pipe is handled as a structure. When the definition for
    ''' that kind is Nothing, a message is printed and that object is skipped while the rest
    ''' continue.
    ''' </summary>
    Public Shared Sub ProcessObjIds(ByRef objectsToProcess As List(Of ObjectId), udpPipe As PipeNetworkUDP, udpStructure As PipeNetworkUDP)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        For Each curObj As ObjectId In objectsToProcess
            If curObj.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                If udpPipe Is Nothing Then
                    ed.WriteMessage(Environment.NewLine + "Unable to set pipe UDP since it doesn't have the UDP available.")
                Else
                    ModifyPipeNetworkUDP.ProcessPipeUDP(curObj, udpPipe)
                End If
            Else
                If udpStructure Is Nothing Then
                    ed.WriteMessage(Environment.NewLine + "Unable to set structure UDP since it doesn't have the UDP available.")
                Else
                    ModifyPipeNetworkUDP.ProcessStructureUDP(curObj, udpStructure)
                End If
            End If
        Next
    End Sub

    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId, udpInfo As PipeNetworkUDP)

        Dim curPipe As AeccPipe = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId)), AeccPipe)
        qM_AutoCADcommands.solleRen_Zoom(curPipe.GetMinPoint(5), curPipe.GetMaxPoint(5))
        ' A cancelled value prompt returns Nothing and leaves this pipe unchanged, and
        ' ProcessObjIds moves on to the next object.
        Dim udpVal As String = GetUDPValueToUse(curPipe.Name)
        If udpVal IsNot Nothing Then
            curPipe.SetUDP(udpInfo.Desc, udpVal)
        End If

    End Sub
    ''' <summary>
    ''' Sets a known value directly, with no zoom or prompt, and leaves UDPValueDefault untouched.
    ''' </summary>
    Public Shared Sub ProcessPipeUDP(pipeObjId As ObjectId, udpDesc As String, udpValue As String)

        Dim curPipe As AeccPipe = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(pipeObjId)), AeccPipe)

        curPipe.SetUDP(udpDesc, udpValue)

    End Sub
    ''' <summary>
    ''' Structure counterpart of the direct overload: no zoom, no prompt, no change to the default.
    ''' </summary>
    Public Shared Sub ProcessStructureUDP(structObjId As ObjectId, udpDesc As String, udpValue As String)

        Dim curStruct As AeccStructure = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structObjId)), AeccStructure)

        curStruct.SetUdpProperty(udpDesc, udpValue)

    End Sub
    Public Shared Sub ProcessStructureUDP(structureObjId As ObjectId, udpInfo As PipeNetworkUDP)

        Dim curStruct As AeccStructure = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(GetCOMObjId(structureObjId)), AeccStructure)

        ' The window is a 10 by 10 square at Z 0 centred on the structure's Position; a structure
        ' at (100, 200) gives (95, 195) to (105, 205).
        qM_AutoCADcommands.solleRen_Zoom(New Point3d(curStruct.Position.X - 5, curStruct.Position.Y - 5, 0), New Point3d(curStruct.Position.X + 5, curStruct.Position.Y + 5, 0))

        Dim udpVal As String = GetUDPValueToUse(curStruct.Name)
        If udpVal IsNot Nothing Then
            curStruct.SetUdpProperty(udpInfo.Desc, udpVal)
        End If

    End Sub
    ''' <summary>
    ''' ObjectIdToObject takes the integer form of the ObjectId's old pointer, which is how each id
    ''' here is mapped to its COM object.
    ''' </summary>
    Private Shared Function GetCOMObjId(ByRef objId As ObjectId) As Int64

        Return objId.OldIdPtr.ToInt64()

    End Function
    Public Shared Property UDPValueDefault As String
        Get
            Return _UDPValueDefault
        End Get
        Set(value As String)
            _UDPValueDefault = value
        End Set
    End Property

    ''' <summary>
    ''' With UseDefaultValue set, pressing Enter returns the default, so the previous value can be
    ''' reused; until a value is accepted the default is empty. An accepted value becomes the new
    ''' default, while a cancel returns Nothing and keeps the old default.
    ''' </summary>
    Private Shared Function GetUDPValueToUse(objName As String) As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pso As PromptStringOptions = New PromptStringOptions(Environment.NewLine + "Enter the value  for the UDP field for " + objName + " : ")

        pso.UseDefaultValue = True
        pso.DefaultValue = If(String.IsNullOrEmpty(UDPValueDefault), "", UDPValueDefault)
        pso.AllowSpaces = True

        Dim promptResult As PromptResult = ed.GetString(pso)
        If promptResult.Status <> PromptStatus.OK Then
            Return Nothing
        End If
        UDPValueDefault = promptResult.StringResult
        Return promptResult.StringResult
    End Function
End Class
