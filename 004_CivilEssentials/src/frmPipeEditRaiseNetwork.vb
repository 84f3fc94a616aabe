' Dialog that asks for a numeric adjustment amount and whether structures are adjusted, returning
' both through public fields. ReturnCode becomes OK only after a numeric amount is accepted; both
' buttons hide the form so the caller can still read the fields.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class frmPipeEditRaiseNetwork
    Public ReturnCode As String
    Public AdjustAmount As Double
    Public AdjustStructures As Boolean

    Private Sub frmPipeEditRaiseNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ReturnCode = "CANCEL"
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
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
