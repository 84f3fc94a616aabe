''' <summary>
''' Asks the user for a numeric adjustment amount and a structures flag, which the caller reads
''' after the form hides. ReturnCode starts as CANCEL on load. It becomes OK only when the text
''' passes IsNumeric; otherwise a message appears and the form stays open.
''' </summary>
Public Class frmPipeEditRaiseNetwork
    Public ReturnCode As String
    Public AdjustAmount As Double
    Public AdjustStructures As Boolean
    Private Sub frmPipeEditRaiseNetwork_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ReturnCode = "CANCEL"

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If IsNumeric(Me.txtAmount.Text) = False Then
            MsgBox("The amount must be numeric")
            Exit Sub
        End If
        Me.AdjustAmount = CDbl(Me.txtAmount.Text)
        Me.AdjustStructures = Me.chkStructures.Checked
        Me.ReturnCode = "OK"
        Me.Hide()
    End Sub

End Class
