Imports Autodesk.AECC.Interop
''' <summary>
''' Shows the stakeout point just set or edited (frmLotStakeout, frmRoadStakeOut) so that its name,
''' raw description and elevation can be corrected. OK writes them to the point; Cancel leaves it.
''' </summary>
Public Class frmLotStakeoutPtEdit
    Public point As Land.AeccPoint

    Private Sub frmLotStakeoutPtEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblNumber.Text = "Point Number: " & point.Number
        txtName.Text = point.Name
        txtDescription.Text = point.RawDescription
        txtElevation.Text = point.Elevation.ToString("0.000")
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If Not IsNumeric(txtElevation.Text) Then
            MsgBox("Elevation must be numeric")
            Exit Sub
        End If
        point.Name = txtName.Text
        point.RawDescription = txtDescription.Text
        point.Elevation = CDbl(txtElevation.Text)
        point.Update()
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
