' Builds a new Civil 3D TIN surface from an existing one by shifting its elevations inside chosen
' parcels by a depth set for each parcel. The user keeps a list of "name | depth" rows, which is
' loaded from and saved to a plain-text template, and picks a sampling mode. cmdOK_Click gathers
' x, y, z triples from the source surface and adds to each z the depth of the first listed parcel
' whose boundary contains it, or of an optional overall parcel, then hands the points to the new
' surface either as a point file or as COGO points in a point group. It then insets each parcel
' boundary, drapes it at the adjusted elevations as 3D polylines, adds those as breaklines and
' rebuilds the surface. The form-level gDocument, Sfs, gSite and Pcs are set at load and
' reassigned whenever a site is chosen, and list rows resolve only against whatever Pcs holds at
' that moment, while Option Compare Text makes string comparisons with =, < and > ignore case.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices ' Database ...
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop.Common

Public Class frmSurface
    Private TPFileName As String  ' File Results

    Public Const DDebugLocal = True

    Public AeccApp As Autodesk.AECC.Interop.UiLand.AeccApplication               ' lets initialize the Civil 3D Application object
    Public gDocument As Autodesk.AECC.Interop.UiLand.AeccDocument                ' The Civil3D Document
    Public gSite As AeccSite
    Public Alns As AeccAlignments                   ' The existing alignments on this site
    Public Aln As AeccAlignment                     ' The alignment we are currently working with
    Public rnAln As AeccAlignment                   ' The Roadnet Alignment
    ''' <summary>
    ''' Surfaces collection of the active drawing. cmdOK_Click looks up both the source and the
    ''' output surface by name here, and it treats an exception from Item as the name not being
    ''' present.
    ''' </summary>
    Public Sfs As AeccSurfaces
    ''' <summary>
    ''' Joined to the drawing's folder at load to give the template path that is read at startup. A
    ''' different file replaces it only through Open or Save As.
    ''' </summary>
    Public Const DefaultParcelName = "ManyArea.srf"        ' The name of the parcel border
    ''' <summary>
    ''' Parcels of whichever site was set last, by load, by a site selection or by cmdOK_Click.
    ''' GetParcelItem searches only this collection.
    ''' </summary>
    Public Pcs As AeccParcels
    ''' <summary>
    ''' Tolerance that CheckParcelOverlap applies to the corner distances, the area difference and
    ''' the perimeter difference alike.
    ''' </summary>
    Public Const mindelta = 0.000001

    ''' <summary>
    ''' Path of the parcel/depth template. It is rewritten from the list on every OK run, so edits
    ''' made in the form persist to whichever file was last opened, saved as, or loaded by default.
    ''' </summary>
    Public ParcelSurfFileName As String
    ''' <summary>
    ''' Upper bound of the sampled point array. cmdOK_Click, WritePointsToFile and GetAllParcelInfos
    ''' all use it as the progress maximum.
    ''' </summary>
    Private maxlngcnt As Long

#Region "Main Form Code"

    ''' <summary>
    ''' Picking an overall site refills the overall parcel combo. LoadParcelBySiteName also points
    ''' gSite and Pcs at that site; cmdOK_Click undoes this by resetting both from cboSite before it
    ''' resolves the list rows.
    ''' </summary>
    Private Sub cboOverallSite_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboOverallSite.SelectedIndexChanged
        Dim SiteName As String = cboOverallSite.Text()
        LoadParcelBySiteName(cboOverallParcel, SiteName)
    End Sub

    Private Sub cboSite_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSite.SelectedIndexChanged
        ' The first parcel is preselected so Append has a selection to use. A site with no parcels
        ' leaves nothing selected, and Append then reports the missing choice.
        cboParcel.Items.Clear()
        Dim SiteName As String = cboSite.Text()
        LoadParcelBySiteName(cboParcel, SiteName)
        If cboParcel.Items.Count > 0 Then cboParcel.SelectedIndex = 0
    End Sub

    Private Sub chkProcessOverallParcel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkProcessOverallParcel.CheckedChanged
        ' The overall controls are only enabled or disabled here; cmdOK_Click reads them only
        ' while the box is checked.
        cboOverallSite.Enabled = chkProcessOverallParcel.Checked
        cboOverallParcel.Enabled = chkProcessOverallParcel.Checked
        txtOverallDepth.Enabled = chkProcessOverallParcel.Checked
    End Sub

    Private Sub chkSampleGrid_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSampleGrid.CheckedChanged
        ' The three sampling checkboxes keep one rule: using the existing triangles excludes both
        ' sampling modes, while contour/breakline sampling and grid sampling can be combined. Each
        ' handler only clears the other boxes, so the cascade of CheckedChanged events it raises
        ' stops after one step.
        If chkSampleGrid.Checked = True Then
            ' Grid spacing can be edited only while grid sampling is on. cmdOK_Click also reads it
            ' for the second boundary inset whenever triangles mode is off.
            txtGridFactor.Enabled = True
            chkUseExistingSurfaceTriangle.Checked = False
        Else
            txtGridFactor.Enabled = False
        End If
    End Sub

    Private Sub chkSampleObjects_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSampleObjects.CheckedChanged
        If chkSampleObjects.Checked = True Then
            chkUseExistingSurfaceTriangle.Checked = False
        End If
    End Sub

    Private Sub chkUseExistingSurfaceTriangle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseExistingSurfaceTriangle.CheckedChanged
        If chkUseExistingSurfaceTriangle.Checked = True Then
            chkSampleObjects.Checked = False
            chkSampleGrid.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' A row holds the parcel name padded to 27 characters, then "|" and two spaces, then the
    ''' depth, so the depth starts at column 31. A longer name is kept whole without padding. For
    ''' example, "Lot 5" with 2.50 gives "Lot 5" + 22 spaces + "|  2.50".
    ''' lstParcel_SelectedIndexChanged reads the name before the "|" and the depth after it.
    ''' </summary>
    Private Sub cmdAppend_Click(sender As System.Object, e As System.EventArgs) Handles cmdAppend.Click
        Dim fnd As Boolean
        If cboParcel.SelectedIndex <> -1 Then
            ' An empty depth adds nothing and shows no message. The depth text is stored as typed
            ' and is parsed only later, when the row is used.
            If txtDepth.Text <> "" Then
                ' The name comes from the parcel combo, so it always belongs to the site currently
                ' shown there.
                Dim LettoAdd As String = Trim(cboParcel.Items(cboParcel.SelectedIndex))
                If lstParcel.Items.Count > 0 Then
                    For Each Jk As Object In lstParcel.Items
                        If Len(Jk) > 0 Then
                            ' The duplicate test compares only the trimmed name before the "|",
                            ' ignoring case, so the same parcel cannot appear twice with different
                            ' depths.
                            If UCase(Trim(Split(Jk, "|")(0))) = UCase(LettoAdd) Then
                                fnd = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If fnd = False Then
                    lstParcel.Items.Add(LettoAdd & Space(Math.Max(27 - Len(LettoAdd), 0)) & "|  " & txtDepth.Text)
                Else
                    MsgBox(LettoAdd & " already in the list")
                End If
            End If
        Else
            MsgBox("You should select Parcel in the parcel in ComboBox")
        End If
        ' Runs on every path so that Delete and Change track whether the list has rows.
        Enable_Del_Change()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdChange_Click(sender As System.Object, e As System.EventArgs) Handles cmdChange.Click
        ' -1 is the SelectedIndex value for no selection, so these two checks reject a missing
        ' combo choice or a missing list choice.
        Dim crIndex As Integer = -1
        If crIndex = cboParcel.SelectedIndex Then
            MsgBox("You should select Parcel in the in parcel ComboBox")
            Exit Sub
        End If
        If crIndex = lstParcel.SelectedIndex Then
            MsgBox("You should select Parcel in the in parcel ListBox")
            Exit Sub
        End If
        ' mx(0) is the name with its padding and mx(1) is the depth text, following the layout
        ' cmdAppend writes.
        Dim mx() As String = lstParcel.Items.Item(lstParcel.SelectedIndex).ToString.Split("|"c)
        Dim lsttxt As String = mx(0)
        Dim newDepth As Double
        ' The new depth is validated before the list is touched, so a bad entry leaves the row
        ' unchanged.
        If Not Double.TryParse(txtDepth.Text, newDepth) Then
            MsgBox("You should enter a numeric depth")
            Exit Sub
        End If
        Dim lstparce As Object = Convert.ToDouble(Trim(mx(1)))
        Dim crIndex2 As Integer = lstParcel.SelectedIndex
        ' The row is replaced only when the combo shows the same parcel as the selected row and
        ' the depth actually differs. The name keeps its padding because lsttxt is not trimmed.
        ' The new row goes to the end of the list, so the first of three rows becomes the third.
        If Trim(lsttxt) = cboParcel.Items.Item(cboParcel.SelectedIndex).ToString And lstparce <> newDepth Then
            lstParcel.Items.RemoveAt(crIndex2)
            lstParcel.Items.Add(lsttxt & "|  " & txtDepth.Text)
        End If
    End Sub

    Private Sub cmdDel_Click(sender As System.Object, e As System.EventArgs) Handles cmdDel.Click
        If lstParcel.SelectedIndex = -1 Then
            MsgBox("You should select Parcel in the in parcel ListBox")
        Else
            lstParcel.Items.RemoveAt(lstParcel.SelectedIndex)
        End If
        Enable_Del_Change()
    End Sub

    Private Sub cmdFile_Click(sender As System.Object, e As System.EventArgs) Handles cmdFile.Click
        Dim s3 As String
        Dim OpenFileDialog As New OpenFileDialog, tordc As String = gDocument.Path & "\"
        ' With Resume Next, an exception thrown inside ReadDefaultPF does not escape and lands in
        ' Err instead. Err is cleared just before the call, so the check after it sees only that
        ' read.
        On Error Resume Next
        OpenFileDialog.InitialDirectory = tordc
        OpenFileDialog.Filter = "Surface Templates (*.srf)|*.srf|All Files (*.*)|*.*"
        ' This second assignment replaces the first one and gives the folder without a trailing
        ' backslash.
        OpenFileDialog.InitialDirectory = gDocument.Path
        If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            s3 = OpenFileDialog.FileName
            OpenFileDialog.Dispose()
            OpenFileDialog = Nothing
            If s3 <> Nothing Then
                Err.Clear()
                ReadDefaultPF(s3, lstParcel)
                If Err.Number = 0 Then
                    ' The template path switches to the chosen file only when reading it
                    ' succeeded, so after a failed read the next OK run still writes to the
                    ' previous file.
                    ParcelSurfFileName = s3
                Else
                    MsgBox(Err.Description)
                End If
            End If
            Enable_Del_Change()
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
    End Sub

    Private Sub cmdSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveAs.Click
        Dim OpenFileDialog As New SaveFileDialog, tordc As String = gDocument.Path & "\", s3 As String
        OpenFileDialog.InitialDirectory = tordc
        OpenFileDialog.Filter = "Surface Templates (*.srf)|*.srf|All Files (*.*)|*.*"
        If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            s3 = OpenFileDialog.FileName

            ' The path is switched before writing, so later OK runs keep saving the list to this
            ' new file.
            ParcelSurfFileName = s3
            WriteDefaultPF(ParcelSurfFileName, lstParcel)
        End If
        OpenFileDialog = Nothing
    End Sub

    Private Sub cmdSort_Click(sender As System.Object, e As System.EventArgs) Handles cmdSort.Click
        ' Rows start with the parcel name, so sorting the whole row text orders the rows by name.
        SortListBox(lstParcel)
    End Sub


    ''' <summary>
    ''' Runs the whole build. It validates the inputs, gathers source points for the chosen mode and
    ''' shifts their elevations by parcel depth, then saves the template and delivers the points by
    ''' file or as COGO points. Next it creates the output surface, adds boundary breaklines for
    ''' each listed parcel and rebuilds. On success the form closes; each validation failure shows a
    ''' message and exits before anything is created.
    ''' </summary>
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Dim phase3DObject As Acad3DPolyline
        Dim AeccTINSurf As AeccTinSurface
        Dim PointGroup As AeccPointGroup
        Dim sfInputPts As Double()
        Dim sfoutn1 As Double()
        Dim sfoutn2 As Double()
        Dim PointCount As Long
        Dim CurPoint As Long
        Dim pFrom As Double()
        Dim pSurfaceXYZAdjusted As Double()

        Dim OverwriteSurface As Boolean

        Dim pInfo As ParcelInfo
        Dim pItem As ParcelInfo
        Dim PLLst As Collection
        Dim pBreakline As AeccSurfaceBreaklines
        Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument

        Dim AcPath As String

        ' Everything depends on an output name; an empty name only puts the focus back on the text
        ' box.
        If txtOutputSurf.Text <> "" Then
            If lstParcel.Items.Count <= 0 Then
                MsgBox("Please specify some parcel to work with. ")
                lstParcel.Focus()
                Exit Sub
            End If
            ' The overall parcel must come from a different site than the listed parcels, and only
            ' the site names are compared.
            If chkProcessOverallParcel.Checked Then
                If cboOverallSite.Text = cboSite.Text Then
                    MsgBox("The overall site and the site for the parcels must be different")
                    Exit Sub
                End If
            End If

            Dim NewTinSFName As String = txtOutputSurf.Text
            Try
                ' An existing surface with this name needs confirmation. Yes sets
                ' OverwriteSurface, so the old surface is removed before the new one is added; No
                ' ends the run.
                If Not Sfs.Item(NewTinSFName) Is Nothing Then

                    If MsgBoxResult.Yes = MsgBox("This surface " & txtOutputSurf.Text & " already exists, do you want to overwrite it?", vbYesNo) Then
                        OverwriteSurface = True
                    Else
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                ' An exception from the lookup is read as the name being free.
                OverwriteSurface = False
            End Try

            ' The comparison ignores case under Option Compare Text, so "Pregrade" and "pregrade"
            ' count as the same surface.
            If cboSurf.Items(cboSurf.SelectedIndex).ToString = NewTinSFName Then
                MsgBox("Input and Output Surfaces must be different")
                Exit Sub
            End If

            Dim AeccSourceSF As AeccSurface = Sfs.Item(cboSurf.Items(cboSurf.SelectedIndex))
            ' Only TIN surfaces pass, because the sampling, the elevation lookups and
            ' OutputTriangles below all use AeccTinSurface members.
            If AeccSourceSF.Type <> AeccSurfaceType.aecckTinSurface Then
                MsgBox("Only TinSurfaces allowed")
                Exit Sub
            End If

            Dim AeccSurfaceinput As AeccTinSurface = AeccSourceSF


            ' pInfo is built only while the overall parcel is enabled, and it is read below only
            ' under the same check, so otherwise it stays Nothing without being used.
            If chkProcessOverallParcel.Checked Then  ' Process Overall parcel 
                pInfo = New ParcelInfo
                ' The overall parcel is found through its own site directly, not through Pcs.
                Dim k3 As AeccParcel = gDocument.Sites.Item(cboOverallSite.Text).Parcels.Item(cboOverallParcel.Text)
                pInfo.plpt = Parcel2PL(k3)
                pInfo.Depth = CDbl(txtOverallDepth.Text)
                pInfo.Number = CStr(k3.ObjectID)
                pInfo.Name = k3.Name
            End If

            ' gSite and Pcs are reset to the parcels' site here, after any combo change may have
            ' pointed them at the overall site, because GetAllParcelInfos resolves row names
            ' through Pcs.
            gSite = gDocument.Sites.Item(cboSite.Text)
            Pcs = gSite.Parcels

            ' Triangles mode takes priority; each sampler runs only when its own box is checked
            ' and triangles mode is off.
            If chkSampleObjects.Checked = True And chkUseExistingSurfaceTriangle.Checked = False Then
                sfoutn2 = GetListofPointsonSurface(AeccSurfaceinput)

            End If
            If chkSampleGrid.Checked = True And chkUseExistingSurfaceTriangle.Checked = False Then
                sfoutn1 = GetListofPointsonSurface2(AeccSurfaceinput, CInt(txtGridFactor.Text))
            End If
            If chkUseExistingSurfaceTriangle.Checked = True Then
                sfInputPts = GetListOfExistingPoints(AeccSurfaceinput)
            End If
            '------------------------------------------------
            If chkSampleGrid.Checked = True And chkSampleObjects.Checked = True And chkUseExistingSurfaceTriangle.Checked = False Then
                ' The threshold and the number shown both use the array's upper bound, which
                ' counts three entries per point. For example, 40000 sampled points give 119999,
                ' so the prompt appears from roughly 33334 points.
                If UBound(sfoutn2) + UBound(sfoutn1) > 100000 Then
                    If MsgBox("There will be approx " & CStr(UBound(sfoutn2) + UBound(sfoutn1)) & "  points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                End If
                ' CombineList puts the contour and breakline points first and drops grid points
                ' that repeat them exactly.
                sfInputPts = CombineList(sfoutn2, sfoutn1)
                GoTo jump1
            End If
            '--------------------------
            If chkSampleGrid.Checked = False And chkSampleObjects.Checked = True And chkUseExistingSurfaceTriangle.Checked = False Then
                If UBound(sfoutn2) > 100000 Then
                    If MsgBox("There will be approx " & CStr(UBound(sfoutn2)) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                End If
                sfInputPts = sfoutn2
                GoTo jump1
            End If
            '-----------------------
            If chkSampleGrid.Checked = True And chkSampleObjects.Checked = False And chkUseExistingSurfaceTriangle.Checked = False Then
                If UBound(sfoutn1) > 100000 Then
                    If MsgBox("There will be approx " & CStr(UBound(sfoutn1)) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                End If
                sfInputPts = sfoutn1
                GoTo jump1
            End If
            '-----------------------
            If chkUseExistingSurfaceTriangle.Checked = True Then
                ' Triangles mode has already filled sfInputPts, so only the size prompt remains.
                If UBound(sfInputPts) > 100000 Then
                    If MsgBox("There will be approx " & CStr(UBound(sfInputPts)) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            End If
jump1:
            If sfInputPts Is Nothing Then
                MsgBox("We were unable to find any points to use to create the new surface. Please check you advanced settings")
                Exit Sub
            End If

            ' The progress bar now counts array entries through the depth pass.
            objcls.Visible = True
            objclsLabel.Visible = True
            objclsLabel.Text = "Adjusting Surface Points..."
            Application.DoEvents()
            maxlngcnt = UBound(sfInputPts)
            objcls.Maximum = Math.Max(maxlngcnt, 0)
            objcls.Minimum = 0
            objcls.Value = 0
            ' PointCount is passed ByRef and advanced once by GetAllParcelInfos to move the
            ' progress bar.
            PLLst = GetAllParcelInfos(lstParcel, PointCount)
            ' The template is saved before any geometry work and overwrites ParcelSurfFileName
            ' with the current rows, even if the build later fails.
            WriteDefaultPF(ParcelSurfFileName, lstParcel)
            ' GetListofPointsonSurface returns a single slot and GetListofPointsonSurface2 an
            ' empty array when they find nothing, so a UBound of 0 or less is treated as no
            ' sampled points.
            If UBound(sfInputPts) > 0 Then
                '  to add mean value for depth
                Dim pInside As Boolean
                Dim newD As Double
                ' IsPtinPL reads only the x and y slots, so z stays zero.
                ReDim pFrom(2)
                CurPoint = 0
                ' Each pass handles one x, y, z triple. The first row whose boundary contains the
                ' point supplies the depth, so where parcels overlap the earlier row wins. A point
                ' outside every listed parcel gets the overall depth if that option is on, and
                ' otherwise keeps its z. Example: point (100, 200, 50) inside a row with depth
                ' -2.5 becomes (100, 200, 47.5).
                While CurPoint <= UBound(sfInputPts)
                    pFrom(0) = sfInputPts(CurPoint)
                    pFrom(1) = sfInputPts(CurPoint + 1)
                    pInside = False
                    For Each pItem In PLLst
                        If IsPtinPL(pFrom, pItem.plpt) Then
                            newD = pItem.Depth
                            sfInputPts(CurPoint + 2) = sfInputPts(CurPoint + 2) + newD
                            pInside = True
                            Exit For
                        End If
                    Next
                    If chkProcessOverallParcel.Checked = True And pInside = False Then
                        If IsPtinPL(pFrom, pInfo.plpt) Then
                            newD = pInfo.Depth
                            sfInputPts(CurPoint + 2) = sfInputPts(CurPoint + 2) + newD
                        End If
                    End If

                    CurPoint = CurPoint + 3
                    SetProgressValue(objcls, maxlngcnt, CurPoint)

                End While
                objcls.Visible = False
                objclsLabel.Visible = False
                Application.DoEvents()

                If rbCreatePointFile.Checked = True Then
                    ' The point file sits beside the drawing and takes the output surface's name,
                    ' for example pregrade.txt. Its lines are in the point, easting, northing,
                    ' elevation order that the PENZ import below expects.
                    AcPath = gDocument.Path.ToString & "\" & txtOutputSurf.Text & ".txt"
                    Try
                        WritePointsToFile(sfInputPts, AcPath)
                    Catch ex As Exception
                        ' WritePointsToFile has already shown the error before rethrowing, so the
                        ' run simply stops here.
                        Exit Sub
                    End Try
                End If

                If rbCreateAeccPoints.Checked = True Then
                    ' The surface name serves as the raw description of every new point and as the
                    ' point group name. That group's query includes the raw description, which is
                    ' how the group found below picks up the new points.
                    CreateTinPointsFromArray(sfInputPts, NewTinSFName, NewTinSFName)
                End If


                Dim pNewTinSFDesc As AeccTinCreationData

                pNewTinSFDesc = New Autodesk.AECC.Interop.Land.AeccTinCreationData
                ' Removal happens only after the user agreed to overwrite, and a failed removal is
                ' ignored.
                If OverwriteSurface Then
                    Try
                        Sfs.Remove(txtOutputSurf.Text)
                    Catch ex As Exception
                        ' Guess it was not there to remove.. no worries
                    End Try
                End If


                'Configure New Surface
                pNewTinSFDesc.Name = NewTinSFName
                ' The style is the name selected in the combo, which is filled from the drawing's
                ' surface styles at load.
                pNewTinSFDesc.Style = cboSurfaceStyle.Items(cboSurfaceStyle.SelectedIndex).ToString
                pNewTinSFDesc.Description = NewTinSFName
                pNewTinSFDesc.Layer = "0"
                pNewTinSFDesc.BaseLayer = "0"


                'Call method with error checking

                Try
                    AeccTINSurf = Sfs.AddTinSurface(pNewTinSFDesc)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox("Create Surface: " & txtOutputSurf.Text & " Error. " & "Reason: " & Err.Description)
                    Exit Sub
                End Try

                If rbCreateAeccPoints.Checked Then
                    ' The group is matched by name among the drawing's point groups;
                    ' CreateTinPointsFromArray created it if it was missing.
                    For Each PointGroup In gDocument.PointGroups
                        If PointGroup.Name = NewTinSFName Then
                            Exit For
                        End If
                    Next
                    AeccTINSurf.PointGroups.Add(PointGroup)
                End If

                If rbCreatePointFile.Checked Then
                    ' The file is added under the PENZ comma-delimited format name, which matches
                    ' the n, x, y, z lines WritePointsToFile writes.
                    AeccTINSurf.PointFiles.Add(AcPath, "PENZ (comma delimited)", False, False, False)
                    If Err.Number <> 0 Then
                        MsgBox("Error importing a point file.")
                    End If
                End If

                pBreakline = AeccTINSurf.Breaklines
                If OverwriteSurface Then
                    If pBreakline.Count > 0 Then
                        pBreakline.Remove(0)
                    End If
                End If

                objcls.Visible = True
                objclsLabel.Visible = True
                objclsLabel.Text = "Calculating Surface Boundaries..."
                Application.DoEvents()

                Dim TotParcels As Object = PLLst.Count
                Dim CurParcel As Long

                ' From here the progress bar counts parcels instead of points.
                CurParcel = 0
                objcls.Maximum = TotParcels
                objcls.Minimum = 0
                objcls.Value = 0

                ' Each resolved parcel's boundary is drawn as a temporary 2D polyline and inset by
                ' 0.01. It is then draped at surface elevation plus depth as a 3D polyline that
                ' becomes a breakline. Outside triangles mode, a second inset of grid factor / 10
                ' - 0.01 repeats the process; a factor of 10 gives 0.99. The 3D polylines stay in
                ' model space as breakline geometry.
                For Each pItem In PLLst
                    CurParcel = CurParcel + 1
                    SetProgressValue(objcls, TotParcels, CurParcel)
                    Dim pAcBnPL As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline
                    ' plpt is the closed flat x, y list from Parcel2PL, which is the layout
                    ' AddLightWeightPolyline takes.
                    pAcBnPL = acDoc.ModelSpace.AddLightWeightPolyline(pItem.plpt)

                    Dim PL As Object()
                    ' OffsetInside deletes the polyline it offsets and returns the new ones. If no
                    ' inset can be made it returns Nothing and keeps the original, so either way
                    ' pAcBnPL ends on a live polyline for the next step.
                    PL = OffsetInside(pAcBnPL, 0.01)
                    If PL Is Nothing = False Then
                        For pLCurOfset As Integer = 0 To UBound(PL)
                            ' When an offset splits into several pieces, each earlier piece is
                            ' deleted once its breakline is added. The last piece stays as the
                            ' base for the next inset.
                            If pLCurOfset > 0 Then pAcBnPL.Delete()
                            pAcBnPL = PL(pLCurOfset)
                            pSurfaceXYZAdjusted = CreateAdjustedPoints(pAcBnPL, pItem.Depth, AeccSurfaceinput)
                            phase3DObject = acDoc.ModelSpace.Add3DPoly(pSurfaceXYZAdjusted)
                            Dim m(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
                            m(0) = phase3DObject
                            pBreakline.AddStandardBreakline(m, pItem.Name & " Breakline", 1)
                        Next pLCurOfset
                    End If
                    If Not chkUseExistingSurfaceTriangle.Checked Then
                        ' The grid factor text converts implicitly to a number here.
                        PL = OffsetInside(pAcBnPL, txtGridFactor.Text / 10 - 0.01)
                        If PL Is Nothing = False Then
                            For pLCurOfset As Integer = 0 To UBound(PL)
                                If pLCurOfset > 0 Then pAcBnPL.Delete()
                                pAcBnPL = PL(pLCurOfset)
                                pSurfaceXYZAdjusted = CreateAdjustedPoints(pAcBnPL, pItem.Depth, AeccSurfaceinput)
                                phase3DObject = acDoc.ModelSpace.Add3DPoly(pSurfaceXYZAdjusted)
                                Dim m(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
                                m(0) = phase3DObject
                                pBreakline.AddStandardBreakline(m, pItem.Name & " Breakline", 1)
                            Next pLCurOfset
                        End If
                    End If
                    ' Removes the last temporary 2D polyline; the 3D polylines built above remain.
                    pAcBnPL.Delete()
                Next


                Try
                    ' Update rebuilds the surface from its points and breaklines. On failure the
                    ' progress display is hidden and the run stops, with the new surface still in
                    ' the drawing.
                    AeccTINSurf.Update()
                Catch ex As Exception
                    objcls.Visible = False
                    objclsLabel.Visible = False
                    Application.DoEvents()
                    MsgBox("Surface Build Error. " & "Reason:" & Err.Description)
                    Exit Sub
                End Try
                SetProgressValue(objcls, maxlngcnt, maxlngcnt)
                acDoc.Utility.Prompt(AeccTINSurf.Name & " is created successfully." & vbCrLf)

                objcls.Visible = False
                objclsLabel.Visible = False
                Application.DoEvents()

                pBreakline = Nothing
                PLLst = Nothing
                AeccSurfaceinput = Nothing
                AeccTINSurf = Nothing
                Me.Close()
            Else

                ' Reached when the sampled array holds at most one entry.
                MsgBox("We were unable to find any points to use to create the new surface. Please check you advanced settings")
            End If
        Else
            MsgBox("Output Surface Name Can not be empty, please enter it first. ")
            txtOutputSurf.Focus()
        End If
        objcls.Visible = False
        objclsLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Returns the surface elevation at X, Y, or -99999 when every try fails. If the exact spot
    ''' cannot be read, it retries nearby in a fixed order: x ±0.05, then y ±0.05, then x ±0.5
    ''' combined with y ±0.05. The first value found wins, and each try's exception is swallowed.
    ''' This lets a point just off the surface edge pick up the elevation beside it; for example, an
    ''' unreadable x = 100 is tried at 100.05 and then 99.95.
    ''' </summary>
    Private Function FindElevation(mySurf As AeccTinSurface, X As Double, Y As Double) As Double
        FindElevation = -99999
        Try
            FindElevation = mySurf.FindElevationAtXY(X, Y)
        Catch
        End Try
        ' A result not above -99999 means the previous try raised an exception or gave nothing
        ' usable.
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.05, Y)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.05, Y)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X, Y + 0.05)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X, Y - 0.05)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.5, Y + 0.05)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.5, Y + 0.05)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.5, Y - 0.05)
            Catch
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.5, Y - 0.05)
            Catch
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes one line per triple as number, x, y, z, where the number is the triple's array offset
    ''' (0, 3, 6 ...), so every line's number is unique. FileMode.Create replaces any existing file.
    ''' Progress uses maxlngcnt, which cmdOK_Click set from the same array. Any error is shown and
    ''' rethrown so the caller can stop, and Finally disposes the streams either way.
    ''' </summary>
    Private Sub WritePointsToFile(ByVal PointList As Double(), ByVal FileName As String)
        Dim NextPoint As Long
        Dim t As System.IO.FileStream = Nothing
        Dim s As System.IO.StreamWriter = Nothing

        Try
            t = New System.IO.FileStream(FileName, System.IO.FileMode.Create)
            s = New System.IO.StreamWriter(t)

            While NextPoint <= UBound(PointList)
                ' Str puts a leading space before a non-negative number, for example " 3".
                s.WriteLine(Str(NextPoint) & "," & PointList(NextPoint) & "," & PointList(NextPoint + 1) & "," & PointList(NextPoint + 2))
                NextPoint = NextPoint + 3
                SetProgressValue(objcls, maxlngcnt, NextPoint)
            End While

            s.Close()
            s.Dispose()
            t.Dispose()
        Catch ex As Exception
            MsgBox(Err.Description)
            Throw
        Finally
            If s IsNot Nothing Then s.Dispose()
            If t IsNot Nothing Then t.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Merges two flat x, y, z arrays into one without repeated points. A point from the first
    ''' array is skipped when all three coordinates lie within 0.01 of a point already kept, which
    ''' also removes near-duplicates inside that array. A point from the second array is skipped
    ''' only on an exact match. Every candidate is checked against all kept points, so the time
    ''' grows with the square of the count.
    ''' </summary>
    Private Function CombineList(ByVal PointList1() As Double, ByVal PointList2() As Double)
        Dim NextPoint As Long
        Dim NextPoint2 As Long
        ' Sized to hold both inputs. For example, 2 and 3 points give upper bounds 5 and 8, so 5 +
        ' 8 + 1 = 14, which is 15 slots.
        Dim Combined(UBound(PointList1) + UBound(PointList2) + 1) As Double
        Dim LastPoint As Long
        Dim MatchFound As Boolean
        Dim pstep As Long

        NextPoint = 0
        objcls.Visible = True
        objclsLabel.Visible = True
        objclsLabel.Text = "Combining Point Lists..."
        Application.DoEvents()
        LastPoint = UBound(PointList1) + UBound(PointList2)
        objcls.Maximum = LastPoint
        objcls.Minimum = 0
        objcls.Value = 0
        For pstep = 0 To UBound(PointList1) Step 3
            MatchFound = False
            For NextPoint2 = 0 To NextPoint - 1 Step 3
                If Math.Abs(Combined(NextPoint2) - PointList1(pstep)) < 0.01 AndAlso Math.Abs(Combined(NextPoint2 + 1) - PointList1(pstep + 1)) < 0.01 AndAlso Math.Abs(Combined(NextPoint2 + 2) - PointList1(pstep + 2)) < 0.01 Then
                    MatchFound = True
                End If
            Next
            If MatchFound = False Then
                Combined(NextPoint) = PointList1(pstep)
                Combined(NextPoint + 1) = PointList1(pstep + 1)
                Combined(NextPoint + 2) = PointList1(pstep + 2)
                NextPoint = NextPoint + 3
            End If
            SetProgressValue(objcls, LastPoint, pstep)
        Next
        For pstep = 0 To UBound(PointList2) Step 3
            MatchFound = False
            For NextPoint2 = 0 To NextPoint - 1 Step 3
                If Combined(NextPoint2) = PointList2(pstep) AndAlso Combined(NextPoint2 + 1) = PointList2(pstep + 1) AndAlso Combined(NextPoint2 + 2) = PointList2(pstep + 2) Then
                    MatchFound = True
                End If
            Next
            If MatchFound = False Then
                Combined(NextPoint) = PointList2(pstep)
                Combined(NextPoint + 1) = PointList2(pstep + 1)
                Combined(NextPoint + 2) = PointList2(pstep + 2)
                NextPoint = NextPoint + 3
            End If
            SetProgressValue(objcls, LastPoint, UBound(PointList1) + pstep)
            If pstep < 800000 Then
                MatchFound = False
            End If
        Next
        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents()
        ' The array is trimmed only when something was dropped; one repeat in the example above
        ' leaves NextPoint at 12 and 12 entries. When every point was kept, NextPoint equals the
        ' slot count and no trim is needed.
        If NextPoint < UBound(Combined) Then
            ReDim Preserve Combined(NextPoint - 1)
        End If

        Return (Combined)
    End Function
    ''' <summary>
    ''' Exact-match search of a flat x, y, z array. It scans to the end even after a match.
    ''' </summary>
    Private Function PointInList(ByVal PointList() As Double, ByVal p1 As Double, ByVal p2 As Double, ByVal p3 As Double) As Boolean
        PointInList = False
        For NextPoint As Long = 0 To UBound(PointList) Step 3

            If PointList(NextPoint) = p1 And PointList(NextPoint + 1) = p2 And PointList(NextPoint + 2) = p3 Then
                PointInList = True
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds one COGO point per x, y, z triple and tags each with RawDesc when RawDesc is not empty.
    ''' It then finds or creates the point group named PointGroupName and sets the group's query to
    ''' include that raw description. An empty group name skips the group step. A failed group
    ''' creation is reported, and the query step is then skipped.
    ''' </summary>
    Private Sub CreateTinPointsFromArray(ByVal PointList() As Double, ByVal RawDesc As String, ByVal PointGroupName As String)
        Dim TinPoint As AeccPoint
        Dim TPPts As AeccPoints
        Dim pTemp(2) As Double
        Dim NextPoint As Long
        Dim LastPoint As Long

        TPPts = gDocument.Points
        LastPoint = UBound(PointList)
        objcls.Visible = True
        objclsLabel.Visible = True
        objclsLabel.Text = "Creating new Tin Points ..."
        Application.DoEvents()
        objcls.Maximum = LastPoint
        objcls.Minimum = 0
        objcls.Value = 0
        SetProgressValue(objcls, LastPoint, 0)

        For NextPoint = 0 To LastPoint Step 3
            pTemp(0) = PointList(NextPoint)
            pTemp(1) = PointList(NextPoint + 1)
            pTemp(2) = PointList(NextPoint + 2)
            TinPoint = TPPts.Add(pTemp)
            If RawDesc <> "" Then
                TinPoint.RawDescription = RawDesc
            End If
            SetProgressValue(objcls, LastPoint, NextPoint)
        Next
        Dim PtGrps As AeccPointGroups
        Dim PointGroup As AeccPointGroup
        PtGrps = gDocument.PointGroups
        PointGroup = Nothing
        If PointGroupName <> "" Then
            ' When several groups share the name, the last one found is used, because the loop
            ' does not stop at a match.
            For NextPoint = 0 To PtGrps.Count - 1
                If PtGrps.Item(CInt(NextPoint)).Name = PointGroupName Then
                    PointGroup = PtGrps.Item(NextPoint)
                End If
            Next
            If PointGroup Is Nothing Then
                Try
                    PointGroup = PtGrps.Add(PointGroupName)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox("Add Point Groups. " & "Reason:" & Err.Description)
                End Try
            End If
            If Not PointGroup Is Nothing Then
                PointGroup.QueryBuilder.IncludeRawDescriptions = RawDesc
            End If
        End If
        PtGrps = Nothing
        PointGroup = Nothing
        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents()
        TinPoint = Nothing
        TPPts = Nothing
    End Sub

    ''' <summary>
    ''' Samples the surface on a square grid over its bounding box at spacing Steps, keeping x, y
    ''' and elevation for each node the surface can answer for. The loop variables are Long, so grid
    ''' coordinates are whole numbers starting from the rounded lower corner. A node outside the
    ''' triangulation raises inside FindElevationAtXY and is skipped.
    ''' </summary>
    Private Function GetListofPointsonSurface2(ByVal sfInput As AeccTinSurface, ByVal Steps As Long) As Object
        Dim ext1 As Object
        Dim ext2 As Object
        Dim x As Long
        Dim y As Long
        Dim p As Double
        Dim NextPoint As Long
        Dim LastPoint As Long
        Dim MaxPoint As Long
        Dim NextStep As Long
        Dim outarray(102) As Double

        sfInput.GetBoundingBox(ext1, ext2)
        'This method returns 2 arrays each containing the x, y, and z coordinates of the lower and upper bounds of the model. 
        LastPoint = CLng(Math.Round((((ext2(0)) - (ext1(0))) / Steps) * (((ext2(1)) - (ext1(1))) / Steps)))
        objcls.Visible = True
        objclsLabel.Visible = True
        objclsLabel.Text = "Sampling Tin Points ..."
        Application.DoEvents()

        objcls.Maximum = LastPoint
        objcls.Minimum = 0
        objcls.Value = 0
        NextStep = 0
        SetProgressValue(objcls, LastPoint, NextStep)
        NextPoint = 0
        MaxPoint = 101
        Try
            For x = ext1(0) To ext2(0) Step Steps
                For y = ext1(1) To ext2(1) Step Steps
                    ' Grows the buffer 102 slots at a time so that the next triple always fits.
                    If NextPoint + 3 > MaxPoint Then
                        MaxPoint = MaxPoint + 102
                        ReDim Preserve outarray(MaxPoint)
                    End If
                    Err.Clear()
                    Try
                        p = sfInput.FindElevationAtXY(x, y)
                        If p >= -99999 Then
                            outarray(NextPoint) = x
                            outarray(NextPoint + 1) = y
                            outarray(NextPoint + 2) = p
                            NextPoint = NextPoint + 3
                        End If
                    Catch ex As Exception

                    End Try

                    NextStep = NextStep + 1
                    SetProgressValue(objcls, LastPoint, NextStep)
                Next y
            Next x
        Catch ex As Exception
        End Try
        ' With NextPoint at zero this gives an upper bound of -1, an empty array, which
        ' cmdOK_Click's UBound check treats as no points.
        ReDim Preserve outarray(NextPoint - 1)
        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents()
        Return (outarray)
    End Function

    ''' <summary>
    ''' Collects the vertices of the source surface's contour and breakline definitions, with
    ''' elevations read from the surface rather than from the entities. Both passes share outarray,
    ''' NextPoint and LastPoint through GetPointsFromEntity, so breakline points follow contour
    ''' points. When nothing is found, a single zero slot is returned, which cmdOK_Click treats as
    ''' empty.
    ''' </summary>
    Private Function GetListofPointsonSurface(ByVal sfInput As AeccTinSurface) As Object
        objclsLabel.Text = "Sampling Tin Points ..."
        objcls.Visible = True
        objclsLabel.Visible = True
        Application.DoEvents()
        objcls.Maximum = 200
        objcls.Minimum = 0
        objcls.Value = 0
        SetProgressValue(objcls, 1, 1)
        Dim outarray(102) As Double
        Dim PolyData As Object
        Dim NextPoint As Long
        Dim LastPoint As Long
        Dim StartPoint As Long

        NextPoint = 0
        LastPoint = 101
        Dim CNTS As AeccSurfaceContours
        Dim BL As AeccSurfaceBreaklines

        CNTS = sfInput.Contours
        objclsLabel.Text = "Sampling Tin Points ... from Contours"
        Application.DoEvents()
        For StartPoint = 0 To CNTS.Count - 1
            PolyData = CNTS.Item(StartPoint).ContourEntities
            GetPointsFromEntity(PolyData, sfInput, outarray, NextPoint, LastPoint)
        Next
        BL = sfInput.Breaklines
        objclsLabel.Text = "Sampling Tin Points ... from Breaklines"
        Application.DoEvents()
        For StartPoint = 0 To BL.Count - 1
            PolyData = BL.Item(StartPoint).BreaklineEntities
            GetPointsFromEntity(PolyData, sfInput, outarray, NextPoint, LastPoint)
        Next
        If NextPoint > 0 Then
            ReDim Preserve outarray(NextPoint - 1)
        Else
            ReDim Preserve outarray(0)
        End If
        objcls.Visible = False
        objclsLabel.Visible = False
        Application.DoEvents()
        CNTS = Nothing
        Return (outarray)
    End Function

    ''' <summary>
    ''' Appends points from an array of drawing entities to PointList. The list is passed ByRef
    ''' together with the write position and capacity, so the caller's buffer keeps growing across
    ''' calls. A line contributes its start and end points, and an old-style polyline contributes
    ''' every vertex, read as x, y, z triples. The stored elevation is always the surface's at that
    ''' x, y, and any other entity type only triggers a message.
    ''' </summary>
    Private Sub GetPointsFromEntity(ByVal EntityArray As Object, ByVal InputSurface As AeccTinSurface, ByRef PointList() As Double, ByRef NextPoint As Long, ByRef Maxpoint As Long)
        Dim pcount As Long
        Dim PtCount2 As Long
        Dim cln As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim cpl As Autodesk.AutoCAD.Interop.Common.AcadPolyline
        Dim foundIt As Boolean
        For PtCount2 = 0 To UBound(EntityArray)
            foundIt = False
            If TypeOf EntityArray(PtCount2) Is Autodesk.AutoCAD.Interop.Common.AcadLine Then
                cln = EntityArray(PtCount2)
                If Maxpoint + 5 > NextPoint Then
                    Maxpoint = Maxpoint + 102
                    ReDim Preserve PointList(Maxpoint)
                End If
                PointList(NextPoint) = cln.StartPoint(0)
                PointList(NextPoint + 1) = cln.StartPoint(1)
                PointList(NextPoint + 2) = InputSurface.FindElevationAtXY(PointList(NextPoint), PointList(NextPoint + 1))
                PointList(NextPoint + 3) = cln.EndPoint(0)
                PointList(NextPoint + 4) = cln.EndPoint(1)
                PointList(NextPoint + 5) = InputSurface.FindElevationAtXY(PointList(NextPoint + 3), PointList(NextPoint + 4))
                NextPoint = NextPoint + 6
                foundIt = True
            End If
            If TypeOf EntityArray(PtCount2) Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Then
                foundIt = True
                cpl = EntityArray(PtCount2)
                For pcount = 0 To UBound(cpl.Coordinates) Step 3
                    If Maxpoint + 3 > NextPoint Then
                        Maxpoint = Maxpoint + 102
                        ReDim Preserve PointList(Maxpoint)
                    End If
                    PointList(NextPoint) = cpl.Coordinates(pcount)
                    PointList(NextPoint + 1) = cpl.Coordinates(pcount + 1)
                    PointList(NextPoint + 2) = InputSurface.FindElevationAtXY(cpl.Coordinates(pcount), cpl.Coordinates(pcount + 1))
                    NextPoint = NextPoint + 3
                Next
            End If
            If foundIt = False Then
                MsgBox("Unsupported Entity Encountered in GetPointsFromEntity - please contact support")
            End If
            SetProgressValue(objcls, UBound(EntityArray), PtCount2)
        Next
        cpl = Nothing
        cln = Nothing
    End Sub

    ''' <summary>
    ''' Reads the TIN's output triangles as one flat x, y, z array and passes it through CombineList
    ''' with its own first point as the first list. As a result, any vertex that appears more than
    ''' once in that array is kept only once, including the first point.
    ''' </summary>
    Private Function GetListOfExistingPoints(ByVal sfInput As AeccTinSurface) As Object
        Dim ExistingOuputTriangles As Object
        Dim rtn As Double()
        Dim pTemp(2) As Double

        ExistingOuputTriangles = sfInput.OutputTriangles
        rtn = ExistingOuputTriangles
        pTemp(0) = ExistingOuputTriangles(0)
        pTemp(1) = ExistingOuputTriangles(1)
        pTemp(2) = ExistingOuputTriangles(2)
        GetListOfExistingPoints = CType(CombineList(pTemp, rtn), Double())
    End Function

    Private Function Enable_Del_Change()
        cmdDel.Enabled = lstParcel.Items.Count > 0
        cmdChange.Enabled = lstParcel.Items.Count > 0
    End Function

    ''' <summary>
    ''' Clamps Value1 to MaxValue and writes it only when it lies strictly between the bar's Minimum
    ''' and Maximum, so the end values are never set and out-of-range values cannot raise. Example:
    ''' with Maximum 300, a value of 299 is shown but 300 is skipped. The objcls parameter hides the
    ''' form's bar of the same name.
    ''' </summary>
    Private Function SetProgressValue(ByVal objcls As ProgressBar, ByVal MaxValue As Long, ByVal Value1 As Long)
        If Value1 > MaxValue Then
            Value1 = MaxValue
        End If
        If Value1 < objcls.Maximum And Value1 > objcls.Minimum Then
            objcls.Value = Value1
        End If
    End Function


    ''' <summary>
    ''' Turns each list row into a ParcelInfo holding the closed boundary from Parcel2PL, the depth
    ''' after the "|", the object ID and the name. Rows whose name is not a parcel in Pcs are
    ''' dropped without a warning. A row whose parcel matches an earlier row in CheckParcelOverlap
    ''' is dropped and named in a warning, so the first occurrence wins. The result keeps row order,
    ''' which decides which depth applies where parcels overlap in cmdOK_Click.
    ''' </summary>
    Private Function GetAllParcelInfos(ByVal lstParcel As Object, ByRef lngcounter As Long) As Collection
        Dim OrListPelement As Object

        Dim AeccParcel As AeccParcel
        Dim TempAeccParcel As AeccParcel
        Dim depth As String
        Dim PInfo As ParcelInfo
        Dim PLList As New Collection
        Dim Msg As String = "Warning:" & vbCrLf
        Dim PointIndex As Long
        Dim ParcelIndex As Long
        For PointIndex = 0 To lstParcel.Items.Count - 1

            OrListPelement = lstParcel.Items(PointIndex)
            AeccParcel = GetListP(OrListPelement)
            If AeccParcel IsNot Nothing Then 'to handle when there is no parcel definied in the Template
                Dim BreakLoop As Boolean = False
                For ParcelIndex = 0 To PointIndex - 1
                    TempAeccParcel = GetListP(lstParcel.Items(ParcelIndex))
                    If TempAeccParcel IsNot Nothing Then 'to handle when there is no parcel definied in the Template
                        If CheckParcelOverlap(AeccParcel, TempAeccParcel) Then
                            Msg = Msg & AeccParcel.Name & " and " & TempAeccParcel.Name & " overlap." & vbCrLf
                            BreakLoop = True
                        End If
                    End If
                Next
                If Not BreakLoop Then
                    WriteDebugParcel(depth)
                    PInfo = Nothing
                    PInfo = New ParcelInfo
                    PInfo.plpt = Parcel2PL(AeccParcel)
                    Dim k1 As Object
                    k1 = InStr(OrListPelement, "|")
                    ' The depth is the text after the first "|", converted to a Double when it is
                    ' assigned.
                    depth = Trim(Mid(OrListPelement, k1 + 1))
                    PInfo.Depth = depth
                    PInfo.Number = AeccParcel.ObjectID
                    PInfo.Name = AeccParcel.Name
                    PLList.Add(PInfo)
                End If
            End If
        Next PointIndex
        lngcounter = lngcounter + 1
        SetProgressValue(objcls, maxlngcnt, lngcounter)
        ' The base text "Warning:" plus its line break is 10 characters, and each overlap line
        ' adds at least 16, so any overlap makes the message show.
        If Len(Msg) > 20 Then
            MsgBox(Msg & "Only 1st Column will be proceed")
        End If
        GetAllParcelInfos = PLList

        PInfo = Nothing

        AeccParcel = Nothing
        TempAeccParcel = Nothing
    End Function


    Private Function WriteDebugParcel(ByVal msg As String)
    End Function

    ''' <summary>
    ''' Checks each pair of list rows once and lists the pairs whose parcels match in
    ''' CheckParcelOverlap. The message box appears even when no pair matched.
    ''' </summary>
    Private Function CheckPOverlap() As Object
        Dim ni2 As Long
        Dim ni3 As Long
        Dim Group1Pel As AeccParcel
        Dim Group2Pel As AeccParcel

        Dim EndMark As Long = lstParcel.Items.Count
        Dim Msg As String = "Warning: " & vbCrLf
        For ni2 = 0 To EndMark - 2
            Group1Pel = GetListP(lstParcel.Items(ni2))

            If Group1Pel IsNot Nothing Then 'to handle when there is no parcel definied in the Template
                For ni3 = ni2 + 1 To EndMark - 1
                    Group2Pel = GetListP(lstParcel.Items(ni3))
                    If Group2Pel IsNot Nothing Then 'to handle when there is no parcel definied in the Template
                        If CheckParcelOverlap(Group1Pel, Group2Pel) Then
                            Msg = Msg & Group1Pel.Name & " and " & Group2Pel.Name & " overlap." & vbCrLf
                        End If
                    End If
                Next ni3

            End If
        Next ni2
        Msg = CStr(Msg & "Only 1st Column will be proceed")
        MsgBox(Msg)
    End Function

    ''' <summary>
    ''' Resolves a row to its parcel by the trimmed text before the first "|", through
    ''' GetParcelItem, so the result depends on Pcs pointing at the right site. An empty row equals
    ''' Nothing as a string and gives Nothing.
    ''' </summary>
    Private Function GetListP(ByVal Item1 As Object) As AeccParcel
        Dim k1 As Object
        Dim tempitem As String
        Dim PoList As AeccParcel
        If Not Item1 = Nothing Then
            k1 = InStr(Item1, "|")
            tempitem = Trim(Mid(Item1, 1, k1 - 1))
            PoList = Nothing
            PoList = GetParcelItem(tempitem)
        End If
        If PoList Is Nothing Then
            GetListP = Nothing
        Else
            GetListP = PoList
        End If
    End Function

    ''' <summary>
    ''' Draws sfInputPts as a temporary outline and tests the edges of boundary codsPl1 around
    ''' vertex Pt_No against it. Either end of the edge that lies off the surface is moved, and the
    ''' function returns SampleElevations along the edge from that vertex to the next. Pt_No indexes
    ''' the x of a flat x, y list, so neighbouring vertices are two entries apart and wrap around.
    ''' The moved points are reported on the command line, and the four temporary entities are
    ''' deleted before returning.
    ''' </summary>
    Private Function PowerFindPoint(ByVal pInfo As ParcelInfo, ByRef codsPl1 As Object, ByVal Pt_No As Long, _
        ByVal sfInputPts As Object, ByVal sfInput As AeccTinSurface) As Object
        Dim sfElevation1 As Double
        Dim sfElevation2 As Double
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim test1 As Object
        Dim test2 As Object
        Dim test3 As Object

        Dim ret2 As Boolean
        Dim sampleArray As Object
        Dim Ptest1(2) As Double
        Dim Ptest2(2) As Double
        Dim Ptest3(2) As Double
        Dim Ptest4(2) As Double
        Dim Ptest5(2) As Double
        Dim Ptest6(2) As Double
        Dim PtSfInputPolytest As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline

        Dim pLineTest1 As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim pLineTest2 As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim pLineTest3 As Autodesk.AutoCAD.Interop.Common.AcadLine


        Dim tmpIntersection As Object
        Dim intlist1 As Object

        ' Example with four vertices and upper bound 7: for Pt_No 6, the next vertex wraps to 0,
        ' the previous is at 4 and the one after next is at 2. For Pt_No 4, the next is at 6 and
        ' the one after next wraps to 0.
        Dim colIndex2 As Long = UBound(codsPl1)
        Ptest1(0) = codsPl1(Pt_No)
        Ptest1(1) = codsPl1(Pt_No + 1)
        Ptest1(2) = 0
        If Pt_No < colIndex2 - 2 Then
            Ptest2(0) = codsPl1(Pt_No + 2)
            Ptest2(1) = codsPl1(Pt_No + 3)
            Ptest2(2) = 0
        Else
            Ptest2(0) = codsPl1(0)
            Ptest2(1) = codsPl1(1)
            Ptest2(2) = 0
        End If

        If Pt_No > 0 Then
            Ptest3(0) = codsPl1(Pt_No - 2)
            Ptest3(1) = codsPl1(Pt_No - 1)
            Ptest3(2) = 0
        Else
            Ptest3(0) = codsPl1(colIndex2 - 1)
            Ptest3(1) = codsPl1(colIndex2)
            Ptest3(2) = 0
        End If

        If Pt_No < colIndex2 - 4 Then
            Ptest4(0) = codsPl1(Pt_No + 4)
            Ptest4(1) = codsPl1(Pt_No + 5)
            Ptest4(2) = 0
        ElseIf Pt_No < colIndex2 - 2 Then
            Ptest4(0) = codsPl1(0)
            Ptest4(1) = codsPl1(1)
            Ptest4(2) = 0
        Else
            Ptest4(0) = codsPl1(2)
            Ptest4(1) = codsPl1(3)
            Ptest4(2) = 0
        End If
        PtSfInputPolytest = acDoc.ModelSpace.AddLightWeightPolyline(sfInputPts)

        pLineTest1 = acDoc.ModelSpace.AddLine(Ptest1, Ptest2)
        pLineTest2 = acDoc.ModelSpace.AddLine(Ptest1, Ptest3)
        pLineTest3 = acDoc.ModelSpace.AddLine(Ptest2, Ptest4)


        test1 = PtSfInputPolytest.IntersectWith(pLineTest1, Autodesk.AutoCAD.Interop.Common.AcExtendOption.acExtendNone)
        test2 = PtSfInputPolytest.IntersectWith(pLineTest2, Autodesk.AutoCAD.Interop.Common.AcExtendOption.acExtendNone)
        test3 = PtSfInputPolytest.IntersectWith(pLineTest3, Autodesk.AutoCAD.Interop.Common.AcExtendOption.acExtendNone)

        Err.Clear()

        ' A lookup that raises leaves the elevation at 0, and any value of 0 or below is handled
        ' as off the surface.
        On Error Resume Next
        sfElevation1 = sfInput.FindElevationAtXY(Ptest1(0), Ptest1(1))
        On Error GoTo 0
        If sfElevation1 <= 0 Then
            acDoc.Utility.Prompt("The border of parcel " & pInfo.Name & " has been moved to Surface extents." & vbCrLf)
            ' The vertex moves to the nearest crossing on the current or previous edge, or to the
            ' nearest outline vertex when neither edge crosses. When both edges cross, the
            ' previous edge's crossing is kept as Ptest5, and ret2 records that the stretch from
            ' Ptest5 to the vertex must also be sampled.
            If IsEmptyA(test1) And IsEmptyA(test2) Then
                tmpIntersection = FindClosestPoint(sfInputPts, Ptest1)
                Ptest1(0) = tmpIntersection(0)
                Ptest1(1) = tmpIntersection(1)
                Ptest1(2) = tmpIntersection(2)
            ElseIf IsEmptyA(test1) Then
                intlist1 = FindClosestPoint(test2, Ptest1, 1)
                Ptest1(0) = intlist1(0)
                Ptest1(1) = intlist1(1)
                Ptest1(2) = intlist1(2)
            ElseIf IsEmptyA(test2) Then
                intlist1 = FindClosestPoint(test1, Ptest1, 1)
                Ptest1(0) = intlist1(0)
                Ptest1(1) = intlist1(1)
                Ptest1(2) = intlist1(2)
            Else
                ret2 = True
                intlist1 = FindClosestPoint(test1, Ptest1, 1)
                Ptest1(0) = intlist1(0)
                Ptest1(1) = intlist1(1)
                Ptest1(2) = intlist1(2)
                tmpIntersection = FindClosestPoint(test2, Ptest1, 1)
                Ptest5(0) = tmpIntersection(0)
                Ptest5(1) = tmpIntersection(1)
                Ptest5(2) = tmpIntersection(2)
            End If

        End If
        On Error Resume Next
        sfElevation2 = sfInput.FindElevationAtXY(Ptest2(0), Ptest2(1))
        On Error GoTo 0

        ' The next vertex is moved the same way, using the current edge and the following edge.
        If sfElevation2 <= 0 Then
            If IsEmptyA(test1) And IsEmptyA(test3) Then
                tmpIntersection = FindClosestPoint(sfInputPts, Ptest2)
                Ptest2(0) = tmpIntersection(0)
                Ptest2(1) = tmpIntersection(1)
                Ptest2(2) = tmpIntersection(2)
            ElseIf IsEmptyA(test1) Then
                intlist1 = FindClosestPoint(test3, Ptest2, 1)
                Ptest2(0) = intlist1(0)
                Ptest2(1) = intlist1(1)
                Ptest2(2) = intlist1(2)
            ElseIf IsEmptyA(test3) Then
                intlist1 = FindClosestPoint(test1, Ptest2, 1)
                Ptest2(0) = intlist1(0)
                Ptest2(1) = intlist1(1)
                Ptest2(2) = intlist1(2)
            Else
                intlist1 = FindClosestPoint(test1, Ptest2, 1)
                Ptest2(0) = intlist1(0)
                Ptest2(1) = intlist1(1)
                Ptest2(2) = intlist1(2)
            End If
        End If

        If ret2 = True Then
            sampleArray = sfInput.SampleElevations(Ptest5(0), Ptest5(1), Ptest1(0), Ptest1(1))
        End If


        intlist1 = sfInput.SampleElevations(Ptest1(0), Ptest1(1), Ptest2(0), Ptest2(1))

        ' The extra stretch's samples go before the edge's samples in one array, so the result
        ' runs from Ptest5 through the moved vertex to the next one.
        If ret2 = True Then
            Dim ExpandNumber As Long
            Dim NextArrValue As Long
            Dim ArrOffset As Long
            ExpandNumber = UBound(sampleArray) - LBound(sampleArray) + UBound(intlist1) - LBound(intlist1)
            Dim CombinedArr(ExpandNumber + 1) As Double

            For NextArrValue = LBound(sampleArray) To UBound(sampleArray)
                CombinedArr(NextArrValue) = sampleArray(NextArrValue)
            Next
            ArrOffset = NextArrValue
            For NextArrValue = LBound(intlist1) To UBound(intlist1)
                CombinedArr(NextArrValue + ArrOffset) = intlist1(NextArrValue)
            Next
            intlist1 = CombinedArr
        End If
        acDoc.Utility.Prompt(vbCrLf & "n:" & CStr(Pt_No) & ",ismorept:" & CStr(ret2))
        If ret2 = True Then
            acDoc.Utility.Prompt(vbCrLf & CStr(Ptest5(0)) & "," & CStr(Ptest5(1)) & "," & CStr(Ptest5(2)))
        End If

        acDoc.Utility.Prompt(vbCrLf & CStr(Ptest1(0)) & "," & CStr(Ptest1(1)) & "," & CStr(Ptest1(2)))
        acDoc.Utility.Prompt(vbCrLf & CStr(Ptest2(0)) & "," & CStr(Ptest2(1)) & "," & CStr(Ptest2(2)))

        PowerFindPoint = intlist1

        PtSfInputPolytest.Delete()
        pLineTest1.Delete()
        pLineTest2.Delete()
        pLineTest3.Delete()


    End Function

    ''' <summary>
    ''' Releases the form's COM references once the window has closed.
    ''' </summary>
    Private Sub frmSurface_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AeccApp = Nothing
        AeccApp = Nothing
        Aln = Nothing
        Alns = Nothing
        Alns = Nothing
        gDocument = Nothing
        gSite = Nothing
        gSite = Nothing
        Pcs = Nothing
        rnAln = Nothing
        Sfs = Nothing
        Sfs = Nothing
    End Sub

    Private Sub frmSurface_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim Dwg As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        ' ceApp.AeccCOMApp supplies the Civil 3D application, and the first site is the default
        ' until a site is chosen.
        AeccApp = ceApp.AeccCOMApp
        gDocument = AeccApp.ActiveDocument
        gSite = gDocument.Sites.Item(0)
        Alns = gSite.Alignments
        Sfs = gDocument.Surfaces
        Pcs = gSite.Parcels
        ' Mode 0 lists every surface type, so a non-TIN source is rejected only when OK is
        ' pressed.
        LoadSurface(cboSurf, 0)
        cboSurf.SelectedIndex = 0
        ' Pcs must already be set at this point, because LoadParcel reads it.
        LoadParcel(cboParcel)
        cboParcel.SelectedIndex = 0
        LoadSites(cboSite)
        ' Setting these SelectedIndex values raises the site handlers. The parcel combo is
        ' refilled from the first listed site, and both handlers point gSite and Pcs at that site.
        cboSite.SelectedIndex = 0

        LoadSites(cboOverallSite)
        cboOverallSite.SelectedIndex = 0

        txtDepth.Text = 0.0
        chkKeepPL.Checked = True
        Dim tordc As String = gDocument.Path & "\" & DefaultParcelName
        ' The template path defaults to the drawing's folder plus DefaultParcelName.
        ParcelSurfFileName = tordc
        cboSurfaceStyle.Items.Clear()

        For i = 0 To gDocument.SurfaceStyles.Count - 1
            cboSurfaceStyle.Items.Add(gDocument.SurfaceStyles.Item(i).Name)
        Next
        cboSurfaceStyle.SelectedIndex = 0

        ' A missing default file leaves the list empty. When rows do load, selecting the first row
        ' fills the parcel and depth editors.
        ReadDefaultPF(ParcelSurfFileName, lstParcel)
        Enable_Del_Change()
        txtOutputSurf.Text = "pregrade"
    End Sub

    ''' <summary>
    ''' For a ComboBox, it empties the combo, points gSite and Pcs at the named site and adds that
    ''' site's parcel names, so the shared fields change as a side effect. For a ListBox, the
    ''' current Pcs is used without clearing the list or changing site. Names are compared ignoring
    ''' case under Option Compare Text.
    ''' </summary>
    Public Sub LoadParcelBySiteName(ByVal control1 As Object, ByVal SiteName As String)
        If TypeOf control1 Is ComboBox Then
            Dim cbolist = DirectCast(control1, ComboBox)
            Dim pcel As AeccParcel
            cbolist.Items.Clear()


            gSite = gDocument.Sites.Item(SiteName)
            Pcs = gSite.Parcels

            For Each pcel In Pcs
                Dim ok As Boolean = False
                Dim ci As Long = 0
                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next
        ElseIf TypeOf control1 Is ListBox Then
            Dim cbolist = DirectCast(control1, ListBox)
            Dim pcel As AeccParcel
            For Each pcel In Pcs
                Dim ok As Boolean = False
                Dim ci As Long = 0
                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Replaces the list with the file's lines, one row per line, so a template uses the same "name
    ''' | depth" layout as rows added in the form. A missing file leaves the list as it was, and
    ''' selecting row 0 raises lstParcel_SelectedIndexChanged.
    ''' </summary>
    Public Sub ReadDefaultPF(ByVal FileName As String, ByRef lstParcel As ListBox)
        ' Read parcel file to listbox from file
        If System.IO.File.Exists(FileName) Then

            lstParcel.Items.Clear()
            Dim s1 As String
            Dim u1 As System.IO.TextReader = New System.IO.StreamReader(FileName)

            While u1.Peek >= 0

                s1 = u1.ReadLine()

                lstParcel.Items.Add(s1)

            End While

            u1.Close()
            u1.Dispose()

            If lstParcel.Items.Count > 0 Then
                lstParcel.SelectedIndex = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes each non-empty row as one line and replaces any existing file, so blank rows do not
    ''' survive a save and reload.
    ''' </summary>
    Public Sub WriteDefaultPF(ByVal FileName As String, ByRef lstParcel As Object)
        Dim t1 As New System.IO.FileStream(FileName, System.IO.FileMode.Create)
        Dim s1 As New System.IO.StreamWriter(t1)
        Dim item1 As Object

        For Each item1 In lstParcel.Items

            If item1.ToString <> "" Then

                s1.WriteLine(item1.ToString)

            End If


        Next
        s1.Close()
        t1.Dispose()
    End Sub

    ''' <summary>
    ''' Exchange sort that compares whole item texts with &gt;, ignoring case under Option Compare
    ''' Text. The selection is restored by position, not by item, so a selection on row 0 stays on
    ''' row 0 even if a different row moved there.
    ''' </summary>
    Public Sub SortListBox(ByRef lst1 As Object)
        Dim i1 As Integer
        Dim i2 As Integer
        Dim CurIndex As Integer = lst1.SelectedIndex
        Dim strtemp As Object
        Dim scnt As Integer = lst1.Items.Count

        For i1 = 0 To scnt - 2

            For i2 = i1 + 1 To scnt - 1
                If lst1.Items(i1) > lst1.Items(i2) Then
                    strtemp = lst1.Items(i1)
                    lst1.Items(i1) = lst1.Items(i2)
                    lst1.Items(i2) = strtemp
                End If
            Next
        Next
        lst1.SelectedIndex = CurIndex
    End Sub

    ''' <summary>
    ''' Flattens all loops of the parcel into one x, y list of segment start points and appends the
    ''' first point again to close the ring. An arc segment contributes only its start point. The
    ''' buffer starts with 8 slots and grows to RetIndex + 8 when the next pair would not fit.
    ''' Example: a four-sided parcel gives 8 values plus the closing pair, 10 in all, with upper
    ''' bound 9.
    ''' </summary>
    Public Function Parcel2PL(ByVal pc As AeccParcel) As Object
        Dim plRet() As Double
        Dim j As Integer
        Dim LoopCnt As AeccParcelLoop
        Dim AllLoops As AeccParcelLoops
        Dim pcSegment As AeccParcelSegmentElement

        Dim RetIndex As Long

        Dim RetSize As Long = 7

        ReDim plRet(RetSize)
        RetIndex = 0
        AllLoops = pc.ParcelLoops

        For Each LoopCnt In AllLoops
            For j = 0 To LoopCnt.Count - 1
                pcSegment = LoopCnt.Item(j)
                plRet(RetIndex) = pcSegment.StartX

                plRet(RetIndex + 1) = pcSegment.StartY
                RetIndex = RetIndex + 2
                If RetIndex + 2 > RetSize Then
                    RetSize = RetIndex + 8
                    ReDim Preserve plRet(RetSize)
                End If
            Next
        Next
        plRet(RetIndex) = plRet(0)
        plRet(RetIndex + 1) = plRet(1)
        RetIndex = RetIndex + 2
        ReDim Preserve plRet(RetIndex - 1)
        Return (plRet)
    End Function


    ''' <summary>
    ''' Ray-crossing test. It finds the largest x and the largest y of the ring, casts one ray right
    ''' to that x + 1000 and one ray up to that y + 1000, and counts the edges each ray crosses via
    ''' Intersection2D. The point is inside only when both counts are odd. Example: for the square
    ''' 0..10, point (5, 5) gets one crossing on each ray and is inside, while for (15, 5) the right
    ''' ray crosses nothing. The ring must be closed, as Parcel2PL returns it.
    ''' </summary>
    Public Function IsPtinPL(ByVal pt As Object, ByVal plpt As Object) As Boolean
        Dim p1(2) As Double
        Dim p2(2) As Double
        Dim p3(2) As Double
        Dim p4(2) As Double
        Dim segcount As Long
        Dim seginterscount As Long
        Dim seginterscount2 As Long
        Dim MinDistanceX As Double = -999999
        Dim MinDistanceY As Double = -999999
        Dim pinx As Object
        Dim pIny As Object
        Dim pData1(2) As Double
        Dim pData2(2) As Double
        For segcount = 0 To UBound(plpt) - 1 Step 2
            If (plpt(segcount) > MinDistanceX) Then
                MinDistanceX = plpt(segcount)
            End If
            If (plpt(segcount + 1) > MinDistanceY) Then
                MinDistanceY = plpt(segcount + 1)
            End If
        Next segcount
        p1(0) = pt(0)
        p1(1) = pt(1)
        p2(0) = MinDistanceX + 1000
        p2(1) = pt(1)
        p3(0) = pt(0)
        p3(1) = pt(1)
        p4(0) = pt(0)
        p4(1) = MinDistanceY + 1000
        ReDim pData1(2)
        ReDim pData2(2)
        seginterscount = 0
        seginterscount2 = 0
        For segcount = 0 To UBound(plpt) - 3 Step 2
            pData1(0) = plpt(segcount)
            pData1(1) = plpt(segcount + 1)
            pData2(0) = plpt(segcount + 2)
            pData2(1) = plpt(segcount + 3)
            pinx = Intersection2D(p1, p2, pData1, pData2, False)
            pIny = Intersection2D(p3, p4, pData1, pData2, False)
            If pinx(0) <> -99999 And pinx(1) <> -99999 Then
                seginterscount = seginterscount + 1
            End If
            If pIny(0) <> -99999 And pIny(1) <> -99999 Then
                seginterscount2 = seginterscount2 + 1
            End If
        Next segcount
        If seginterscount Mod 2 = 1 And seginterscount2 Mod 2 = 1 Then
            IsPtinPL = True
        Else
            IsPtinPL = False
        End If

    End Function

    ''' <summary>
    ''' Converts the 2D polyline's vertices to x, y, z triples, with z equal to the surface
    ''' elevation plus Depth, then repeats the first triple to close the 3D polyline. Example: five
    ''' vertices give 15 values plus 3 closing values, 18 in all, and an elevation of 50 with Depth
    ''' -2 gives z = 48. An error inside the loop ends it silently and keeps the triples made so
    ''' far.
    ''' </summary>
    Private Function CreateAdjustedPoints(ByVal lParcelBoarder_LWPolyLine As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline, ByVal Depth As Double, ByVal sfInput As AeccTinSurface) As Double()
        Dim XCount As Integer
        Dim pCount As Integer
        Dim NextPoint As Double()
        Try
            XCount = 0
            pCount = 0
            Dim OrListCount As Long = UBound(lParcelBoarder_LWPolyLine.Coordinates) + 1
            ' Ten coordinates give 10 / 2 * 3 - 1 = 14, room for five triples. The "/" is floating
            ' division, and its result becomes the integer bound.
            ReDim NextPoint(OrListCount / 2 * 3 - 1)
            For pCount = 0 To OrListCount - 1 Step 2
                Err.Clear()
                If XCount + 2 > UBound(NextPoint) Then
                    ReDim Preserve NextPoint(XCount + 2)
                End If

                NextPoint(XCount) = lParcelBoarder_LWPolyLine.Coordinates(pCount)
                NextPoint(XCount + 1) = lParcelBoarder_LWPolyLine.Coordinates(pCount + 1)
                NextPoint(XCount + 2) = FindElevation(sfInput, NextPoint(XCount), NextPoint(XCount + 1)) + Depth
                ' A failed lookup gives -99999 + Depth, far below -9999. The point then copies the
                ' previous point's z, or, for the first point, takes the surface's mean elevation.
                If NextPoint(XCount + 2) <= -9999 Then
                    If XCount >= 3 Then
                        NextPoint(XCount + 2) = NextPoint(XCount - 1)
                    Else
                        NextPoint(XCount + 2) = sfInput.Statistics.MeanElevation
                    End If
                End If
                XCount = XCount + 3
            Next
        Catch ex As Exception


        End Try
        ' The ring is closed only when at least one triple was made.
        If XCount > 0 Then
            If XCount + 2 <> UBound(NextPoint) Then
                ReDim Preserve NextPoint(XCount + 2)
            End If
            NextPoint(XCount) = NextPoint(0)
            NextPoint(XCount + 1) = NextPoint(1)
            NextPoint(XCount + 2) = NextPoint(2)
            XCount = XCount + 3

        End If
        Return (NextPoint)
    End Function
#End Region
#Region "Manipulation"

    ''' <summary>
    ''' Offsets oPl by Value and deletes oPl. A positive distance can land on either side, so the
    ''' area test below flips the sign when the first result encloses more than the original. When
    ''' Offset raises an error, Value is halved and Resume runs the Offset line again, so a narrow
    ''' boundary gets a smaller inset instead of none. Once halving has brought Value to zero, the
    ''' retry would repeat the same call, so Nothing is returned and oPl is kept.
    ''' </summary>
    Public Function OffsetInside(ByVal oPl As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline, ByVal Value As Double) As Object()
        Dim ar As Double = oPl.Area
        On Error GoTo xp
        Dim pls As Object = oPl.Offset(Value)
        GoTo xp2
xp:
        Err.Clear()
        If Value = 0 Then Return Nothing
        Value = Value / 2
        Resume
xp2:
        On Error GoTo 0
        Dim ar2 As Double = pls(0).area
        If ar2 > ar Then

            Dim xp4 As Integer
            For xp4 = LBound(pls) To UBound(pls)
                pls(xp4).Delete()
            Next
            Dim pls2 As Object = oPl.Offset(-Value)
            oPl.Delete()
            ' oPl is passed ByVal, so these reassignments do not reach the caller, which uses the
            ' returned array instead.
            oPl = pls2(0)
            pls = pls2
        Else
            oPl.Delete()
            oPl = pls(0)
        End If

        Return pls
    End Function

    ''' <summary>
    ''' Selects the first item equal to Value, ignoring case under Option Compare Text. It clears
    ''' the selection when Value is empty or not found; after a loop with no match, test equals the
    ''' item count.
    ''' </summary>
    Public Function DisplayPopupListbox(ByVal cbolist As Object, ByVal Value As String) As Object
        Dim test As Integer
        If Value <> "" Then
            For test = 0 To cbolist.Items.Count - 1
                If cbolist.Items(test) = Value Then
                    cbolist.SelectedIndex = test
                    Exit For
                End If
            Next
            If test = cbolist.Items.Count Then
                cbolist.SelectedIndex = -1
            End If
        Else
            cbolist.SelectedIndex = -1
        End If
    End Function

    ''' <summary>
    ''' Reports two parcels as matching only when their bounding-box corners coincide and their
    ''' areas and perimeters agree, all within mindelta. Parcels that only partly overlap return
    ''' False; two rows that resolve to the same parcel return True.
    ''' </summary>
    Public Function CheckParcelOverlap(ByVal pc1 As AeccParcel, ByVal pc2 As AeccParcel) As Boolean
        Dim pp11 As Object
        Dim pp12 As Object
        Dim pp21 As Object
        Dim pp22 As Object
        pc1.GetBoundingBox(pp11, pp12)
        pc2.GetBoundingBox(pp21, pp22)
        Dim d2 As Double = GetDistPts(pp11, pp21)
        Dim d3 As Double = GetDistPts(pp12, pp22)
        Dim pcS1 As AeccParcelStatistics = pc1.Statistics
        Dim pcS2 As AeccParcelStatistics = pc2.Statistics

        Dim d4 As Double = Math.Abs(pcS1.Area - pcS2.Area)
        Dim d5 As Double = Math.Abs(pcS1.Perimeter - pcS2.Perimeter)
        Return (d2 < mindelta And d3 < mindelta And d4 < mindelta And d5 < mindelta)
    End Function
#End Region

#Region "Parcel Functions"

    ''' <summary>
    ''' Returns the first parcel in Pcs whose trimmed name equals ParcelName, ignoring case, or
    ''' Nothing when none does.
    ''' </summary>
    Function GetParcelItem(ByVal ParcelName As String) As AeccParcel
        Dim j As AeccParcel
        Dim k As AeccParcel
        For Each j In Pcs
            If StrComp(Trim(j.Name), Trim(ParcelName), vbTextCompare) = 0 Then
                k = j
                Exit For
            End If
        Next
        If k Is Nothing Then
            GetParcelItem = Nothing
        Else
            GetParcelItem = k
        End If
        j = Nothing
        k = Nothing
    End Function
#End Region

#Region "General Functions"
    ''' <summary>
    ''' True for an array with no elements, where UBound - LBound is -1.
    ''' </summary>
    Public Function IsEmptyA(ByVal ret As Object) As Boolean
        Dim gld = UBound(ret) - LBound(ret)
        IsEmptyA = (gld = -1)
    End Function

    ''' <summary>
    ''' Mode 0 reads bdPts as x, y pairs, and Mode 1 reads them as x, y, z triples like those
    ''' IntersectWith returns. The Clone keeps the result from changing as ptCandidateT is reused.
    ''' </summary>
    Public Function FindClosestPoint(ByVal bdPts As Object, ByVal pt1 As Object, Optional ByVal Mode As Integer = 0) As Object
        Dim DistanceMin As Double = Double.MaxValue
        Dim DistanceO As Double
        Dim Count As Long
        Dim ptCandidateT(2) As Double
        Dim ptOut As Object
        Dim MyElem As Integer
        If Mode = 0 Then
            MyElem = 2
        ElseIf Mode = 1 Then
            MyElem = 3
        End If
        ' Distance is planar, and the loop end assumes a lower bound of zero. The returned point's
        ' z is always 0, because only x and y are copied into ptCandidateT. An empty input gives
        ' Nothing.
        For Count = 0 To UBound(bdPts) - LBound(bdPts) - 1 Step MyElem
            ptCandidateT(0) = bdPts(Count)
            ptCandidateT(1) = bdPts(Count + 1)
            DistanceO = GetDistPts(pt1, ptCandidateT)
            If DistanceO < DistanceMin Then
                DistanceMin = DistanceO
                ptOut = ptCandidateT.Clone()

            End If
        Next
        Return (ptOut)
    End Function

    ''' <summary>
    ''' For a ComboBox, it first resets AeccApp, gDocument, gSite (to the first site), Alns and Sfs
    ''' from the active drawing. It then adds surface names: Mode 0 adds all, 1 adds TIN only, 2
    ''' adds grid or TIN volume surfaces. The ListBox branch uses Sfs as already set.
    ''' </summary>
    Public Sub LoadSurface(ByVal control1 As Object, Optional ByVal Mode As Integer = 0)

        If TypeOf control1 Is ComboBox Then
            Dim cbolist = DirectCast(control1, ComboBox)
            Dim Mysrf As AeccSurface
            Dim qd As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
            AeccApp = ceApp.AeccCOMApp
            gDocument = AeccApp.ActiveDocument
            gSite = gDocument.Sites.Item(0)
            Alns = gSite.Alignments
            Sfs = gDocument.Surfaces
            For Each Mysrf In Sfs
                Select Case Mode
                    Case 0
                        cbolist.Items.Add(Mysrf.Name)

                    Case 1
                        If Mysrf.Type = AeccSurfaceType.aecckTinSurface Then
                            cbolist.Items.Add(Mysrf.Name)
                        End If


                    Case 2
                        If Mysrf.Type = AeccSurfaceType.aecckGridVolumeSurface Or Mysrf.Type = AeccSurfaceType.aecckTinVolumeSurface Then
                            cbolist.Items.Add(Mysrf.Name)
                        End If

                End Select
            Next

        ElseIf TypeOf control1 Is ListBox Then
            Dim cbolist = DirectCast(control1, ListBox)

            Dim Mysrf As AeccSurface
            For Each Mysrf In Sfs
                Select Case Mode
                    Case 0
                        cbolist.Items.Add(Mysrf.Name)

                    Case 1
                        If Mysrf.Type = AeccSurfaceType.aecckTinSurface Then
                            cbolist.Items.Add(Mysrf.Name)
                        End If


                    Case 2
                        If Mysrf.Type = AeccSurfaceType.aecckGridVolumeSurface Or Mysrf.Type = AeccSurfaceType.aecckTinVolumeSurface Then
                            cbolist.Items.Add(Mysrf.Name)
                        End If

                End Select
            Next

        End If
    End Sub
    ''' <summary>
    ''' Adds the names of the parcels in Pcs to a ComboBox or ListBox without clearing it first.
    ''' </summary>
    Public Sub LoadParcel(ByVal control1 As Object)
        If TypeOf control1 Is ComboBox Then
            Dim cbolist = DirectCast(control1, ComboBox)
            Dim pcel As AeccParcel
            For Each pcel In Pcs
                Dim ok As Boolean = False
                Dim ci As Long = 0
                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next
        ElseIf TypeOf control1 Is ListBox Then
            Dim cbolist = DirectCast(control1, ListBox)
            Dim pcel As AeccParcel
            For Each pcel In Pcs
                Dim ok As Boolean = False
                Dim ci As Long = 0

                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next
        End If
    End Sub

    Public Sub LoadSites(ByVal control1 As Object)
        Dim pcel As AeccSite
        Dim ps As AeccSites = gDocument.Sites
        ' Adds the drawing's site names without clearing the combo; at load, cboSite and
        ' cboOverallSite both receive the full list.
        If TypeOf control1 Is ComboBox Then
            Dim cbolist = DirectCast(control1, ComboBox)

            For Each pcel In ps
                Dim ok As Boolean = False
                Dim ci As Long = 0

                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next

        ElseIf TypeOf control1 Is ListBox Then
            Dim cbolist = DirectCast(control1, ListBox)
            For Each pcel In Pcs
                Dim ok As Boolean = False
                Dim ci As Long = 0

                While ok = False And ci < cbolist.Items.Count
                    If pcel.Name < cbolist.Items(ci) Then
                        cbolist.Items.Add(pcel.Name)
                        ok = True
                    End If
                    ci = ci + 1
                End While

                If ok = False Then
                    cbolist.Items.Add(pcel.Name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Intersects segment A (ptA1 to ptA2) with segment B in 2D and returns (-99999, -99999) for no
    ''' intersection. A vertical segment is handled by fixing x and using the other segment's slope,
    ''' which avoids a division by zero, and two vertical segments give the sentinel at once. With
    ''' Extend False, the point must fall inside both segments' x and y ranges, ends included.
    ''' Example: A from (5, 5) to (1010, 5) and B from (10, 0) to (10, 10) meet at (10, 5).
    ''' </summary>
    Private Function Intersection2D(ByVal ptA1() As Double, ByVal ptA2() As Double, ByVal ptB1() As Double, ByVal ptB2() As Double, ByVal Extend As Boolean) As Double()
        Dim iX As Integer 'Geometric X axis
        Dim iY As Integer 'Geometric Y axis 
        Dim ptRes(1) As Double
        Dim Xcct1 As Double
        Dim YmX1 As Double
        Dim Xcct2 As Double
        Dim YmX2 As Double
        Dim XInt As Double = Nothing
        Dim YInt As Double = Nothing
        iX = 0
        iY = 1
        If ptA2(iX) = ptA1(iX) And ptB2(iX) = ptB1(iX) Then
            ptRes(0) = -99999
            ptRes(1) = -99999
            Return (ptRes)
        End If
        If ptA2(iX) = ptA1(iX) Then
            XInt = ptA1(iX)
            YInt = ((ptB2(iY) - ptB1(iY)) * (XInt - ptB1(iX))) / (ptB2(iX) - ptB1(iX)) + ptB1(iY)
        ElseIf ptB2(iX) = ptB1(iX) Then
            XInt = ptB1(iX)
            YInt = ((ptA2(iY) - ptA1(iY)) * (XInt - ptA1(iX))) / (ptA2(iX) - ptA1(iX)) + ptA1(iY)
        Else
            YmX1 = (ptA2(iY) - ptA1(iY)) / (ptA2(iX) - ptA1(iX))
            YmX2 = (ptB2(iY) - ptB1(iY)) / (ptB2(iX) - ptB1(iX))
            Xcct1 = ptA1(iY) - (YmX1 * ptA1(iX))
            Xcct2 = ptB1(iY) - (YmX2 * ptB1(iX))
            If YmX1 = YmX2 Then
                ptRes(0) = -99999
                ptRes(1) = -99999
                Intersection2D = ptRes
            Else
                XInt = -(Xcct1 - Xcct2) / (YmX1 - YmX2)
                YInt = Xcct1 + YmX1 * XInt
            End If
        End If
        If Extend = True Then
            ptRes(0) = XInt
            ptRes(1) = YInt
            Return (ptRes)
        Else
            Dim Xmin1 As Double
            Dim Xmax1 As Double
            If ptA1(iX) < ptA2(iX) Then
                Xmin1 = ptA1(iX)
                Xmax1 = ptA2(iX)
            Else
                Xmin1 = ptA2(iX)
                Xmax1 = ptA1(iX)
            End If
            Dim Ymin1 As Double
            Dim Ymax1 As Double
            If ptA1(iY) < ptA2(iY) Then
                Ymin1 = ptA1(iY)
                Ymax1 = ptA2(iY)
            Else
                Ymin1 = ptA2(iY)
                Ymax1 = ptA1(iY)
            End If
            Dim Xmin2 As Double
            Dim Xmax2 As Double
            Dim Ymin2 As Double
            Dim Ymax2 As Double
            If ptB1(iX) < ptB2(iX) Then
                Xmin2 = ptB1(iX)
                Xmax2 = ptB2(iX)
            Else
                Xmin2 = ptB2(iX)
                Xmax2 = ptB1(iX)
            End If
            If ptB1(iY) < ptB2(iY) Then
                Ymin2 = ptB1(iY)
                Ymax2 = ptB2(iY)
            Else
                Ymin2 = ptB2(iY)
                Ymax2 = ptB1(iY)
            End If
            If Xmin1 <= XInt And Xmax1 >= XInt Then
                If Ymin1 <= YInt And Ymax1 >= YInt Then
                    If Xmin2 <= XInt And Xmax2 >= XInt Then
                        If Ymin2 <= YInt And Ymax2 >= YInt Then
                            ptRes(0) = XInt
                            ptRes(1) = YInt
                            Return (ptRes)
                        End If
                    End If
                End If
            End If
            ptRes(0) = -99999
            ptRes(1) = -99999
            Return (ptRes)
        End If
    End Function

    ''' <summary>
    ''' Planar distance using only the first two entries of each point.
    ''' </summary>
    Public Function GetDistPts(ByVal pt1 As Object, ByVal pt2 As Object) As Double
        Dim distX As Double = pt1(0) - pt2(0)
        Dim distY As Double = pt1(1) - pt2(1)
        GetDistPts = Math.Sqrt(distX * distX + distY * distY)
    End Function

    Private Sub txtDepth_TextChanged(sender As System.Object, e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Shows the selected row's parcel and depth in the editors, using the name before the "|" and
    ''' the depth after it as written by cmdAppend.
    ''' </summary>
    Private Sub lstParcel_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstParcel.SelectedIndexChanged
        Dim curLst As Object
        Dim TtL As String
        Dim depth As String
        Try
            ' A SelectedIndex of -1 makes Item raise, and the handler then returns without
            ' touching the editors.
            curLst = lstParcel.Items.Item(lstParcel.SelectedIndex)
        Catch ex As Exception
            Exit Sub
        End Try
        TtL = Trim(Split(curLst, "|")(0))
        ' A name that is not in the combo clears its selection.
        DisplayPopupListbox(cboParcel, TtL)
        depth = Trim(Mid(curLst, InStr(curLst, "|") + 1))
        txtDepth.Text = CDbl(depth)
    End Sub

#End Region

End Class
