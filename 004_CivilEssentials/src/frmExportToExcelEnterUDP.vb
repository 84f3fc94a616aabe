' Lets the user pick a pipe or structure in the active drawing and fills the txtUDP combobox with
' user-defined property descriptions. UDPType decides the part kind, so it must be set before
' Button2 is clicked. The list takes the picked part's own part data fields first, then adds
' Initialization.UDPValues entries of the same kind whose context is not yet listed. UDPName reads
' or sets the combobox text.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmExportToExcelEnterUDP
#Region "Properties"

    ''' <summary>
    ''' Any value other than "structure" is treated as a pipe; under Option Compare Text the
    ''' "structure" tests ignore case.
    ''' </summary>
    Private _Pipe_or_Structure As String = "pipe"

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

#End Region

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim activeEditor As Object = CObj(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument).Editor
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim po As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        Dim idOfObject As Autodesk.AutoCAD.DatabaseServices.ObjectId

        ' Both the prompt text and the class name handed to GetEntityHelper follow UDPType.
        If _Pipe_or_Structure = "structure" Then
            po = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "Select a structure: "), ed, "AeccDbStructure")
        Else
            po = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "Select a pipe: "), ed, "AeccDbPipe")
        End If

        Dim GUDPs As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord

        ' Returning before Items.Clear leaves the current list unchanged when the pick is
        ' cancelled.
        If po.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Return
        End If

        idOfObject = po.ObjectId()
        ' The COM ObjectIdToObject call takes the old id pointer as a 64-bit number.
        Dim plPtr As IntPtr = idOfObject.OldIdPtr
        Dim intNum As Long = plPtr.ToInt64

        Dim thePipeOrStruct As Object
        thePipeOrStruct = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(intNum)

        If _Pipe_or_Structure = "structure" Then
            If TypeOf thePipeOrStruct Is Autodesk.AECC.Interop.Pipe.AeccStructure Then
                GUDPs = CType(thePipeOrStruct, Autodesk.AECC.Interop.Pipe.AeccStructure).PartDataRecord
            End If
        Else
            If TypeOf thePipeOrStruct Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
                GUDPs = CType(thePipeOrStruct, Autodesk.AECC.Interop.Pipe.AeccPipe).PartDataRecord
            End If
        End If

        Dim theGUDP As Autodesk.AECC.Interop.Pipe.AeccPartDataField

        ' this is to fill the drop down combobox to choose from
        ' Populate the combobox

        txtUDP.Items.Clear()

        ' Holds the context string of every listed description, so the second loop can skip parts
        ' already covered.
        Dim contextList As New List(Of String)

        For i As Integer = 0 To GUDPs.Count - 1 Step 1
            Try
                theGUDP = GUDPs.Item(i)
                Dim thecontextgudp As String = theGUDP.ContextString
                ' A field that throws while being read is skipped before either Add, so
                ' contextList and the combobox stay in step.
                Dim desc As Object = theGUDP.Description.ToString
                contextList.Add(thecontextgudp)
                txtUDP.Items.Add(desc)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' property is not applicable
                Continue For
            End Try
        Next

        For Each udp In Initialization.UDPValues
            Try
                ' List.Contains uses ordinary string equality, so Option Compare Text does not
                ' apply and a context differing only in case is added again.
                If contextList.Contains(udp.Context) Then
                    Continue For
                End If

                If _Pipe_or_Structure = "structure" And udp.IsStructureUDP Then

                    contextList.Add(udp.Context)
                    txtUDP.Items.Add(udp.Desc)
                ElseIf Not _Pipe_or_Structure = "structure" And udp.IsPipeUDP Then

                    contextList.Add(udp.Context)
                    txtUDP.Items.Add(udp.Desc)
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' property is not applicable
                Continue For
            End Try
        Next


    End Sub
End Class
