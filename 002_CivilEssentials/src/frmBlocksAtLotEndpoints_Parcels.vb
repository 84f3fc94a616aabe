' A dialog that collects settings for placing blocks at lot endpoints in a Civil 3D drawing. On
' load it lists the active document's surfaces and each site's parcels, and it can pre-fill its
' fields from an incoming ResultBuffer. OK validates the input, then replaces Arguments with a new
' buffer of named groups plus the chosen site/parcel pairs and sets ReturnMethod to "OK". Both
' buttons hide the form rather than close it, so ReturnMethod and Arguments stay readable after it
' is dismissed.
Option Explicit On

Imports System
Imports System.Math
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime


Public Class frmBlocksAtLotEndpoints_Parcels

    ''' <summary>
    ''' Holds "OK" only after every check in cmdOk_Click passes; otherwise it stays "CANCEL".
    ''' </summary>
    Public ReturnMethod As String
    ''' <summary>
    ''' On input, supplies optional defaults read at load; cmdOk_Click discards it and builds a new
    ''' buffer.
    ''' </summary>
    Public Arguments As ResultBuffer

    ''' <summary>
    ''' Row i of SitesAndParcels holds the real names behind lstParcels item i, because both are
    ''' appended in the same loop step.
    ''' </summary>
    Private Structure SitesAndParcelsType
        Dim SiteName As String
        Dim ParcelName As String
    End Structure
    Private SitesAndParcels() As SitesAndParcelsType
    ''' <summary>
    ''' Highest used index of SitesAndParcels, so it stays -1 when the document has no parcels.
    ''' </summary>
    Private NumberSitesAndParcels As Integer

    Private Sub frmBlocksAtLotEndpoints_Parcels_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Closing the window any way other than OK leaves this value in place.
        ReturnMethod = "CANCEL"

        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        ' Populate surface combobox.

        For Each surface As Autodesk.AECC.Interop.Land.AeccSurface In doc.Surfaces
            cboSurface.Items.Add(surface.Name)
        Next

        ' Populate parcels list
        Dim Space As String
        Dim Number As Integer
        Dim parcel As Autodesk.AECC.Interop.Land.AeccParcel
        Dim site As Autodesk.AECC.Interop.Land.AeccSite
        NumberSitesAndParcels = -1
        For Each site In doc.Sites
            For Each parcel In site.Parcels
                ' Pads site names to 25 columns for display, e.g. "Phase1" gets 19 spaces; names
                ' of 25 or more characters get none.
                Number = Math.Max(0, 25 - site.Name.Length)
                Space = Strings.Space(Number)
                lstParcels.Items.Add(site.Name & Space & parcel.Name)
                NumberSitesAndParcels = NumberSitesAndParcels + 1
                ' Grows the array by one slot per parcel, keeping earlier rows.
                ReDim Preserve SitesAndParcels(NumberSitesAndParcels)
                SitesAndParcels(NumberSitesAndParcels).ParcelName = parcel.Name
                SitesAndParcels(NumberSitesAndParcels).SiteName = site.Name
            Next parcel
        Next site
        ' Each group is optional and only its first value is used; surface and parcel choices are
        ' not restored.
        If Not Arguments Is Nothing Then
            Dim b As ResultBuffer
            b = ceResultBuffer.GetGroup(Arguments, "pointnumber")
            If Not b Is Nothing Then
                Me.txtStartNumber.Text = b.AsArray.GetValue(0).Value.ToString
            End If

            b = ceResultBuffer.GetGroup(Arguments, "closestdistance")
            If Not b Is Nothing Then
                Me.txtClosestDistance.Text = b.AsArray.GetValue(0).Value.ToString
            End If

            b = ceResultBuffer.GetGroup(Arguments, "descriptionlayer")
            If Not b Is Nothing Then
                Me.txtDescLayer.Text = b.AsArray.GetValue(0).Value.ToString
            End If

            b = ceResultBuffer.GetGroup(Arguments, "addelevation")
            If Not b Is Nothing Then
                ' Only "1" checks the box; any other value unchecks it.
                If b.AsArray.GetValue(0).Value = "1" Then
                    Me.chkAddElevation.Checked = True
                Else
                    Me.chkAddElevation.Checked = False
                End If
            End If

            b = ceResultBuffer.GetGroup(Arguments, "settolayer")
            If Not b Is Nothing Then
                Me.txtSetToLayer.Text = b.AsArray.GetValue(0).Value.ToString
            End If

            Return


        End If
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Dim i As Integer

        ' An empty list gives -1, so the loop does not run.
        Dim hi As Integer = Me.lstParcels.Items.Count - 1
        For i = 0 To hi
            Me.lstParcels.SetSelected(i, Me.chkSelectAll.Checked)
        Next

    End Sub

    Private Sub cmCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        ReturnMethod = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Any failed check shows a message and returns, leaving the form open and ReturnMethod
        ' unchanged.
        If Me.lstParcels.SelectedItems.Count < 1 Then
            MsgBox("Please select one or more parcels to process")
            Exit Sub
        End If

        ' IsNumeric passes "10.5", and CInt below then rounds it to 10.
        If Not IsNumeric(txtStartNumber.Text) Then
            MsgBox("Starting Number must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtClosestDistance.Text) Then
            MsgBox("Closest Distance must be numeric")
            Exit Sub
        End If

        If cboSurface.Text = "" Then
            MsgBox("Please select a surface")
            Exit Sub
        End If

        ReturnMethod = "OK"
        Arguments = New ResultBuffer
        ceResultBuffer.AddIntegerToResult(Arguments, "pointnumber", CInt(txtStartNumber.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "closestdistance", CDec(txtClosestDistance.Text))
        ceResultBuffer.AddStringToResult(Arguments, "descriptionlayer", txtDescLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "settolayer", txtSetToLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "surface", cboSurface.Text)
        If chkAddElevation.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "1")
        Else
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "0")
        End If

        ' Builds a group shaped like ("parcellist" (("Site1" "Lot 1") ("Site1" "Lot 2"))), with
        ' one inner pair per selected item.
        Arguments.Add(New TypedValue(LispDataType.ListBegin, -1))
        Arguments.Add(New TypedValue(LispDataType.Text, "parcellist"))

        Arguments.Add(New TypedValue(LispDataType.ListBegin, -1))

        Dim currentIndex As Integer
        Dim listIndex As Integer
        Dim count As Integer = Me.lstParcels.SelectedItems.Count - 1
        For currentIndex = 0 To count 'selected items in listbox
            ' Finds the selected text's position in the list, which is also its row in
            ' SitesAndParcels.
            listIndex = Me.lstParcels.Items.IndexOf(Me.lstParcels.SelectedItems.Item(currentIndex))
            Arguments.Add(New TypedValue(LispDataType.ListBegin, -1))
            Arguments.Add(New TypedValue(LispDataType.Text, SitesAndParcels(listIndex).SiteName))
            Arguments.Add(New TypedValue(LispDataType.Text, SitesAndParcels(listIndex).ParcelName))
            Arguments.Add(New TypedValue(LispDataType.ListEnd, -1))
        Next

        Arguments.Add(New TypedValue(LispDataType.ListEnd, -1))
        Arguments.Add(New TypedValue(LispDataType.ListEnd, -1))

        Me.Hide()

     End Sub


End Class
