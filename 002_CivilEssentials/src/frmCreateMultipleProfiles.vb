Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land

Public Class frmCreateMultipleProfiles

    ' --------------------- VARIABLES ------------------------
    Public ReturnMethod As String

    ''' <summary>
    ''' ReturnMethod starts as "CANCEL", so closing the form any way other than Ok reports a cancel.
    ''' </summary>
    Private Sub frmCreateMultipleProfiles_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' --------------------- WHEN THE FORM LOADS -------------------------------------
        ReturnMethod = "CANCEL"

        ' Get a reference to the active civil document
        Dim acCivilDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        ' List all the surfaces in the drawing
        Dim oSurface As AeccSurface
        For Each oSurface In acCivilDoc.Surfaces
            cboSurface.Items.Add(oSurface.Name)
        Next

        ' List all the alignments in the drawing
        Dim oSite As AeccSite
        Dim oAlignment As AeccAlignment
        ' -------------- FIRST DO THE ONES INSIDE A SITE -----------------
        For Each oSite In acCivilDoc.Sites
            ' Loop thorugh and list the alignments list
            For Each oAlignment In oSite.Alignments
                ' Names from every site and the siteless alignments go into one list and are
                ' sorted later, so the list does not show where an alignment lives.
                lstAlignments.Items.Add(oAlignment.Name)
            Next
        Next
        ' -------------- THEN DO THE ONES NOT IN A SITE -----------------
        For Each oAlignment In acCivilDoc.AlignmentsSiteless
            lstAlignments.Items.Add(oAlignment.Name)
        Next

        ' Sort combo/lists
        SortCombo(lstAlignments)

        ' Set other form controls to their default settings
        cboProfileLayout.SelectedIndex = 0
        If cboSurface.Items.Count > 0 Then cboSurface.SelectedIndex = 0

        For Each objectProfileStyles As ceProfileStyle In ceProfileStyle.Get_All_ProfileStyle
            cboProfileStyle.Items.Add(objectProfileStyles.Name)
        Next
        ' With no styles, nothing is selected.
        If cboProfileStyle.Items.Count > 0 Then cboProfileStyle.SelectedIndex = 0

        For Each objectProfileViewStyles As ceProfileViewStyle In ceProfileViewStyle.Get_All_ProfileViewStyle
            cboProfileViewStyle.Items.Add(objectProfileViewStyles.Name)
        Next
        If cboProfileViewStyle.Items.Count > 0 Then cboProfileViewStyle.SelectedIndex = 0

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' --------------------- WHEN CANCEL BUTTON IS CLICKED -------------------------------
        ' Set the returncode to CANCEL, and then hide this form so the result list can be 
        ' retrieved from the parent form.
        ReturnMethod = "CANCEL"
        ' Hide rather than Close keeps the form alive so the parent can still call ReturnResult.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' --------------------- WHEN OK BUTTON IS CLICKED -------------------------------
        ' Set the returncode to OK, and then hide this form so the result list can be 
        ' retrieved from the parent form.
        ReturnMethod = "OK"
        ' Hide rather than Close keeps the form and its control values alive, so ReturnResult can
        ' still read them afterwards.
        Me.Hide()
    End Sub

    Public Function ReturnResult() As ResultBuffer
        ' --------------------- WHEN RESULT LIST IS REQUESTED FROM THE FORM -------------------------------

        ' This function is called from the parent program when the result list
        ' is required. The list will contain (in the following order):
        ' returncode        STRING      "CANCEL" or OK
        ' spacing           STRING      The spacing between Profile views
        ' surface           STRING      The surface to profile
        ' layout            Decimal     The layout (indicating above, below, left, right,)
        ' alignments        STRING(s)   One or more alignment names (each on a separate line in the RB).
        '                               These are nested within a START and END TypedValue.
        ' profilestyle      STRING      Name of the profile style
        ' profileviewstyle  STRING      Name of the profile view style

        Dim rb As New ResultBuffer

        ' Add the returncode to the rb
        ceResultBuffer.AddStringToResult(rb, "returncode", ReturnMethod)

        ' Check to see if the user selected OK
        If ReturnMethod = "OK" Then

            ' add the spacing to the rb
            If chkSetDistanceInDrawing.Checked = False Then
                ' When the distance is to be picked in plan, the "spacing" entry is left out
                ' entirely, so the caller must not expect it.
                ceResultBuffer.AddStringToResult(rb, "spacing", txtDistanceBetween.Text)
            End If

            ' Add the surface to the rb
            ceResultBuffer.AddStringToResult(rb, "surface", Convert.ToString(cboSurface.SelectedItem))

            ' add the layout to the rb
            ceResultBuffer.AddDecimalToResult(rb, "layout", CDec(cboProfileLayout.SelectedIndex))

            ' Add the alignment list to the rb
            Dim lCount As Integer
            ' The alignments entry is nested twice, as START "alignments" START name... END END.
            ' The START and END pairs must stay balanced or the caller misreads every value after
            ' it. No selection still gives an empty inner list.
            rb.Add(New TypedValue(5016, -1))            ' 5016     START of List
            rb.Add(New TypedValue(5005, "alignments"))  ' 5005     string
            rb.Add(New TypedValue(5016, -1))            ' 5016     START of List
            For lCount = 0 To lstAlignments.SelectedItems.Count - 1
                rb.Add(New TypedValue(5005, lstAlignments.SelectedItems.Item(lCount).ToString)) ' alignment name
            Next
            rb.Add(New TypedValue(5017, -1))            ' 5017     END of List
            rb.Add(New TypedValue(5017, -1))            ' 5017     END of List

            ' Add the profilestyle to the rb
            ceResultBuffer.AddStringToResult(rb, "profilestyle", Convert.ToString(cboProfileStyle.SelectedItem))

            ' Add the profileViewstyle to the rb
            ceResultBuffer.AddStringToResult(rb, "profileviewstyle", Convert.ToString(cboProfileViewStyle.SelectedItem))

        End If

        ' return the resultbuffer
        Return rb

    End Function

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        ' --------------------- WHEN SELECT ALL BUTTON IS CHECKED OR UNCHECKED -------------------------------
        lstAlignments.SelectedIndices.Clear()
        If chkSelectAll.Checked = True Then
            Dim lCount As Integer
            For lCount = 0 To lstAlignments.Items.Count - 1
                lstAlignments.SelectedIndices.Add(lCount)
            Next
        End If
    End Sub

    Private Sub chkSetDistanceInDrawing_CheckedChanged(sender As Object, e As EventArgs) Handles chkSetDistanceInDrawing.CheckedChanged
        ' -------------- ENABLE/DISABLE THE DISTANCE INPUT -----------------
        If chkSetDistanceInDrawing.Checked Then
            ' While this is disabled, the typed distance is not returned.
            txtDistanceBetween.Enabled = False
        Else
            txtDistanceBetween.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The list is rebuilt as strings in default comparer order. Clearing it also drops any
    ''' selection, so this must run before anything is selected.
    ''' </summary>
    Private Sub SortCombo(combo As ListBox)
        '   SortCombo first puts the items into the ArrayList, sorts the 
        '   ArrayList, clears the combo and re-adds the items back into 
        '   the combo from the ArrayList

        If combo.Items.Count <= 1 Then Exit Sub

        Dim itemList As New ArrayList
        Dim i As Integer
        For i = 0 To combo.Items.Count - 1
            itemList.Add(combo.Items.Item(i).ToString)
        Next
        itemList.Sort()
        combo.Items.Clear()
        i = 0
        While i <= itemList.Count - 1
            combo.Items.Add(itemList.Item(i))
            i = i + 1
        End While
    End Sub
End Class
