''' <summary>
''' Lets the user pick one of four ways to rotate points and shows only the settings that way needs.
''' Changing the selection in cboMethod passes its index to Step2Help, which rewrites the
''' description in lblStep2Help, then shows or hides the degree input and its two captions. Load
''' calls Step2Help with 0, so the first method's text shows before any selection is made.
''' </summary>
Public Class frmRotatePoints

    Private Sub frmRotatePoints_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Step2Help(0)

    End Sub

    ''' <summary>
    ''' WhichMethod is the combo's SelectedIndex, and any value outside 0 to 3, such as -1 when
    ''' nothing is selected, leaves the label text unchanged.
    ''' </summary>
    Private Sub Step2Help(WhichMethod As Integer)
        '/// STEP 2 HELP DESCRIPTIONS
        'THIS PART OF THE CODE SETS THE STEP 2 DESCRIPTION IN THE BOX AT THE TOP RIGHT-HAND PART OF THE FORM

        If WhichMethod = 0 Then
            'METHOD 1/1 ******************************************METHOD 1/1****************************
            lblStep2Help.Text = "You will be prompted to select an entity, and all the points that you had selected will be rotated to that they align with that entity." & _
             vbCrLf & vbCrLf & "Additionally, you can adjust how much rotation is added. So if you add 90 degrees, then your points will end up perpendicular to the entity they are being aligned with"
        ElseIf WhichMethod = 1 Then
            'METHOD 1/2 ******************************************METHOD 1/2****************************
            lblStep2Help.Text = "You will be prompted to select reference point. All the points will then have their rotation angle set the same as the reference point"
        ElseIf WhichMethod = 2 Then
            'METHOD 1/3 ******************************************METHOD 1/3****************************
            lblStep2Help.Text = "On this settings page you will enter in how much you wish each point to be rotated, Every point will then be rotated the amount that you specify here." & _
             vbCrLf & vbCrLf & "For example, if you entered 90 degrees, then every point will be rotated 90 degrees from its current rotation"
        ElseIf WhichMethod = 3 Then
            'METHOD 1/4 ******************************************METHOD 1/4****************************
            lblStep2Help.Text = "For each point that you wish to rotate, you will be prompted to set the rotation angle of that point"
        End If

    End Sub
    Private Sub cboMethod_SelectedIndexChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cboMethod.SelectedIndexChanged

        ' The same index drives both If chains, so the order of the combo's items must stay in
        ' step with both.
        Step2Help(cboMethod.SelectedIndex)

        'This logic sets which of the settings to show based on what is selected. Hide the other settings
        If cboMethod.SelectedIndex = 0 Then
            ' Method 0 shows the degree box with the additional-rotation caption, since its angle
            ' is added on top of the entity alignment.
            lbldegrees.Visible = True
            txtRotateAdditional.Visible = True
            lblRotateAdditional.Visible = True
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 1 Then
            ' Method 1 takes its angle from a picked reference point, so no degree input is shown.
            lbldegrees.Visible = False
            txtRotateAdditional.Visible = False
            lblRotateAdditional.Visible = False
            lblRotate.Visible = False
        ElseIf cboMethod.SelectedIndex = 2 Then
            ' Method 2 reuses the same box but shows lblRotate instead, because here the number is
            ' the whole rotation added to each point.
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
        ' Unticking disables the style combo without clearing its selection.
        cboLabelStyle.Enabled = CheckBox1.Checked

    End Sub
End Class
