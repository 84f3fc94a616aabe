' Lets the user pick Civil 3D parcels from the active drawing, a surface and several numeric and
' layer settings, and passes them back to the caller through a ResultBuffer. Load fills the parcel
' list and the surface list, then copies any named groups found in the incoming Arguments into the
' fields. OK validates the input, replaces Arguments with a freshly built buffer and sets
' ReturnMethod to "OK". The form only hides, so the caller reads ReturnMethod and Arguments
' afterwards. Option Compare Text makes string comparisons such as the "1" test case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.UiLand
Imports System.Runtime.InteropServices.Marshal


Public Class frmBlocksAtLotEndpoints_Parcels

    ''' <summary>
    ''' Holds the site and parcel name behind one list row. Entries are appended in the same loop as
    ''' the list items, so array index and list index always match.
    ''' </summary>
    Private Structure SitesAndParcelsType
        Dim SiteName As String
        Dim ParcelName As String
    End Structure
    Private SitesAndParcels() As SitesAndParcelsType
    ''' <summary>
    ''' Highest used index in SitesAndParcels, so it is -1 when the drawing has no parcels.
    ''' </summary>
    Private NumberSitesAndParcels As Integer

    ''' <summary>
    ''' Stays "CANCEL" unless OK passes every check.
    ''' </summary>
    Public ReturnMethod As String
    ''' <summary>
    ''' Read as input by Load and replaced as output by OK.
    ''' </summary>
    Public Arguments As ResultBuffer

    Private Sub frmBlocksAtLotEndpoints_Parcels_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Populate listbox with sites and parcels, populate combobox with surfaces, assign values of passed arguments to form
        ReturnMethod = "CANCEL"

        Dim doc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim site As Autodesk.AECC.Interop.Land.AeccSite
        Dim parcel As Autodesk.AECC.Interop.Land.AeccParcel
        Dim strparcel As String

        'Populate Surface Combobox
        Dim Surface As Autodesk.AECC.Interop.Land.AeccSurface

        For Each Surface In doc.Surfaces
            cboSurface.Items.Add(Surface.Name)
        Next

        'Populate listbox with sites and parcels
        NumberSitesAndParcels = -1

        For Each site In doc.Sites
            For Each parcel In site.Parcels
                ' Pads the site name to 25 columns so parcel names line up, e.g. site "Lots" gets
                ' 21 spaces. Math.Max keeps names of 25 or more characters from giving Space a
                ' negative count.
                strparcel = Space(Math.Max(0, 25 - (site.Name.Length)))
                lstParcels.Items.Add(site.Name & strparcel & parcel.Name)
                NumberSitesAndParcels = NumberSitesAndParcels + 1
                ' Grows the array by one element per parcel, keeping earlier entries.
                ReDim Preserve SitesAndParcels(NumberSitesAndParcels)
                SitesAndParcels(NumberSitesAndParcels).ParcelName = parcel.Name
                SitesAndParcels(NumberSitesAndParcels).SiteName = site.Name
            Next
        Next

        'Assign values of passed arguments to form
        If IsNothing(Arguments) = False Then
            Dim rb As ResultBuffer
            rb = ceResultBuffer.GetGroup(Arguments, "pointnumber")
            ' Only groups that are present overwrite the designer defaults, and each uses just its
            ' first value.
            If IsNothing(rb) = False Then txtStartNumber.Text = rb.AsArray(0).Value.ToString
            rb = ceResultBuffer.GetGroup(Arguments, "closestdistance")
            If IsNothing(rb) = False Then txtClosestDistance.Text = rb.AsArray(0).Value.ToString
            rb = ceResultBuffer.GetGroup(Arguments, "descriptionlayer")
            If IsNothing(rb) = False Then txtDescLayer.Text = rb.AsArray(0).Value.ToString
            rb = ceResultBuffer.GetGroup(Arguments, "addelevation")
            If IsNothing(rb) = False Then
                ' Any value other than "1" clears the box.
                If rb.AsArray(0).Value = "1" Then
                    chkAddElevation.Checked = True
                Else
                    chkAddElevation.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "settolayer")
            If IsNothing(rb) = False Then txtSetToLayer.Text = rb.AsArray(0).Value.ToString

        End If

    End Sub

    Private Sub cmdSelectAll_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Dim intCounter As Integer
        ' Selects every row when checked and clears every selection when unchecked.
        For intCounter = 0 To lstParcels.Items.Count - 1
            lstParcels.SetSelected(intCounter, chkSelectAll.Checked)
        Next

    End Sub

    Private Sub cmCancel_Click(sender As Object, e As EventArgs) Handles cmCancel.Click
        ReturnMethod = "CANCEL"
        ' Hiding rather than closing keeps the fields and properties readable by the caller.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        'Make sure parcel lists has at least one value selected and a surface was chosen
        If lstParcels.SelectedItems.Count < 1 Then
            MsgBox("Please select one or more parcels to process")
            Exit Sub
        End If

        If IsNumeric(txtStartNumber.Text) = False Then
            MsgBox("Starting Number must be numeric")
            Exit Sub
        End If

        If IsNumeric(txtClosestDistance.Text) = False Then
            MsgBox("Closest Distance must be numeric")
            Exit Sub
        End If

        If cboSurface.Text = "" Then
            MsgBox("Please select a surface")
            Exit Sub
        End If

        ReturnMethod = "OK"

        ' The old buffer is discarded. The surface is written here, although Load never reads it
        ' back.
        Arguments = New ResultBuffer()
        ceResultBuffer.AddIntegerToResult(Arguments, "pointnumber", txtStartNumber.Text)
        ceResultBuffer.AddDecimalToResult(Arguments, "closestdistance", txtClosestDistance.Text)
        ceResultBuffer.AddStringToResult(Arguments, "descriptionlayer", txtDescLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "settolayer", txtSetToLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "surface", cboSurface.Text)
        If chkAddElevation.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "1")
        Else
            ceResultBuffer.AddStringToResult(Arguments, "addelevation", "0")
        End If


        ' Appends a nested group: list start, key "parcellist", then an inner list holding one
        ' (site, parcel) pair per selected row, then two list ends. Two selected rows give the key
        ' followed by two pairs.
        Arguments.Add(New TypedValue(DxfCode.ExtendedDataListStart, -1))
        Arguments.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "parcellist"))
        'Add selected sites and parcels
        Arguments.Add(New TypedValue(DxfCode.ExtendedDataListStart, -1)) 'start of parcels list
        Dim intCounter As Integer
        Dim intIndex As Integer
        For intCounter = 0 To lstParcels.SelectedItems.Count - 1
            ' Maps the selected text back to its row. Identical texts resolve to the first
            ' matching row, which holds the same names.
            intIndex = lstParcels.Items.IndexOf(lstParcels.SelectedItems(intCounter))
            Arguments.Add(New TypedValue(DxfCode.ExtendedDataListStart, -1)) 'start of site
            Arguments.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SitesAndParcels(intIndex).SiteName))
            Arguments.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SitesAndParcels(intIndex).ParcelName))
            ' Closes the site and parcel pair.
            Arguments.Add(New TypedValue(DxfCode.ExtendedDataListEnd, -1)) 'end of parcel
        Next
        Arguments.Add(New TypedValue(DxfCode.ExtendedDataListEnd, -1)) 'end of parcels list
        Arguments.Add(New TypedValue(DxfCode.ExtendedDataListEnd, -1)) 'end of argument

        ' Arguments and ReturnMethod are left set for the caller to read after the form hides.
        Me.Hide()

    End Sub
End Class
