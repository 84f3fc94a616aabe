' Collects the settings for creating profiles along several alignments at once, and packs them
' into a ResultBuffer for the caller. On load it fills the lists with surfaces, alignments and
' styles from the active Civil document. The OK and Cancel buttons only record the choice and hide
' the form. The caller then reads ReturnResult, which packs the user's choices only when the form
' was confirmed.
Option Compare Text

Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmCreateMultipleProfiles
    ''' <summary>
    ''' Holds "OK" or "CANCEL" and is reset to CANCEL on each load, so closing the form without
    ''' either button reports a cancel.
    ''' </summary>
    Public ReturnMethod As String

    Private Sub frmCreateMultipleProfiles_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ReturnMethod = "CANCEL"

        Dim dbdoc As AeccDocument
        dbdoc = ceApp.AeccCOMApp.ActiveDocument
        Dim surf As AeccSurface
        Dim site As AeccSite
        Dim align As AeccAlignment

        For Each surf In dbdoc.Surfaces
            cboSurface.Items.Add(surf.Name)
        Next

        ' Alignments are taken from every site and then from the siteless collection, by name
        ' only, so equal names from different places appear twice and can't be told apart in the
        ' result.
        For Each site In dbdoc.Sites
            For Each align In site.Alignments
                lstAlignments.Items.Add(align.Name)
            Next
        Next
        For Each align In dbdoc.AlignmentsSiteless
            lstAlignments.Items.Add(align.Name)
        Next

        ' Sorting runs after both loops, so site and siteless alignments end up mixed in one
        ' alphabetical list.
        SortCombo(lstAlignments)

        ' Relies on the layout combo already holding items, because setting index 0 on an empty
        ' list throws.
        cboProfileLayout.SelectedIndex = 0
        ' When there are no surfaces, nothing is selected and Convert.ToString later yields an
        ' empty string for "surface".
        If cboSurface.Items.Count > 0 Then cboSurface.SelectedIndex = 0

        ' Populate profile style combo
        For Each ps As ceProfileStyle In ceProfileStyle.Get_All_ProfileStyle
            cboProfileStyle.Items.Add(ps.Name)
        Next
        If cboProfileStyle.Items.Count > 0 Then cboProfileStyle.SelectedIndex = 0

        ' Populate profile view style combo
        For Each pvs As ceProfileViewStyle In ceProfileViewStyle.Get_All_ProfileViewStyle
            cboProfileViewStyle.Items.Add(pvs.Name)
        Next
        If cboProfileViewStyle.Items.Count > 0 Then cboProfileViewStyle.SelectedIndex = 0
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        ReturnMethod = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ReturnMethod = "OK"
        Me.Hide()
    End Sub

    Public Function ReturnResult() As ResultBuffer
        Dim resultBuf As New ResultBuffer

        ' The return code is always written, even on cancel, and it is the only entry when the
        ' form was cancelled.
        ceResultBuffer.AddStringToResult(resultBuf, "returncode", ReturnMethod)

        If ReturnMethod = "OK" Then
            ' The "spacing" key is left out when the distance will be set in the drawing, so its
            ' absence is the signal.
            If chkSetDistanceInDrawing.Checked = False Then
                'Add distance between profiles to result object
                ceResultBuffer.AddStringToResult(resultBuf, "spacing", txtDistanceBetween.Text)
            End If

            'Add surface choice to result object
            ceResultBuffer.AddStringToResult(resultBuf, "surface", Convert.ToString(cboSurface.SelectedItem))

            'Add profile layout choice to result object
            ceResultBuffer.AddDecimalToResult(resultBuf, "layout", cboProfileLayout.SelectedIndex)

            'Add starter markers
            resultBuf.Add(New TypedValue(5016, -1))

            'Add choice of alignments
            resultBuf.Add(New TypedValue(5005, "alignments"))
            ' The codes 5016, 5005 and 5017 are the LispDataType values for list begin, text and
            ' list end. Together they build an outer list holding the text "alignments" and an
            ' inner list of the selected names.
            resultBuf.Add(New TypedValue(5016, -1))

            ' With no selection, the inner list is empty but still opened and closed.
            For a = 0 To lstAlignments.SelectedItems.Count - 1
                resultBuf.Add(New TypedValue(5005, lstAlignments.SelectedItems.Item(a).ToString()))
            Next

            'Add closer markers
            resultBuf.Add(New TypedValue(5017, -1))
            ' Two closers match the two openers, and dropping one would leave the lists
            ' unbalanced.
            resultBuf.Add(New TypedValue(5017, -1))

            'Add profile style choice to result object
            ceResultBuffer.AddStringToResult(resultBuf, "profilestyle", Convert.ToString(cboProfileStyle.SelectedItem))

            'Add profile view style choice to result object
            ceResultBuffer.AddStringToResult(resultBuf, "profileviewstyle", Convert.ToString(cboProfileViewStyle.SelectedItem))
        End If

        Return resultBuf
    End Function

    Private Sub chkSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Clearing first means that unchecking deselects everything and that checking replaces any
        ' manual selection with all items.
        lstAlignments.SelectedIndices.Clear()
        If chkSelectAll.Checked = True Then
            For i = 0 To lstAlignments.Items.Count - 1
                lstAlignments.SelectedIndices.Add(i)
            Next
        End If
    End Sub

    Private Sub chkSetDistanceInDrawing_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSetDistanceInDrawing.CheckedChanged
        ' Only the enabled state changes here, and ReturnResult checks the checkbox itself, not
        ' the text box.
        If chkSetDistanceInDrawing.Checked = True Then
            txtDistanceBetween.Enabled = False
        Else
            txtDistanceBetween.Enabled = True
        End If
    End Sub

    'Sort the items in the list.
    Private Sub SortCombo(ByVal combo As ListBox)
        ' Copies the item texts, sorts them with the default ArrayList comparer and refills the
        ' list, so every item becomes a plain string. A list with one or no items is left
        ' untouched.
        Dim i As Integer
        Dim values As ArrayList

        If combo.Items.Count > 1 Then
            values = New ArrayList
            For i = 0 To combo.Items.Count - 1
                values.Add(combo.Items(i).ToString)
            Next i
            values.Sort()
            combo.Items.Clear()
            For i = 0 To values.Count - 1
                combo.Items.Add(values(i))
            Next i
        End If
    End Sub
End Class
