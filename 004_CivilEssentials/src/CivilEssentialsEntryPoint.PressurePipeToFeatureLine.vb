' LISP function that finds a pressure pipe network in the active drawing by name and collects its
' pipes. It passes them with a style name to PressuePipeFeatureLines.RunCommand inside one
' transaction and returns the object ids that call yields. Argument problems and a missing network
' come back as a single text. Exceptions are shown in a message box, and the buffer as built so
' far is returned.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.UIState 'used for callbacks.
Imports Autodesk.AECC.Interop.Settings 'used for settings
Imports CivilEssentials.LicenseVerification
Imports System.Windows.Forms
Imports ACAD_APP = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Xml.Serialization
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Colors
Imports System.Security.Permissions

''' <summary>
''' Entry points that only part 004 has, taken out of its CivilEssentialsEntryPoint.DialogFormsAndRotation.vb (whose other members are repeats of 002's pieces).
''' </summary>
Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("NET_PressurePipeToFeatureLine")>
    Public Function PressurePipeToFeatureLine(LispArgs As ResultBuffer) As ResultBuffer
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = ACAD_APP.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database


        Dim args As TypedValue() = LispArgs.AsArray
        Dim rb As New ResultBuffer

        ' Both arguments are required, the network name first and the style name second; any
        ' arguments past the second are ignored.
        If args.Count = 0 Then
            rb.Add(New TypedValue(LispDataType.Text, "No arguments passed."))
            Return rb
        End If
        If args.Count = 1 Then
            rb.Add(New TypedValue(LispDataType.Text, "No site passed."))
            Return rb
        End If

        Dim sitename As String = args(0).Value.ToString
        Dim style As String = args(1).Value.ToString

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' A network is picked only when its name equals the first argument; with no match
                ' the query yields Nothing.
                Dim source_pipe_network = CivilApplication.ActiveDocument.GetPressurePipeNetworkIds.Cast(Of ObjectId)().Select(Function(x) DirectCast(x.GetObject(OpenMode.ForRead), PressurePipeNetwork)).Where(Function(o) o.Name = sitename).DefaultIfEmpty(Nothing).FirstOrDefault()
                If source_pipe_network Is Nothing Then
                    rb.Add(New TypedValue(LispDataType.Text, "Unable to find pressure network: " + sitename))
                    ' Returning inside the Using disposes the transaction without Commit; nothing
                    ' has been changed at that point.
                    Return rb
                End If

                Dim masterPressureParts = source_pipe_network.GetPipeIds().Cast(Of ObjectId)().[Select](Function(x) DirectCast(x.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PressurePipe)).ToList()
                ' The open transaction is passed on, so whatever RunCommand creates is kept only
                ' by the Commit below.
                Dim fitlist = PressuePipeFeatureLines.RunCommand(tr, db, masterPressureParts, "3dfeatureline", style)
                For Each id In fitlist
                    rb.Add(New TypedValue(LispDataType.ObjectId, id))
                Next

                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' No error text is added to rb here, so the caller gets the ids added before the
            ' failure, or an empty result.
            MsgBox(ex.ToString)
        End Try

        Return rb


    End Function

End Class
