' A dialog collects the options for creating profiles along several alignments. On load it fills
' its lists with surfaces, site and siteless alignments, and profile and profile view styles from
' the active document. The OK and Cancel buttons only set ReturnMethod and hide the form, so the
' caller can then call ReturnResult to get a ResultBuffer of named values. The controls are read
' at the moment ReturnResult is called, so the form must still exist then.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Public Class frmCreateMultipleProfiles

    Public ReturnMethod As String

    Private Sub frmCreateMultipleProfiles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This defaults to CANCEL, so closing the form by any route other than the OK button
        ' reports a cancel.
        ReturnMethod = "CANCEL"
        Dim aeccDoc As UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim Surface As AeccSurface
        Dim Site As AeccSite
        Dim Alignment As AeccAlignment

        For Each Surface In aeccDoc.Surfaces
            cboSurface.Items.Add(Surface.Name)
        Next

        For Each Site In aeccDoc.Sites
            For Each Alignment In Site.Alignments
                lstAlignments.Items.Add(Alignment.Name)
            Next
        Next

        For Each Alignment In aeccDoc.AlignmentsSiteless
            lstAlignments.Items.Add(Alignment.Name)
        Next

        ' Sorting after both loops merges site and siteless alignment names into one alphabetical
        ' list. Duplicate names stay as separate entries.
        SortCombo(lstAlignments)
        ' Unlike the other combos, there is no count check here, so the layout list needs at least
        ' one item or loading fails.
        cboProfileLayout.SelectedIndex = 0
        If cboSurface.Items.Count > 0 Then cboSurface.SelectedIndex = 0

        ' populate profile styles
        For Each obj As ceProfileStyle In ceProfileStyle.Get_All_ProfileStyle
            cboProfileStyle.Items.Add(obj.Name)
        Next
        If cboProfileStyle.Items.Count > 0 Then cboProfileStyle.SelectedIndex = 0

        ' populate profile view styles
        For Each obj As ceProfileViewStyle In ceProfileViewStyle.Get_All_ProfileViewStyle
            cboProfileViewStyle.Items.Add(obj.Name)
        Next
        If cboProfileViewStyle.Items.Count > 0 Then cboProfileViewStyle.SelectedIndex = 0


    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnMethod = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ReturnMethod = "OK"
        Me.Hide()
    End Sub

    Public Function ReturnResult() As ResultBuffer
        ' return the final result
        Dim rbReturn As New ResultBuffer

        ' add the string result buffer
        ceResultBuffer.AddStringToResult(rbReturn, "returncode", ReturnMethod)

        ' add the ok result
        If ReturnMethod = "OK" Then
            ' When the distance is to be set in the drawing, no "spacing" entry is written.
            ' Otherwise the text box contents are passed as an unchecked string.
            If chkSetDistanceInDrawing.Checked = False Then
                ceResultBuffer.AddStringToResult(rbReturn, "spacing", txtDistanceBetween.Text)
            End If
            ceResultBuffer.AddStringToResult(rbReturn, "surface", Convert.ToString(cboSurface.SelectedItem))
            ' The layout is sent as its index rather than its text, so the first entry gives 0.
            ceResultBuffer.AddDecimalToResult(rbReturn, "layout", cboProfileLayout.SelectedIndex)

            ' This builds the nested list ("alignments" (name1 name2 ...)). The outer list pairs
            ' the key with an inner list of the selected names, in list order. With nothing
            ' selected, the inner list is empty.
            rbReturn.Add(New TypedValue(LispDataType.ListBegin, -1))
            rbReturn.Add(New TypedValue(LispDataType.Text, "alignments"))
            rbReturn.Add(New TypedValue(LispDataType.ListBegin, -1))
            For i = 0 To lstAlignments.SelectedItems.Count - 1
                rbReturn.Add(New TypedValue(LispDataType.Text, lstAlignments.SelectedItems(i).ToString))
            Next
            rbReturn.Add(New TypedValue(LispDataType.ListEnd, -1))
            rbReturn.Add(New TypedValue(LispDataType.ListEnd, -1))

            ' profile styles
            ceResultBuffer.AddStringToResult(rbReturn, "profilestyle", Convert.ToString(cboProfileStyle.SelectedItem))
            ceResultBuffer.AddStringToResult(rbReturn, "profileviewstyle", Convert.ToString(cboProfileViewStyle.SelectedItem))

        End If

        ReturnResult = rbReturn

    End Function

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        ' Clearing first means that unticking deselects everything, including manual picks, while
        ' ticking selects every index.
        lstAlignments.SelectedIndices.Clear()

        If chkSelectAll.Checked Then
            For index As Integer = 0 To lstAlignments.Items.Count - 1
                lstAlignments.SelectedIndices.Add(index)
            Next
        End If
    End Sub

    Private Sub chkSetDistanceInDrawing_CheckedChanged(sender As Object, e As EventArgs) Handles chkSetDistanceInDrawing.CheckedChanged
        If chkSetDistanceInDrawing.Checked Then
            txtDistanceBetween.Enabled = False
        Else
            txtDistanceBetween.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The list is rebuilt from an ArrayList sorted with the default comparer, so every item
    ''' becomes a string and any current selection is lost. Lists with zero or one item are left
    ''' untouched.
    ''' </summary>
    Private Sub SortCombo(ByVal combo As ListBox)
        If combo.Items.Count <= 1 Then Exit Sub

        ' move all items into a string array.
        Dim values As New ArrayList
        For index As Integer = 0 To combo.Items.Count - 1
            values.Add(combo.Items(index).ToString)
        Next index

        ' sort the strings
        values.Sort()

        ' move the items back into the combobox
        combo.Items.Clear()
        For index As Integer = 0 To values.Count - 1
            combo.Items.Add(values(index))
        Next index
    End Sub

End Class
