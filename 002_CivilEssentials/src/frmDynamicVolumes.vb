' Lets the user pick the inputs for a volume run and round-trips them as a keyed ResultBuffer. The
' Args getter packs the controls into named entries, and its setter restores them from a buffer
' built the same way. Load fills the surface combo, the parcel lists and the topsoil and depth
' combos from the active Civil document through the COM API. The button handlers then move parcel
' names between the unselected and selected lists, either from list picks or by picking parcels in
' the drawing, and choose the .asc file. Names that are already listed are skipped, so the fill
' routines can run again without adding duplicates.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports AECC = Autodesk.AECC.Interop.Land
Imports AUI = Autodesk.AECC.Interop.UiLand

Public Class frmDynamicVolumes

    ''' <summary>
    ''' Each setting is stored under its own key so the setter can find it with GetGroup whatever
    ''' the order. The getter reads only control state and does not touch the drawing.
    ''' </summary>
    Property Args() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Get
            Dim MyRB As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer()
            ceResultBuffer.AddBooleanToResult(MyRB, "useparcels", rbParcels.Checked)
            ceResultBuffer.AddBooleanToResult(MyRB, "usesubsites", rbSubsites.Checked)
            ceResultBuffer.AddStringToResult(MyRB, "finishgroundsurface", cboFinishedGroundSurface.Text)
            ceResultBuffer.AddStringToResult(MyRB, "topsoil", cboTopsoil.Text)
            ceResultBuffer.AddStringToResult(MyRB, "pregrade", cboDepth.Text)
            ceResultBuffer.AddStringToResult(MyRB, "ascfile", txtFileToProcess.Text)

            ' A VB array bound is an upper index, so this holds Count plus one slots, and only
            ' indices 0 to Count-1 are filled.
            Dim PartNames(lstSelected.Items.Count) As String
            If lstSelected.Items.Count > 0 Then
                For i = 0 To lstSelected.Items.Count - 1
                    PartNames(i) = CStr(lstSelected.Items.Item(i))
                Next
                ceResultBuffer.AddStringArrayToResult(MyRB, "selectedparcelnames", PartNames)
            Else
                ' With no parcels chosen, the key is still written, holding False in place of a
                ' name list.
                ceResultBuffer.AddBooleanToResult(MyRB, "selectedparcelnames", False)
            End If
            Return MyRB
        End Get

        Set(ByVal value As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            Dim Group As ResultBuffer = ceResultBuffer.GetGroup(value, "selectedparcelnames")
            'Selected parcels
            If Not (Group Is Nothing) Then
                ' The names are read from index 1 up to one below the group's upper bound, so the
                ' first and last entries of the group are not added.
                For i = 1 To Group.AsArray.GetUpperBound(0) - 1
                    lstSelected.Items.Add(Group.AsArray(i).Value())
                Next
                ' The selected list is filled before the parcel names are loaded, so names already
                ' chosen are kept out of the unselected list.
                LoadParcelNames()
            End If

            Group = ceResultBuffer.GetGroup(value, "topsoil")
            If Not (Group Is Nothing) Then cboTopsoil.Text = CStr(Group.AsArray(0).Value())

            Group = ceResultBuffer.GetGroup(value, "pregrade")
            If Not (Group Is Nothing) Then cboDepth.Text = CStr(Group.AsArray(0).Value())

            Group = ceResultBuffer.GetGroup(value, "finishgroundsurface")
            If Not (Group Is Nothing) Then cboFinishedGroundSurface.Text = CStr(Group.AsArray(0).Value())

            Group = ceResultBuffer.GetGroup(value, "useparcels")
            ' Setting Checked raises the CheckedChanged handlers, which switch the visible group
            ' box as a side effect.
            If Not (Group Is Nothing) Then rbParcels.Checked = CBool(Group.AsArray(0).Value())

            Group = ceResultBuffer.GetGroup(value, "usesubsites")
            If Not (Group Is Nothing) Then rbSubsites.Checked = CBool(Group.AsArray(0).Value())

            Group = ceResultBuffer.GetGroup(value, "ascfile")
            If Not (Group Is Nothing) Then txtFileToProcess.Text = CStr(Group.AsArray(0).Value())
        End Set
    End Property


    Private Sub frmDynamicVolumes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both loaders skip names already listed, so running them after the setter has filled
        ' lstSelected adds no duplicates.
        LoadParcelNames()
        LoadSurfaceNames()
    End Sub

    Private Sub LoadSurfaceNames()
        Dim ThisDoc As AUI.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim ThisDb As AECC.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim str As String
        ' Walks the surfaces of the active document through the COM collection, adding each name
        ' not yet in the combo.
        For i = 0 To ThisDoc.Surfaces.Count - 1
            str = ThisDoc.Surfaces.Item(i).Name
            If Not cboFinishedGroundSurface.Items.Contains(str) Then
                cboFinishedGroundSurface.Items.Add(str)
            End If
        Next
    End Sub

    Private Sub LoadParcelNames()
        Dim ThisDoc As AUI.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim ThisDb As AECC.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim str As String
        Dim udpNames As ArrayList = Nothing
        ' Visits every parcel of every site. If the drawing has no parcels, the inner loop never
        ' runs and the topsoil and depth combos stay empty.
        For i = 0 To ThisDoc.Sites.Count - 1
            For j = 0 To ThisDoc.Sites.Item(i).Parcels.Count - 1
                str = ThisDoc.Sites(i).Parcels(j).Name
                If Not lstNotSelected.Items.Contains(str) And Not lstSelected.Items.Contains(str) Then
                    lstNotSelected.Items.Add(str)
                End If
                ' The names are the same for every parcel, so they are read at the first one.
                If udpNames Is Nothing Then
                    udpNames = GetUDPProperties()
                    For Each col As String In udpNames
                        If Not cboTopsoil.Items.Contains(col) Then
                            cboTopsoil.Items.Add(col)
                            ' Only cboTopsoil is checked for the name, so cboDepth gets each name
                            ' whenever cboTopsoil does and the two lists stay in step.
                            cboDepth.Items.Add(col)
                        End If
                    Next
                End If
            Next
        Next
    End Sub


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdAddToSelected.Click
        ' Each pass moves the first highlighted item. It is added before removal because once
        ' removed it also leaves SelectedItems. The loop ends when nothing is highlighted.
        While lstNotSelected.SelectedItems.Count > 0
            lstSelected.Items.Add(lstNotSelected.SelectedItems(0))
            lstNotSelected.Items.Remove(lstNotSelected.SelectedItems(0))
        End While
    End Sub


    Private Sub cmdRemoveFromSelected_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromSelected.Click
        While lstSelected.SelectedItems.Count > 0
            lstNotSelected.Items.Add(lstSelected.SelectedItems(0))
            lstSelected.Items.Remove(lstSelected.SelectedItems(0))
        End While
    End Sub

    ''' <summary>
    ''' CheckedChanged fires when the button becomes checked or unchecked, not only on checking.
    ''' </summary>
    Private Sub rbSubsites_CheckedChanged(sender As Object, e As EventArgs) Handles rbSubsites.CheckedChanged
        gbSubsites.Visible = True
        gbParcels.Visible = False
    End Sub

    Private Sub rbParcels_CheckedChanged(sender As Object, e As EventArgs) Handles rbParcels.CheckedChanged
        gbSubsites.Visible = False
        gbParcels.Visible = True
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles cmdSelect.Click
        Dim thePrompt As PromptSelectionResult
        Dim SelSet As SelectionSet
        Dim selectedobject As SelectedObject
        Dim PartName As String
        Dim curObjId As ObjectId
        Dim Part As Parcel

        Dim TypeValues(0) As TypedValue
        ' A DXF start code of "AECC_PARCEL" limits the drawing selection to parcel entities.
        TypeValues.SetValue(New TypedValue(DxfCode.Start, "AECC_PARCEL"), 0)
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim filter As New SelectionFilter(TypeValues)

        ' Ask the user to select one or more parcels
        thePrompt = ed.GetSelection(filter)
        ' If the user chose parcels, add them to the selected list
        If thePrompt.Status = PromptStatus.OK Then
            SelSet = thePrompt.Value

            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            ' Start a transaction

            Dim tr As Transaction = db.TransactionManager.StartTransaction()

            ' GetObject needs an open transaction. The parcels are only read, and the transaction
            ' is committed once every name is gathered.
            Using tr
                For Each selectedobject In SelSet
                    curObjId = selectedobject.ObjectId
                    Part = TryCast(curObjId.GetObject(OpenMode.ForRead), Parcel)
                    PartName = Part.Name()
                    ' A parcel already in the selected list is skipped. Otherwise its name moves
                    ' out of the unselected list if it is there.
                    If Not lstSelected.Items.Contains(PartName) Then
                        lstSelected.Items.Add(PartName)
                        lstNotSelected.Items.Remove(PartName)
                    End If
                Next
                tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns the names of the parcel user-defined properties, classification by classification,
    ''' in collection order. For example, classifications holding 3 and 2 properties give 5 names. A
    ''' name shared by two classifications appears twice here, and LoadParcelNames drops the repeat.
    ''' </summary>
    Private Function GetUDPProperties() As ArrayList

        Dim idatabase As AECC.IAeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim ps As AECC.AeccUserDefinedProperty
        Dim pc As AECC.AeccUserDefinedPropertyClassification

        Dim j As Integer = 0
        Dim i As Integer = idatabase.ParcelUserDefinedPropertyClassifications.Count()
        Dim x As Integer
        Dim n As Integer
        Dim pList As New ArrayList
        Dim thisare As Object

        While j < i
            pc = idatabase.ParcelUserDefinedPropertyClassifications.Item(j)
            n = pc.UserDefinedProperties.Count
            x = 0
            thisare = pc.Name
            While x < n
                ps = pc.UserDefinedProperties.Item(x)
                ' Names come from every classification, whatever the parcel, so LoadParcelNames
                ' reads them once.
                pList.Add(ps.Name)
                x = x + 1
            End While
            j = j + 1
        End While

        Return pList

    End Function

    Private Sub cmdSelectAscFile_Click(sender As Object, e As EventArgs) Handles cmdSelectAscFile.Click
        ' DWGPREFIX is the drawing's folder with a trailing separator, so the default file name
        ' can be built by plain concatenation.
        Dim Path = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString
        Dim FileName = System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString)

        OpenFileDialog1.DefaultExt = ".asc"
        OpenFileDialog1.Filter = "Subsite Files (*.asc)|*.asc|All Files (*.*)|*.*"
        ' Rejects names of files that do not exist, so the text box only ever receives an existing
        ' path from this dialog.
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.InitialDirectory = Path

        If txtFileToProcess.Text <> "" Then
            OpenFileDialog1.FileName = txtFileToProcess.Text
        Else
            ' With no file chosen yet, the dialog suggests a file named after the drawing in its
            ' folder. For Site.dwg this gives the prefix followed by Site.asc.
            OpenFileDialog1.FileName = Path & FileName & ".asc"
        End If

        ' If the dialog is cancelled, the earlier path in the text box is kept.
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            txtFileToProcess.Text = OpenFileDialog1.FileName

        End If

    End Sub
End Class
