' Lets the user choose a user-defined property name by filling the txtUDP list from a pipe or
' structure picked in the drawing. UDPType sets the mode; only the exact value "structure" selects
' structures, and any other value is handled as pipes. Button2 prompts for a part of that kind and
' converts its ObjectId to a Civil 3D COM object through ceApp.AeccCOMApp. It then lists the
' descriptions of the part's own data fields, followed by this application's UDPs from
' Initialization.UDPValues that match the mode and are not already listed. UDPName reads or sets
' the control's text.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Geometry
Imports System.IO.Path
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.Geometry
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.UiRoadway
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Roadway
Imports System.Math
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Colors


Public Class frmExportToExcelEnterUDP
    ''' <summary>
    ''' Defaults to pipe mode until UDPType is set.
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
            ' Returns the control's current text, which may be typed in rather than picked from
            ' the list.
            Return txtUDP.Text
        End Get
        Set(value As String)
            txtUDP.Text = value
        End Set
    End Property

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim doc As Object = Application.DocumentManager.MdiActiveDocument
        Dim ed As Object = doc.Editor

        Dim partDataRecord As AeccPartDataRecord = Nothing
        Dim partDataField As AeccPartDataField
        Dim c As Integer

        Dim aObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim aId As Long
        Dim oObject As Object

        Dim edt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim rtn As PromptEntityResult
        If _Pipe_or_Structure = "structure" Then
            ' The third argument names the entity class expected in structure mode; the else
            ' branch passes the pipe class.
            rtn = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "Select a structure: "), edt, "AeccDbStructure")
        Else
            rtn = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "Select a pipe: "), edt, "AeccDbPipe")
        End If

        If rtn.Status = PromptStatus.OK Then
            aObjId = rtn.ObjectId
            ' The COM lookup takes a Long id, so the managed ObjectId is converted through its old
            ' pointer value.
            aId = aObjId.OldIdPtr.ToInt64
            oObject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aId)

            If _Pipe_or_Structure = "structure" Then
                If TypeOf oObject Is Autodesk.AECC.Interop.Pipe.AeccStructure Then
                    partDataRecord = DirectCast(CType(oObject, Autodesk.AECC.Interop.Pipe.AeccStructure).PartDataRecord, Autodesk.AECC.Interop.Pipe.AeccPartDataRecord)
                End If
            Else
                If TypeOf oObject Is AeccPipe Then
                    partDataRecord = DirectCast(CType(oObject, Autodesk.AECC.Interop.Pipe.AeccPipe).PartDataRecord, Autodesk.AECC.Interop.Pipe.AeccPartDataRecord)
                End If
            End If

            ' Cleared on each pick so the list shows only the part just selected.
            Me.txtUDP.Items.Clear()
            'autodesk udps
            Dim Autodesk_udps As New List(Of String)
            For c = 0 To partDataRecord.Count - 1
                ' A field that throws an AutoCAD exception is skipped, so one unreadable field
                ' does not stop the listing.
                Try
                    partDataField = partDataRecord.Item(c)
                    Dim desc As String = partDataField.Description.ToString
                    Autodesk_udps.Add(partDataField.ContextString)
                    txtUDP.Items.Add(desc)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next

            'the udps in this application
            For Each udp As PipeNetworkUDP In Initialization.UDPValues
                Try
                    ' Each context added is also recorded, so an application UDP whose context is
                    ' already listed, whether from the part or earlier in UDPValues, is added only
                    ' once.
                    If Not Autodesk_udps.Contains(udp.Context) Then
                        If _Pipe_or_Structure = "structure" And udp.IsStructureUDP = True Then
                            'add structure udp
                            Autodesk_udps.Add(udp.Context)
                            txtUDP.Items.Add(udp.Desc)
                        ElseIf _Pipe_or_Structure <> "structure" And udp.IsPipeUDP = True Then
                            'add pipe udp
                            Autodesk_udps.Add(udp.Context)
                            txtUDP.Items.Add(udp.Desc)
                        End If
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        End If

    End Sub
End Class
