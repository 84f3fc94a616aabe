' Dialog for choosing a pipe. The constructor places the SelectPipe2 control exactly where a
' hidden placeholder label sits, so the designer layout decides its size, position and anchoring.
' OK and Cancel report the result through DialogResult. The help button and the pipe-run form both
' reuse the help topic given at construction.
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD

Public Class frmPipeSelection

    Public Sub New(ByVal hlpTopic As String)
        InitializeComponent()
        helpTopic = hlpTopic


        Dim PipeDoc As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        'Size the Proxy to the dummy label
        Me.lblProxy.Visible = False
        ' Copying the label's anchor as well lets the control resize with the form the way the
        ' placeholder would; it only appears once added to Controls.
        Me.SelectPipe2.Size = lblProxy.Size
        Me.SelectPipe2.Location = lblProxy.Location
        Me.SelectPipe2.TabIndex = 1
        Me.SelectPipe2.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe2)


    End Sub

    Public Property helpTopic() As String
    Private Sub cmdHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, helpTopic)
    End Sub

    Private Sub ButtonAddPipeRun_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim FormAddPipeRun As Form = New frmPipeEdit4SelectRun(helpTopic)

        ' ShowModalDialog blocks until the pipe-run form closes, so Dispose runs only after the
        ' user is done with it.
        AutoCAD.ApplicationServices.Application.ShowModalDialog(FormAddPipeRun)
        FormAddPipeRun.Dispose()

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click


        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub


End Class
