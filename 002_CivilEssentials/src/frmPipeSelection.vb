' Shows a dialog that holds a ceSelectPipe2 pipe selector, a help button and OK/Cancel buttons.
' The constructor stores the help topic and puts the selector where the hidden lblProxy label sits
' on the designer layout. OK and Cancel set DialogResult and close the form, so the caller decides
' what to do based on the result.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices.Application
Public Class frmPipeSelection

    ''' <summary>
    ''' WithEvents lets this form handle events the selector raises; the control is created when the
    ''' field is initialized, before the constructor adds it to the form.
    ''' </summary>
    Public WithEvents SelectPipe2 As New ceSelectPipe2
    Sub New(hlpTopic As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.helpTopic = hlpTopic

        Dim ThisPipeDoc As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        lblProxy.Visible = False
        ' Copying size, location and anchor from the hidden placeholder lets the designer layout
        ' decide where the selector sits and how it resizes.
        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe2)



    End Sub
    Public Property helpTopic As String

#Region "Membership"

    Private Sub cmdHelp1_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(cmdHelp, Me.helpTopic)
    End Sub
    Private Sub ButtonAddPipeRun_Click(sender As System.Object, e As System.EventArgs)

        ' The edit form receives the same help topic and opens modally through AutoCAD, then is
        ' disposed once it returns.
        Dim frm As New frmPipeEdit4SelectRun(Me.helpTopic)
        Application.ShowModalDialog(frm)
        frm.Dispose()
    End Sub
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click

        ' DialogResult is set before Close so the caller can read OK after the modal call returns.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub
#End Region

End Class
