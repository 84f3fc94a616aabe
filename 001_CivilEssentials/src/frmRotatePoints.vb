''' <summary>
''' Lets the user choose one of four ways to rotate points, then shows help text and the degree
''' input that fit the chosen way. The method combo box passes its SelectedIndex to the help routine
''' and to its own visibility logic. Both therefore rely on the combo's items being in the order 0
''' to 3. On load the help for index 0 is shown, but control visibility is not set by this code. A
''' checkbox separately enables the label style list.
''' </summary>
Public Class frmRotatePoints
    Private Sub frmRotatePoints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        Call Step2Help(0)
    End Sub
    ''' <summary>
    ''' WhichMethod matches the combo's SelectedIndex. Any value outside 0 to 3, such as -1 when
    ''' nothing is selected, leaves the previous help text in place.
    ''' </summary>
    Private Sub Step2Help(ByVal WhichMethod As Integer)
        If WhichMethod = 0 Then
            lblStep2Help.Text = "You will be prompted to select an entity, and all the points that you had " &
                "selected will be rotated to that they align with that entity." & vbCrLf & vbCrLf &
                "Additionally, you can adjust how much rotation is added. So if you add 90 degrees, then " &
                "your points will end up perpendicular to the entity they are being aligned with"
        ElseIf WhichMethod = 1 Then
            lblStep2Help.Text = "You will be prompted to select reference point. All the points will then " &
                "have their rotation angle set the same as the reference point"
        ElseIf WhichMethod = 2 Then
            lblStep2Help.Text = "On this settings page you will enter in how much you wish each point to be " &
                "rotated, Every point will then be rotated the amount that you specify here." & vbCrLf & vbCrLf &
                "For example, if you entered 90 degrees, then every point will be rotated 90 degrees from its " &
                "current rotation"
        ElseIf WhichMethod = 3 Then
            lblStep2Help.Text = "For each point that you wish to rotate, you will be prompted to set the " &
                "rotation angle of that point"
        End If

    End Sub

    Private Sub cboMethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboMethod.SelectedIndexChanged
        ' The help text is updated first, so the text and the visible controls always follow the
        ' same index.
        Call Step2Help(cboMethod.SelectedIndex)
        ' Indexes 0 and 2 share txtRotateAdditional but show different captions
        ' (lblRotateAdditional versus lblRotate). Indexes 1 and 3 hide the degree entry because no
        ' angle is typed on this page.
        If cboMethod.SelectedIndex = 0 Then
            'Aligning with an entity
            lbldegrees.Visible = True
            txtRotateAdditional.Visible = True
            lblRotateAdditional.Visible = True
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 1 Then
            'Copy from a point
            lbldegrees.Visible = False
            txtRotateAdditional.Visible = False
            lblRotateAdditional.Visible = False
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 2 Then
            'add/subtract from each points rotataion
            lbldegrees.Visible = True
            txtRotateAdditional.Visible = True
            lblRotateAdditional.Visible = False
            lblRotate.Visible = True
        ElseIf cboMethod.SelectedIndex = 3 Then
            'Prompt for each point
            lbldegrees.Visible = False
            txtRotateAdditional.Visible = False
            lblRotateAdditional.Visible = False
            lblRotate.Visible = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles CheckBox1.CheckedChanged
        ' The label style choice is usable only while the checkbox is ticked.
        cboLabelStyle.Enabled = CheckBox1.Checked
    End Sub

End Class
