' Collects settings for a volume run and moves them to and from a ResultBuffer through Args:
' parcel or subsite mode, a finished-ground surface name, two parcel property names, an .asc file
' path and a chosen set of parcel names. On load, it fills the surface list, the parcel lists and
' the property lists from the active Civil 3D document through the COM interop. Option Compare
' Text makes the = and <> string tests in this file ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.Civil.DataShortcuts
Imports System.IO

Partial Public Class frmDynamicVolumes

    Public Sub New()
        InitializeComponent()
        AddHandler cmdSelect.Click, AddressOf Button1_Click_1
    End Sub

    ''' <summary>
    ''' The getter builds a new buffer from the controls on every read. The setter only changes
    ''' controls whose key is found, so any missing key leaves that control as it was.
    ''' </summary>
    Public Property Args As ResultBuffer
        Get
            Dim ResBuf As New ResultBuffer
            Call ceResultBuffer.AddBooleanToResult(ResBuf, "useparcels", rbParcels.Checked)
            Call ceResultBuffer.AddBooleanToResult(ResBuf, "usesubsites", rbSubsites.Checked)

            Call ceResultBuffer.AddStringToResult(ResBuf, "finishgroundsurface", cboFinishedGroundSurface.Text)

            Call ceResultBuffer.AddStringToResult(ResBuf, "topsoil", cboTopsoil.Text)
            Call ceResultBuffer.AddStringToResult(ResBuf, "pregrade", cboDepth.Text)

            Call ceResultBuffer.AddStringToResult(ResBuf, "ascfile", txtFileToProcess.Text)

            ' The upper bound is the item count, so the array has one more slot than there are
            ' names. With three selected parcels, indices 0 to 2 hold names and index 3 stays
            ' Nothing.
            Dim lstParcels(0 To lstSelected.Items.Count) As String
            Dim i As Integer
            If lstSelected.Items.Count > 0 Then
                For i = 0 To lstSelected.Items.Count - 1
                    lstParcels(i) = lstSelected.Items(i)
                Next

                Call ceResultBuffer.AddStringArrayToResult(ResBuf, "selectedparcelnames", lstParcels)

            Else
                Call ceResultBuffer.AddBooleanToResult(ResBuf, "selectedparcelnames", False) 'Boolean to empty list.

            End If

            Return ResBuf
        End Get
        Set(value As ResultBuffer)
            Dim Grp As ResultBuffer
            ' A key missing from the buffer gives Nothing, and each block below checks for that
            ' before reading element 0.
            Grp = ceResultBuffer.GetGroup(value, "selectedparcelnames")
            Dim i As Integer

            If Not Grp Is Nothing Then
                ' Reads only the entries between the first and last elements of the group array. A
                ' group with upper bound 4 yields elements 1 to 3.
                For i = 1 To Grp.AsArray.GetUpperBound(0) - 1
                    lstSelected.Items.Add(Grp.AsArray(i).Value)
                Next

                ' Runs after lstSelected is filled, so the Contains test in LoadParcelNames keeps
                ' already selected names out of lstNotSelected.
                Call Me.LoadParcelNames()

            End If

            Grp = ceResultBuffer.GetGroup(value, "topsoil")
            If Not Grp Is Nothing Then cboTopsoil.Text = Grp.AsArray(0).Value

            Grp = ceResultBuffer.GetGroup(value, "pregrade")
            If Not Grp Is Nothing Then cboDepth.Text = Grp.AsArray(0).Value

            Grp = ceResultBuffer.GetGroup(value, "finishgroundsurface")
            If Not Grp Is Nothing Then cboFinishedGroundSurface.Text = Grp.AsArray(0).Value

            Grp = ceResultBuffer.GetGroup(value, "useparcels")
            ' Setting Checked raises the CheckedChanged handlers, which change which group box is
            ' visible.
            If Not Grp Is Nothing Then rbParcels.Checked = Grp.AsArray(0).Value

            Grp = ceResultBuffer.GetGroup(value, "usesubsites")
            If Not Grp Is Nothing Then rbSubsites.Checked = Grp.AsArray(0).Value

            Grp = ceResultBuffer.GetGroup(value, "ascfile")
            If Not Grp Is Nothing Then txtFileToProcess.Text = Grp.AsArray(0).Value

        End Set

    End Property


    Private Sub frmDynamicVolumes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call LoadParcelNames()
        Call LoadSurfaceNames()


    End Sub

    ''' <summary>
    ''' Adds each surface name to the combo once, even if it appears more than once or the method
    ''' runs again.
    ''' </summary>
    Private Sub LoadSurfaceNames()

        Dim acadDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        Dim acadDb As AeccDatabase
        Dim SurfName As String

        acadDoc = ceApp.AeccCOMApp.ActiveDocument
        acadDb = ceApp.AeccCOMApp.ActiveDocument.Database

        For i = 0 To acadDoc.Surfaces.Count - 1
            SurfName = acadDoc.Surfaces(i).Name
            If Not cboFinishedGroundSurface.Items.Contains(SurfName) Then cboFinishedGroundSurface.Items.Add(SurfName)
        Next

    End Sub
    ''' <summary>
    ''' Walks every parcel of every site. A parcel name goes to lstNotSelected only if neither list
    ''' holds it yet.
    ''' </summary>
    Private Sub LoadParcelNames()

        Dim acadDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        Dim acadDb As AeccDatabase
        Dim ParcelName As String

        acadDoc = ceApp.AeccCOMApp.ActiveDocument
        acadDb = ceApp.AeccCOMApp.ActiveDocument.Database

        For i = 0 To acadDoc.Sites.Count - 1
            For j = 0 To acadDoc.Sites.Item(i).Parcels.Count - 1
                ParcelName = acadDoc.Sites.Item(i).Parcels.Item(j).Name
                If Not (lstNotSelected.Items.Contains(ParcelName) Or lstSelected.Items.Contains(ParcelName)) Then lstNotSelected.Items.Add(ParcelName)

                Dim myUDPlist As ArrayList
                myUDPlist = GetUDPProperties(acadDoc.Sites.Item(i).Parcels.Item(j))
                For Each udpname As String In myUDPlist
                    ' cboDepth only gets a name when cboTopsoil lacks it, so the two combos keep
                    ' the same list in the same order.
                    If Not cboTopsoil.Items.Contains(udpname) Then
                        cboTopsoil.Items.Add(udpname)
                        Me.cboDepth.Items.Add(udpname)
                    End If
                Next

            Next
        Next


    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only closes the form and checks none of the fields.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdAddToSelected.Click
        ' Always takes SelectedItems(0), because each removal shrinks the selection. The loop ends
        ' when nothing is left selected.
        Do While lstNotSelected.SelectedItems.Count > 0
            lstSelected.Items.Add(lstNotSelected.SelectedItems(0))
            lstNotSelected.Items.Remove(lstNotSelected.SelectedItems(0))
        Loop


    End Sub

    Private Sub cmdRemoveFromSelected_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromSelected.Click
        Do While lstSelected.SelectedItems.Count > 0
            lstNotSelected.Items.Add(lstSelected.SelectedItems(0))
            lstSelected.Items.Remove(lstSelected.SelectedItems(0))
        Loop

    End Sub

    ''' <summary>
    ''' Runs on every change of this button, whether it becomes checked or unchecked, and does not
    ''' test Checked.
    ''' </summary>
    Private Sub rbSubsites_CheckedChanged(sender As Object, e As EventArgs) Handles rbSubsites.CheckedChanged
        Me.gbSubsites.Visible = True
        Me.gbParcels.Visible = False
    End Sub

    Private Sub rbParcels_CheckedChanged(sender As Object, e As EventArgs) Handles rbParcels.CheckedChanged
        Me.gbSubsites.Visible = False
        Me.gbParcels.Visible = True
    End Sub

    ''' <summary>
    ''' MyParcel is never read. The names come from the database-wide parcel property
    ''' classifications, so every parcel gets the same list, ordered by classification and then by
    ''' property. A name used in two classifications appears twice.
    ''' </summary>
    Private Function GetUDPProperties(MyParcel As Autodesk.AECC.Interop.Land.AeccParcel) As ArrayList
        Dim acadDb3 As Autodesk.AECC.Interop.Land.IAeccDatabase
        Dim udpClassification1 As Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification
        Dim udp As Autodesk.AECC.Interop.Land.AeccUserDefinedProperty
        acadDb3 = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim ax As Integer
        Dim ay As Integer
        Dim az As Integer
        Dim arudpClassifications As Integer
        ay = 0
        arudpClassifications = acadDb3.ParcelUserDefinedPropertyClassifications.Count
        Dim Myarray As ArrayList = New ArrayList()
        Do While (ay < arudpClassifications)
            udpClassification1 = acadDb3.ParcelUserDefinedPropertyClassifications.Item(ay)
            az = udpClassification1.UserDefinedProperties.Count
            ax = 0
            Dim udpClassificationName1 As String = udpClassification1.Name
            Do While (ax < az)
                udp = udpClassification1.UserDefinedProperties.Item(ax)
                Myarray.Add(udp.Name)
                ax = (ax + 1)
            Loop
            ay = (ay + 1)
        Loop
        GetUDPProperties = Myarray
    End Function

    Private Sub cmdSelectAscFile_Click(sender As Object, e As EventArgs) Handles cmdSelectAscFile.Click
        ' DWGPREFIX gives the drawing's folder and DWGNAME gives its file name. They build the
        ' default choice, so jobs\site.dwg suggests jobs\site.asc.
        Dim fso As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString()
        Dim fp As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()
        Dim FullAcadPathName As Object = Path.GetFileNameWithoutExtension(fp)

        OpenFileDialog1.DefaultExt = ".asc"
        OpenFileDialog1.Filter = "Subsite Files (*.asc)|*.asc|All Files (*.*)|*.*"
        ' Only a file that already exists can be accepted.
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.InitialDirectory = fso
        ' An existing path in the text box is offered first, so reopening the dialog starts from
        ' the last choice.
        If txtFileToProcess.Text <> "" Then
            OpenFileDialog1.FileName = txtFileToProcess.Text
        Else
            OpenFileDialog1.FileName = fso & FullAcadPathName & ".asc"
        End If

        ' Cancelling leaves the text box unchanged.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtFileToProcess.Text = OpenFileDialog1.FileName
        End If
    End Sub

End Class
