' Shows a dialog that collects settings and a choice of site parcels, then packs them into a
' result buffer for the caller. On load it lists every surface and every site's parcels, and fills
' the text fields from any settings already in Arguments. OK validates the input, sets
' ReturnMethod to "OK" and rebuilds Arguments with the settings plus a nested list of the chosen
' parcels. Both buttons only hide the form, so the caller reads ReturnMethod and Arguments
' afterwards.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiRoadway
Imports System
Imports System.Windows.Forms
Public Class frmBlocksAtLotEndpoints_Parcels
    ''' <summary>
    ''' Reads "OK" only after every check in cmdOk_Click passes; any other way of leaving the form
    ''' leaves it at "CANCEL".
    ''' </summary>
    Public ReturnMethod As String
    ''' <summary>
    ''' On entry it may hold saved settings used to prefill the fields; after OK it is replaced by a
    ''' new buffer.
    ''' </summary>
    Public Arguments As ResultBuffer
    Private Structure SitesAndParcelsType
        Dim SiteName As String
        Dim ParcelName As String
    End Structure
    ''' <summary>
    ''' Kept parallel to lstParcels: entry i holds the site and parcel shown as list item i, which
    ''' is how cmdOk_Click turns a selected row back into names.
    ''' </summary>
    Private SitesAndParcels() As SitesAndParcelsType
    ''' <summary>
    ''' Index of the last filled entry, so -1 means none yet.
    ''' </summary>
    Private NumberSitesAndParcels As Integer
    Private Sub frmBlocksAtLotEndpoints_Parcels_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set first so that closing the form without pressing OK reports a cancel.
        ReturnMethod = "CANCEL"

        Dim AeccDoc As UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each Surface As Land.AeccSurface In AeccDoc.Surfaces
            cboSurface.Items.Add(Surface.Name)
        Next

        ' After three parcels are added this is 2 and the array has three entries.
        NumberSitesAndParcels = -1

        For Each Site As Land.AeccSite In AeccDoc.Sites
            Dim SiteName As String
            For Each Parcel As Land.AeccParcel In Site.Parcels
                ' Pads the site name to 25 characters so parcel names line up in the fixed-width
                ' font. For example, "North" gets 20 spaces. A site name longer than 25 characters
                ' gets no padding.
                SiteName = Space(Math.Max(0, 25 - Site.Name.Length))
                lstParcels.Items.Add(Site.Name & SiteName & Parcel.Name)
                NumberSitesAndParcels = NumberSitesAndParcels + 1
                ' Grows the array by one slot per parcel; Preserve keeps the entries already
                ' stored.
                ReDim Preserve SitesAndParcels(NumberSitesAndParcels)
                SitesAndParcels(NumberSitesAndParcels).ParcelName = Parcel.Name
                SitesAndParcels(NumberSitesAndParcels).SiteName = Site.Name
            Next
        Next

        ' Each field is filled only when its group is present; a missing group leaves that control
        ' unchanged.
        If Not Arguments Is Nothing Then
            Dim Group As ResultBuffer
            Group = ceResultBuffer.GetGroup(Arguments, "pointnumber")
            If Not Group Is Nothing Then
                txtStartNumber.Text = Group.AsArray(0).Value.ToString
            End If

            Group = ceResultBuffer.GetGroup(Arguments, "closestdistance")
            If Not Group Is Nothing Then
                txtClosestDistance.Text = Group.AsArray(0).Value.ToString
            End If

            Group = ceResultBuffer.GetGroup(Arguments, "descriptionlayer")
            If Not Group Is Nothing Then
                txtDescLayer.Text = Group.AsArray(0).Value.ToString
            End If

            Group = ceResultBuffer.GetGroup(Arguments, "addelevation")
            If Not Group Is Nothing Then
                ' cmdOk_Click stores this flag as "1" or "0", so any value other than "1" unchecks
                ' the box.
                If Group.AsArray(0).Value = "1" Then
                    chkAddElevation.Checked = True
                Else
                    chkAddElevation.Checked = False
                End If
            End If

            Group = ceResultBuffer.GetGroup(Arguments, "settolayer")
            If Not Group Is Nothing Then
                txtSetToLayer.Text = Group.AsArray(0).Value.ToString
            End If
        End If
    End Sub
    Private Sub cmdSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        ' Selects or clears every parcel row to match the check box.
        For I As Integer = 0 To lstParcels.Items.Count - 1
            lstParcels.SetSelected(I, chkSelectAll.Checked)
        Next
    End Sub

    Private Sub cmCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        ReturnMethod = "CANCEL"
        ' The form is hidden, not disposed, so the caller can still read its fields.
        Hide()
    End Sub
    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' Each failed check returns early, leaving ReturnMethod at "CANCEL" and the form open for
        ' correction.
        If lstParcels.SelectedItems.Count < 1 Then
            MsgBox("Please select one or more parcels to process")
            Return
        End If
        If Not IsNumeric(txtStartNumber.Text) Then
            MsgBox("Starting Number must be numeric")
            Return
        End If
        If Not IsNumeric(txtClosestDistance.Text) Then
            MsgBox("Closest Distance must be numeric")
            Return
        End If
        If cboSurface.Text = "" Then
            MsgBox("Please select a surface")
            Return
        End If

        ReturnMethod = "OK"
        ' A fresh buffer replaces any prefill arguments; the numeric fields are passed on as text
        ' already checked by IsNumeric.
        Arguments = New ResultBuffer
        ceResultBuffer.AddIntegerToResult(Arguments, "pointnumber", txtStartNumber.Text)
        ceResultBuffer.AddDecimalToResult(Arguments, "closestdistance", txtClosestDistance.Text)
        ceResultBuffer.AddStringToResult(Arguments, "descriptionlayer", txtDescLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "settolayer", txtSetToLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "surface", cboSurface.Text)
        If chkAddElevation.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "1")
        Else
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "0")
        End If


        ' The parcel list is nested: an outer pair around the "parcellist" name, an inner pair
        ' around the list, and one pair per parcel holding site name then parcel name, each
        ' opening value matched by a closing one below.
        Arguments.Add(New TypedValue(5016, -1))
        Arguments.Add(New TypedValue(5005, "parcellist"))
        Arguments.Add(New TypedValue(5016, -1)) 'start of parcel list
        Dim SiteParcelIndex As Integer
        For I As Integer = 0 To lstParcels.SelectedItems.Count - 1
            ' Because rows and array entries were added in the same loop, a row's list index is
            ' its SitesAndParcels index; the second row maps to SitesAndParcels(1).
            SiteParcelIndex = lstParcels.Items.IndexOf(lstParcels.SelectedItems(I))
            Arguments.Add(New TypedValue(5016, -1)) 'start of parcel
            Arguments.Add(New TypedValue(5005, SitesAndParcels(SiteParcelIndex).SiteName))
            Arguments.Add(New TypedValue(5005, SitesAndParcels(SiteParcelIndex).ParcelName))
            Arguments.Add(New TypedValue(5017, -1)) 'End of Parcel
        Next
        Arguments.Add(New TypedValue(5017, -1)) 'End of Parcel List
        Arguments.Add(New TypedValue(5017, -1)) 'End of Method

        Hide()
    End Sub
End Class
