''' <summary>
''' Lets the user choose a segment type with radio buttons, where each choice enables only the
''' numeric inputs that type uses: none for a line, curve length for parabolic, two lengths for
''' asymmetric, and radius for circular.
''' </summary>
Public Class frmProfileEditAddStation

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' Hiding rather than closing keeps the form instance and its entered values for the next
        ' time it is shown.
        Me.Hide()
    End Sub

    Private Sub rbtn_Line_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Line.CheckedChanged

        ' Each handler sets all four inputs and never tests Checked, so it also runs when its
        ' button is cleared; the handler that runs last decides the final state.
        numB_CurveLength.Enabled = False
        numB_Radius.Enabled = False
        numB_Length1.Enabled = False
        numB_Length2.Enabled = False

    End Sub

    Private Sub rbtn_Parabolic_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Parabolic.CheckedChanged

        numB_CurveLength.Enabled = True
        numB_Radius.Enabled = False
        numB_Length1.Enabled = False
        numB_Length2.Enabled = False

    End Sub

    Private Sub rbtn_Asymmetric_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Asymmetric.CheckedChanged

        numB_CurveLength.Enabled = False
        numB_Radius.Enabled = False
        numB_Length1.Enabled = True
        numB_Length2.Enabled = True

    End Sub

    Private Sub rbtn_Circular_CheckedChanged(sender As Object, e As EventArgs) Handles rbtn_Circular.CheckedChanged

        numB_CurveLength.Enabled = False
        numB_Radius.Enabled = True
        numB_Length1.Enabled = False
        numB_Length2.Enabled = False

    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click


    End Sub

End Class
