' Exposes AutoLISP functions that record or acknowledge a link between a pipe, a second object and
' a label object, and a helper that asks the active drawing to run the label command. NET_AddLink
' passes the new link to the shared link manager and saves it at once. The LISP caller gets the
' string "Success" back, or nil when an AutoCAD runtime exception is caught.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports acAppDb = Autodesk.AutoCAD.DatabaseServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports acEd = Autodesk.AutoCAD.EditorInput
Imports acGe = Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices

Public Class PipeInterferenceLabels
    ''' <summary>
    ''' Binds the native acedCmdS entry point in accore.dll with the cdecl convention, taking a
    ''' pointer to a result buffer chain.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="acedCmdS", CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function acedCmdS(ByVal vlist As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The LISP call must pass three entity names in this order: the current pipe, the second
    ''' object and the label.
    ''' </summary>
    <LispFunction("NET_PipeInterferenceAddLink")>
    Public Function NET_AddLink(args As ResultBuffer) As ResultBuffer

        Try
            ' Copying the arguments into a list gives positional access, so argument order alone
            ' decides which id becomes parent, child or label.
            Dim list As List(Of TypedValue) = New List(Of TypedValue)(args.AsArray())

            'Parse into parameters
            Dim CurrentPipeId As ObjectId = CType(list(0).Value, ObjectId)
            Dim SecondId As ObjectId = CType(list(1).Value, ObjectId)
            Dim LabelObjectId As ObjectId = CType(list(2).Value, ObjectId)

            Dim linkedLabel As New PipeInterferenceLinkedItem With {
                    .Type = LinkedItem.LinkType.PipeInterferenceLabel,
                    .ParentObjId = CurrentPipeId,
                    .ChildObjId = SecondId,
                    .LabelObjectId = LabelObjectId
                }

            ' The link is created in memory first and then saved, so the stored data already
            ' includes the new link.
            CivilEssentials.Initialization.m_linkManager.CreateLink(linkedLabel)
            CivilEssentials.Initialization.m_linkManager.SaveToDatabase()

            Dim rb As ResultBuffer = Nothing
            ' A Text typed value reaches LISP as a string, which callers can tell apart from the
            ' nil returned on failure.
            rb = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))

            Return rb
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New ResultBuffer(New TypedValue(LispDataType.Nil))
        End Try
    End Function

    <LispFunction("NET_PipeInterferenceRemoveLink")>
    Public Function NET_RemoveLink(args As ResultBuffer) As ResultBuffer
        Try
            Dim list As List(Of TypedValue) = New List(Of TypedValue)(args.AsArray())

            'Parse into parameters

            Dim rb As ResultBuffer = Nothing
            rb = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))

            Return rb
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New ResultBuffer(New TypedValue(LispDataType.Nil))
        End Try
    End Function

    Public Shared Sub UpdatePipeLabels(pipeIntLinkedItem As PipeInterferenceLinkedItem)
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
        ' The trailing space ends the command name as Enter would, so the command starts instead
        ' of waiting at the prompt.
        Dim cmd As String = "CreatePipeInterferenceLabel "
        ' The string goes through the COM interop object of the active document, not through the
        ' managed editor.
        acadApp.ActiveDocument.SendCommand(cmd)
    End Sub


End Class
