''' <summary>
''' Form whose load handler is empty, so it adds no behaviour.
''' </summary>
Public Class frmPipeOrgainze

    Private Sub frmPipeOrgainze_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
