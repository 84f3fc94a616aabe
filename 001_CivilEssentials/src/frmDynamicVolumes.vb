' Gathers a set of Civil 3D drawing choices and hands them out as a keyed ResultBuffer: parcels or
' subsites, a finished ground surface, parcel property names for topsoil and pregrade, chosen
' parcels, and an .asc file path. On load it fills its lists from the active document's surfaces,
' each site's parcels, and the database's parcel property classifications. Args packs the current
' choices through ceResultBuffer, and its setter restores them. The setter seeds the selected
' parcel list before parcel names load, so no name lands in both lists. Option Strict Off lets
' Object values from buffers and list items be assigned straight to strings and booleans.
Option Strict Off
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcCoreApp = Autodesk.AutoCAD.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcGeo = Autodesk.AutoCAD.Geometry
Imports AcColor = Autodesk.AutoCAD.Colors
Imports AcPlot = Autodesk.AutoCAD.PlottingServices

Partial Public Class frmDynamicVolumes
    Public Sub New()
        InitializeComponent()
        ' Button1_Click_1 is attached here rather than by a Handles clause, after
        ' InitializeComponent has created cmdSelect.
        AddHandler cmdSelect.Click, AddressOf Button1_Click_1
    End Sub

    ''' <summary>
    ''' The getter and setter must use the same key strings, since the setter leaves a control
    ''' unchanged when its key is not found.
    ''' </summary>
    Public Property Args() As AcDb.ResultBuffer
        Get
            Dim NewArgument As New AcDb.ResultBuffer

            ceResultBuffer.AddBooleanToResult(NewArgument, "useparcels", rbParcels.Checked)
            ceResultBuffer.AddBooleanToResult(NewArgument, "usesubsites", rbSubsites.Checked)
            ceResultBuffer.AddStringToResult(NewArgument, "finishgroundsurface", cboFinishedGroundSurface.Text)
            ceResultBuffer.AddStringToResult(NewArgument, "topsoil", cboTopsoil.Text)
            ceResultBuffer.AddStringToResult(NewArgument, "pregrade", cboDepth.Text)
            ceResultBuffer.AddStringToResult(NewArgument, "ascfile", txtFileToProcess.Text)
            ' VB sizes arrays by upper bound, so this has Count + 1 slots and the last stays
            ' Nothing; with three selected parcels, indices 0 to 2 hold names and index 3 is
            ' Nothing.
            Dim SelectedParcelNames(lstSelected.Items.Count) As String
            If lstSelected.Items.Count > 0 Then
                For i = 0 To lstSelected.Items.Count - 1
                    SelectedParcelNames(i) = lstSelected.Items(i)
                Next
                ceResultBuffer.AddStringArrayToResult(NewArgument, "selectedparcelnames", SelectedParcelNames)
            Else
                ' With nothing selected the key is still written, as a False boolean.
                ceResultBuffer.AddBooleanToResult(NewArgument, "selectedparcelnames", False)
            End If
            Return NewArgument
        End Get
        Set(ByVal input As AcDb.ResultBuffer)
            Dim MyGroup As AcDb.ResultBuffer
            MyGroup = ceResultBuffer.GetGroup(input, "selectedparcelnames")

            If Not MyGroup Is Nothing Then
                ' Reads from index 1 up to one below the group's upper bound, skipping the first
                ' and last entries of the group array.
                For i = 1 To MyGroup.AsArray.GetUpperBound(0) - 1
                    lstSelected.Items.Add(MyGroup.AsArray(i).Value)
                Next
                ' Selected names go in first because LoadParcelNames skips any name already in
                ' lstSelected, keeping each parcel in one list only; the later call from the Load
                ' event adds nothing already present.
                LoadParcelNames()
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "topsoil")
            If Not MyGroup Is Nothing Then
                cboTopsoil.Text = MyGroup.AsArray(0).Value
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "pregrade")
            If Not MyGroup Is Nothing Then
                cboDepth.Text = MyGroup.AsArray(0).Value
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "finishgroundsurface")
            If Not MyGroup Is Nothing Then
                cboFinishedGroundSurface.Text = MyGroup.AsArray(0).Value
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "useparcels")
            If Not MyGroup Is Nothing Then
                ' Setting Checked raises the CheckedChanged handlers below, which switch group box
                ' visibility.
                rbParcels.Checked = MyGroup.AsArray(0).Value
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "usesubsites")
            If Not MyGroup Is Nothing Then
                rbSubsites.Checked = MyGroup.AsArray(0).Value
            End If

            MyGroup = ceResultBuffer.GetGroup(input, "ascfile")
            If Not MyGroup Is Nothing Then
                txtFileToProcess.Text = MyGroup.AsArray(0).Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both loaders skip names already present, so running them after Args has been set does not
    ''' duplicate restored entries.
    ''' </summary>
    Private Sub frmDynamicVolumes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadParcelNames()
        LoadSurfaceNames()
    End Sub
    Private Sub LoadSurfaceNames()
        Dim MyDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim MyDatabase As Autodesk.AECC.Interop.Land.AeccDatabase = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database
        Dim SurfaceName As String
        Dim SurfaceCount As Integer = MyDocument.Surfaces.Count
        ' An empty Surfaces collection leaves the combo box as it was.
        For SurfaceIndex = 0 To SurfaceCount - 1
            SurfaceName = MyDocument.Surfaces.Item(SurfaceIndex).Name
            If Not cboFinishedGroundSurface.Items.Contains(SurfaceName) Then
                cboFinishedGroundSurface.Items.Add(SurfaceName)
            End If
        Next
    End Sub
    Private Sub LoadParcelNames()
        Dim MyDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim MyDatabase As Autodesk.AECC.Interop.Land.AeccDatabase = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database
        Dim ParcelName As String
        Dim SiteCount As Integer = MyDocument.Sites.Count
        Dim ParcelCount As Integer
        For SiteIndex = 0 To SiteCount - 1
            ParcelCount = MyDocument.Sites.Item(SiteIndex).Parcels.Count
            For ParcelIndex = 0 To ParcelCount - 1
                ParcelName = MyDocument.Sites.Item(SiteIndex).Parcels.Item(ParcelIndex).Name
                ' Names already in either list are skipped, so a parcel name repeated across sites
                ' appears once.
                If Not lstNotSelected.Items.Contains(ParcelName) And Not lstSelected.Items.Contains(ParcelName) Then
                    lstNotSelected.Items.Add(ParcelName)
                End If

                ' GetUDPProperties reads database-wide classifications, so every parcel yields the
                ' same names; after the first parcel the Contains test adds nothing, and with no
                ' parcels both combo boxes stay empty.
                Dim myArrayList As System.Collections.ArrayList = GetUDPProperties(MyDocument.Sites.Item(SiteIndex).Parcels.Item(ParcelIndex))

                For Each MyUDP As String In myArrayList
                    If Not cboTopsoil.Items.Contains(MyUDP) Then
                        cboTopsoil.Items.Add(MyUDP)
                        ' cboDepth gets exactly what cboTopsoil gets, with the uniqueness test
                        ' made against cboTopsoil only, so both offer the same names.
                        cboDepth.Items.Add(MyUDP)
                    End If
                Next


            Next
        Next
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK and Cancel both only close the form; nothing here tells them apart.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToSelected.Click
        ' Each pass moves the first highlighted item; removing it from the source also drops it
        ' from SelectedItems, which lets the loop end. Moved items go to the end of the target
        ' list.
        While lstNotSelected.SelectedItems.Count > 0
            lstSelected.Items.Add(lstNotSelected.SelectedItems.Item(0))
            lstNotSelected.Items.Remove(lstNotSelected.SelectedItems.Item(0))
        End While
    End Sub

    Private Sub cmdRemoveFromSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromSelected.Click
        While lstSelected.SelectedItems.Count > 0
            lstNotSelected.Items.Add(lstSelected.SelectedItems.Item(0))
            lstSelected.Items.Remove(lstSelected.SelectedItems.Item(0))
        End While
    End Sub
    ''' <summary>
    ''' Runs on any change to rbSubsites, unchecking included, and sets visibility unconditionally;
    ''' when both radio buttons change together, whichever handler fires last decides which group
    ''' box shows.
    ''' </summary>
    Private Sub rbSubsites_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSubsites.CheckedChanged
        gbSubsites.Visible = True
        gbParcels.Visible = False
    End Sub

    Private Sub rbParcels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbParcels.CheckedChanged
        gbSubsites.Visible = False
        gbParcels.Visible = True
    End Sub
    ''' <summary>
    ''' Collects each property name from every parcel classification in the active database, in
    ''' order; a name used in two classifications appears twice in the list.
    ''' </summary>
    Private Function GetUDPProperties(ByVal MyParcel As Autodesk.AECC.Interop.Land.AeccParcel) As ArrayList
        Dim MyDatabase As Autodesk.AECC.Interop.Land.IAeccDatabase = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database
        Dim MyClassification As Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification
        Dim MyUDP As Autodesk.AECC.Interop.Land.AeccUserDefinedProperty
        Dim ClassCount As Integer = 0
        Dim ClassTotal As Integer = MyDatabase.ParcelUserDefinedPropertyClassifications.Count
        Dim UDPCount As Integer
        Dim UDPTotal As Integer
        Dim myArrayList As New ArrayList


        While ClassCount < ClassTotal
            MyClassification = MyDatabase.ParcelUserDefinedPropertyClassifications.Item(ClassCount)
            UDPTotal = MyClassification.UserDefinedProperties.Count
            UDPCount = 0

            Dim strClass As String = MyClassification.Name

            Do While (UDPCount < UDPTotal)

                MyUDP = MyClassification.UserDefinedProperties.Item(UDPCount)
                myArrayList.Add(MyUDP.Name)

                UDPCount = UDPCount + 1
            Loop
            ClassCount = ClassCount + 1
        End While
        Return myArrayList
    End Function

    Private Sub cmdSelectAscFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAscFile.Click
        ' DWGPREFIX is the drawing's folder with a trailing separator, and DWGNAME includes the
        ' extension, which is stripped here.
        Dim DwgPath As String = acApp.GetSystemVariable("DWGPREFIX").ToString
        Dim DwgName As String = System.IO.Path.GetFileNameWithoutExtension(acApp.GetSystemVariable("DWGNAME").ToString)

        'Set defaults for the file dialogue
        OpenFileDialog1.DefaultExt = ".asc"
        OpenFileDialog1.Filter = "Subsite Files (*.asc)|*.asc|All Files (*.*)|*.*"
        ' The dialog accepts only a file that already exists.
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.InitialDirectory = DwgPath

        'Start with a file name if one already exists, start with the drawing file name if it's a new one
        If txtFileToProcess.Text <> "" Then
            OpenFileDialog1.FileName = txtFileToProcess.Text
        Else
            ' For a drawing named Site.dwg in folder X, this proposes X\Site.asc.
            OpenFileDialog1.FileName = DwgPath & DwgName & ".asc"
        End If

        'Activate the file chooser and set the form up with what's picked
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The text box changes only when the user confirms; cancelling keeps the previous
            ' path.
            txtFileToProcess.Text = OpenFileDialog1.FileName
        End If

    End Sub
End Class
