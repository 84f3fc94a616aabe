''' <summary>
''' A dialog whose four radio buttons pick a curve type and enable only the numeric inputs that type
''' uses: line enables none, parabolic the curve length, circular the radius, asymmetric both
''' lengths. Cancel hides the form, so this instance and its entered values remain for reuse.
''' </summary>
Public Class frmProfileEditAddStation


    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Hide()
    End Sub

    Private Sub rbtn_Line_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Line.CheckedChanged
        ' These handlers don't test Checked, so they also run when their button is unchecked; the
        ' final state still follows the selected button because every handler sets all four
        ' inputs.
        Me.numB_CurveLength.Enabled = False
        Me.numB_Radius.Enabled = False
        Me.numB_Length1.Enabled = False
        Me.numB_Length2.Enabled = False

    End Sub

    Private Sub rbtn_Parabolic_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Parabolic.CheckedChanged
        Me.numB_CurveLength.Enabled = True
        Me.numB_Radius.Enabled = False
        Me.numB_Length1.Enabled = False
        Me.numB_Length2.Enabled = False

    End Sub

    Private Sub rbtn_Asymmetric_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Asymmetric.CheckedChanged
        Me.numB_CurveLength.Enabled = False
        Me.numB_Radius.Enabled = False
        Me.numB_Length1.Enabled = True
        Me.numB_Length2.Enabled = True

    End Sub

    Private Sub rbtn_Circular_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Circular.CheckedChanged
        Me.numB_CurveLength.Enabled = False
        Me.numB_Radius.Enabled = True
        Me.numB_Length1.Enabled = False
        Me.numB_Length2.Enabled = False

    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click

    End Sub
End Class
