' A dialog for choosing one point group and the label, block and option settings used to place
' point groups on a profile, exchanging data with the code that shows it through the public
' qGl_Arguments ResultBuffer. That code must fill qGl_Arguments before the form loads, because
' Load reads named groups from it with ceResultBuffer.GetGroup to fill the list, text boxes and
' check boxes. OK rebuilds the buffer from the controls, while Cancel and the window's close
' button set it to Nothing, so a null buffer after the dialog returns means cancelled. Both
' buttons hide the form rather than close it, so its fields can still be read afterwards.
Option Compare Text
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class frmPtGroups2Profile_DCL
    ''' <summary>
    ''' Set only by the browse button; OK writes the block path from tb_block's text instead, so a
    ''' path typed by hand after browsing is what reaches the buffer.
    ''' </summary>
    Public qGl_Filename As String = ""
    ''' <summary>
    ''' Serves as both input and output: it is read on Load and replaced on OK, or set to Nothing on
    ''' cancel.
    ''' </summary>
    Public qGl_Arguments As ResultBuffer
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Clearing the buffer before hiding is how a cancel is reported.
        qGl_Arguments = Nothing
        Me.Hide()
        Return
    End Sub

    Private Sub frmPtGroups2Profile_DCL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the window's close button counts as a cancel. OK and Cancel hide the form
        ' first, so their closing finds it no longer visible.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then qGl_Arguments = Nothing
    End Sub

    ''' <summary>
    ''' Each key that is absent from the buffer leaves its control at its designer default; for
    ''' example, with no "text_height" group, tb_text_height keeps whatever text it was built with.
    ''' </summary>
    Private Sub frmPointGroupsToProfile_DCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rb As ResultBuffer
        Dim sVal As String
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "point_group")
        If Not rb Is Nothing Then
            ' Every value in the "point_group" group becomes one list entry, so a group holding
            ' three names yields three items in their buffer order.
            For i As Integer = 0 To rb.AsArray.Length - 1
                sVal = rb.AsArray(i).Value.ToString
                LstBoxPointGroups.Items.Add(sVal)
            Next
            ' Each group buffer returned by GetGroup is disposed once its values have been copied
            ' into the controls.
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "profile_vert_ex")
        If Not rb Is Nothing Then
            ' Only the first value of a scalar group is used; any further values are ignored.
            sVal = rb.AsArray(0).Value.ToString
            tb_profile_vert_ex.Text = sVal
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "text_height")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            tb_text_height.Text = sVal
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "offset_suffix")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            tb_offset_suffix.Text = sVal
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "block_scale")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            tb_block_scale.Text = sVal
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "block")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            tb_block.Text = sVal
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "station_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            ' Because Option Compare Text makes this comparison case-insensitive, "true" or "TRUE"
            ' also checks the box, while any other text, such as "1" or "Yes", clears it.
            If sVal = "True" Then
                chb_station_option.Checked = True
            Else
                chb_station_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "elevation_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_elevation_option.Checked = True
            Else
                chb_elevation_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "descriptor_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_descriptor_option.Checked = True
            Else
                chb_descriptor_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "point_number_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_point_number_option.Checked = True
            Else
                chb_point_number_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "offset_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_offset_option.Checked = True
            Else
                chb_offset_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "on_point_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_on_point_option.Checked = True
            Else
                chb_on_point_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "lt_rt_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_lt_rt_option.Checked = True
            Else
                chb_lt_rt_option.Checked = False
            End If
            rb.Dispose()
        End If
        rb = ceResultBuffer.GetGroup(qGl_Arguments, "general_note_option")
        If Not rb Is Nothing Then
            sVal = rb.AsArray(0).Value.ToString
            If sVal = "True" Then
                chb_general_note_option.Checked = True
            Else
                chb_general_note_option.Checked = False
            End If
            rb.Dispose()
        End If
        Return
    End Sub

    Private Sub btnGetDwgFile_Click(sender As Object, e As EventArgs) Handles btnGetDwgFile.Click
        ' The five-argument constructor is the AutoCAD dialog's, with a title, a default name,
        ' "dwg" as the extension and a dialog name.
        Dim fFil As New OpenFileDialog("Select block", "*.*", "dwg", "DialogName", 0)
        If fFil.ShowDialog() = Windows.Forms.DialogResult.OK Then
            qGl_Filename = fFil.Filename
            ' The box is only updated when a file is picked, so cancelling keeps any typed text.
            tb_block.Text = qGl_Filename
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The buffer is replaced only after the selection check. If no group is selected, the
        ' incoming arguments are kept, and the dialog stays open.
        ' SelectedIndex is -1 when no group is selected.
        If LstBoxPointGroups.SelectedIndex = -1 Then
            MsgBox("Point Groups must be selected", , "Alert")
        Else
            ' A new buffer is built, so any keys in the incoming buffer that this form does not
            ' write are dropped from the result.
            qGl_Arguments = New ResultBuffer
            ' Only the selected item is written, even though Load may have listed several groups.
            If LstBoxPointGroups.SelectedItem.ToString <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "point_group", LstBoxPointGroups.SelectedItem.ToString)
            End If
            ' An empty text box leaves its key out entirely, so the next Load of this buffer shows
            ' that control's default rather than a blank.
            If tb_profile_vert_ex.Text <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "profile_vert_ex", tb_profile_vert_ex.Text)
            End If
            If tb_text_height.Text <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "text_height", tb_text_height.Text)
            End If
            If tb_offset_suffix.Text <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_suffix", tb_offset_suffix.Text)
            End If
            If tb_block_scale.Text <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "block_scale", tb_block_scale.Text)
            End If
            If tb_block.Text <> "" Then
                ceResultBuffer.AddStringToResult(qGl_Arguments, "block", tb_block.Text)
            End If
            ' The check boxes are always written, as "True" or "False" from Boolean.ToString,
            ' which is exactly the form that Load's comparison reads back.
            ceResultBuffer.AddStringToResult(qGl_Arguments, "station_option", chb_station_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "elevation_option", chb_elevation_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "descriptor_option", chb_descriptor_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "point_number_option", chb_point_number_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_option", chb_offset_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "on_point_option", chb_on_point_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "lt_rt_option", chb_lt_rt_option.Checked.ToString)
            ceResultBuffer.AddStringToResult(qGl_Arguments, "general_note_option", chb_general_note_option.Checked.ToString)
            ' Hiding rather than closing keeps the form and its buffer available to the code that
            ' showed it.
            Me.Hide()
        End If
        Return
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Dim CHMPath As String
        Try
            ' FindFile searches the host's support paths for the help file and throws when it
            ' cannot be found; that exception is caught, so the button then does nothing.
            CHMPath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            ' Opens the named topic page inside the compiled help file, with the button as the
            ' parent control.
            Help.ShowHelp(btnHelp, CHMPath, "Point_Groups_to_Profile.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

End Class
