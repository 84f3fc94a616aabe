' Edits the settings for placing point groups on a profile, exchanged with the caller through
' qGl_Arguments, a ResultBuffer of named groups built and read with ceResultBuffer. The caller
' fills the buffer before the form loads. Load copies each group into the list box, text boxes and
' check boxes. OK replaces the buffer with one rebuilt from the controls and hides the form, while
' Cancel or the window's close button sets it to Nothing, so a Nothing buffer marks a cancelled
' dialog.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms.Form
Imports System.Windows.Forms.AnchorStyles


Public Class frmPtGroups2Profile_DCL

    
    ''' <summary>
    ''' Set only by the block file browser, which also copies the chosen path into tb_block, so OK
    ''' returns the path through the "block" group rather than through this field.
    ''' </summary>
    Public qGl_Filename As String = ""    'acad window filename to return.
    ''' <summary>
    ''' Serves both ways: it must hold the incoming groups before Load runs, and after the form
    ''' hides it holds either the new buffer from OK or Nothing.
    ''' </summary>
    Public qGl_Arguments As ResultBuffer
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Clearing the buffer is the cancel signal; hiding instead of closing keeps the form and
        ' its fields readable after it disappears.
        qGl_Arguments = Nothing
        Me.Hide()

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub frmPtGroups2Profile_DCL_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the window's close button counts as a cancel. OK and Cancel hide the form
        ' first, so their closing finds it no longer visible.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Me.Visible Then qGl_Arguments = Nothing
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub frmPointGroupsToProfile_DCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim rbResult As ResultBuffer

        ' Every value in the "point_group" group becomes a list entry, so the list offers the
        ' choices but Load selects none of them, which is why OK insists on a selection.
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "point_group")
        If rbResult IsNot Nothing Then
            Dim strTemp As String
            Dim iIdx As Integer
            For iIdx = 0 To rbResult.AsArray.Length - 1
                strTemp = rbResult.AsArray(iIdx).Value.ToString
                LstBoxPointGroups.Items.Add(strTemp)
            Next
        End If

        ' Each group's buffer is disposed before the variable is reused for the next lookup.
        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "profile_vert_ex")
        ' Only the first value of a group is used, so a group returned as non-Nothing is assumed
        ' to hold at least one value; a missing group leaves the control at its designer value.
        If rbResult IsNot Nothing Then tb_profile_vert_ex.Text = rbResult.AsArray(0).Value.ToString

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "text_height")
        If rbResult IsNot Nothing Then tb_text_height.Text = rbResult.AsArray(0).Value.ToString

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "offset_suffix")
        If rbResult IsNot Nothing Then tb_offset_suffix.Text = rbResult.AsArray(0).Value.ToString

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "block_scale")
        If rbResult IsNot Nothing Then tb_block_scale.Text = rbResult.AsArray(0).Value.ToString

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "block")
        If rbResult IsNot Nothing Then tb_block.Text = rbResult.AsArray(0).Value.ToString

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "station_option")
        ' Flags travel as text and only the exact string "True" ticks the box, so "true" or "1"
        ' would untick it.
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_station_option.Checked = True Else chb_station_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "elevation_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_elevation_option.Checked = True Else chb_elevation_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "descriptor_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_descriptor_option.Checked = True Else chb_descriptor_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "point_number_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_point_number_option.Checked = True Else chb_point_number_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "offset_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_offset_option.Checked = True Else chb_offset_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "on_point_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_on_point_option.Checked = True Else chb_on_point_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "lt_rt_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_lt_rt_option.Checked = True Else chb_lt_rt_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
        rbResult = ceResultBuffer.GetGroup(qGl_Arguments, "general_note_option")
        If rbResult IsNot Nothing Then If rbResult.AsArray(0).Value.ToString = "True" Then chb_general_note_option.Checked = True Else chb_general_note_option.Checked = False

        If rbResult IsNot Nothing Then rbResult.Dispose()
    End Sub
    '--------------------------------------------------------
    Private Sub btnGetDwgFile_Click(sender As Object, e As EventArgs) Handles btnGetDwgFile.Click
        Dim strTitle As String = "Select block"
        Dim strDefault As String = "*.*"
        Dim strExt As String = "dwg"
        ' AutoCAD's own file dialog is used with no option flags; the title and the "dwg"
        ' extension filter are passed in.
        Dim dlgWindow As New Autodesk.AutoCAD.Windows.OpenFileDialog(strTitle, strDefault, strExt, "DialogName", CType(0, Autodesk.AutoCAD.Windows.OpenFileDialog.OpenFileDialogFlags))
        If (dlgWindow.ShowDialog() = DialogResult.OK) Then
            ' A cancelled browse changes neither the field nor the text box.
            qGl_Filename = dlgWindow.Filename
            tb_block.Text = qGl_Filename
        End If

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A fresh buffer is built on every valid press. If validation fails, the dialog stays
        ' open and the incoming arguments are kept.
        ' A point group must be selected before anything is returned.
        If LstBoxPointGroups.SelectedIndex = -1 Then
            MsgBox("Point Groups must be selected", , "Alert")
            Exit Sub
        End If
        ' The list's choice is checked first, so a missing selection leaves the incoming buffer
        ' untouched and the form open.
        qGl_Arguments = New ResultBuffer

        ' Empty entries are left out of the buffer rather than sent as empty strings. For example,
        ' a blank text height gives no "text_height" group, and the next Load keeps the box's
        ' default.
        If Not LstBoxPointGroups.SelectedItem.ToString() = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "point_group", LstBoxPointGroups.SelectedItem.ToString())
        If Not tb_profile_vert_ex.Text = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "profile_vert_ex", tb_profile_vert_ex.Text)
        If Not tb_text_height.Text = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "text_height", tb_text_height.Text)
        If Not tb_offset_suffix.Text = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_suffix", tb_offset_suffix.Text)
        If Not tb_block_scale.Text = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "block_scale", tb_block_scale.Text)
        If Not tb_block.Text = "" Then ceResultBuffer.AddStringToResult(qGl_Arguments, "block", tb_block.Text)

        ' Check boxes are always written, and Boolean.ToString yields "True" or "False", the same
        ' text Load compares against, so the states survive a round trip.
        ceResultBuffer.AddStringToResult(qGl_Arguments, "station_option", chb_station_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "elevation_option", chb_elevation_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "descriptor_option", chb_descriptor_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "point_number_option", chb_point_number_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "offset_option", chb_offset_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "on_point_option", chb_on_point_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "lt_rt_option", chb_lt_rt_option.Checked.ToString)
        ceResultBuffer.AddStringToResult(qGl_Arguments, "general_note_option", chb_general_note_option.Checked.ToString)

        ' Hiding makes the form invisible before any later close, which is how FormClosing tells
        ' this exit apart from the close button.
        Me.Hide()

    End Sub
    '------------------------------------------------------------
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The current drawing is passed so the help file lookup can search relative to it as well
        ' as the support paths.
        Dim CurrentDb As Database = ceDatabase.GetCurDwg()
        Try
            ' If the help file cannot be found, the AutoCAD runtime exception is caught and
            ' swallowed, so pressing Help then does nothing instead of failing the dialog.
            Dim FilePath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", CurrentDb, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            ' Opens the compiled help file at the page for this command, with the Help button as
            ' the parent control.
            System.Windows.Forms.Help.ShowHelp(btnHelp, FilePath, "Point_Groups_to_Profile.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Sub

End Class
