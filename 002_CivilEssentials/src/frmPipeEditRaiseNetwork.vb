''' <summary>
''' Prompts for a numeric amount and a structures option, then hides itself with ReturnCode "OK" and
''' AdjustAmount and AdjustStructures filled in, or with "CANCEL".
''' </summary>
Public Class frmPipeEditRaiseNetwork

    Public ReturnCode As String

    Public AdjustAmount As Double
    Public AdjustStructures As Boolean

    Private Sub frmPipeEditRaiseNetwork_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The default is "CANCEL", so closing the form any other way reads as a cancel.
        ReturnCode = "CANCEL"

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ReturnCode = "CANCEL"
        Me.Hide()

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        If Not IsNumeric(txtAmount.Text) Then

            MsgBox("The amount must be numeric")

        Else

            AdjustAmount = CDbl(txtAmount.Text)
            AdjustStructures = chkStructures.Checked

            ReturnCode = "OK"

            Me.Hide()
        End If

    End Sub


End Class
