Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Public Class frmVolumeBySlice
    Public qGL_RetVal As New ResultBuffer  'result buffer to take back in the 2 variables below
    Public qGL_Data As TypedValue()        'load the data to be used for default values on the form
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        'Show help file
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            Dim helpLoc = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile _
            ("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpLoc, "")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel leaves qGL_RetVal holding only the single 5019 entry added in Load. OK replaces
        ' it with the full list.
        Me.Close()
    End Sub

    Private Sub frmVolumeBySlice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '1) initialize the controls
        '1.a) for the surfaces dropdown menu
        Dim SurfCollection As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        Dim SurfNames(SurfCollection.Count - 1) As String
        Dim i As Integer
        For i = 0 To SurfCollection.Count - 1
            SurfNames(i) = SurfCollection.Item(i).Name
        Next i
        ' Sorting one array and adding it to both combos keeps their item lists identical, so an
        ' index from one combo is valid in the other.
        Array.Sort(SurfNames)
        Me.cboFirstSurface.Items.AddRange(SurfNames)
        Me.cboSecondSurface.Items.AddRange(SurfNames)

        '2) Clear the result buffer
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(5019))  'signifies that the dialog was successful - leave it off if cancel

        'Fills in the dialogs with the default values and loads the data from
        'a previously run instance of the program, if available (in XData form)

        'Establish the data storage arraylist
        Dim qGL_ArrayList As ArrayList
        'ArrayList: retrieves the data from the dialog if there is any that was left behind in the drawing
        'that pertains to the command that is currently running

        'set default value for TypedValues
        qGL_ArrayList = New ArrayList
        qGL_ArrayList.Clear()

        'pre-select surfaces
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboFirstSurface")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                ' FindString is a case-insensitive prefix match and returns -1 when nothing
                ' matches, which leaves the combo unselected. Setting a real index fires
                ' SelectedIndexChanged, which overwrites txtFrom or txtTo from the surface's
                ' bounding box.
                cboFirstSurface.SelectedIndex = cboFirstSurface.FindString(qGL_ArrayList(0))
            End If
        End If
        qGL_ArrayList.Clear()
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboSecondSurface")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                ' Both combos hold the same sorted names, so the index found in the first combo
                ' selects the same name in the second.
                cboSecondSurface.SelectedIndex = cboFirstSurface.FindString(qGL_ArrayList(0))
            End If
        End If
        'pre-set elevations
        qGL_ArrayList.Clear()
        ' The elevations are restored after the surfaces, so that saved values override those set
        ' by the selection handlers.
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtFrom")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                ' NumericUpDown throws if the saved value lies outside its ±1,000,000 range.
                txtFrom.Value = qGL_ArrayList(0)
            End If
        End If

        qGL_ArrayList.Clear()
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTo")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                txtTo.Value = qGL_ArrayList(0)
            End If
        End If

        qGL_ArrayList.Clear()
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtIncrement")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                txtIncrement.Value = qGL_ArrayList(0)
            End If
        End If

        qGL_ArrayList.Clear()
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtGridSpacing")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                txtGridSpacing.Value = qGL_ArrayList(0)
            End If
        End If

        qGL_ArrayList.Clear()
        qGL_ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReportFile")
        If qGL_ArrayList.Count > 0 Then
            If Not qGL_ArrayList(0) Is Nothing Then
                Me.txtReportFile.Text = qGL_ArrayList(0)
            End If
        End If

        ' The default applies only when no report file was restored.
        If Me.txtReportFile.Text = "" Then
            ' DWGPREFIX ends with a path separator, so the default report is written in the
            ' drawing's folder.
            Me.txtReportFile.Text = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString + "slice-volumes.csv"
        End If

        qGL_ArrayList.Clear()
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim fN, fE As String
        fN = Me.txtReportFile.Text
        fE = IO.Path.GetExtension(fN)
        ' When the box is empty, fE is empty too, so this becomes the drawing name with no
        ' extension.
        If fN = "" Then fN = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString + IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) + fE
        fE = IO.Path.GetExtension(fN)
        Dim SFD As New SaveFileDialog
        SFD.InitialDirectory = fN
        SFD.FileName = fN
        SFD.Title = "Report File"
        SFD.Filter = fE + "  file|*" + fE
        If SFD.ShowDialog() = DialogResult.OK Then
            Me.txtReportFile.Text = SFD.FileName
        End If
        SFD.Dispose()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        'sets the values and adds them to the resultbuffer to hand back to the calculation
        qGL_RetVal.Dispose()

        ' Each setting is written as a 5016…5017 group holding the control name, then its value.
        ' The names are the keys that Load looks up in qGL_Data.
        qGL_RetVal.Add(New TypedValue(5016, -1))   'begin the tMHList

        'pick up the first surface
        If Not Me.cboFirstSurface.SelectedItem Is Nothing Then
            qGL_RetVal.Add(New TypedValue(5016, -1))
            qGL_RetVal.Add(New TypedValue(5005, "cboFirstSurface"))
            qGL_RetVal.Add(New TypedValue(5005, Me.cboFirstSurface.Items(Me.cboFirstSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(5017, -1))
        End If

        'pick up the 2nd surface
        If Not Me.cboSecondSurface.SelectedItem Is Nothing Then
            qGL_RetVal.Add(New TypedValue(5016, -1))
            qGL_RetVal.Add(New TypedValue(5005, "cboSecondSurface"))
            ' The index from the second combo is valid in the first because both lists are
            ' identical.
            qGL_RetVal.Add(New TypedValue(5005, Me.cboFirstSurface.Items(Me.cboSecondSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(5017, -1))
        End If

        'input from the txtFrom Control
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtFrom"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(Me.txtFrom.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))


        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtTo"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(Me.txtTo.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtIncrement"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(Me.txtIncrement.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtGridSpacing"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(Me.txtGridSpacing.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtReportFile"))
        qGL_RetVal.Add(New TypedValue(5005, Me.txtReportFile.Text))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        ' This closes the outer group opened before the settings, so every 5016 has a matching
        ' 5017.
        qGL_RetVal.Add(New TypedValue(5017, -1)) 'end the tMHList
        Me.Close()
    End Sub

    Private Sub cboFirstSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFirstSurface.SelectedIndexChanged
        'get surface object and assign bounding box
        Dim strName As String = Me.cboFirstSurface.SelectedItem.ToString
        Dim Surf As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(strName)
        Dim dblLow(2) As Double
        Dim dblHigh(2) As Double
        ' Index 2 of each array is the Z value, so dblLow(2) and dblHigh(2) are the lowest and
        ' highest elevations. A value beyond ±1,000,000 would throw when it is assigned to the
        ' control.
        Surf.GetBoundingBox(dblLow, dblHigh)

        'the first surface box contains the low elevation (to start from)
        Me.txtFrom.Value = dblLow(2)
    End Sub

    Private Sub cboSecondSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSecondSurface.SelectedIndexChanged
        'get surface object and assign bounding box
        Dim strName As String = Me.cboSecondSurface.SelectedItem.ToString
        Dim Surf As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(strName)
        Dim dblLow(2) As Double
        Dim dblHigh(2) As Double
        Surf.GetBoundingBox(dblLow, dblHigh)

        'the second surface box contains the high elevation (to end with)
        Me.txtTo.Value = dblHigh(2)
    End Sub

End Class
