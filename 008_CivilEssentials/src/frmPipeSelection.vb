' Pipe selection dialog that keeps a help topic given at construction and opens it from the help
' button. The constructor places control SelectPipe2 where a hidden placeholder label sits in the
' designer layout. OK and Cancel set DialogResult and close the form.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmPipeSelection

    Public Sub New(hlpTopic As String)

        ' This call is required by the designer.
        InitializeComponent()
        Me.helpTopic = hlpTopic
        ' Add any initialization after the InitializeComponent() call.

        Dim acPipeDb As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        ' The label only marks the position. SelectPipe2 copies its size, location and anchor, so
        ' it resizes with the form the same way, and then it is added to the form's controls.
        Me.lblProxy.Visible = False
        Me.SelectPipe2.Size = Me.lblProxy.Size
        SelectPipe2.Location = Me.lblProxy.Location
        SelectPipe2.TabIndex = 1
        Me.SelectPipe2.Anchor = Me.lblProxy.Anchor
        Me.Controls.Add(SelectPipe2)
    End Sub

    Private _helpTopic As String

    Public Property helpTopic As String
        Get
            Return _helpTopic
        End Get
        Set(ByVal value As String)

            _helpTopic = value
        End Set
    End Property

    Private Sub cmdHelp1_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, Me.helpTopic)
    End Sub

    Private Sub ButtonAddPipeRun_Click(sender As Object, e As EventArgs)
        ' The run selection form gets the same help topic and is shown modally inside AutoCAD.
        ' Using disposes it once the dialog returns.
        Using selectRunForm = New frmPipeEdit4SelectRun(Me.helpTopic)
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(selectRunForm)
        End Using

    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
