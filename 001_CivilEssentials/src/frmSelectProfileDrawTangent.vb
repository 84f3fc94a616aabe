' Shows a dialog where the user either adds a new profile under a typed name or replaces an
' existing one. SetInitialValues fills the controls from named groups in an incoming ResultBuffer
' and must run before the dialog is shown. EnableDisableFields keeps the controls consistent after
' each checkbox or radio change. On OK the choices are written into ReturnBuffer for the caller to
' read. Because the form hides rather than closes, its public fields stay readable afterwards.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmSelectProfileDrawTangent
    Public ExitCondition As String
    Public AllNamesList As TypedValue()
    Public ReturnBuffer As ResultBuffer

    Public Sub SetInitialValues(MyResBuff As ResultBuffer)
        ' Cleared so that a Cancel after an earlier OK does not leave stale results; only
        ' cmdOk_Click builds a new buffer.
        ReturnBuffer = Nothing

        ' The delete-layer option is offered only when the input supplies a non-empty layer name.
        chk_delete_layer.Enabled = False
        lblLayer.Text = ""
        Dim MyGrp As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_Layer")
        If IsNothing(MyGrp) = False Then
            If MyGrp.AsArray(0).Value <> "" Then
                lblLayer.Text = MyGrp.AsArray(0).Value
                chk_delete_layer.Enabled = True
            End If
        End If

        chkAddToDatabase.Checked = True
        chkAddVerticalCurves.Checked = True

        MyGrp = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_NewName")
        txtProfileName.Text = ""
        If IsNothing(MyGrp) = False Then
            Dim ProfileName As String = MyGrp.AsArray(0).Value
            txtProfileName.Text = ProfileName
        End If

        ListBox1.Items.Clear()
        MyGrp = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_ProfileList")
        Dim i As Integer = 0
        Dim MyTV As TypedValue
        ' Only entries with type code 5005 are listed as profile names, and i counts them.
        For Each MyTV In MyGrp.AsArray
            If MyTV.TypeCode = 5005 Then
                ListBox1.Items.Add(MyTV.Value)
                i += 1
            End If
        Next
        ' With at least one existing profile, replace is preselected on the first item; otherwise
        ' adding a new profile is the only mode.
        If i > 0 Then
            rb_replace.Checked = True
            rb_AddNew.Checked = False
            ListBox1.SelectedIndex = 0
        Else
            rb_replace.Checked = False
            rb_AddNew.Checked = True
        End If

        MyGrp = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_AllProfileList")
        If IsNothing(MyGrp) = False Then
            ' Kept for cmdOk_Click, which compares the typed name against every value in this
            ' array.
            AllNamesList = MyGrp.AsArray
        End If

        EnableDisableFields()

    End Sub

    ''' <summary>
    ''' Every control depends on chkAddToDatabase. For example, with it checked, replace selected
    ''' and three listed profiles, the list is enabled and the name box is disabled.
    ''' </summary>
    Private Sub EnableDisableFields()
        Dim TestValue As Boolean = chkAddToDatabase.Checked
        rb_AddNew.Enabled = TestValue
        rb_replace.Enabled = TestValue AndAlso ListBox1.Items.Count > 0

        If rb_AddNew.Checked And TestValue = True Then
            txtProfileName.Enabled = True
        Else
            txtProfileName.Enabled = False
        End If

        Dim ReplaceChecked As Boolean = rb_replace.Checked
        If TestValue = True And ReplaceChecked = True And ListBox1.Items.Count > 0 Then
            ListBox1.Enabled = True
        Else
            ListBox1.Enabled = False
        End If
        chkAddVerticalCurves.Enabled = TestValue
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        If chkAddToDatabase.Checked = True And rb_AddNew.Checked = True Then
            ' The match ignores case, so "Road A" clashes with "ROAD a". A clash shows Label1 and
            ' leaves the dialog open.
            For Each MyTV As TypedValue In AllNamesList
                If MyTV.Value.ToString.ToUpper = txtProfileName.Text.ToUpper Then
                    Label1.Visible = True
                    Exit Sub
                End If
            Next
        End If
        Label1.Visible = False
        ExitCondition = "OK"
        Me.Hide()

        ReturnBuffer = New ResultBuffer
        ' This is written whenever an item is selected, even in add mode, because SetInitialValues
        ' preselects item 0.
        If ListBox1.SelectedIndex > -1 Then
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_ProfileToReplace", ListBox1.SelectedItem.ToString)
        End If
        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_DeleteLayer", chk_delete_layer.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_ReturnValue", True)
        ' When replacing, the new name is the selected list item; otherwise it comes from the text
        ' box.
        If rb_replace.Checked = True Then
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_AddorReplace", "REPLACE")
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_NewName", ListBox1.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_AddorReplace", "ADD")
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_NewName", txtProfileName.Text)
        End If
        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_AddToDB", chkAddToDatabase.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_AddVerticalCurves", chkAddVerticalCurves.Checked)
    End Sub

    Private Sub chkAddToDatabase_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAddToDatabase.CheckedChanged
        EnableDisableFields()
    End Sub

    Private Sub rb_AddNew_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_AddNew.CheckedChanged
        EnableDisableFields()

    End Sub

    Private Sub rb_replace_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_replace.CheckedChanged
        EnableDisableFields()

    End Sub

    ''' <summary>
    ''' Cancel only hides the form, so ExitCondition is not set to "OK" and ReturnBuffer keeps the
    ''' value SetInitialValues gave it.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()

    End Sub
End Class
