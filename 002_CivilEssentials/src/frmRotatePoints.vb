''' <summary>
''' Lets the user choose how selected points get rotated and shows matching help and inputs for that
''' choice. The index picked in cboMethod drives both the help label text and which degree-input
''' controls are visible, and a checkbox turns the label style list on or off.
''' </summary>
Public Class frmRotatePoints

    Private Sub frmRotatePoints_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Shows the help for method 0 at load, since the help label only changes when the
        ' selection changes.
        Call Step2Help(0)
    End Sub
    ''' <summary>
    ''' Maps method indexes 0 to 3 to help text; any other value, such as -1 when nothing is
    ''' selected, leaves the label unchanged.
    ''' </summary>
    Private Sub Step2Help(WhichMethod As Integer)
        If WhichMethod = 0 Then
            lblStep2Help.Text = "You will be prompted to select an entity, and all the points that you had selected will be rotated to that they align with that entity.

Additionally, you can adjust how much rotation is added. So if you add 90 degrees, then your points will end up perpendicular to the entity they are being aligned with"
        ElseIf WhichMethod = 1 Then
            lblStep2Help.Text = "You will be prompted to select reference point. All the points will then have their rotation angle set the same as the reference point"
        ElseIf WhichMethod = 2 Then
            lblStep2Help.Text = "On this settings page you will enter in how much you wish each point to be rotated, Every point will then be rotated the amount that you specify here.

For example, if you entered 90 degrees, then every point will be rotated 90 degrees from its current rotation"
        ElseIf WhichMethod = 3 Then
            lblStep2Help.Text = "For each point that you wish to rotate, you will be prompted to set the rotation angle of that point"
        End If
    End Sub

    Private Sub cboMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMethod.SelectedIndexChanged
        ' The index is passed as-is, so the combo items must stay in the same 0 to 3 order as
        ' Step2Help and the branches below.
        Call Step2Help(cboMethod.SelectedIndex)
        ' Methods 0 and 2 share txtRotateAdditional but show different captions; methods 1 and 3
        ' need no typed angle, so all degree controls are hidden.
        If cboMethod.SelectedIndex = 0 Then
            lbldegrees.Visible = True
            txtRotateAdditional.Visible = True
            lblRotateAdditional.Visible = True
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 1 Then
            lbldegrees.Visible = False
            txtRotateAdditional.Visible = False
            lblRotateAdditional.Visible = False
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 2 Then
            lbldegrees.Visible = True
            txtRotateAdditional.Visible = True
            lblRotateAdditional.Visible = False
            lblRotate.Visible = True
        ElseIf cboMethod.SelectedIndex = 3 Then
            lbldegrees.Visible = False
            txtRotateAdditional.Visible = False
            lblRotateAdditional.Visible = False
            lblRotate.Visible = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' cboLabelStyle is usable only while CheckBox1 is checked.
        cboLabelStyle.Enabled = CheckBox1.Checked
    End Sub
End Class
