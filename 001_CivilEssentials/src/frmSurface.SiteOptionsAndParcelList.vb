' Event handlers on the surface form keep the site and parcel combo boxes and the sampling check
' boxes consistent, and edit a list box of parcel entries written as "padded ID|  depth". Choosing
' a site passes the parcel combo and the site name to LoadParcelBySiteName. The overall-parcel
' check box enables or disables its own site, parcel and depth inputs. Using existing surface
' triangles excludes grid and object sampling. Append and delete both call Enable_Del_Change after
' editing the list.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    Private Sub cboOverallSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOverallSite.SelectedIndexChanged
        Dim strSite As String = cboOverallSite.Text

        LoadParcelBySiteName(cboOverallParcel, strSite)
    End Sub

    Private Sub cboSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSite.SelectedIndexChanged
        ' The parcel combo is cleared first so it holds only the new site's parcels; the overall
        ' handler above does not clear its combo.
        cboParcel.Items.Clear()

        Dim strSite As String = cboSite.Text

        LoadParcelBySiteName(cboParcel, strSite)

        ' The first parcel is auto-selected when the site has any; otherwise the index stays -1,
        ' which append and change reject.
        If cboParcel.Items.Count > 0 Then cboParcel.SelectedIndex = 0

    End Sub

    Private Sub chkProcessOverallParcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkProcessOverallParcel.CheckedChanged
        cboOverallSite.Enabled = chkProcessOverallParcel.Checked
        cboOverallParcel.Enabled = chkProcessOverallParcel.Checked
        txtOverallDepth.Enabled = chkProcessOverallParcel.Checked
    End Sub

    Private Sub chkSampleGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkSampleGrid.CheckedChanged
        ' Grid and object sampling may be on together, but either one turns off the
        ' existing-triangle option; that box's handler does nothing when it is unchecked.
        If chkSampleGrid.Checked = True Then
            txtGridFactor.Enabled = True
            chkUseExistingSurfaceTriangle.Checked = False
        Else
            txtGridFactor.Enabled = False
        End If
    End Sub

    Private Sub chkSampleObjects_CheckedChanged(sender As Object, e As EventArgs) Handles chkSampleObjects.CheckedChanged
        If chkSampleObjects.Checked = True Then
            chkUseExistingSurfaceTriangle.Checked = False
        End If
    End Sub

    Private Sub chkUseExistingSurfaceTriangle_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseExistingSurfaceTriangle.CheckedChanged
        ' Unchecking grid sampling here runs its handler, which also disables the grid factor box.
        If chkUseExistingSurfaceTriangle.Checked = True Then
            chkSampleObjects.Checked = False
            chkSampleGrid.Checked = False
        End If
    End Sub

    Private Sub cmdAppend_Click(sender As Object, e As EventArgs) Handles cmdAppend.Click
        Dim Chck As Boolean
        If cboParcel.SelectedIndex <> -1 Then
            ' An empty depth adds nothing and shows no message.
            If txtDepth.Text <> "" Then
                Dim strParcelID As String = Trim(CStr(cboParcel.Items(cboParcel.SelectedIndex)))
                Dim i As Object
                If lstParcel.Items.Count > 0 Then
                    For Each i In lstParcel.Items
                        If Len(i) > 0 Then
                            ' The text before "|" holds the padded ID, so trimming it gives back
                            ' the ID. The match ignores case, so IDs differing only in case count
                            ' as duplicates.
                            Dim str As String = Trim(Split(CStr(i), "|")(0))
                            If UCase(str) = UCase(strParcelID) Then
                                Chck = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                If Chck = False Then
                    ' Each entry is the parcel ID padded with spaces to 27 characters, then "|  "
                    ' and the depth. For example, ID "P12" with depth 5 gives "P12", 24 spaces,
                    ' then "|  5". A longer ID is kept whole without padding.
                    lstParcel.Items.Add(strParcelID & Space(Math.Max(27 - Len(strParcelID), 0)) & "|  " & txtDepth.Text)
                Else
                    MsgBox(strParcelID & " already in the list")
                End If

            End If
        Else
            MsgBox("You should select Parcel in the parcel in ComboBox")
        End If
        ' Runs on every path, including rejected or duplicate appends.
        Enable_Del_Change()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdChange_Click(sender As Object, e As EventArgs) Handles cmdChange.Click
        Dim i As Integer
        Dim j As Integer
        Dim d As Double

        ' -1 is the no-selection index of both the combo and the list box.
        i = -1
        If i = cboParcel.SelectedIndex Then
            MsgBox("You should select Parcel in the in parcel ComboBox")
            Exit Sub
        End If

        If i = lstParcel.SelectedIndex Then
            MsgBox("You should select Parcel in the in parcel ListBox")
            Exit Sub
        End If

        ' astrTemp(0) keeps the ID's padding spaces, so the replacement entry keeps the same
        ' column layout.
        Dim astrTemp As String() = lstParcel.Items(lstParcel.SelectedIndex).ToString.Split({"|"}, StringSplitOptions.None)
        Dim strParcelID As String = astrTemp(0)
        Dim dNew As Double
        If Not Double.TryParse(txtDepth.Text, dNew) Then
            MsgBox("You should enter a numeric depth")
            Exit Sub
        End If
        d = Convert.ToDouble(Trim(astrTemp(1)))

        j = lstParcel.SelectedIndex
        ' The match is case-sensitive, unlike the duplicate check in append. For example, with
        ' entry "P12…|  5" and P12 selected, a depth of "5.0" parses equal and nothing changes,
        ' while "6" removes the entry and adds it again at the end of the list.
        If Trim(strParcelID) = cboParcel.Items(cboParcel.SelectedIndex).ToString And d <> dNew Then

            lstParcel.Items.RemoveAt(j)
            lstParcel.Items.Add(strParcelID & "|  " & txtDepth.Text)
        End If
    End Sub

    Private Sub cmdDel_Click(sender As Object, e As EventArgs) Handles cmdDel.Click
        If lstParcel.SelectedIndex = -1 Then
            MsgBox("You should select Parcel in the in parcel ListBox")
        Else
            ' Only the selected entry is removed; the parcel combo is not changed.
            lstParcel.Items.RemoveAt(lstParcel.SelectedIndex)
        End If
        Enable_Del_Change()
    End Sub


End Class
