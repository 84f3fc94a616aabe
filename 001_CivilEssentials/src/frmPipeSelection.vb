''' <summary>
''' Hosts a ceSelectPipe2 control in a dialog, placing it over the hidden lblProxy label so it takes
''' that label's size, position and anchoring. The help topic given to the constructor is reused by
''' the help button and passed on to the pipe-run editor. OK and Cancel set DialogResult and close
''' the form for the caller.
''' </summary>
Public Class frmPipeSelection
    Public WithEvents SelectPipe2 As New ceSelectPipe2

    Sub New(hlpTopic As String)
        InitializeComponent()
        Me.helpTopic = hlpTopic
        Dim pDwg As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        'move the filter control into the location of the dummy
        Me.lblProxy.Visible = False
        Me.SelectPipe2.Size = lblProxy.Size
        Me.SelectPipe2.Location = lblProxy.Location
        Me.SelectPipe2.TabIndex = 1
        Me.SelectPipe2.Anchor = lblProxy.Anchor
        Me.Controls.Add(Me.SelectPipe2)
    End Sub

    Public Property helpTopic As String

    Private Sub cmdHelp1_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, helpTopic)
    End Sub

    Private Sub ButtonAddPipeRun_Click(sender As Object, e As EventArgs)
        Dim frm As New frmPipeEdit4SelectRun(Me.helpTopic)
        ' ShowModalDialog blocks until the editor closes, so the form is disposed only once it is
        ' no longer shown.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        frm.Dispose()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
