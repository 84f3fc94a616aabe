' Exposes LISP functions that record a link between a pipe, a crossing pipe and an interference
' label in the shared link manager, along with a matching removal entry point. Both return the
' text "Success" or nil. A helper queues a label-creation command in the active document.
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil
Imports System.Runtime.InteropServices
Imports Autodesk.AECC.Interop.Land

Public Class PipeInterferenceLabels

    ''' <summary>
    ''' Expects the pipe id, the crossing pipe id and the label id, in that order. Bad or missing
    ''' values return nil.
    ''' </summary>
    <LispFunction("NET_PipeInterferenceAddLink")>
    Function NET_AddLink(args As ResultBuffer) As ResultBuffer
        ' A missing argument (index out of range) or a value that isn't an ObjectId (invalid cast)
        ' lands in Catch, so LISP gets nil.
        Try
            Dim vals As List(Of TypedValue) = args.AsArray.ToList
            Dim pipeObjId As ObjectId = DirectCast(vals(0).Value, ObjectId)
            Dim interferencePipeObjId As ObjectId = DirectCast(vals(1).Value, ObjectId)
            Dim labelInterferenceObjId As ObjectId = DirectCast(vals(2).Value, ObjectId)

            ' The pipe becomes the parent and the crossing pipe the child, and the label id is
            ' kept in its own field.
            Dim pipeStructLabelItem As New PipeInterferenceLinkedItem
            pipeStructLabelItem.Type = LinkedItem.LinkType.PipeInterferenceLabel
            pipeStructLabelItem.ParentObjId = pipeObjId
            pipeStructLabelItem.ChildObjId = interferencePipeObjId
            pipeStructLabelItem.LabelObjectId = labelInterferenceObjId

            Initialization.m_linkManager.CreateLink(pipeStructLabelItem)

            ' The save follows CreateLink, so it runs with the new link already registered.
            Initialization.m_linkManager.SaveToDatabase()

            ' LISP callers can test the result for nil to tell success from failure.
            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Text), "Success"))
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Nil)))
        End Try
    End Function
    <LispFunction("NET_PipeInterferenceRemoveLink")>
    Function NET_RemoveLink(args As ResultBuffer) As ResultBuffer
        Try
            ' An args of Nothing makes AsArray throw, and the caller then gets nil.
            Dim vals As List(Of TypedValue) = args.AsArray.ToList
            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Text), "Success"))
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Nil)))
        End Try
    End Function
    ''' <summary>
    ''' This is a Cdecl import from accore.dll that takes a pointer to a result-buffer chain of
    ''' command tokens.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="acedCmdS", CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function acedCmdS(vlist As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' SendCommand queues the command, so it runs after this method returns.
    ''' </summary>
    Public Shared Sub UpdatePipeLabels(pipeIntLinkedItem As PipeInterferenceLinkedItem)
        ' The COM application object is cast to the interop type to reach SendCommand.
        Dim acApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)

        Dim strCmd As String
        ' The trailing space acts as Enter and ends the command name.
        strCmd = "CreatePipeInterferenceLabel "

        ' The command goes to whichever document is active when this runs.
        acApp.ActiveDocument.SendCommand(strCmd)

    End Sub

End Class
