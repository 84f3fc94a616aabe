' Collects the user's choices for writing a profile: whether to add it to the database, whether to
' add a new profile or replace one, its name, vertical curves and deleting a layer.
' SetInitialValues must run before the form is shown, because it fills the controls from named
' groups in a ResultBuffer and clears ReturnBuffer. EnableDisableFields then decides which
' controls can be used, and the checkbox and radio-button handlers call it again. On OK a new name
' is checked against AllNamesList before the choices are written to ReturnBuffer as named entries.
Option Compare Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmSelectProfileDrawTangent

    'parameters from running program
    Public ExitCondition As String
    ''' <summary>
    ''' Holds every entry of the "frmSelectProfile_AllProfileList" group, which OK uses to reject a
    ''' duplicate new name. It is kept from an earlier call when that group is absent.
    ''' </summary>
    Public AllNamesList() As TypedValue
    ''' <summary>
    ''' Stays Nothing until OK succeeds, so a caller that finds it Nothing knows OK was not taken.
    ''' </summary>
    Public ReturnBuffer As ResultBuffer

    Public Sub SetInitialValues(ByVal MyResBuff As ResultBuffer)
        ReturnBuffer = Nothing

        ' The delete-layer option is enabled only when a non-empty layer name arrives in the
        ' buffer.
        chk_delete_layer.Enabled = False

        lblLayer.Text = ""
        Dim tempresbuff As ResultBuffer
        Dim tempvalue As TypedValue

        'layer name
        tempresbuff = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_Layer")
        If tempresbuff IsNot Nothing Then
            ' Only the first value of the layer group is read.
            If tempresbuff.AsArray()(0).Value <> "" Then
                lblLayer.Text = CStr(tempresbuff.AsArray()(0).Value)
                chk_delete_layer.Enabled = True
            End If
        End If
        chkAddToDatabase.Checked = True
        chkAddVerticalCurves.Checked = True

        tempresbuff = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_NewName")
        txtProfileName.Text = ""
        Dim varNewName As String
        If tempresbuff IsNot Nothing Then
            varNewName = CStr(tempresbuff.AsArray()(0).Value)
            txtProfileName.Text = varNewName
        End If

        ListBox1.Items.Clear()
        tempresbuff = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_ProfileList")

        Dim ZeroProfiles As Integer = 0

        ' Only Text entries become list items, and their count picks the default mode below.
        For Each tempvalue In tempresbuff.AsArray()
            If tempvalue.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then
                ListBox1.Items.Add(tempvalue.Value)
                ZeroProfiles = ZeroProfiles + 1

            End If
        Next

        ' For example, with two profile names Replace is checked and the first name is selected.
        ' With none, Add New is checked.
        If ZeroProfiles > 0 Then
            rb_replace.Checked = True
            rb_AddNew.Checked = False
            ListBox1.SelectedIndex = 0
        Else
            rb_replace.Checked = False
            rb_AddNew.Checked = True
        End If

        tempresbuff = ceResultBuffer.GetGroup(MyResBuff, "frmSelectProfile_AllProfileList")
        If tempresbuff IsNot Nothing Then
            AllNamesList = tempresbuff.AsArray()
        End If
        Call EnableDisableFields()

    End Sub

    Private Sub EnableDisableFields()

        'must enable or disable other fields depending
        'enable / disable things

        'enable/disable add new/replace radio buttons
        Dim bln_AddToDB As Boolean

        bln_AddToDB = chkAddToDatabase.Checked
        rb_AddNew.Enabled = bln_AddToDB
        ' Replace cannot be chosen while the list is empty, even when adding to the database.
        rb_replace.Enabled = bln_AddToDB AndAlso ListBox1.Items.Count > 0

        Dim bln_AddNew As Boolean
        bln_AddNew = rb_AddNew.Checked
        If bln_AddNew = True And bln_AddToDB = True Then
            txtProfileName.Enabled = True
        Else
            txtProfileName.Enabled = False
        End If

        Dim bln_useexisting As Boolean
        bln_useexisting = rb_replace.Checked

        ' The list is usable only when adding to the database in Replace mode. A disabled list
        ' keeps its selection.
        If bln_AddToDB = True And bln_useexisting = True And ListBox1.Items.Count > 0 Then
            ListBox1.Enabled = True
        Else
            ListBox1.Enabled = False
        End If

        chkAddVerticalCurves.Enabled = bln_AddToDB
    End Sub


    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        'if selected new name but it is same as another it should not continue
        'First check if adding to database and using new name
        'then iterate through list of names and check if name equals any and if so display error label and exit

        If (chkAddToDatabase.Checked = True And rb_AddNew.Checked = True) Then
            ' Both sides are upper-cased, so "Main" and "MAIN" count as a clash. Label1 is shown
            ' and the form stays open.
            Dim NewNamesTypeValue As TypedValue
            For Each NewNamesTypeValue In AllNamesList
                If NewNamesTypeValue.Value.ToString.ToUpper = txtProfileName.Text.ToUpper Then
                    Label1.Visible = True
                    Exit Sub
                End If
            Next

        End If
        Label1.Visible = False

        ExitCondition = "OK"
        ' Hidden rather than closed, so the caller can still read ExitCondition and ReturnBuffer.
        Me.Hide()
        ReturnBuffer = New ResultBuffer

        ' This is written whenever an item is selected, even in Add mode, because a disabled list
        ' keeps its selection.
        If ListBox1.SelectedIndex > -1 Then
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_ProfileToReplace", ListBox1.SelectedItem.ToString)
        End If

        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_DeleteLayer", chk_delete_layer.Checked)

        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_ReturnValue", True)

        ' In Replace mode NewName is the selected list item. In Add mode it is the typed text.
        If rb_replace.Checked = True Then
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_AddorReplace", "REPLACE")
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_NewName", ListBox1.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_AddorReplace", "ADD")
            ceResultBuffer.AddStringToResult(ReturnBuffer, "frmSelectProfile_NewName", txtProfileName.Text)
        End If

        'ADD TO DATABASE
        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_AddToDB", chkAddToDatabase.Checked)

        ceResultBuffer.AddBooleanToResult(ReturnBuffer, "frmSelectProfile_AddVerticalCurves", chkAddVerticalCurves.Checked)


    End Sub

    ''' <summary>
    ''' Each of these handlers reruns EnableDisableFields so that control availability follows the
    ''' current choices.
    ''' </summary>
    Private Sub chkAddToDatabase_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddToDatabase.CheckedChanged

        Call EnableDisableFields()

    End Sub

    Private Sub rb_AddNew_CheckedChanged(sender As Object, e As EventArgs) Handles rb_AddNew.CheckedChanged
        Call EnableDisableFields()

    End Sub

    Private Sub rb_replace_CheckedChanged(sender As Object, e As EventArgs) Handles rb_replace.CheckedChanged
        Call EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Cancel writes nothing, so ReturnBuffer stays Nothing as SetInitialValues left it.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.Hide()

    End Sub

End Class
