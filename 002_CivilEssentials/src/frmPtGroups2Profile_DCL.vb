' A settings dialog for a point-groups-to-profile command, whose settings travel in a ResultBuffer
' of named groups read and written through ceResultBuffer. qGl_Arguments is both the input and the
' result. Load copies each group into its control, so the buffer must be set before the form first
' loads. OK rebuilds the buffer from the controls and hides the form. Cancel, or closing the
' window, sets the buffer to Nothing. Whatever reads qGl_Arguments after the form hides can tell a
' cancel from an accepted set of settings by checking for Nothing.
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmPtGroups2Profile_DCL
    ''' <summary>
    ''' Set only when a file is picked in the block dialog. The block box can still be typed over
    ''' afterwards, so this field and tb_block.Text may differ.
    ''' </summary>
    Public qGl_Filename As String = ""
    ''' <summary>
    ''' Nothing after a cancel; otherwise it holds the settings loaded or built by OK.
    ''' </summary>
    Public qGl_Arguments As ResultBuffer

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The form is hidden, not closed, so the instance and its controls stay alive for the code
        ' that reads this field.
        qGl_Arguments = Nothing
        Hide()
    End Sub

    Private Sub frmPtGroups2Profile_DCL_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the window's close button counts as a cancel. OK and Cancel hide the form
        ' first, so their closing finds it no longer visible.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Me.Visible Then qGl_Arguments = Nothing
    End Sub

    ''' <summary>
    ''' A key missing from the buffer leaves its control at its designer value. Load fires only
    ''' before the form's first display, so showing the same hidden instance again does not re-read
    ''' qGl_Arguments.
    ''' </summary>
    Private Sub frmPointGroupsToProfile_DCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Group As ResultBuffer

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "point_group")
        If Not Group Is Nothing Then
            Dim pg As String
            Dim i As Integer
            ' Every value in the point_group group becomes one list entry; for example, values "A"
            ' and "B" give two entries, with none selected.
            For i = 0 To Group.AsArray.Length - 1
                pg = Group.AsArray()(i).Value.ToString
                LstBoxPointGroups.Items.Add(pg)
            Next
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "profile_vert_ex")
        If Not Group Is Nothing Then
            ' Scalar settings use only the first value of their group.
            tb_profile_vert_ex.Text = Group.AsArray()(0).Value.ToString
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "text_height")
        If Not Group Is Nothing Then
            tb_text_height.Text = Group.AsArray()(0).Value.ToString
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "offset_suffix")
        If Not Group Is Nothing Then
            tb_offset_suffix.Text = Group.AsArray()(0).Value.ToString
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "block_scale")
        If Not Group Is Nothing Then
            tb_block_scale.Text = Group.AsArray()(0).Value.ToString
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "block")
        If Not Group Is Nothing Then
            tb_block.Text = Group.AsArray()(0).Value.ToString
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "station_option")
        If Not Group Is Nothing Then
            ' The exact text "True" is what Boolean.ToString writes in OK. Any other text, such as
            ' "true" or "1", leaves the box unchecked.
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_station_option.Checked = True
            Else
                chb_station_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "elevation_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_elevation_option.Checked = True
            Else
                chb_elevation_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "descriptor_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_descriptor_option.Checked = True
            Else
                chb_descriptor_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "point_number_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_point_number_option.Checked = True
            Else
                chb_point_number_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "offset_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_offset_option.Checked = True
            Else
                chb_offset_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "on_point_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_on_point_option.Checked = True
            Else
                chb_on_point_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "lt_rt_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_lt_rt_option.Checked = True
            Else
                chb_lt_rt_option.Checked = False
            End If
            Group.Dispose()
        End If

        Group = ceResultBuffer.GetGroup(qGl_Arguments, "general_note_option")
        If Not Group Is Nothing Then
            If Group.AsArray()(0).Value.ToString = "True" Then
                chb_general_note_option.Checked = True
            Else
                chb_general_note_option.Checked = False
            End If
            Group.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' This is the AutoCAD OpenFileDialog brought in by the Windows import, built with a "dwg"
    ''' extension and no flags set.
    ''' </summary>
    Private Sub btnGetDwgFile_Click(sender As Object, e As EventArgs) Handles btnGetDwgFile.Click
        Dim rslt As System.Windows.Forms.DialogResult
        Dim fileDlg As OpenFileDialog = New OpenFileDialog _
                ("Select block", "*.*", "dwg", "DialogName",
                CType(0, OpenFileDialog.OpenFileDialogFlags))

        rslt = fileDlg.ShowDialog()
        ' If the file dialog is cancelled, the box keeps its text.
        If rslt = System.Windows.Forms.DialogResult.OK Then
            ' The full path of the picked drawing becomes the block setting that OK saves.
            qGl_Filename = fileDlg.Filename
            tb_block.Text = qGl_Filename
        End If
    End Sub

    ''' <summary>
    ''' Empty text boxes are left out of the new buffer, so a later Load of that buffer keeps those
    ''' controls at their defaults. Every check box is always written, as "True" or "False".
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' The new buffer is made after the selection check. With no group selected, qGl_Arguments
        ' keeps the incoming settings, and the form stays open.
        If LstBoxPointGroups.SelectedIndex = -1 Then
            MsgBox("Point Groups must be selected", MsgBoxStyle.OkOnly, "Alert")
        Else
            ' The old reference is replaced here, so the incoming settings are no longer reachable
            ' through qGl_Arguments.
            qGl_Arguments = New ResultBuffer
            ' Only the one selected group is saved, not the whole list. For example, with "A" and
            ' "B" listed and "B" selected, the buffer holds point_group "B" alone. Loading that
            ' buffer again offers only "B".
            If Not LstBoxPointGroups.SelectedItem.ToString = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "point_group", LstBoxPointGroups.SelectedItem.ToString)
            End If

            If Not tb_profile_vert_ex.Text = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "profile_vert_ex", tb_profile_vert_ex.Text)
            End If

            If Not tb_text_height.Text = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "text_height", tb_text_height.Text)
            End If

            If Not tb_offset_suffix.Text = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_suffix", tb_offset_suffix.Text)
            End If

            If Not tb_block_scale.Text = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "block_scale", tb_block_scale.Text)
            End If

            If Not tb_block.Text = "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "block", tb_block.Text)
            End If

            ceResultBuffer.AddStringToResult(qGl_Arguments, "station_option", chb_station_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "elevation_option", chb_elevation_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "descriptor_option", chb_descriptor_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "point_number_option", chb_point_number_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_option", chb_offset_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "on_point_option", chb_on_point_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "lt_rt_option", chb_lt_rt_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "general_note_option", chb_general_note_option.Checked.ToString)

            Hide()
        End If
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The current drawing is passed to FindFile so the lookup can use that drawing's context
        ' when searching for the help file.
        Dim _dbCurrent As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths for the compiled help file. When the file
            ' is not found, it raises an AutoCAD runtime exception.
            Dim sHelpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", _dbCurrent, FindFileHint.Default)
            ' Opens the given topic page inside the help file.
            System.Windows.Forms.Help.ShowHelp(btnHelp, sHelpFilePath, "Point_Groups_to_Profile.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
End Class
